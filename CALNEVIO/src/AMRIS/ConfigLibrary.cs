/*
 * Asks the user to pick AST guidelines in a modal dialog and stops with false if none comes back.
 * Otherwise it marks the lab as covering human, animal, food and environmental work and appends
 * any AMRIS module fields not already present to the global lab field array. It then reloads drug
 * information and turns on dynamic breakpoints with an interpretation configuration. Finally it
 * sets the breakpoint reference and test method from the first drug.
 */
using System;
using Microsoft.VisualBasic;
using TorroTec;
using AMR_Engine;
using System.Linq;

// ==========================================================================================
//         ConfigLibrary class
// ==========================================================================================

namespace CALNEVIO.AMRIS
{
    public class ConfigLibrary
    {
        /// <summary>
        /// Returns false only when the guideline selection is empty; in every other case it changes
        /// shared Globals state and returns true.
        /// </summary>
        public static bool CreateUpdateLabAMRIS(System.Windows.Forms.Form parentForm)
        {
            // Set guidelines to CLSI by default
            string guidelines = "CLSI";

            {
                using GuidelineSelection dialog = new GuidelineSelection();
                string dThing = "GUIDELINES";
                dialog.LoadForm(ref dThing);
                FormHelper.ShowModalChild(parentForm, dialog, true);
                // The options are read after the modal dialog has been shown, replacing the CLSI
                // default, and the using block disposes the dialog before the result is checked.
                dialog.RetrieveFormOptions(ref guidelines);
            }

            if (!string.IsNullOrEmpty(guidelines))
            {
                // Convert AST guidelines code to description for use in AMRIS label
                guidelines = Drug.GetGuidelines(ref guidelines);
            }
            else
            {
                // If they don't select one, do not continue this part of the process
                return false;
            }

            // Add in additional fields the user may not have realised apply to their org
            // Human and lab questions
            Globals.Laboratory.HumanLab = true;
            Globals.Laboratory.AnimalLab = true;
            Globals.Laboratory.FoodLab = true;
            Globals.Laboratory.EnvironmentalLab = true;

            // The field arrays are used from index 1, with slot 0 unused, which is why the loop
            // starts at 1 and the duplicate check skips the first element.
            DataField[] selectedFields = new DataField[1];
            string moduleDesc = DataFieldModules.AMRIS;

            if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, moduleDesc, ref selectedFields, false))
            {
                for (int i = 1, loopTo = Information.UBound(selectedFields, 1); i <= loopTo; i++)
                {
                    var thisField = selectedFields[i];

                    // Names are compared in upper case, so a field called "sex" counts as a
                    // duplicate of "SEX" and is not added again.
                    if (!Globals.s_labDataFields.Skip(1).Any(existingField =>
                        existingField.dbName.ToUpperInvariant() == thisField.dbName.ToUpperInvariant()))
                    {
                        // The count is raised before resizing, so the new last index equals the
                        // count: a count of 10 becomes 11, the array length becomes 12 and the
                        // field goes into slot 11.
                        Globals.s_numLabDataFieldsWithoutAbx += 1;
                        Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                        Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = thisField;

                        modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx,
                            ref Globals.s_labDataFields, ref thisField.dbName, ref thisField.dbLength,
                            ref thisField.dbType, ref thisField.Description, ref thisField.Category,
                            ref thisField.CodeList.DictListType, ref thisField.CodeList.DictFilePath,
                            ref thisField.CodeList.DictFileName, ref thisField.CodeList.DictFieldNameCalnevioCode,
                            ref thisField.CodeList.DictFieldNameDescription, ref thisField.Human,
                            ref thisField.Animal, ref thisField.Food, ref thisField.Environment,
                            ref thisField.IsolateListing);
                    }
                }
            }

            // Setting breakpoint guidelines from first drug setting
            modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

            Globals.Laboratory.UseDynamicBreakpoints = true;

            // Always ensure a configuration exists in AMRIS mode
            Globals.Laboratory.AMR_EngineConfig ??= AMR_Engine.InterpretationConfiguration.DefaultConfiguration();

            // An upper bound of at least 1 means there is at least one real drug. With none, only
            // the reference falls back to CLSI and DefaultTestMethod keeps its value.
            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
            {
                Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
            }
            else
            {
                Globals.Laboratory.BreakpointReference = "CLSI";
            }

            return true;
        }
    }
}
