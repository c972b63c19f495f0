/*
 * Asks the user to pick a breakpoint guideline, then adds a fixed list of fourteen drug codes and
 * a module's extra data fields to the laboratory configuration held in Globals.
 * CreateUpdateLab_TriCycle first shows a modal selection form and turns on all four lab types. It
 * then appends any module fields not already present, and builds or reuses a lab drug entry for
 * each listed code, marking it in panel 7. The drug array, panel matrices and profile matrix are
 * resized together so their drug dimension matches. Finally the default guideline, test method,
 * breakpoints and expert rule sets are refreshed, with index 0 of the field and drug arrays
 * skipped throughout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using Microsoft.VisualBasic;
using TorroTec;
namespace CALNEVIO.TriCycle
{
	#region Library Class

	public class Library
	{

        /// <summary>
        /// New drugs are appended in this order, so a code earlier in the list gets a lower drug
        /// index when it is not already configured.
        /// </summary>
        private static List<string> DrugList { get; set; } = new List<string>(14) { "AMC", "AMP", "CTX", "CTC", "CAZ", "CCV", "CHL", "CIP", "COL", "IPM", "NAL", "TCY", "CRO", "SXT" };

		/// <summary>
		/// Returns false only when the selection form leaves the guideline empty, in which case no
		/// global state has been touched; otherwise returns true after all updates.
		/// </summary>
		public static bool CreateUpdateLab_TriCycle(Form parentForm)
		{
            string guideline = "CLSI";

			using (GuidelineSelection triCycleSelect = new GuidelineSelection())
			{
				string frmTitle = "GUIDELINES";

				triCycleSelect.LoadForm(ref frmTitle);
				FormHelper.ShowModalChild(parentForm, triCycleSelect, false, FormStartPosition.CenterParent);

				// guideline is passed by reference and keeps its starting value of CLSI unless
				// RetrieveFormOptions replaces it.
				triCycleSelect.RetrieveFormOptions(ref guideline);
			}

			if (!string.IsNullOrEmpty(guideline))
			{
				// The result serves later both as a column name in the antibiotic row filter and
				// as each new drug's guideline.
				guideline = Drug.GetGuidelines(ref guideline);
			} else {
                return false;
            }

            Globals.Laboratory.HumanLab = true;
            Globals.Laboratory.AnimalLab = true;
            Globals.Laboratory.FoodLab = true;
            Globals.Laboratory.EnvironmentalLab = true;

            // Passed by reference so ReadModuleFields can replace it; if it stays at length one,
            // the loop below never runs because it starts at 1.
            var arrTriCycleFields = new DataField[1];
            var fileModule = DataFieldModules.WHO_GLASS_ESBL_TriCycle;

            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, fileModule, ref arrTriCycleFields, false)) {
                for (int j = 1, loopTo = arrTriCycleFields.Length; j < loopTo; j++) {
                    var triCycleField = arrTriCycleFields[j];
                    // Names are compared upper-cased against existing fields after entry 0, so a
                    // field already present in any case is left alone.
                    if (Globals.s_labDataFields.Skip(1).Any((existingField) => (existingField.dbName.ToUpperInvariant() ?? "") == (triCycleField.dbName.ToUpperInvariant() ?? ""))) {
                    } else {
                        // The counter is both the field count and the last used index: with 20
                        // fields it becomes 21, the array is resized to 22 and the new field lands
                        // at index 21.
                        Globals.s_numLabDataFieldsWithoutAbx++;
                        Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                        Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = triCycleField;
                        modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref triCycleField.dbName, ref triCycleField.dbLength,
                                                    ref triCycleField.dbType, ref triCycleField.Description, ref triCycleField.Category, ref triCycleField.CodeList.DictListType,
                                                    ref triCycleField.CodeList.DictFilePath, ref triCycleField.CodeList.DictFileName, ref triCycleField.CodeList.DictFieldNameCalnevioCode,
                                                    ref triCycleField.CodeList.DictFieldNameDescription, ref triCycleField.Human, ref triCycleField.Animal, ref triCycleField.Food,
                                                    ref triCycleField.Environment, ref triCycleField.IsolateListing);
                    }
                }
            }

            // Room is reserved for all listed drugs in case none match: with 10 existing entries
            // drugIndex is 9, maxIndex 23 and the copy holds 24 slots.
            var updatedLabDrugs = Globals.s_labDrugs.ToArray();
            int drugIndex = updatedLabDrugs.Length - 1;
            int maxIndex = drugIndex + DrugList.Count;
            Array.Resize(ref updatedLabDrugs, maxIndex + 1);
            // Panel matrices are indexed [panel, drug]; existing panel settings are carried over
            // and the protocol drugs are then marked in panel 7.
            var updatedDrugPanels = new int[(Globals.s_numPanels + 1), maxIndex + 1];
            var updatedDrugPanelsSelective = new int[(Globals.s_numPanels + 1), maxIndex + 1];
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanels, updatedDrugPanels);
            modConfigurationRoutines.CopyPanelRows(Globals.s_drugPanelsSelective, updatedDrugPanelsSelective);

            using (DataView antibioticsDataView = new DataView(Globals.s_antibioticsTable))
            {
                int matchDrug = 0;

                foreach (string drugCode in DrugList)
                {

                    // Every code except COL keeps the default test method; COL uses MIC.
                    Drug.TestCodes drugTestMethod = default(Drug.TestCodes);
                    if (drugCode == "COL")
                    {
                        drugTestMethod = Drug.TestCodes.MIC;
                    }
                    string drugPotency = string.Empty;
                    // Potency for EUCAST AMP is 10µg; otherwise look up potency.
                    if ((drugCode == "AMP" ) && (guideline == "EUCAST"))
                    { // zone=10µg for AMP
                        drugPotency = "10µg";
                    } else {
                        // Only rows whose guideline column equals 1 count; if none match and the
                        // guideline is not CLSI, the CLSI column is tried, and potency stays empty
                        // when that also fails.
                        antibioticsDataView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [{1}] = 1", drugCode.EscapeRowFilterTerm(), guideline);

                        if (antibioticsDataView.Count >= 1)
                        {
                            drugPotency = DatabaseHelper.NullSafeString(antibioticsDataView[0]["POTENCY"]);
                        } else if (guideline != "CLSI") {
                            antibioticsDataView.RowFilter = string.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [CLSI] = 1", drugCode.EscapeRowFilterTerm());

                            if (antibioticsDataView.Count >= 1)
                            {
                                drugPotency = DatabaseHelper.NullSafeString(antibioticsDataView[0]["POTENCY"]);
                            }
                        }
                    }

                    bool useMasterPotency = true;
                    // This complete code is the key used to decide whether the drug already
                    // exists.
                    string drugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(drugCode, guideline, drugTestMethod, drugPotency, useMasterPotency);

                    bool matchFound = false;
                    // Only the lab drug list as it was before this call is searched, so a match
                    // reuses an existing index and nothing is appended.
                    for (int d = 1, loopTo1 = Information.UBound(Globals.s_labDrugs, 1); d <= loopTo1; d++)
                    {
                        if ((drugCodeComplete ?? "") == (Globals.s_labDrugs[d].DrugCodeComplete ?? ""))
                        {
                            matchFound = true;
                            matchDrug = d;
                            break;
                        }
                    }
                    int newDrugIndex;
                    if (!matchFound)
                    {
                        // A new drug takes the next reserved slot after the last used index.
                        drugIndex += 1;
                        newDrugIndex = drugIndex;
                        updatedLabDrugs[newDrugIndex].DrugCode = drugCode;
                        updatedLabDrugs[newDrugIndex].DiskPotency = drugPotency;
                        updatedLabDrugs[newDrugIndex].DrugGuideline = guideline;
                        updatedLabDrugs[newDrugIndex].TestMethod = drugTestMethod;
                        updatedLabDrugs[newDrugIndex].DrugCodeComplete = drugCodeComplete;
                    }
                    else
                    {
                        newDrugIndex = matchDrug;
                    }
                    // Enable the drug in panel 7.
                    updatedDrugPanels[7, newDrugIndex] = -1;
                }

            }

            // Unused reserved slots are trimmed: if 4 of the 14 codes matched and 10 existing
            // drugs were at 0 to 9, drugIndex ends at 19 and the array keeps 20 slots.
            Array.Resize(ref updatedLabDrugs, drugIndex + 1);

            int[,] tmpArray;

            tmpArray = updatedDrugPanels;
            // The panel matrix gets 21 rows and one column per drug; rows are copied one by one
            // because Array.Copy treats a two-dimensional array as flat row-major data, so a
            // single copy would shift values when the column count changes.
            updatedDrugPanels = new int[21, drugIndex + 1];
            if (tmpArray is not null)
            {
                for (int q = 0, loopTo3 = tmpArray.Length / tmpArray.GetLength(1) - 1; q <= loopTo3; q++)
                    Array.Copy(tmpArray, q * tmpArray.GetLength(1), updatedDrugPanels, q * updatedDrugPanels.GetLength(1), Math.Min(tmpArray.GetLength(1), updatedDrugPanels.GetLength(1)));
            }

            tmpArray = updatedDrugPanelsSelective;
            updatedDrugPanelsSelective = new int[21, drugIndex + 1];
            if (tmpArray is not null)
            {
                for (int q = 0, loopTo4 = tmpArray.Length / tmpArray.GetLength(1) - 1; q <= loopTo4; q++)
                    Array.Copy(tmpArray, q * tmpArray.GetLength(1), updatedDrugPanelsSelective, q * updatedDrugPanelsSelective.GetLength(1), Math.Min(tmpArray.GetLength(1), updatedDrugPanelsSelective.GetLength(1)));
            }

            Globals.s_labDrugs = updatedLabDrugs.ToArray();
            // Source and target have the same shape here, so one flat copy keeps every panel and
            // drug position.
            Globals.s_drugPanels = new int[updatedDrugPanels.GetLength(0) + 0, updatedDrugPanels.GetLength(1) + 0];
            Array.Copy(updatedDrugPanels, Globals.s_drugPanels, updatedDrugPanels.Length);
            Globals.s_drugPanelsSelective = new int[updatedDrugPanelsSelective.GetLength(0) + 0, updatedDrugPanelsSelective.GetLength(1) + 0];
            Array.Copy(updatedDrugPanelsSelective, Globals.s_drugPanelsSelective, updatedDrugPanelsSelective.Length);

            var tmpProfileDrugs = Globals.s_profileDrugs;
            // The profile matrix is widened to the new drug count with 31 rows, keeping existing
            // values row by row; new drug columns start at zero.
            Globals.s_profileDrugs = new int[31, drugIndex + 1];
            if (tmpProfileDrugs is not null)
            {
                for (int q = 0, loopTo2 = tmpProfileDrugs.Length / tmpProfileDrugs.GetLength(1) - 1; q <= loopTo2; q++)
                    Array.Copy(tmpProfileDrugs, q * tmpProfileDrugs.GetLength(1), Globals.s_profileDrugs, q * Globals.s_profileDrugs.GetLength(1), Math.Min(tmpProfileDrugs.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
            }
			modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

            // The first real drug at index 1 sets the default reference and test method; with no
            // drugs only the reference falls back to CLSI.
            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
            {
                Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
            }
            else
            {
                Globals.Laboratory.BreakpointReference = "CLSI";
            }

			modConfigurationRoutines.UpdateBreakpoints();
			// Any earlier rule set entries are replaced by a two-slot array whose slot 0 is null.
			Globals.Laboratory.PredefinedExpertRuleSets = new string[] { null, ExpertRuleSets.CALNEVIO };

			return true;
		}
	}
	#endregion
}
