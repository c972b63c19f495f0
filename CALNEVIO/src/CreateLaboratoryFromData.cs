/*
 * Builds a new laboratory's setup from the columns of one data file. Each column becomes either an
 * antibiotic, appended to Globals.s_labDrugs, or a data field, appended to Globals.s_labDataFields
 * with form flags from a fixed name table and a description and category from the data dictionary.
 * For text fields, GetCodesFromDataFile reads the distinct values of the column, from SQLite
 * through SQL or from dBASE through the library. These values become a code list, or for the ward,
 * department and institution columns they replace the global location, department and institution
 * arrays. After the columns, the drug arrays, the breakpoint reference, the drug order and the
 * breakpoints are set in a fixed order, since each step depends on the one before. Any exception
 * is passed to the system error handler, and the method returns false.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO
{
    /// <summary>
    /// File > Create a laboratory from a data file: builds the fields, antibiotics, wards,
    /// departments, institutions and code lists of a new laboratory from the structure and values
    /// of a CALNEVIO data file (VB twin: CreateNewLabFromData in MDICalnevio.LabFromData.vb). The caller has
    /// made a data-driven default laboratory (CreateNewLabDefault with useDataDrivenFields) and set
    /// its name and codes; the data file comes from the CreateOrCopyExistingLaboratory dialog.
    /// </summary>
    internal static class CreateLaboratoryFromData
    {
        /// <summary>
        /// Passed to SystemErrorHandler so errors name this class.
        /// </summary>
        private const string ModuleName = "CreateLaboratoryFromData";

        /// <summary>
        /// dataFiles is 1-based (slot 0 unused); the first chosen file is read. True when the
        /// laboratory was built.
        /// </summary>
        public static bool CreateNewLabFromData(FileNameInfo[] dataFiles)
        {
            try
            {
                // A missing argument or an empty slot 1 returns false without any message and
                // without changing any global.
                if (dataFiles == null || dataFiles.Length < 2 || dataFiles[1] == null) return false;
                FileNameInfo dataFile = dataFiles[1];

                // Verify the file is a CALNEVIO data file
                string dataFileFormat = string.Empty;
                // A file that fails this check returns false before any global laboratory array
                // has been touched.
                if (!modDatabaseTools.CheckValidDataFile(dataFile.FilePath, dataFile.FileName, ref dataFileFormat))
                {
                    MessageBox.Show(dataFile.FullPath + Environment.NewLine + Environment.NewLine + Resources.ThisFileDoesNotHaveTheCALNEVIODataStructure, string.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return false;
                }

                // A one-element placeholder passed by ref to be filled; slot 0 is unused, so the
                // loop below starts at 1.
                DataField[] fileFields = new DataField[1];
                int numDrugsInFile = 0;
                ManipulationLibrary.GetFileStructure(dataFile.FilePath, dataFile.FileName, ref fileFields, ref numDrugsInFile, null);

                // Read the data dictionary for the known data fields
                var definitions = new Collection();
                DataField[] dictionaryFields = new DataField[1];
                modDatabaseTools.ReadDataFieldNames(ref definitions, ref dictionaryFields);

                for (int j = 1; j < fileFields.Length; j++)
                {
                    // Upper-casing lets the case labels below match names in any case.
                    string fieldName = fileFields[j].dbName.NullSafeUpperInvariant();
                    // The database's row index column is neither a field nor an antibiotic.
                    if (fieldName == DatabaseHelper.RowIndexColumnName) continue;

                    // Which forms (human, animal, food) show a field; all by default.
                    bool human = true, animal = true, food = true;
                    string category;
                    bool antibioticFound = false;
                    // Example: "FIRST_NAME" sets category ORIGIN and leaves only Human true, so
                    // only the human form shows it.
                    switch (fieldName)
                    {
                        case "COUNTRY_A": case "LABORATORY": case "ORIGIN": case "SPEC_CODE": case "DATE_DATA": case "ORG_TYPE":
                            category = "HIDDEN"; break;
                        case "PATIENT_ID": case "PAT_TYPE":
                            category = "ORIGIN"; break;
                        case "FIRST_NAME": case "LAST_NAME":
                            category = "ORIGIN"; animal = false; food = false; break;
                        case "SEX": case "AGE": case "DATE_BIRTH":
                            category = "ORIGIN"; food = false; break;
                        case "WARD": case "WARD_TYPE":
                            category = "LOCATION"; break;
                        case "INSTITUT": case "DEPARTMENT":
                            category = "LOCATION"; animal = false; food = false; break;
                        case "FOOD": case "SPECIES": case "MARKET_CAT": case "TYPE_ORIG":
                            category = "ORIGIN"; human = false; break;
                        case "ANIM_TYPE":
                            category = "OTHER"; human = false; food = false; break;
                        case "FOOD_TYPE":
                            category = "OTHER"; human = false; animal = false; break;
                        case "STATE": case "COUNTY": case "CITY":
                            category = "LOCATION"; human = false; break;
                        case "SPEC_NUM": case "SPEC_DATE": case "SPEC_TYPE": case "SPEC_REAS": case "LOCAL_SPEC":
                            category = "SPECIMEN"; break;
                        case "ORGANISM": case "BETA_LACT": case "ESBL": case "MRSA": case "VRE": case "INDUC_CLI": case "MRSA_SCRN": case "LOCAL_ORG": case "MECA_PCR": case "PBP2A_AGGL": case "CARBAPENEM":
                            category = "MICROBIOLOGY"; break;
                        default:
                            category = "OTHER";
                            // Only names not matched above are tested as antibiotic columns.
                            antibioticFound = Misc.IsAntibioticField(fieldName);
                            break;
                    }

                    if (antibioticFound)
                    {
                        // "AMP_ND10": code AMP, guideline N, method D (disk), potency 10
                        Drug drug = Drug.ParseDrugCodeComplete(fieldName, string.Empty);
                        // The full column name replaces whatever the parse stored, so the drug
                        // keeps the exact name of its column.
                        drug.DrugCodeComplete = fieldName;
                        if (drug.DrugCode.StartsWith("X"))
                        {
                            // User-defined antibiotic: the name is the column name with spaces.
                            drug.DrugNameEnglish = fieldName.Replace("_", " ");
                            drug.DrugName = drug.DrugNameEnglish;
                        }
                        // Each antibiotic is appended one slot at a time, so s_labDrugs keeps file
                        // order until the sort further down.
                        Array.Resize(ref Globals.s_labDrugs, Globals.s_labDrugs.Length + 1);
                        Globals.s_labDrugs[Globals.s_labDrugs.Length - 1] = drug;
                        // An antibiotic column never becomes a data field as well.
                        continue;
                    }

                    // Non-antibiotic field
                    Globals.s_numLabDataFieldsWithoutAbx = Globals.s_labDataFields.Length;
                    Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
                    // The ref local makes every assignment below write into the array element
                    // itself rather than into a copy.
                    ref DataField field = ref Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx];
                    // The validated name, not fieldName, is the one matched by the code-list
                    // switch further down.
                    field.dbName = modDatabaseTools.ValidateDBaseFieldName(fieldName);
                    field.dbLength = fileFields[j].dbLength;
                    // Only dates keep their type; every other field is text.
                    field.dbType = fileFields[j].dbType == FieldTypes.Date_ ? FieldTypes.Date_ : FieldTypes.Text;
                    field.Category = category;
                    field.Human = human;
                    field.Animal = animal;
                    field.Food = food;

                    // A field of the data dictionary takes its description and category from it.
                    int dfNum = (int)Conversion.Val(modDatabaseTools.GetCollectionItem(definitions, fieldName, "0"));
                    if (dfNum > 0)
                    {
                        field.Description = dictionaryFields[dfNum].Description;
                        // Both branches overwrite Category, so only the Human, Animal and Food
                        // flags survive from the first switch.
                        field.Category = dictionaryFields[dfNum].Category;
                    }
                    else
                    {
                        field.Description = field.dbName;
                        field.Category = "Other";
                    }

                    // Dates get no code list.
                    if (field.dbType != FieldTypes.Text) continue;

                    // An empty list type means no list source was found; the save step below
                    // checks this value.
                    field.CodeList.DictListType = string.Empty;
                    switch (field.dbName)
                    {
                        // These names take no code list from the file, though they are text
                        // fields.
                        case "COUNTRY_A": case "LABORATORY": case "COMMENT":
                        case "ORIGIN": case "PATIENT_ID": case "FIRST_NAME": case "LAST_NAME": case "SEX": case "AGE": case "PAT_TYPE": case "WARD_TYPE":
                        case "SPEC_NUM": case "SPEC_TYPE": case "SPEC_REAS": case "SPEC_CODE":
                        case "ORGANISM": case "ORG_TYPE": case "BETA_LACT": case "ESBL": case "MRSA": case "VRE": case "MRSA_SCRN": case "INDUC_CLI":
                        case "MECA_PCR": case "PBP2A_AGGL": case "CARBAPENEM":
                            // no code list from the data
                            break;

                        case "WARD":
                        {
                            // The whole s_locations array is replaced and each code serves as its
                            // own name. A file with no ward values leaves an array holding only
                            // the unused slot 0, so the laboratory has no wards.
                            List<string> codes = GetCodesFromDataFile(dataFile, "WARD", 500);
                            Globals.s_locations = new Location[codes.Count + 1];
                            for (int i = 1; i <= codes.Count; i++)
                            {
                                Globals.s_locations[i].LocationCode = codes[i - 1];
                                Globals.s_locations[i].LocationName = codes[i - 1];
                            }
                            break;
                        }

                        case "DEPARTMENT":
                        {
                            // Without department codes in the file the default departments stay;
                            // otherwise each code takes the text of the default department with the
                            // same code, else the code itself.
                            List<string> codes = GetCodesFromDataFile(dataFile, "DEPARTMENT", 500);
                            if (codes.Count > 0)
                            {
                                // A one-element fallback leaves Skip(1) with nothing to match, so
                                // every code gets a new entry whose text is the code.
                                CodeText[] defaultDepartments = Globals.s_departments ?? new CodeText[1];
                                var departments = new CodeText[codes.Count + 1];
                                for (int i = 1; i <= codes.Count; i++)
                                {
                                    string code = codes[i - 1];
                                    // Matching ignores case, but the code is then reset to the
                                    // file's spelling. Example: file "icu" and default "ICU" give
                                    // the default's text with code "icu".
                                    var match = defaultDepartments.Skip(1).Where(d => string.Equals(d.Code, code, StringComparison.OrdinalIgnoreCase)).ToList();
                                    departments[i] = match.Count > 0 ? match[0] : new CodeText(code, code);
                                    departments[i].Code = code;
                                }
                                Globals.s_departments = departments;
                            }
                            break;
                        }

                        case "INSTITUT":
                        {
                            // Without institution codes: this laboratory first, then "oth".
                            List<string> codes = GetCodesFromDataFile(dataFile, "INSTITUT", 50);
                            if (codes.Count > 0)
                            {
                                Globals.s_institutions = new CodeText[codes.Count + 1];
                                for (int i = 1; i <= codes.Count; i++)
                                {
                                    Globals.s_institutions[i].Code = codes[i - 1];
                                    Globals.s_institutions[i].Text = codes[i - 1];
                                }
                            }
                            else
                            {
                                Globals.s_institutions = new CodeText[3];
                                // The laboratory code, passed through SmartLowerCase, becomes the
                                // first institution code, and the laboratory name becomes its
                                // text.
                                Globals.s_institutions[1].Code = modDatabaseTools.SmartLowerCase(Globals.Laboratory.LaboratoryCode);
                                Globals.s_institutions[1].Text = Globals.Laboratory.LaboratoryName;
                                Globals.s_institutions[2].Code = "oth";
                                Globals.s_institutions[2].Text = "Other";
                                // Only the "oth" entry gets a localized display text here.
                                Globals.s_institutions[2].TextDisplay = Resources.Other;
                            }
                            break;
                        }

                        default:
                        {
                            // The values found in the column become its code list; else a field of
                            // the data dictionary keeps its external dictionary file.
                            List<string> codes = GetCodesFromDataFile(dataFile, field.dbName, 500);
                            // Slot 0 is unused; with no codes the array has only that slot and is
                            // saved empty when the dictionary file is used.
                            var codeList = new DictionaryEntry[codes.Count + 1];
                            if (codes.Count > 0)
                            {
                                // TABLE marks a list held in the saved entries, while FILE below
                                // points at the dictionary's dBASE file instead.
                                field.CodeList.DictListType = "TABLE";
                                for (int i = 1; i <= codes.Count; i++)
                                {
                                    codeList[i].DictCalnevioCode = codes[i - 1];
                                    codeList[i].DictFullText = string.Empty;
                                }
                            }
                            else if (dfNum > 0 && !string.IsNullOrEmpty(dictionaryFields[dfNum].CodeList.DictFileName))
                            {
                                field.CodeList.DictFileName = dictionaryFields[dfNum].CodeList.DictFileName;
                                field.CodeList.DictFilePath = dictionaryFields[dfNum].CodeList.DictFilePath;
                                field.CodeList.DictFieldNameCalnevioCode = dictionaryFields[dfNum].CodeList.DictFieldNameCalnevioCode;
                                field.CodeList.DictFieldNameDescription = dictionaryFields[dfNum].CodeList.DictFieldNameDescription;
                                field.CodeList.DictListType = "FILE";
                                field.CodeList.DictFileFormat = DataFileFormats.dBASE;
                            }

                            // Program-scope temporary storage of the code list
                            if (field.CodeList.DictListType != string.Empty)
                            {
                                // A copy is passed by ref, so the global count cannot be changed
                                // by the call.
                                int fieldNumber = Globals.s_numLabDataFieldsWithoutAbx;
                                modConfigurationRoutines.SaveNewCodesToTempFile(ref fieldNumber, ref codeList);
                            }
                            break;
                        }
                    }
                }

                // Isolate listing fields
                for (int j = 1; j < Globals.s_labDataFields.Length; j++)
                {
                    switch (Globals.s_labDataFields[j].dbName)
                    {
                        case "PATIENT_ID": case "WARD": case "SPEC_NUM": case "SPEC_DATE": case "SPEC_TYPE": case "LOCAL_SPEC": case "ORGANISM": case "ORG_TYPE": case "LOCAL_ORG":
                            Globals.s_labDataFields[j].IsolateListing = true; break;
                        default:
                            Globals.s_labDataFields[j].IsolateListing = false; break;
                    }
                }

                modConfigurationRoutines.DefineDefaultClinicalReportFormat();

                // Drug information first: the panel arrays follow the drug count.
                modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);
                // Rows run from panel 0 to s_numPanels, and there is one column per slot of
                // s_labDrugs, slot 0 included, so these arrays must follow GetDrugInformation.
                Globals.s_drugPanels = new int[Globals.s_numPanels + 1, Globals.s_labDrugs.Length];
                Globals.s_drugPanelsSelective = new int[Globals.s_numPanels + 1, Globals.s_labDrugs.Length];
                Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];

                // The breakpoint reference and default test method come from the first antibiotic
                // column in file order, before the drugs are sorted.
                if (Globals.s_labDrugs.Length > 1)
                {
                    Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
                    Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
                }
                else
                {
                    Globals.Laboratory.BreakpointReference = "CLSI";
                }

                // Drugs sorted by test method, then name (a stable sort keeps file order for ties).
                if (Globals.s_labDrugs.Length > 2)
                {
                    // Slot 0 is left out, and Array.Copy writes the sorted drugs back from index
                    // 1, so slot 0 and the array length stay as they were. Example: two drugs with
                    // the same test method named Gentamicin and Amikacin end in the order
                    // Amikacin, Gentamicin.
                    var sorted = Globals.s_labDrugs.Skip(1).OrderBy(d => (int)d.TestMethod).ThenBy(d => d.DrugName, StringComparer.OrdinalIgnoreCase).ToArray();
                    Array.Copy(sorted, 0, Globals.s_labDrugs, 1, sorted.Length);
                }

                // Breakpoints only after the drugs are sorted and the reference is set.
                modConfigurationRoutines.UpdateBreakpoints();
                modConfigurationRoutines.SetProfileNames();
                return true;
            }
            catch (Exception ex)
            {
                // Required by the handler's ref signature; its value is not read afterwards.
                bool userCancel = false;
                modMiscellaneous.SystemErrorHandler(ex, "CreateNewLabFromData", ModuleName, false, ref userCancel);
                return false;
            }
        }

        /// <summary>
        /// The distinct non-blank values of one column in sorted order, at most maxCodes of them.
        /// </summary>
        private static List<string> GetCodesFromDataFile(FileNameInfo dataFile, string column, int maxCodes)
        {
            IEnumerable<string> values;
            // The choice between SQLite and dBASE rests only on the file name.
            if (dataFile.FileName.IsSQLite())
            {
                var list = new List<string>();
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(dataFile.FullPath)))
                {
                    connection.Open();
                    // Removing ']' keeps the column name from closing the bracketed identifier in
                    // the SQL.
                    string safeColumn = column.Replace("]", "");
                    // SQLite handles the distinct values and the ordering; null values are read
                    // through NullSafeString.
                    using (var command = new SQLiteCommand($"SELECT DISTINCT [{safeColumn}] FROM [{DatabaseHelper.IsolatesTableName}] ORDER BY [{safeColumn}]", connection))
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read()) list.Add(DatabaseHelper.NullSafeString(reader[0]));
                    }
                }
                values = list;
            }
            else
            {
                // Ordinal ordering puts capitals before lowercase letters. Example: "Zoo" sorts
                // before "abc".
                values = dBASE_Library.GetColumnDistinctValues(dataFile.FullPath, column).OrderBy(v => v, StringComparer.Ordinal);
            }

            // Blanks are dropped before Take, so they do not use up the limit. Example: values "",
            // "A", "B" with maxCodes 1 give ["A"]. Values past the limit in sort order are dropped
            // without notice, and the values kept are not trimmed.
            return values.Where(v => !string.IsNullOrWhiteSpace(v)).Take(maxCodes).ToList();
        }
    }
}
