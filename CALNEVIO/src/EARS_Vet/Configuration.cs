/*
 * Sets up the global laboratory settings for EARS-Vet and returns whether it got through. It asks
 * the user, through a modal guideline form, which guideline set the site uses, and returns false
 * before changing any global state if none comes back. Otherwise it marks the lab as animal-only
 * and appends EARS-Vet module fields that the global field list lacks. It then builds a drug entry
 * for each protocol antibiotic under each of three test methods, reusing entries whose complete
 * code already exists. Panel and profile matrices are resized to the new drug count with their old
 * values kept, and breakpoints and expert rule sets are refreshed last.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using static CALNEVIO.modConfigurationRoutines;
using static CALNEVIO.modDatabaseTools;
using static CALNEVIO.modMiscellaneous;

namespace CALNEVIO.EARS_Vet
{
    /// <summary>
    /// Global arrays used here are treated as 1-based: loops start at 1 and LINQ queries Skip(1),
    /// so slot 0 is never read as data.
    /// </summary>
    internal class Configuration
    {
        /// <summary>
        /// Prepare the application's knowledge of the lab site
        /// </summary>
        /// <param name="parentForm">Form this is called from</param>
        /// <returns>Success</returns>
        public static bool CreateUpdateEarsVetLab(Form parentForm)
        {
            // Request which set of guidelines the site uses
            string labSetGuide;
            {
                // Passed by ref to LoadForm, so the form may change it.
                string formLoadDescription = "GUIDELINES";
                // Starts as CLSI and is passed by ref, so CLSI stays the choice unless
                // RetrieveFormOptions writes another value. An empty result ends the method.
                string siteGuidelines = "CLSI";
                using (var siteGuidelinesForm = new GuidelineSelection())
                {

                    // Populate controls and display form
                    siteGuidelinesForm.LoadForm(ref formLoadDescription);
                    // Blocks until the user closes the form; results are read only after that.
                    FormHelper.ShowModalChild(parentForm, siteGuidelinesForm);

                    // Obtain form results
                    siteGuidelinesForm.RetrieveFormOptions(ref siteGuidelines);
                }

                if (!string.IsNullOrEmpty(siteGuidelines))
                {
                    // Translate full site's guideline seclection name to smaller matching length
                    labSetGuide = Drug.GetGuidelines(ref siteGuidelines);
                }
                else
                {
                    // Nothing global has been touched yet, so a cancelled choice leaves the lab
                    // settings unchanged.
                    return false;
                }
            }

            // Configure general lab and disk information
            Globals.Laboratory.HumanLab = false;
            // Exactly one of the four lab-type flags ends up true.
            Globals.Laboratory.AnimalLab = true;
            Globals.Laboratory.FoodLab = false;
            Globals.Laboratory.EnvironmentalLab = false;


            // Infer laboratory data fields
            DataField[] moduleFields = new DataField[1];
            // Module name whose field definitions are read from the shared data fields table.
            string earsVetFileName = DataFileFormats.EARSVet;
            if (ReadModuleFields(Globals.s_dataFieldsTable, earsVetFileName, ref moduleFields))
            {
                // Starts at 1 because slot 0 of moduleFields is not a field; the bound is Length,
                // so the last index read is Length - 1.
                for (int i = 1, loopTo3 = moduleFields.Length; i < loopTo3; i++)
                {
                    // A ref into the array lets DefineDataField receive the element's own members
                    // by ref.
                    ref var currentField = ref moduleFields[i];
                    // Upper-casing makes the duplicate check below case-insensitive.
                    string fieldName = currentField.dbName.ToUpperInvariant() ?? "";

                    // The global list grows inside this loop, so a name repeated within the module
                    // is added only once. For example, "Species" and "SPECIES" collide.
                    if (!Globals.s_labDataFields.Skip(1).Any(existingField => (existingField.dbName.ToUpperInvariant() ?? "") == fieldName))
                    {
                        Globals.s_numLabDataFieldsWithoutAbx += 1;
                        // The array is resized to the count + 1 so that the new field sits at
                        // index count, keeping slot 0 unused.
                        Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                        Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = currentField;
                        // Registers the field just stored at the new count index, using every
                        // attribute of the module field.
                        DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref currentField.dbName, ref currentField.dbLength, ref currentField.dbType, ref currentField.Description, ref currentField.Category, ref currentField.CodeList.DictListType, ref currentField.CodeList.DictFilePath, ref currentField.CodeList.DictFileName, ref currentField.CodeList.DictFieldNameCalnevioCode, ref currentField.CodeList.DictFieldNameDescription, ref currentField.Human, ref currentField.Animal, ref currentField.Food, ref currentField.Environment, ref currentField.IsolateListing);
                    }
                }
            }


            // Define antibiotics
            Drug[] drugs = Globals.s_labDrugs.ToArray();
            // Current real drug count, since index 0 is a placeholder. For example, a length of 5
            // means 4 drugs.
            int resultingDrugsCount = drugs.Length - 1;
            // Worst case: every protocol antibiotic is new under all three methods. For example, 4
            // existing drugs and 10 protocol codes give 34, and the array grows to length 35.
            int numPotentialAntibiotics = (resultingDrugsCount + (Antibiotic.ProtocolAntibiotics.Count * 3));
            Array.Resize(ref drugs, numPotentialAntibiotics + 1);
            // Existing matrices are reused as they stand; otherwise a zero matrix sized to the
            // worst-case drug count is made.
            int[,] drugPanels = Globals.s_drugPanels ?? new int[Globals.s_numPanels + 1, numPotentialAntibiotics + 1];
            int[,] drugPanelsSelective = Globals.s_drugPanelsSelective ?? new int[Globals.s_numPanels + 1, numPotentialAntibiotics + 1];

            using (var antimicrobialDataView = new DataView(Globals.s_antibioticsTable))
            {
                int resultingDrugsIndex = 0;

                // Each method of testing
                foreach (var methodNumber in new[] { Drug.TestCodes.Dilution, Drug.TestCodes.Disk, Drug.TestCodes.Agar })
                {
                    // Each existing antibiotic
                    foreach (string drugCode in Antibiotic.ProtocolAntibiotics)
                    {
                        string defaultDiskPotency = string.Empty;

                        // Find disk potency
                        antimicrobialDataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(drugCode)}' AND [{labSetGuide}] = 1";

                        // Look for the antibiotic in the expected collection of guidelines
                        if (antimicrobialDataView.Count >= 1)
                        {
                            // Only the first matching row supplies the potency.
                            defaultDiskPotency = DatabaseHelper.NullSafeString(antimicrobialDataView[0]["POTENCY"]);
                        }
                        else
                        {
                            // Antibiotic code not found in requested set of
                            // breakpoints, look for it in CLSI
                            if (labSetGuide != "CLSI")
                            {
                                // Falls back to the CLSI column. When CLSI itself was chosen and
                                // nothing matched, the potency stays empty.
                                antimicrobialDataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(drugCode)}' AND [CLSI] = 1";
                                if (antimicrobialDataView.Count >= 1)
                                {
                                    defaultDiskPotency = DatabaseHelper.NullSafeString(antimicrobialDataView[0]["POTENCY"]);
                                }
                            }
                        }

                        bool completeCode = true;
                        // This combined code is the key used to decide whether the drug already
                        // exists.
                        string drugCodeComplete = MakeDrugCodeComplete(drugCode, labSetGuide, methodNumber, defaultDiskPotency, completeCode);
                        bool processed = false;

                        // Check if this antibiotic already exists in the array
                        for (int existingDrugIndex = 1, loopTo5 = Information.UBound(Globals.s_labDrugs, 1); existingDrugIndex <= loopTo5; existingDrugIndex++)
                        {
                            // Null codes compare as empty strings. Only entries that existed
                            // before this call are searched, not those added in this run.
                            if ((drugCodeComplete ?? "") == (Globals.s_labDrugs[existingDrugIndex].DrugCodeComplete ?? ""))
                            {
                                processed = true;
                                resultingDrugsIndex = existingDrugIndex;
                                break;
                            }
                        }

                        if (!processed)
                        {
                            // New drugs are appended after the existing ones. In the example, 24
                            // new entries lift the count from 4 to 28.
                            resultingDrugsCount += 1;
                            resultingDrugsIndex = resultingDrugsCount;

                            // The ref writes the fields straight into the array slot.
                            ref var currentDrug = ref drugs[resultingDrugsIndex];

                            currentDrug.DrugCode = drugCode;
                            currentDrug.DiskPotency = defaultDiskPotency;
                            currentDrug.DrugGuideline = labSetGuide;
                            currentDrug.TestMethod = methodNumber;
                            currentDrug.DrugCodeComplete = drugCodeComplete;
                        }
                    }
                }
            }

            // Resize and assign
            Array.Resize(ref drugs, resultingDrugsCount + 1);

            // The old matrix is kept so that its values can be copied into one whose width matches
            // the final drug count.
            var drugPanelsCache = drugPanels;
            drugPanels = new int[21, resultingDrugsCount + 1];
            if (drugPanelsCache != null)
            {
                // Length divided by the row width gives the number of rows. Each row is copied at
                // its own offset, up to the narrower of the two widths. For example, a 21×35
                // source into 21×29 copies 29 values per row, and extra target columns stay 0.
                for (int i = 0, loopTo6 = (drugPanelsCache.Length / drugPanelsCache.GetLength(1)) - 1; i <= loopTo6; i++)
                {
                    Array.Copy(drugPanelsCache, i * drugPanelsCache.GetLength(1), drugPanels, i * drugPanels.GetLength(1), Math.Min(drugPanelsCache.GetLength(1), drugPanels.GetLength(1)));
                }
            }

            var drugPanelsSelectiveCache = drugPanelsSelective;
            drugPanelsSelective = new int[21, resultingDrugsCount + 1];
            if (drugPanelsSelectiveCache != null)
            {
                for (int i = 0, loopTo7 = (drugPanelsSelectiveCache.Length / drugPanelsSelectiveCache.GetLength(1)) - 1; i <= loopTo7; i++)
                {
                    Array.Copy(drugPanelsSelectiveCache, i * drugPanelsSelectiveCache.GetLength(1), drugPanelsSelective, i * drugPanelsSelective.GetLength(1), Math.Min(drugPanelsSelectiveCache.GetLength(1), drugPanelsSelective.GetLength(1)));
                }
            }

            // ToArray stores a separate array, so later changes to the local drugs do not reach
            // the global.
            Globals.s_labDrugs = drugs.ToArray();

            Globals.s_drugPanels = new int[drugPanels.GetLength(0), drugPanels.GetLength(1)];
            // A flat copy is valid because both arrays have the same shape.
            Array.Copy(drugPanels, Globals.s_drugPanels, drugPanels.Length);

            Globals.s_drugPanelsSelective = new int[drugPanelsSelective.GetLength(0), drugPanelsSelective.GetLength(1)];
            Array.Copy(drugPanelsSelective, Globals.s_drugPanelsSelective, drugPanelsSelective.Length);

            // The profile matrix may be null on first use, in which case it starts as all zeros.
            var profileDrugsCache = Globals.s_profileDrugs;
            Globals.s_profileDrugs = new int[31, resultingDrugsCount + 1];
            if (profileDrugsCache != null)
            {
                for (int i = 0, loopTo4 = (profileDrugsCache.Length / profileDrugsCache.GetLength(1)) - 1; i <= loopTo4; i++)
                {
                    Array.Copy(profileDrugsCache, i * profileDrugsCache.GetLength(1), Globals.s_profileDrugs, i * Globals.s_profileDrugs.GetLength(1), Math.Min(profileDrugsCache.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
                }
            }


            // Runs on the stored global array after every matrix has been sized to match it.
            GetDrugInformation(ref Globals.s_labDrugs);
            // An upper bound of at least 1 means one real drug exists beyond slot 0. The first
            // drug then sets the lab's breakpoint reference and default test method.
            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
            {
                Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
            }
            else
            {
                // Fall back to a reasonable value
                Globals.Laboratory.BreakpointReference = "CLSI";
            }

            // Runs only after the drug list and breakpoint reference are in place.
            UpdateBreakpoints();


            // Populate predefined rule sets
            // A nothing value indicates the list item is a separator
            Globals.Laboratory.PredefinedExpertRuleSets = new[]
            {
                null,
                ExpertRuleSets.CALNEVIO
            };

            return true;
        }
    }
}
