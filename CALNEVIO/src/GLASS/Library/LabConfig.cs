/*
 * Sets up a laboratory for GLASS surveillance reporting, either by building a new configuration or
 * by bringing an existing one up to date. A new laboratory gets default settings, a guideline the
 * user picks, a fixed list of 31 antibiotics spread over up to three test methods, panel
 * memberships, breakpoints and profile names. An existing laboratory is checked for the
 * date-of-admission field, and the user must agree before anything changes. Both paths then add
 * any GLASS module fields the laboratory lacks, if GLASS mode was chosen. All results are written
 * into shared state on Globals, so later configuration code sees them.
 */
#region

using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

#endregion

namespace CALNEVIO.GLASS.Library
{
    internal class LabConfig
    {
        #region Static Methods

        /// <summary>
        /// Returns false when nothing was changed: the laboratory is already up to date, the user
        /// declines the update, or the user cancels guideline selection. Otherwise it returns true.
        /// When updateGlassLab is false, the laboratory configuration in Globals is rebuilt from
        /// defaults. When it is true, the existing configuration is kept and only missing fields
        /// are added.
        /// </summary>
        public static bool CreateUpdateLabGlass(Form parentForm, bool updateGlassLab)
        {
            var updateLabGlass = false;
            int j;
            var panelName = string.Empty;
            var drugCode = string.Empty;
            var numAbx = 0;
            var potency = string.Empty;
            Drug.TestCodes testCode;
            // Starts empty and is filled by ReadModuleFields further down. Like the other arrays
            // here, it is read from index 1, so slot 0 is ignored.
            DataField[] UnavailableFields = Array.Empty<DataField>();
            bool blnIsThere;
            DataField dummyDataField;
            // One placeholder instance that is put into each newly opened data-field slot before
            // DefineDataField fills that slot.
            dummyDataField = new DataField();

            // Captured before CreateNewLabDefault runs so they can be written back at the end of
            // the new-laboratory path; the default setup may overwrite them.
            var dateOfAdmissionExists = false;
            var countryCode = Globals.Laboratory.CountryCode;
            var laboratoryCode = Globals.Laboratory.LaboratoryCode;
            var laboratoryName = Globals.Laboratory.LaboratoryName;

            //Ask what glass version and profile we want to update.
            using (var frmApp = new GlassConfigurationDialog())
            {
                FormHelper.ShowModalChild(parentForm, frmApp, false, FormStartPosition.CenterParent);
                // The choice made here is read again later: it is passed into CreateNewLabDefault,
                // and it decides whether GLASS module fields are added.
                Globals.Laboratory.GlassMode = frmApp.GlassMode;
            }

            //Update the laboratory or create a new one
            if (updateGlassLab)
            {
                // Fixed value, so the switch below only ever takes the "2016" branch.
                var panelSelectedActual = "2016";
                var prompt = Globals.Laboratory.LaboratoryName + "\r\r";
                prompt += Resources.DoYouWantToUpdateThisLaboratoryWithTheMostRecentDataFieldsAndCodes;
                prompt += "\r\r";

                switch (panelSelectedActual)
                {
                    case "2016":

                        //Check if we have to do something
                        for (var i = 1;
                                i <= Information.UBound(Globals.s_labDataFields, 1);
                                i++)
                        {
                            // Field arrays are read from index 1. The loop does not stop at the
                            // first match, but the flag only ever goes from false to true, so the
                            // result is the same.
                            if (Globals.s_labDataFields[i].dbName == CommonFields.Location.DateOfAdmission)
                            {
                                dateOfAdmissionExists = true;
                            }
                        }

                        // The update path treats the date-of-admission field as the marker of an
                        // up-to-date laboratory. If it is present, the method leaves without
                        // changing anything and returns false.
                        if (dateOfAdmissionExists)
                        {
                            // Nothing to do

                            prompt = Globals.Laboratory.LaboratoryName + "\r\r";
                            prompt += Resources.YourLaboratoryIsUpToDate + "\r";
                            prompt += Resources.NoModificationsAreRequired;
                            Interaction.MsgBox(prompt, MsgBoxStyle.OkOnly,
                                Resources.UpdateAGlassLaboratory);
                            return updateLabGlass;
                        }

                        // Update require
                        prompt += Resources.ThisRoutineWillAdd + "\r";

                        // Always true at this point, because the present case has already returned
                        // above.
                        if (!dateOfAdmissionExists)
                        {
                            prompt += "    " + Resources.DateOfAdmission + "\r";
                        }

                        var ret = Interaction.MsgBox(prompt, MsgBoxStyle.YesNo,
                            Resources.UpdateAGlassLaboratory);

                        // Answering No leaves without changes. Answering Yes breaks out of the
                        // switch and continues to the GLASS field step further down.
                        switch (ret)
                        {
                            case MsgBoxResult.No:
                                return updateLabGlass;
                        }

                        break;
                }
            }
            else
            {
                //Step 1
                modConfigurationRoutines.CreateNewLabDefault(Globals.Laboratory.GlassMode);

                //Step 2 - Build the default drug list
                const int guidelineCount = 31;
                // Sized for the worst case of every drug under every test code, plus an unused
                // slot 0. Later entries are only written up to numAbx, and the array is trimmed to
                // that length afterwards.
                Globals.s_labDrugs = new Drug[guidelineCount * 3 + 1];
                for (var i = 1;
                        i <= guidelineCount * 3;
                        i++)
                {
                    Globals.s_labDrugs[i].Initialize();
                }

                // Rows are panel numbers and columns are drug slots. The loop below writes rows up
                // to 16, so s_numPanels must be at least 16 or those writes go out of range.
                Globals.s_drugPanels = new int[Globals.s_numPanels + 1, guidelineCount * 3 + 1];
                Globals.s_drugPanelsSelective = new int[Globals.s_numPanels + 1, guidelineCount * 3 + 1];
                Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];

                using (var frmChoose = new GuidelineSelection())
                {
                    var formParameter = "GUIDELINES";
                    frmChoose.LoadForm(ref formParameter);
                    FormHelper.ShowModalChild(parentForm, frmChoose, false, FormStartPosition.CenterParent);
                    // An empty panelName means no guideline was chosen. In that case the method
                    // returns false, even though CreateNewLabDefault has already run.
                    frmChoose.RetrieveFormOptions(ref panelName);
                }

                if (!string.IsNullOrEmpty(panelName))
                {
                    // The value returned here is used as a column name in the antibiotics row
                    // filter and is stored as each drug's guideline.
                    panelName = Drug.GetGuidelines(ref panelName);
                }
                else
                {
                    return false;
                }

                // One view is reused for every lookup; only its RowFilter changes between drugs.
                var view = new DataView(Globals.s_antibioticsTable);
                // Runs the whole drug list once per test code, from Zone (disk) up to ETest.
                // This produces the per-method copies that the array size of
                // guidelineCount * 3 allows for.
                for (testCode = Drug.TestCodes.Zone; testCode <= Drug.TestCodes.ETest; testCode++)
                {
                    var numdrugs = guidelineCount;
                    for (var i = 1; i <= numdrugs; i++)
                    {
                        // Each flag marks membership in one panel row written below. isTABagent
                        // does not pick a panel; it decides whether the drug is also added under
                        // Zone (disk).
                        var isTABagent = false;
                        var isIDagent = false;
                        var isEBagent = false;
                        var isNCagent = false;
                        var isMCagent = false;
                        var isMDagent = false;
                        var isLTagent = false;
                        var isORagent = false;
                        var isQCagent = false;
                        var isSFagent = false;
                        var isSPagent = false;
                        var isTBagent = false;
                        // Maps the loop index 1 to 31 onto a fixed drug code and its panel flags.
                        // There is no default branch, so every index must have a case, or the
                        // previous drugCode would be reused.
                        switch (i)
                        {
                            case 1:
                                drugCode = "AMK";
                                isORagent = true;
                                isSPagent = true;
                                break;

                            case 2:
                                drugCode = "AMP";
                                isSFagent = true;
                                isMCagent = true;
                                break;

                            case 3:
                                drugCode = "AZM";
                                isQCagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                break;

                            case 4:
                                drugCode = "FEP";
                                isMDagent = true;
                                isEBagent = true;
                                break;

                            case 5:
                                drugCode = "CFM";
                                isQCagent = true;
                                break;

                            case 6:
                                drugCode = "CTX";
                                isTABagent = true;
                                isMDagent = true;
                                isSFagent = true;
                                isEBagent = true;
                                isTBagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                isIDagent = true;
                                break;

                            case 7:
                                drugCode = "FOX";
                                isNCagent = true;
                                break;

                            case 8:
                                drugCode = "CAZ";
                                isMDagent = true;
                                isEBagent = true;
                                isSPagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                break;

                            case 9:
                                drugCode = "CRO";
                                isTABagent = true;
                                isMDagent = true;
                                isSFagent = true;
                                isEBagent = true;
                                isQCagent = true;
                                isTBagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                isIDagent = true;
                                break;

                            case 10:
                                drugCode = "CIP";
                                isMDagent = true;
                                isSFagent = true;
                                isEBagent = true;
                                isQCagent = true;
                                isTBagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                break;

                            case 11:
                                drugCode = "COL";
                                isORagent = true;
                                isMDagent = true;
                                isEBagent = true;
                                isSPagent = true;
                                break;

                            case 12:
                                drugCode = "DOR";
                                isORagent = true;
                                isMDagent = true;
                                isEBagent = true;
                                isSPagent = true;
                                isMCagent = true;
                                break;

                            case 13:
                                drugCode = "ETP";
                                isMDagent = true;
                                isEBagent = true;
                                isMCagent = true;
                                break;

                            case 14:
                                drugCode = "GEN";
                                isORagent = true;
                                isQCagent = true;
                                isSPagent = true;
                                break;

                            case 15:
                                drugCode = "IPM";
                                isORagent = true;
                                isMDagent = true;
                                isEBagent = true;
                                isSPagent = true;
                                isMCagent = true;
                                break;

                            case 16:
                                drugCode = "LVX";
                                isMDagent = true;
                                isSFagent = true;
                                isEBagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                break;

                            case 17:
                                drugCode = "MEM";
                                isORagent = true;
                                isMDagent = true;
                                isEBagent = true;
                                isSPagent = true;
                                isMCagent = true;
                                break;

                            case 18:
                                drugCode = "MNO";
                                isORagent = true;
                                break;

                            case 19:
                                drugCode = "OXA";
                                isNCagent = true;
                                isIDagent = true;
                                break;

                            case 20:
                                drugCode = "PEN";
                                isTABagent = true;
                                isTBagent = true;
                                isIDagent = true;
                                break;

                            case 21:
                                drugCode = "SPT";
                                isQCagent = true;
                                break;

                            case 22:
                                drugCode = "TGC";
                                isORagent = true;
                                break;

                            case 23:
                                drugCode = "SXT";
                                isMDagent = true;
                                isSFagent = true;
                                isEBagent = true;
                                isMCagent = true;
                                isLTagent = true;
                                isIDagent = true;
                                break;

                            case 24:
                                drugCode = "AMC";
                                isSFagent = true;
                                break;

                            case 25:
                                drugCode = "CHL";
                                isMCagent = true;
                                break;

                            case 26:
                                drugCode = "ERY";
                                isIDagent = true;
                                break;

                            case 27:
                                drugCode = "MEC";
                                isMDagent = true;
                                isEBagent = true;
                                break;

                            case 28:
                                drugCode = "NIT";
                                isMDagent = true;
                                break;

                            case 29:
                                drugCode = "RIF";
                                isTBagent = true;
                                break;

                            case 30:
                                drugCode = "TOB";
                                isSPagent = true;
                                break;

                            case 31:
                                drugCode = "TZP";
                                isSPagent = true;
                                break;
                        }

                        switch (testCode)
                        {
                            case Drug.TestCodes.Zone:

                                // Potency is only looked up for Zone (disk). It is taken from the
                                // first antibiotics row that has this code and is marked 1 in the
                                // chosen guideline's column.
                                potency = string.Empty;
                                view.RowFilter =
                                    $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(drugCode)}' AND [{panelName}] = 1";

                                if (view.Count >= 1)
                                {
                                    potency = DatabaseHelper.NullSafeString(view[0]["POTENCY"]);
                                }
                                else
                                {
                                    // If the chosen guideline has no row for this drug, the CLSI
                                    // column is tried as a fallback. When CLSI itself was chosen,
                                    // there is nothing more to try.
                                    if (panelName != "CLSI")
                                    {
                                        view.RowFilter =
                                            $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(drugCode)}' AND [CLSI] = 1";

                                        if (view.Count >= 1)
                                        {
                                            potency = DatabaseHelper.NullSafeString(view[0]["POTENCY"]);
                                        }
                                    }
                                }

                                break;

                            default:

                                // Other test methods get no potency.
                                potency = string.Empty;
                                break;
                        }

                        // Every drug is added for test codes other than Zone (disk), but only
                        // CTX, CRO and PEN are added for Zone. That gives
                        // 31 + 31 + 3 = 65 entries. The single |
                        // operator evaluates both sides but gives the same result as ||.
                        if ((testCode != Drug.TestCodes.Zone) | isTABagent)
                        {
                            // numAbx is incremented before it is used, so the first drug lands in
                            // slot 1 and slot 0 stays unused.
                            numAbx++;
                            Globals.s_labDrugs[numAbx].DrugCode = drugCode;
                            Globals.s_labDrugs[numAbx].DiskPotency = potency;
                            Globals.s_labDrugs[numAbx].DrugGuideline = panelName;
                            Globals.s_labDrugs[numAbx].TestMethod = testCode;
                            var ReadOnlyValue = true;
                            // The complete drug code is built from the drug code, guideline, test
                            // method and potency stored just above, so those four must be set
                            // first.
                            Globals.s_labDrugs[numAbx].DrugCodeComplete =
                                modConfigurationRoutines.MakeDrugCodeComplete(Globals.s_labDrugs[numAbx].DrugCode,
                                    Globals.s_labDrugs[numAbx].DrugGuideline, Globals.s_labDrugs[numAbx].TestMethod,
                                    Globals.s_labDrugs[numAbx].DiskPotency, ReadOnlyValue);
                            if (isNCagent)
                            {
                                // A value of -1 in a panel row marks the drug slot as a member of
                                // that panel. Unmarked cells stay 0 from the array allocation.
                                Globals.s_drugPanels[1, numAbx] = -1;
                            }

                            if (isIDagent)
                            {
                                Globals.s_drugPanels[3, numAbx] = -1;
                            }

                            // Drugs with either the MD or the EB flag are placed in both rows 7
                            // and 8.
                            if (isMDagent | isEBagent)
                            {
                                Globals.s_drugPanels[7, numAbx] = -1;
                                Globals.s_drugPanels[8, numAbx] = -1;
                            }

                            if (isMCagent)
                            {
                                Globals.s_drugPanels[9, numAbx] = -1;
                            }

                            if (isLTagent)
                            {
                                Globals.s_drugPanels[10, numAbx] = -1;
                            }

                            if (isSPagent)
                            {
                                Globals.s_drugPanels[11, numAbx] = -1;
                            }

                            if (isORagent)
                            {
                                Globals.s_drugPanels[12, numAbx] = -1;
                            }

                            if (isSFagent)
                            {
                                Globals.s_drugPanels[13, numAbx] = -1;
                            }

                            if (isQCagent)
                            {
                                Globals.s_drugPanels[15, numAbx] = -1;
                            }

                            if (isTBagent)
                            {
                                Globals.s_drugPanels[16, numAbx] = -1;
                            }
                        }
                    }
                }

                // Trims the drug array to the slots actually filled: 1..numAbx plus the unused
                // slot 0.
                Array.Resize(ref Globals.s_labDrugs, numAbx + 1);
                // The panel matrix is rebuilt with exactly 21 rows and numAbx + 1 columns.
                // Math.Min keeps the copy inside the old row bound when the old matrix has fewer
                // than 21 rows.
                var drugPanels = new int[21, numAbx + 1];
                for (var panel = 0; panel <= Math.Min(20, Globals.s_drugPanels.GetUpperBound(0)); panel++)
                {
                    for (var drug = 0; drug <= numAbx; drug++)
                    {
                        drugPanels[panel, drug] = Globals.s_drugPanels[panel, drug];
                    }
                }

                Globals.s_drugPanels = drugPanels;
                // The selective panel matrix is replaced by an all-zero one that matches the new
                // drug count. Nothing set earlier is carried over.
                Globals.s_drugPanelsSelective = new int[21, Globals.s_labDrugs.Length];
                Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);
                // Profile assignments start empty: 31 rows by numAbx + 1 drug columns.
                Globals.s_profileDrugs = new int[31, numAbx + 1];
                // Fills in the remaining drug details for every slot, which is why the array is
                // passed by reference.
                modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

                // The first drug, slot 1, sets the laboratory's breakpoint reference and default
                // test method. CLSI is used only if no drug was added.
                if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
                {
                    Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                    Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
                }
                else
                {
                    Globals.Laboratory.BreakpointReference = "CLSI";
                }

                //Step 3 - Update the breakpoints
                parentForm.Cursor = Cursors.WaitCursor;
                // Breakpoints are updated from the drug list just built, so this call must come
                // after GetDrugInformation.
                modConfigurationRoutines.UpdateBreakpoints();
                parentForm.Cursor = Cursors.Arrow;

                modConfigurationRoutines.SetProfileNames();

                //Restore the values
                Globals.Laboratory.CountryCode = countryCode;
                // Puts back the identity captured at the start, in case the default setup above
                // changed it.
                Globals.Laboratory.LaboratoryCode = laboratoryCode;
                Globals.Laboratory.LaboratoryName = laboratoryName;
            }


            // Runs for both new and updated laboratories. Only GLASS mode adds the module's
            // fields.
            if (Globals.Laboratory.GlassMode)
            {
                // When this returns true, UnavailableFields holds the GLASS module's field
                // definitions from index 1. When it returns false, no fields are added.
                if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, DataFileFormats.GLASS,
                        ref UnavailableFields, false))
                {
                    for (var i = 1;
                            i <= Information.UBound(UnavailableFields, 1);
                            i++)
                    {
                        blnIsThere = false;
                        for (j = 1;
                                j <= Information.UBound(Globals.s_labDataFields, 1);
                                j++)
                        {
                            // Names are compared without regard to case, so a field that differs
                            // only in letter case counts as already present.
                            if (Strings.StrComp(UnavailableFields[i].dbName, Globals.s_labDataFields[j].dbName,
                                    Constants.vbTextCompare) ==
                                0)
                            {
                                blnIsThere = true;
                                break;
                            }
                        }

                        if (blnIsThere == false)
                        {
                            // The new field goes right after the last non-antibiotic field, which
                            // keeps antibiotic fields at the end. Example: with 10 such fields and
                            // an upper bound of 40, the count becomes 11, the array grows to bound
                            // 41, entries 11..40 move to 12..41, and slot 11 is opened.
                            Globals.s_numLabDataFieldsWithoutAbx++;
                            Array.Resize(ref Globals.s_labDataFields,
                                Information.UBound(Globals.s_labDataFields, 1) + 1 + 1);

                            // Shifts from the top down, so each entry is copied before its old
                            // slot is overwritten.
                            for (j = Information.UBound(Globals.s_labDataFields, 1);
                                    j >= Globals.s_numLabDataFieldsWithoutAbx + 1;
                                    j += -1)
                            {
                                Globals.s_labDataFields[j] = Globals.s_labDataFields[j - 1];
                            }

                            Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = dummyDataField;
                            // Defines the field in the opened slot from the module definition. The
                            // slot index and the array are passed by reference.
                            modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx,
                                ref Globals.s_labDataFields, ref UnavailableFields[i].dbName,
                                ref UnavailableFields[i].dbLength, ref UnavailableFields[i].dbType,
                                ref UnavailableFields[i].Description, ref UnavailableFields[i].Category,
                                ref UnavailableFields[i].CodeList.DictListType,
                                ref UnavailableFields[i].CodeList.DictFilePath,
                                ref UnavailableFields[i].CodeList.DictFileName,
                                ref UnavailableFields[i].CodeList.DictFieldNameCalnevioCode,
                                ref UnavailableFields[i].CodeList.DictFieldNameDescription,
                                ref UnavailableFields[i].Human, ref UnavailableFields[i].Animal,
                                ref UnavailableFields[i].Food, ref UnavailableFields[i].Environment,
                                ref UnavailableFields[i].IsolateListing);
                        }
                    }
                }
            }

            // Applies to new laboratories only. The Institution field length is set to 6, and the
            // loop stops after the first matching field.
            if (!updateGlassLab)
            {
                // By default Institution field is Anonymized
                var blnLocationOK = false;
                for (var i = 1; i <= Information.UBound(Globals.s_labDataFields, 1); i++)
                {
                    if (Globals.s_labDataFields[i].dbName == CommonFields.Location.Institution)
                    {
                        Globals.s_labDataFields[i].dbLength = 6;
                        blnLocationOK = true;
                    }

                    if (blnLocationOK)
                    {
                        break;
                    }
                }
            }

            if (!updateGlassLab)
            {
                // Only a new laboratory gets the default department list. An updated laboratory
                // keeps its own.
                Globals.s_departments = DepartmentTypes.DefaultList(Globals.s_applicationCodePath);
            }

            // Reached on every path that made changes, for both new and updated laboratories.
            updateLabGlass = true;

            return updateLabGlass;
        }

        #endregion
    }
}
