/*
 * Sets up the current laboratory for the Elretia module, working only on shared state in Globals.
 * It first either asks the user to confirm an update, or rebuilds the lab from defaults while
 * keeping its country, code and name. It then merges the module's data fields into s_labDataFields
 * and a fixed ward list into s_departments. Next it appends disk, MIC and Etest entries for 56
 * drug slots to s_labDrugs, marks them in the panel matrices, and resizes s_drugPanels,
 * s_drugPanelsSelective and s_profileDrugs to the new drug count. Last it refreshes drug
 * information and breakpoints, overrides some defaults after UpdateBreakpoints, appends
 * species-specific breakpoints and redefines the interpretation expert rules.
 */
namespace CALNEVIO.Elretia;

using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using CALNEVIO;
using Globals = CALNEVIO.Globals; // Microsoft.VisualBasic has a Globals too
using TorroTec;

/// <summary>
/// Holds a single static routine and keeps no state of its own. Every read and write goes through
/// Globals, so the routine's steps must run in the order written: drugs exist before breakpoints
/// are computed, and breakpoints exist before they are overridden.
/// </summary>
public class Configuration
{
    /// <summary>
    /// Adds Elretia data fields, wards, drug panels, breakpoint overrides and expert rules to the
    /// current lab. Returns false only when the user declines the update prompt, and true
    /// otherwise. When UpdateElretiaLab is false, the lab is rebuilt from defaults first and then
    /// filled in.
    /// </summary>
    public static bool CreateUpdateLabElretia(ref bool UpdateElretiaLab)
    {
        // Filled by ReadModuleFields through its ref argument. Like the other arrays here it is
        // treated as 1-based: the loops run from 1 to UBound and never read slot 0.
        var dataFields = Array.Empty<DataField>();
        // Default value that is dropped into a newly opened slot of s_labDataFields just before
        // DefineDataField fills that slot in.
        DataField drugField = new();
        bool isAdded;
        bool isFound;
        // Set by every case of the drug switch below. Since whichDrug runs from 1 to numDrugs (56)
        // and cases 1 through 56 all exist, it is never left over from a previous slot.
        string calnevioCode = string.Empty;
        // numDrugs must equal the number of cases in the drug switch. The drug buffer reserves
        // numDrugs * 3 extra columns, one per drug and test method, to cover the case where
        // nothing is already in the lab. For example, with UBound(s_labDrugs) = 40 the buffer's
        // UBound becomes 40 + 168 = 208.
        int columnCounter, numDrugs = 56;
        // These start with zero rows. The arrays are then sized from s_numPanels and the drug
        // count, and filled from the lab's current panels.
        int[,] drugPanels = new int[0, 0];
        // Rows of the old selective matrix are copied into this array, but none of the drug loops
        // below write to it.
        int[,] drugPanelsSelective = new int[0, 0];
        int[,] tempDrugPanels;
        int[,] tempDrugPanelsSelective;

        // Highest used index in drugListNew. It starts at UBound(s_labDrugs) and grows by one for
        // each drug appended, so at the end it is the final drug count.
        int numDrugsLeft;
        // drugColumn holds the index of an existing lab drug that matched. numDrugsRight is the
        // column being marked, either that index or the new one. Later it is reused as the drug
        // index for species breakpoints, where 0 means none.
        int drugColumn = 0, numDrugsRight;

        // These three values are read before anything changes, so the else branch can write them
        // back after CreateNewLabDefault has rebuilt the lab.
        string countryCode = Globals.Laboratory.CountryCode;
        string laboratoryCode = Globals.Laboratory.LaboratoryCode;
        string laboratoryName = Globals.Laboratory.LaboratoryName;

        if (UpdateElretiaLab)
        {
            // The version is fixed, so the switch always takes the shared "2005"/"2006" case and
            // appends the same four numbered lines to the prompt.
            string configurationVersion = "2006";
            // The "\r" characters are line breaks in the message box text, giving a blank line
            // after the lab name and one after the question.
            string message = Globals.Laboratory.LaboratoryName + "\r\r";
            message += "¿Quiere actualizar la configuración de este laboratorio argentino?";
            message += "\r\r";
            switch (configurationVersion)
            {
                case "2005":
                case "2006":
                    {
                        message += "    1. Actualiza su lista de antibióticos y paneles\r";
                        message += "    2. Actualiza los puntos de corte\r";
                        message += "    3. Actualiza la lista de servicios y tipos de localización\r";
                        message += "    4. Agrega campos adicionales a la configuración\r";
                        break;
                    }
            }

            // Returning on No happens before any global state is touched, so declining leaves the
            // lab exactly as it was. Any other answer continues with the update.
            if (MessageBox.Show(message, TorroTec.TorroTec_Resources.Resources.UpdateaCALNEVIOElretiaLaboratory, MessageBoxButtons.YesNo) == DialogResult.No)
                return false;
        }
        else
        {
            // Rebuilds the lab from defaults. The three identity values captured above are then
            // written back onto the rebuilt lab.
            modConfigurationRoutines.CreateNewLabDefault(false, false);
            Globals.Laboratory.CountryCode = countryCode;
            Globals.Laboratory.LaboratoryCode = laboratoryCode;
            Globals.Laboratory.LaboratoryName = laboratoryName;
        }

        // If ReadModuleFields returns false, the whole field merge and the X_SCO/X_SCV hiding are
        // skipped, but wards, drugs, breakpoints and rules are still processed.
        string elretiaModuleKey = DataFieldModules.CALNEVIO_Elretia;
        if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, elretiaModuleKey, ref dataFields, false))
        {
            // For each module field, the loop below looks for a lab field with the same dbName.
            // columnCounter is reset to 0 first, and because lab fields start at index 1, a value
            // of 0 afterwards means no match was found.
            for (int dataFieldCounter = 1; dataFieldCounter <= Information.UBound(dataFields); dataFieldCounter++)
            {
                columnCounter = 0;
                // A ref local that aliases the array element, so the ref arguments passed to
                // DefineDataField refer to this element's fields.
                ref DataField currentDataField = ref dataFields[dataFieldCounter];
                for (int labDataFieldCounter = 1; labDataFieldCounter <= Information.UBound(Globals.s_labDataFields); labDataFieldCounter++)
                {
                    // Text comparison ignores case, so a module field "x_sco" would match a lab
                    // field "X_SCO" and update it rather than add a second one.
                    if ((Strings.StrComp(currentDataField.dbName, Globals.s_labDataFields[labDataFieldCounter].dbName, CompareMethod.Text) == 0))
                    {
                        columnCounter = labDataFieldCounter;
                        break;
                    }
                }
                // A field not yet in the lab is inserted directly after the last non-antibiotic
                // field. Later entries, including antibiotic columns, shift up one slot so that
                // the non-antibiotic fields stay together at the front.
                if (columnCounter == 0)
                {
                    // Add a new data field 
                    Globals.s_numLabDataFieldsWithoutAbx++;
                    // The new length is UBound + 2, which raises UBound by exactly one and opens a
                    // single free slot at the end.
                    Array.Resize(ref Globals.s_labDataFields, Information.UBound(Globals.s_labDataFields) + 1 + 1);
                    // Copies from the end down to counter + 1, so each entry moves up once without
                    // being overwritten. For example, with UBound 10 and a counter raised from 7
                    // to 8, the array grows to UBound 11 and i runs 11, 10, 9, moving entries 10,
                    // 9 and 8 up; slot 8 is then free.
                    for (int i = Information.UBound(Globals.s_labDataFields), loopTo = Globals.s_numLabDataFieldsWithoutAbx + 1; i >= loopTo; --i)
                        Globals.s_labDataFields[i] = Globals.s_labDataFields[i - 1];
                    Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = drugField;
                    // The incremented counter is passed as the target index, so the new definition
                    // lands in the slot just opened.
                    modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref currentDataField.dbName, ref currentDataField.dbLength, ref currentDataField.dbType,
                    ref currentDataField.Description, ref currentDataField.Category, ref currentDataField.CodeList.DictListType, ref currentDataField.CodeList.DictFilePath,
                    ref currentDataField.CodeList.DictFileName, ref currentDataField.CodeList.DictFieldNameCalnevioCode, ref currentDataField.CodeList.DictFieldNameDescription,
                    ref currentDataField.Human, ref currentDataField.Animal, ref currentDataField.Food, ref currentDataField.Environment, ref currentDataField.IsolateListing);
                }
                else
                    modDatabaseTools.DefineDataField(ref columnCounter, ref Globals.s_labDataFields, ref currentDataField.dbName, ref currentDataField.dbLength, ref currentDataField.dbType,
                    ref currentDataField.Description, ref currentDataField.Category, ref currentDataField.CodeList.DictListType, ref currentDataField.CodeList.DictFilePath,
                    ref currentDataField.CodeList.DictFileName, ref currentDataField.CodeList.DictFieldNameCalnevioCode, ref currentDataField.CodeList.DictFieldNameDescription,
                    ref currentDataField.Human, ref currentDataField.Animal, ref currentDataField.Food, ref currentDataField.Environment, ref currentDataField.IsolateListing);
            }

            // After the merge, every lab field is checked again. X_SCO and X_SCV, whether they
            // came from the module or were already there, are redefined with the Hidden category
            // and keep all their other attributes.
            for (int labDataFieldCounter = 1; labDataFieldCounter <= Information.UBound(Globals.s_labDataFields); labDataFieldCounter++)
            {
                ref DataField currentDataField = ref Globals.s_labDataFields[labDataFieldCounter];
                // A null dbName becomes "" and matches neither case.
                switch (currentDataField.dbName ?? "")
                {
                    case "X_SCO":
                    case "X_SCV":
                        {
                            // A local copy is needed because the category is passed by ref, and
                            // the constant itself cannot be passed that way.
                            string newCategory = DataFieldSections.Hidden;
                            modDatabaseTools.DefineDataField(ref labDataFieldCounter, ref Globals.s_labDataFields, ref currentDataField.dbName, ref currentDataField.dbLength, ref currentDataField.dbType,
                            ref currentDataField.Description, ref newCategory, ref currentDataField.CodeList.DictListType, ref currentDataField.CodeList.DictFilePath, ref currentDataField.CodeList.DictFileName,
                            ref currentDataField.CodeList.DictFieldNameCalnevioCode, ref currentDataField.CodeList.DictFieldNameDescription, ref currentDataField.Human, ref currentDataField.Animal, ref currentDataField.Food,
                            ref currentDataField.Environment, ref currentDataField.IsolateListing);
                            break;
                        }
                }
            }
        }

        // Slot 0 is an empty entry so the list is 1-based like s_departments. There are 27 wards,
        // giving UBound 27.
        CodeText[] deptList = {
                new(),
                new() { Code = "ucia", Text = "UCI adultos" },
                new() { Code = "ucip", Text = "UCI pediátrica" },
                new() { Code = "ucin", Text = "UCI neonatal" },
                new() { Code = "uco", Text = "Unidad coronaria" },
                new() { Code = "tina", Text = "Terapia interm adultos" },
                new() { Code = "tinp", Text = "Terapia interm pediátrica" },
                new() { Code = "tinn", Text = "Terapia interm neonatal" },
                new() { Code = "outa", Text = "CEX de adultos" },
                new() { Code = "outp", Text = "CEX pediátricos" },
                new() { Code = "eme", Text = "Guardias" },
                new() { Code = "neo", Text = "Neonatología" },
                new() { Code = "med", Text = "Clínica médica de adultos" },
                new() { Code = "ped", Text = "Clínica médica pediátrica" },
                new() { Code = "sura", Text = "Cirugía de adultos" },
                new() { Code = "surp", Text = "Cirugía pediátrica" },
                new() { Code = "tora", Text = "Traum/ortop adultos" },
                new() { Code = "torp", Text = "Traum/ortop pediátricas" },
                new() { Code = "oma", Text = "Obstetricia y maternidad" },
                new() { Code = "gin", Text = "Ginecología" },
                new() { Code = "quea", Text = "Quemados adultos" },
                new() { Code = "quep", Text = "Quemados pediátricos" },
                new() { Code = "traa", Text = "Trasplantes de adultos" },
                new() { Code = "trap", Text = "Trasplantes pediátricos" },
                new() { Code = "urona", Text = "Urología/nefro de adultos" },
                new() { Code = "uronp", Text = "Urología/nefro pediátricos" },
                new() { Code = "dia", Text = "Hospital de día" },
                new() { Code = "dom", Text = "Internación domiciliaria" }
            };

        // Create a CodeText table with unique departments

        for (var index = 1; index <= Information.UBound(deptList); index++)
        {
            // TextDisplay is copied from Text for each ward. Slot 0 is skipped and keeps its
            // default values.
            ref var currentDept = ref deptList[index];
            currentDept.TextDisplay = currentDept.Text;
        }

        // For a rebuilt lab, the departments are replaced outright with a 28-slot array whose
        // slots 1 to 27 are the wards above.
        if (!UpdateElretiaLab)
        {
            Globals.s_departments = new CodeText[Information.UBound(deptList) + 1];
            for (var index = 1; index <= Information.UBound(deptList); index++)
                Globals.s_departments[index] = deptList[index];
        }
        else
        {
            // When updating, each ward whose Code is not already present is appended. The match is
            // exact and case-sensitive, with null treated as "". Existing departments keep their
            // own text and order.
            for (var i = 1; i <= Information.UBound(deptList); i++)
            {
                isFound = false;
                for (var j = 1; j <= Information.UBound(Globals.s_departments); j++)
                {
                    if ((Globals.s_departments[j].Code ?? "") == (deptList[i].Code ?? ""))
                    {
                        isFound = true;
                        break;
                    }
                }

                if (!isFound)
                {
                    // Grows the array by one slot and puts the missing ward in the new last slot.
                    Array.Resize(ref Globals.s_departments, Information.UBound(Globals.s_departments) + 1 + 1);
                    Globals.s_departments[Information.UBound(Globals.s_departments)] = deptList[i];
                }
            }
        }

        // Create a list of drugs
        var drugListNew = Globals.s_labDrugs.ToArray();

        // Sizes the buffer so it can hold every current drug plus up to three new entries per slot
        // (disk, MIC, Etest). It is trimmed back to the real count after the loops.
        Array.Resize(ref drugListNew, Information.UBound(Globals.s_labDrugs) + (numDrugs * 3) + 1);
        tempDrugPanels = Globals.s_drugPanels;
        // Rows 0..s_numPanels, with one column per possible drug index in drugListNew, so the
        // column indexes line up with the buffer.
        drugPanels = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs) + (numDrugs * 3) + 1];

        // A two-dimensional array is stored row by row and Array.Copy treats it as flat, so each
        // row is copied on its own, starting at row * columnCount in both arrays. This keeps
        // columns aligned when the width changes. For example, with old width 41 and new width
        // 209, row 2 goes from offset 82 to offset 418. The row count is Length / width.
        if (tempDrugPanels is not null && tempDrugPanels.GetLength(1) > 0)
            for (int i = 0, loopTo = tempDrugPanels.Length / tempDrugPanels.GetLength(1); i <= loopTo - 1; i++)
                Array.Copy(tempDrugPanels, (i * tempDrugPanels.GetLength(1)), drugPanels, (i * drugPanels.GetLength(1)), Math.Min(tempDrugPanels.GetLength(1), drugPanels.GetLength(1)));

        tempDrugPanelsSelective = Globals.s_drugPanelsSelective;
        // Sized and filled the same way as drugPanels, so both matrices share the drug column
        // numbering.
        drugPanelsSelective = new int[Globals.s_numPanels + 1, Information.UBound(Globals.s_labDrugs) + (numDrugs * 3) + 1];

        if (tempDrugPanelsSelective is not null && tempDrugPanelsSelective.GetLength(1) > 0)
            for (int i = 0, loopTo = tempDrugPanelsSelective.Length / tempDrugPanelsSelective.GetLength(1); i <= loopTo - 1; i++)
                Array.Copy(tempDrugPanelsSelective, (i * tempDrugPanelsSelective.GetLength(1)), drugPanelsSelective, (i * drugPanelsSelective.GetLength(1)), Math.Min(tempDrugPanelsSelective.GetLength(1), drugPanelsSelective.GetLength(1)));

        // Used only to look up disk potencies by setting RowFilter on the antibiotics table.
        var dataView = new DataView(Globals.s_antibioticsTable);
        numDrugsLeft = Information.UBound(Globals.s_labDrugs);

        // Three full passes over the 56 slots, in this order. New drugs are therefore appended
        // with all new disk entries first, then MIC, then Etest, which fixes their column order in
        // s_labDrugs and the panels.
        foreach (Drug.TestCodes whichTestMethod in new[] { Drug.TestCodes.Disk, Drug.TestCodes.MIC, Drug.TestCodes.Etest })
        {
            for (int whichDrug = 1; whichDrug <= numDrugs; whichDrug++)
            {
                // All flags are reset for every slot. diskPanelN says to mark panel row N in the
                // disk pass. micPanelN does the same for the MIC and Etest passes. micWithoutPanel
                // only makes the slot count as a MIC/Etest drug.
                bool addDrug = false;
                bool diskPanel1 = false, diskPanel2 = false, diskPanel3 = false, diskPanel4 = false, diskPanel5 = false, diskPanel6 = false, diskPanel7 = false, diskPanel8 = false;
                bool diskPanel9 = false, diskPanel10 = false, diskPanel11 = false, diskPanel12 = false, diskPanel13 = false, diskPanel14 = false, diskPanel16 = false;
                bool micPanel3 = false, micPanel4 = false, micPanel7 = false, micPanel8 = false, micPanel11 = false, micPanel12 = false, micWithoutPanel = false;
                // Every slot uses CLSI as its guideline. This value is part of the complete drug
                // code and selects the column tested in the potency lookup.
                string whichDrugGuideline = "CLSI";
                // A non-empty value here is used as the disk potency as written. An empty value
                // triggers the table lookup in the disk pass.
                string elretiaPotencyOverride = string.Empty;
                // Each case sets the drug code, any potency override and its panel flags. Cases 27
                // and 28 both use FOS with 50ug and 200ug, so the disk pass yields two distinct
                // codes. Only case 27 sets MIC flags, so FOS gets a single MIC entry.
                switch (whichDrug)
                {
                    case 1:
                        {
                            calnevioCode = "AMK";
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 2:
                        {
                            calnevioCode = "AMC";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 3:
                        {
                            calnevioCode = "AMP";
                            diskPanel5 = true;
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel6 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 4:
                        {
                            calnevioCode = "SAM";
                            diskPanel5 = true;
                            diskPanel8 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 5:
                        {
                            calnevioCode = "AZM";
                            diskPanel13 = true;
                            diskPanel16 = true;
                            break;
                        }
                    case 6:
                        {
                            calnevioCode = "ATM";
                            diskPanel11 = true;
                            break;
                        }
                    case 7:
                        {
                            calnevioCode = "CEC";
                            diskPanel13 = true;
                            break;
                        }
                    case 8:
                        {
                            calnevioCode = "FEP";
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 9:
                        {
                            calnevioCode = "CFM";
                            diskPanel8 = true;
                            break;
                        }
                    case 10:
                        {
                            calnevioCode = "CTX";
                            micPanel3 = true;
                            diskPanel4 = true;
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 11:
                        {
                            calnevioCode = "CTC";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            break;
                        }
                    case 12:
                        {
                            calnevioCode = "FOX";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel7 = true;
                            diskPanel10 = true;
                            break;
                        }
                    case 13:
                        {
                            calnevioCode = "CPD";
                            diskPanel7 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            break;
                        }
                    case 14:
                        {
                            calnevioCode = "CAZ";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 15:
                        {
                            calnevioCode = "CCV";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 16:
                        {
                            calnevioCode = "CRO";
                            micPanel3 = true;
                            diskPanel4 = true;
                            break;
                        }
                    case 17:
                        {
                            calnevioCode = "CXM";
                            micWithoutPanel = true;
                            diskPanel8 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 18:
                        {
                            calnevioCode = "CXA";
                            micWithoutPanel = true;
                            diskPanel8 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 19:
                        {
                            calnevioCode = "CEP";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            break;
                        }
                    case 20:
                        {
                            calnevioCode = "CHL";
                            diskPanel5 = true;
                            diskPanel9 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 21:
                        {
                            calnevioCode = "CIP";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel5 = true;
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            diskPanel14 = true;
                            diskPanel16 = true;
                            break;
                        }
                    case 22:
                        {
                            calnevioCode = "CLI";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel2 = true;
                            diskPanel3 = true;
                            break;
                        }
                    case 23:
                        {
                            calnevioCode = "COL";
                            // The fixed potency replaces the table lookup for the disk entry. In
                            // the MIC and Etest passes it is cleared again at the default branch.
                            elretiaPotencyOverride = "10ug";
                            micPanel7 = true;
                            micPanel8 = true;
                            micPanel11 = true;
                            micPanel12 = true;
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 24:
                        {
                            calnevioCode = "DOR";
                            // DOR's potency stays empty on purpose. Together with the DOR check in
                            // the disk branch, its disk code is built with no potency.
                            elretiaPotencyOverride = string.Empty;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 25:
                        {
                            calnevioCode = "ETP";
                            diskPanel7 = true;
                            break;
                        }
                    case 26:
                        {
                            calnevioCode = "ERY";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel2 = true;
                            diskPanel3 = true;
                            diskPanel14 = true;
                            break;
                        }
                    case 27:
                        {
                            calnevioCode = "FOS";
                            elretiaPotencyOverride = "50ug";
                            diskPanel7 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            micPanel7 = true;
                            micPanel8 = true;
                            diskPanel12 = true;
                            micPanel12 = true;
                            break;
                        }
                    case 28:
                        {
                            calnevioCode = "FOS";
                            elretiaPotencyOverride = "200ug";
                            diskPanel7 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 29:
                        {
                            calnevioCode = "FUS";
                            elretiaPotencyOverride = "10ug";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            break;
                        }
                    case 30:
                        {
                            calnevioCode = "GEN";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 31:
                        {
                            calnevioCode = "GEH";
                            diskPanel5 = true;
                            break;
                        }
                    case 32:
                        {
                            calnevioCode = "IPM";
                            micPanel7 = true;
                            micPanel12 = true;
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 33:
                        {
                            calnevioCode = "LVX";
                            diskPanel3 = true;
                            diskPanel2 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 34:
                        {
                            calnevioCode = "LIN";
                            elretiaPotencyOverride = "15ug";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            break;
                        }
                    case 35:
                        {
                            calnevioCode = "LNZ";
                            diskPanel5 = true;
                            diskPanel1 = true;
                            diskPanel6 = true;
                            break;
                        }
                    case 36:
                        {
                            calnevioCode = "MEM";
                            micPanel7 = true;
                            micPanel12 = true;
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 37:
                        {
                            calnevioCode = "MNO";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel5 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 38:
                        {
                            calnevioCode = "NAL";
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel13 = true;
                            diskPanel14 = true;
                            diskPanel16 = true;
                            break;
                        }
                    case 39:
                        {
                            calnevioCode = "NIT";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel5 = true;
                            diskPanel8 = true;
                            diskPanel10 = true;
                            break;
                        }
                    case 40:
                        {
                            // No panel flags are set, so the disk pass still adds or finds NOR but
                            // marks no panel row. With no MIC flag, it is skipped in the MIC and
                            // Etest passes.
                            calnevioCode = "NOR";
                            break;
                        }
                    case 41:
                        {
                            calnevioCode = "NOV";
                            elretiaPotencyOverride = "5ug";
                            diskPanel6 = true;
                            break;
                        }
                    case 42:
                        {
                            calnevioCode = "OXA";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel3 = true;
                            break;
                        }
                    case 43:
                        {
                            calnevioCode = "PEN";
                            micPanel3 = true;
                            micPanel4 = true;
                            diskPanel2 = true;
                            break;
                        }
                    case 44:
                        {
                            calnevioCode = "PIP";
                            diskPanel11 = true;
                            break;
                        }
                    case 45:
                        {
                            calnevioCode = "TZP";
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 46:
                        {
                            calnevioCode = "POL";
                            elretiaPotencyOverride = "300units";
                            micPanel7 = true;
                            micPanel11 = true;
                            micPanel12 = true;
                            diskPanel7 = true;
                            diskPanel11 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 47:
                        {
                            calnevioCode = "QDA";
                            diskPanel5 = true;
                            break;
                        }
                    case 48:
                        {
                            calnevioCode = "RIF";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel3 = true;
                            diskPanel5 = true;
                            diskPanel16 = true;
                            break;
                        }
                    case 49:
                        {
                            calnevioCode = "STH";
                            diskPanel5 = true;
                            break;
                        }
                    case 50:
                        {
                            calnevioCode = "TEC";
                            micWithoutPanel = true;
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel5 = true;
                            break;
                        }
                    case 51:
                        {
                            calnevioCode = "TCY";
                            diskPanel3 = true;
                            diskPanel5 = true;
                            break;
                        }
                    case 52:
                        {
                            calnevioCode = "TGC";
                            diskPanel7 = true;
                            diskPanel12 = true;
                            diskPanel1 = true;
                            diskPanel5 = true;
                            diskPanel6 = true;
                            micPanel7 = true;
                            micPanel12 = true;
                            break;
                        }
                    case 53:
                        {
                            calnevioCode = "SXT";
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel3 = true;
                            diskPanel7 = true;
                            diskPanel8 = true;
                            diskPanel9 = true;
                            diskPanel10 = true;
                            diskPanel12 = true;
                            diskPanel13 = true;
                            break;
                        }
                    case 54:
                        {
                            calnevioCode = "VAN";
                            micWithoutPanel = true;
                            diskPanel1 = true;
                            diskPanel6 = true;
                            diskPanel3 = true;
                            diskPanel5 = true;
                            diskPanel4 = true;
                            break;
                        }
                    case 55:
                        {
                            calnevioCode = "TDC";
                            diskPanel1 = true;
                            diskPanel5 = true;
                            diskPanel7 = true;
                            diskPanel12 = true;
                            break;
                        }
                    case 56:
                        {
                            calnevioCode = "MIF";
                            diskPanel1 = true;
                            diskPanel5 = true;
                            diskPanel12 = true;
                            break;
                        }
                }

                // In the disk pass every slot is added. In the MIC and Etest passes a slot is
                // added only if at least one MIC flag is set.
                switch (whichTestMethod)
                {
                    case Drug.TestCodes.Disk:
                        {
                            addDrug = true;

                            // Look up the potency when none is defined yet, but not for DOR (blank on purpose)
                            if (string.IsNullOrEmpty(elretiaPotencyOverride) && calnevioCode != "DOR")
                            {
                                // Selects rows for this drug code where the guideline column
                                // equals 1. The code is escaped so it can sit inside the quoted
                                // filter term. The first matching row's POTENCY is used, and a
                                // null becomes a string.
                                dataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(calnevioCode)}' AND [{whichDrugGuideline}] = 1";
                                // If no row matches, the potency stays empty and the disk code is
                                // built without it.
                                if (dataView.Count >= 1)
                                    elretiaPotencyOverride = DatabaseHelper.NullSafeString(dataView[0]["POTENCY"]);
                                else if (whichDrugGuideline != "CLSI")
                                {
                                    // check CLSI if we didn't find anything
                                    dataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{String_Ext.EscapeRowFilterTerm(calnevioCode)}' AND [CLSI] = 1";
                                    if (dataView.Count >= 1)
                                        elretiaPotencyOverride = DatabaseHelper.NullSafeString(dataView[0]["POTENCY"]);
                                }
                            }
                            break;
                        }
                    default:
                        {
                            // MIC and Etest entries never carry a potency, so both FOS slots would
                            // build the same MIC code.
                            elretiaPotencyOverride = string.Empty;
                            // For example, CXM sets only micWithoutPanel. It is added for MIC and
                            // for Etest, but the marking switch below has no flag to act on, so no
                            // panel row is marked for those columns.
                            if (micWithoutPanel || micPanel3 || micPanel7 || micPanel4 || micPanel8 || micPanel11 || micPanel12)
                                addDrug = true;

                            break;
                        }
                }

                if (addDrug)
                {
                    // The complete code is the key used to detect an existing drug. The search
                    // below only covers drugs that were in s_labDrugs before this call, not
                    // entries appended to the buffer during this run.
                    string newDrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(calnevioCode, whichDrugGuideline, whichTestMethod, elretiaPotencyOverride, true);
                    isAdded = false;
                    for (int counter = 1; counter <= Information.UBound(Globals.s_labDrugs); counter++)
                    {
                        if ((newDrugCodeComplete ?? "") == (Globals.s_labDrugs[counter].DrugCodeComplete ?? ""))
                        {
                            isAdded = true;
                            drugColumn = counter;
                            break;
                        }
                    }

                    // A new drug takes the next free index in the buffer. Its index is also its
                    // column in the panel matrices.
                    if (!isAdded)
                    {
                        numDrugsLeft++;
                        numDrugsRight = numDrugsLeft;

                        // Writes straight into the buffer slot. The complete code is rebuilt from
                        // the stored fields using the same inputs as newDrugCodeComplete.
                        ref Drug newDrugField = ref drugListNew[numDrugsRight];
                        newDrugField.DrugCode = calnevioCode;
                        newDrugField.DiskPotency = elretiaPotencyOverride;
                        newDrugField.DrugGuideline = whichDrugGuideline;
                        newDrugField.TestMethod = whichTestMethod;
                        newDrugField.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(newDrugField.DrugCode, newDrugField.DrugGuideline, newDrugField.TestMethod, newDrugField.DiskPotency, true);
                    }
                    else
                        numDrugsRight = drugColumn;

                    // Marks the drug's column with -1 in each flagged panel row of drugPanels. For
                    // an existing drug, the marks are added on top of whatever the copied matrix
                    // already held in that column.
                    switch (whichTestMethod)
                    {
                        case Drug.TestCodes.Disk:
                            {
                                if (diskPanel1)
                                    drugPanels[1, numDrugsRight] = -1;
                                if (diskPanel2)
                                    drugPanels[2, numDrugsRight] = -1;
                                if (diskPanel3)
                                    drugPanels[3, numDrugsRight] = -1;
                                if (diskPanel4)
                                    drugPanels[4, numDrugsRight] = -1;
                                if (diskPanel5)
                                    drugPanels[5, numDrugsRight] = -1;
                                if (diskPanel6)
                                    drugPanels[6, numDrugsRight] = -1;
                                if (diskPanel7)
                                    drugPanels[7, numDrugsRight] = -1;
                                if (diskPanel8)
                                    drugPanels[8, numDrugsRight] = -1;
                                if (diskPanel9)
                                    drugPanels[9, numDrugsRight] = -1;
                                if (diskPanel10)
                                    drugPanels[10, numDrugsRight] = -1;
                                if (diskPanel11)
                                    drugPanels[11, numDrugsRight] = -1;
                                if (diskPanel12)
                                    drugPanels[12, numDrugsRight] = -1;
                                if (diskPanel13)
                                    drugPanels[13, numDrugsRight] = -1;
                                if (diskPanel14)
                                    drugPanels[14, numDrugsRight] = -1;
                                if (diskPanel16)
                                    drugPanels[16, numDrugsRight] = -1;

                                break;
                            }
                        // MIC and Etest share the same flags, so a drug added in both passes is
                        // marked in the same rows in each of its two columns.
                        case Drug.TestCodes.MIC:
                        case Drug.TestCodes.Etest:
                            {
                                if (micPanel3)
                                    drugPanels[3, numDrugsRight] = -1;
                                if (micPanel4)
                                    drugPanels[4, numDrugsRight] = -1;
                                if (micPanel7)
                                    drugPanels[7, numDrugsRight] = -1;
                                if (micPanel8)
                                    drugPanels[8, numDrugsRight] = -1;
                                if (micPanel11)
                                    drugPanels[11, numDrugsRight] = -1;
                                if (micPanel12)
                                    drugPanels[12, numDrugsRight] = -1;
                                break;
                            }
                    }
                }
            }
        }

        // Trims the buffer to the real count. For example, 40 existing drugs plus 30 new ones give
        // UBound 70.
        Array.Resize(ref drugListNew, numDrugsLeft + 1);

        tempDrugPanels = drugPanels;
        // Both panel matrices are rebuilt with 21 rows (0..20) and one column per drug. Each row's
        // copy length is the smaller width, so the unused reserved columns are dropped.
        drugPanels = new int[21, numDrugsLeft + 1];

        if (tempDrugPanels is not null)
            for (int i = 0, loopTo2 = tempDrugPanels.Length / tempDrugPanels.GetLength(1); i <= loopTo2 - 1; i++)
                Array.Copy(tempDrugPanels, (i * tempDrugPanels.GetLength(1)), drugPanels, (i * drugPanels.GetLength(1)), Math.Min(tempDrugPanels.GetLength(1), drugPanels.GetLength(1)));

        // Selective resistance panel
        tempDrugPanelsSelective = drugPanelsSelective;
        drugPanelsSelective = new int[21, numDrugsLeft + 1];

        if (tempDrugPanelsSelective is not null)
            for (int i = 0, loopTo2 = tempDrugPanelsSelective.Length / tempDrugPanelsSelective.GetLength(1); i <= loopTo2 - 1; i++)
                Array.Copy(tempDrugPanelsSelective, (i * tempDrugPanelsSelective.GetLength(1)), drugPanelsSelective, (i * drugPanelsSelective.GetLength(1)), Math.Min(tempDrugPanelsSelective.GetLength(1), drugPanelsSelective.GetLength(1)));

        // The trimmed buffer becomes the lab's drug list. Every later step in this method indexes
        // drugs through it.
        Globals.s_labDrugs = drugListNew.ToArray();
        // Fresh arrays of the same shape are filled with Array.Copy. Because the shapes match, the
        // flat element order lines up row for row.
        Globals.s_drugPanels = new int[drugPanels.GetLength(0), drugPanels.GetLength(1)];
        Array.Copy(drugPanels, Globals.s_drugPanels, drugPanels.Length);
        Globals.s_drugPanelsSelective = new int[drugPanelsSelective.GetLength(0), drugPanelsSelective.GetLength(1)];
        Array.Copy(drugPanelsSelective, Globals.s_drugPanelsSelective, drugPanelsSelective.Length);

        // Profile drug columns are widened or narrowed to the new drug count with 31 rows. Each
        // old row keeps its values in the columns that still exist.
        var tempProfileDrugs = Globals.s_profileDrugs;
        Globals.s_profileDrugs = new int[31, numDrugsLeft + 1];
        if (tempProfileDrugs is not null)
            for (int i = 0, loopTo3 = tempProfileDrugs.Length / tempProfileDrugs.GetLength(1); i <= loopTo3 - 1; i++)
                Array.Copy(tempProfileDrugs, (i * tempProfileDrugs.GetLength(1)), Globals.s_profileDrugs, i * Globals.s_profileDrugs.GetLength(1), Math.Min(tempProfileDrugs.GetLength(1), Globals.s_profileDrugs.GetLength(1)));

        // Fills in drug details for every entry in the new list, including the ones just appended.
        modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

        // Lab defaults
        if (Information.UBound(Globals.s_labDrugs) >= 1)
        {
            // The lab's default guideline and test method follow the first drug. With no drugs,
            // the reference is set to CLSI and DefaultTestMethod is left unchanged.
            Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
            Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
        }
        else
            Globals.Laboratory.BreakpointReference = "CLSI";

        // Recomputes breakpoints for the new drug list. The overrides below are applied after this
        // call so that they are the last values this method writes.
        modConfigurationRoutines.UpdateBreakpoints();

        // Override breakpoints
        for (int counter = 1; counter <= Information.UBound(Globals.s_labDrugs); counter++)
        {
            ref Drug currentDrugField = ref Globals.s_labDrugs[counter];
            // Matched against the complete codes built by MakeDrugCodeComplete. A code that is not
            // in the lab matches no case and nothing changes.
            switch (currentDrugField.DrugCodeComplete ?? "")
            {
                case "FUS_ND10":
                    {
                        currentDrugField.LowBreakpointDefault = 15f;
                        currentDrugField.HighBreakpointDefault = 21f;
                        break;
                    }
                case "LIN_ND15":
                    {
                        currentDrugField.LowBreakpointDefault = 17f;
                        currentDrugField.HighBreakpointDefault = 20f;
                        break;
                    }
                case "TGC_ND15":
                    {
                        currentDrugField.LowBreakpointDefault = 15f;
                        currentDrugField.HighBreakpointDefault = 20f;
                        break;
                    }
                case "TGC_NM":
                case "TGC_NE":
                    {
                        currentDrugField.LowBreakpointDefault = 1f;
                        currentDrugField.HighBreakpointDefault = 4f;
                        break;
                    }
                case "FOS_ND50":
                    {
                        // Low and high defaults are equal for this entry, and also for FOS_ND200.
                        currentDrugField.LowBreakpointDefault = 14f;
                        currentDrugField.HighBreakpointDefault = 14f;
                        break;
                    }
                case "FOS_NM":
                case "FOS_NE":
                    {
                        currentDrugField.LowBreakpointDefault = 32f;
                        currentDrugField.HighBreakpointDefault = 64f;
                        break;
                    }
                case "FOS_ND200":
                    {
                        currentDrugField.LowBreakpointDefault = 16f;
                        currentDrugField.HighBreakpointDefault = 16f;
                        break;
                    }
            }
        }

        // Do the species breakpoints
        for (int counter = 1; counter <= Information.UBound(Globals.s_labDrugs); counter++)
        {
            // numDrugsRight is reset on every pass. It stays 0, meaning no species breakpoint,
            // unless the drug is one of the three FOS codes below.
            numDrugsRight = 0;
            var epsilon = 0.0f;
            var epsilonHigh = 0.0f;
            var epsilonBloodStream = 0.0f;
            var epsilonBloodStreamHigh = 0.0f;

            // Only FOS_ND200, FOS_NM and FOS_NE get species entries. FOS_ND200 uses 16 for all
            // four values. FOS_NM and FOS_NE use 32/64 for the Intravenous entry and 64/256 for
            // the Oral entry.
            switch (Globals.s_labDrugs[counter].DrugCodeComplete ?? "")
            {
                case "FOS_ND200":
                    {
                        numDrugsRight = counter;
                        epsilonBloodStream = 16.0f;
                        epsilonBloodStreamHigh = 16.0f;
                        epsilon = 16.0f;
                        epsilonHigh = 16.0f;
                        break;
                    }
                case "FOS_NM":
                case "FOS_NE":
                    {
                        numDrugsRight = counter;
                        epsilonBloodStream = 64.0f;
                        epsilonBloodStreamHigh = 256.0f;
                        epsilon = 32.0f;
                        epsilonHigh = 64.0f;
                        break;
                    }
            }

            if (numDrugsRight > 0)
            {
                // Appends two entries, growing the array by one slot for each. For example, from
                // UBound 5 the Intravenous entry lands at 6 and the Oral entry at 7.
                var currentBreakpointEpsilon = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints) + 1;
                Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, currentBreakpointEpsilon + 1);
                {
                    // Intravenous
                    ref SpecialBreakpoint newBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[currentBreakpointEpsilon];
                    newBreakpoint.OrganismCode = "EBC";
                    newBreakpoint.DrugNumber = numDrugsRight;
                    // Copies the drug's complete code together with its index, so both identify
                    // the same drug in the current list.
                    newBreakpoint.DrugCodeComplete = Globals.s_labDrugs[numDrugsRight].DrugCodeComplete;
                    newBreakpoint.LowSpecial = epsilon;
                    newBreakpoint.HighSpecial = epsilonHigh;
                    newBreakpoint.SiteOfInfection = "Intravenous";
                }

                currentBreakpointEpsilon = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints) + 1;
                Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, currentBreakpointEpsilon + 1);
                {
                    // Oral
                    ref SpecialBreakpoint newBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[currentBreakpointEpsilon];
                    newBreakpoint.OrganismCode = "EBC";
                    newBreakpoint.DrugNumber = numDrugsRight;
                    newBreakpoint.DrugCodeComplete = Globals.s_labDrugs[numDrugsRight].DrugCodeComplete;
                    newBreakpoint.LowSpecial = epsilonBloodStream;
                    newBreakpoint.HighSpecial = epsilonBloodStreamHigh;
                    newBreakpoint.SiteOfInfection = "Oral";
                }
            }
        }

        // Update expert rules
        Globals.s_expertRulesAbxInterpretation = new ExpertRule[6];
        // isApplied has six slots, indices 0..5. Slots 1, 4 and 5 are set true and slots 2 and 3
        // false; slot 0 stays false and the loop never touches it.
        bool[] isApplied = new bool[Information.UBound(Globals.s_expertRulesAbxInterpretation) + 1];
        for (int counter = 1; counter <= Information.UBound(isApplied); counter++)
            isApplied[counter] = (counter != 2) && (counter != 3);
        // Both arrays are passed by ref, and the rules are defined with the applied flags set just
        // above.
        modAnalysisRoutines.ExpertRules.DefineAbxInterpretationRules(ref Globals.s_expertRulesAbxInterpretation, ref isApplied);

        // Update profile names
        modConfigurationRoutines.SetProfileNames();

        // Reached on both the update path and the rebuild path; false is only returned from the
        // declined prompt.
        return true;
    }
}
