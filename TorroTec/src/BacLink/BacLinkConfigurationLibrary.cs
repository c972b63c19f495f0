/*
 * Turns the BacLink configuration, the field table, the antibiotic table and the export criteria
 * into one configuration file. SaveConfigurationFile writes the sections in a fixed order: general
 * and import settings, code values, dictionaries, one line per data field, the antibiotic lines,
 * the copied code sections, and the export filter. Small helpers format each value, and
 * WriteSetting leaves out a line whose value is empty. The fields, drugs and criteria arrays are
 * read from index 1, so their element 0 is never written. A criterion's VariableFieldNumber
 * indexes the same fields array that holds the field lines.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace TorroTec
{
    /// <summary>
    /// Writes a BacLink configuration (.cfg) in the layout BacLink reads back
    /// (ImportRoutines.ReadBaclinkConfigurationFile): "key = value" lines, one line per data field
    /// "Description (DBNAME, TYPE, LENGTH or date format, Display|No_Display, Export|No_Export) =
    /// local column", the antibiotic columns, the code list and code dictionary sections, and the
    /// export filter last.
    /// </summary>
    public static class BacLinkConfigurationLibrary
    {
        /// <summary>Joins up to three local columns of one field or drug in a configuration line</summary>
        public const string MultipleFieldConfigurationFileDelimiter = "+++";

        /// <summary>Joins the values of the local columns of one field in the output</summary>
        public const string MultipleFieldOutputDelimiter = " ";

        /// <summary>
        /// Indexed by the test method number (0 disk, 1 MIC, 2 Etest, as in AST_Method). It names
        /// the methods both in the "Antibiotic test methods" setting and in the suffix of each
        /// antibiotic result line.
        /// </summary>
        private static readonly string[] s_testMethodNames = { "DISK", "MIC", "ETEST" };

        /// <summary>
        /// Writes the configuration to config.ConfigurationFilePath + ConfigurationFileName (UTF-8).
        /// The code list and code dictionary sections are copied from codeSectionsFile, where the
        /// reader and the code screens keep them. Returns false when the file cannot be written.
        /// </summary>
        public static bool SaveConfigurationFile(Type_BacLinkConfiguration config, Type_ImportExportFields[] fields, Criteria[] criteria,
            Type_ImportAntibioticFields[] drugs, string codeSectionsFile)
        {
            // Only IOException and UnauthorizedAccessException are caught and turned into a false
            // return; any other exception reaches the caller.
            try
            {
                // Path and name are joined by plain concatenation, so ConfigurationFilePath must
                // already end with a separator. An existing file is overwritten, and the UTF-8
                // encoding writes no byte order mark.
                using (var sw = new StreamWriter(config.ConfigurationFilePath + config.ConfigurationFileName, false, new UTF8Encoding(false)))
                {
                    // The encoding line is written as the file's first line, before any setting.
                    sw.WriteLine(ConfigurationHelper.UTF8EncodingLine);
                    WriteSetting(sw, "BacLink version", "B");
                    WriteSetting(sw, "Laboratory name", config.LaboratoryName);
                    WriteSetting(sw, "Laboratory code", config.LaboratoryCode);
                    WriteSetting(sw, "Country code", config.CountryCode);
                    WriteSetting(sw, "Supplemental data field list", config.SupplementalDataFieldList);

                    // The format comes before the delimiter and the antibiotic lines, whose
                    // reading depends on it.
                    Type_ImportFileStructure importFile = config.ImportFile;
                    WriteSetting(sw, "Data file format", importFile.FileFormat);
                    WriteSetting(sw, "Data file location", importFile.DataFileLocation);
                    WriteSetting(sw, "Data file name", importFile.DataFileName);
                    WriteSetting(sw, "Data table name", importFile.DataTableName);
                    WriteSetting(sw, "Excel start column", importFile.ExcelStartColumn);
                    // Zero means no start row was set, so the line is left out rather than written
                    // as 0; the code pages below follow the same rule.
                    if (importFile.ExcelStartRow != 0)
                        WriteSetting(sw, "Excel start row", importFile.ExcelStartRow.ToString(CultureInfo.InvariantCulture));
                    WriteSetting(sw, "Data file origin", importFile.FileOrigin);
                    if (importFile.CodePage != 0)
                        WriteSetting(sw, "Data file codepage", importFile.CodePage.ToString(CultureInfo.InvariantCulture));
                    // A tab is written as the word TAB because a literal tab would not show in the
                    // "key = value" line. Any other delimiter is written as it is, and an empty
                    // one drops the line.
                    WriteSetting(sw, "Data field delimiter", importFile.FieldDelimiter == "\t" ? "TAB" : importFile.FieldDelimiter);
                    WriteSetting(sw, "Data file header", YesNo(importFile.Header));
                    WriteSetting(sw, "Data single lines", YesNo(importFile.SingleRows));
                    WriteSetting(sw, "Output file location", config.ExportFile.DataFileLocation);
                    WriteSetting(sw, "Output file name", config.ExportFile.DataFileName);

                    WriteSetting(sw, "Specimen date format", config.SpecimenDate.DateFormat);
                    WriteSetting(sw, "Date of birth format", config.BirthDate.DateFormat);

                    WriteSetting(sw, "Male code", config.MaleCodes);
                    WriteSetting(sw, "Female code", config.FemaleCodes);
                    WriteSetting(sw, "Other sex codes", config.OtherSexCodes);
                    WriteSetting(sw, "Unknown sex codes", config.UnknownSexCodes);
                    WriteSetting(sw, "Ignored sex codes", config.IgnoredSexCodes);

                    WriteSetting(sw, "Antibiotic results", YesNo(importFile.HasAntibioticResults));
                    WriteSetting(sw, "Antibiotic guidelines", importFile.TestGuidelines);
                    // Only the first three flags are read, and each true flag adds its method
                    // name; for example {true, false, true} gives "DISK,ETEST". A null array omits
                    // the line, and all-false flags give an empty value that WriteSetting also
                    // omits.
                    if (importFile.MethodTested != null)
                        WriteSetting(sw, "Antibiotic test methods", string.Join(",", Enumerable.Range(0, Math.Min(importFile.MethodTested.Length, 3))
                            .Where(i => importFile.MethodTested[i]).Select(i => s_testMethodNames[i])));
                    WriteSetting(sw, "Multiple test methods per line", YesNo(importFile.MultipleMethodsPerLine));
                    // One flag chooses between the two words: VARIABLE when the antibiotic order
                    // can change, FIXED otherwise.
                    WriteSetting(sw, "Antibiotic sequence", importFile.VariableSequence ? "VARIABLE" : "FIXED");
                    WriteSetting(sw, "Disk diffusion codes", config.DiskCodes);
                    WriteSetting(sw, "MIC codes", config.MicCodes);
                    WriteSetting(sw, "Etest codes", config.ETestCodes);
                    WriteSetting(sw, "Ignored test methods", config.IgnoredTestMethods);
                    WriteSetting(sw, "Disk 0 equals 6 mm", YesNo(config.DiskZeroIsSixMM));

                    WriteSetting(sw, "Resistant code", config.ResistantCodes);
                    WriteSetting(sw, "Intermediate code", config.IntermediateCodes);
                    WriteSetting(sw, "Susceptible code", config.SusceptibleCodes);
                    WriteSetting(sw, "Susceptible dose dependent code", config.SusceptibleDoseDependentCodes);
                    WriteSetting(sw, "Non-susceptible code", config.NonSusceptibleCodes);
                    WriteSetting(sw, "Wild type code", config.WildTypeCodes);
                    WriteSetting(sw, "Non-wild type code", config.NonWildTypeCodes);
                    WriteSetting(sw, "Ignored interpretation codes", config.IgnoredInterpretationCodes);
                    WriteSetting(sw, "Beta-lactamase positive", config.BetaPositiveCodes);
                    WriteSetting(sw, "Beta-lactamase negative", config.BetaNegativeCodes);
                    WriteSetting(sw, "Ignored beta-lactamase codes", config.IgnoredBetaLactamaseCodes);
                    // A null code list becomes an empty string, which leaves the guideline line
                    // out.
                    WriteSetting(sw, "CLSI guideline codes", JoinCodes(config.CLSI_GuidelineCodes));
                    WriteSetting(sw, "EUCAST guideline codes", JoinCodes(config.EUCAST_GuidelineCodes));
                    WriteSetting(sw, "SFM guideline codes", JoinCodes(config.SFM_GuidelineCodes));
                    WriteSetting(sw, "Ignored guideline codes", JoinCodes(config.Ignored_GuidelineCodes));

                    WriteSetting(sw, "Dictionary file origin", config.DictionaryFileOrigin);
                    if (config.DictionaryFileCodePage != 0)
                        WriteSetting(sw, "Dictionary file codepage", config.DictionaryFileCodePage.ToString(CultureInfo.InvariantCulture));
                    // A dictionary with no file name gives an empty value, so its line is not
                    // written.
                    WriteSetting(sw, "Location dictionary", DictionaryFile(config.LocationDictionary));
                    WriteSetting(sw, "Specimen dictionary", DictionaryFile(config.SpecimenDictionary));
                    WriteSetting(sw, "Organism dictionary", DictionaryFile(config.OrganismDictionary));
                    WriteSetting(sw, "Antibiotic dictionary", DictionaryFile(config.AntibioticDictionary));

                    // One line per data field. The description is quoted because it may hold
                    // parentheses; a fixed value is written in single quotes.
                    sw.WriteLine();
                    // Starts at 1, so fields[0] is never written; a field with no dbName gets no
                    // line.
                    for (int i = 1; i < fields.Length; i++)
                    {
                        DataField exportField = fields[i].ExportField;
                        Type_ImportNormalFields importField = fields[i].ImportField;
                        if (string.IsNullOrEmpty(exportField.dbName))
                            continue;
                        // A date field puts its date format where other fields put their length.
                        string size = exportField.dbType == "DATE" ? importField.DateField.DateFormat : exportField.dbLength.ToString(CultureInfo.InvariantCulture);
                        // The quoted fixed value is used only when no local column is named; for
                        // example, fixed value ABC with no column is written as 'ABC'.
                        string local = string.IsNullOrEmpty(importField.LocalFieldName) && !string.IsNullOrEmpty(importField.LocalFixedValue)
                            ? "'" + importField.LocalFixedValue + "'"
                            : JoinColumns(importField.LocalFieldName, importField.LocalFieldTwoName, importField.LocalFieldThreeName);
                        sw.WriteLine($"\"{exportField.Description}\" ({exportField.dbName}, {exportField.dbType}, {size}, "
                            + $"{(importField.IncludeInDisplay ? "Display" : "No_Display")}, {(importField.IncludeInExport ? "Export" : "No_Export")}) = {local}");
                    }

                    // Antibiotic columns: each name line comes before its result line, because the
                    // result, MIC modifier and interpretation lines fill the last drug read.
                    sw.WriteLine();
                    // Starts at 1, like the field loop, so drugs[0] is skipped.
                    for (int i = 1; i < drugs.Length; i++)
                    {
                        Type_ImportAntibioticFields drug = drugs[i];
                        // The name line is written only when the first name column is set, so a
                        // drug without one has only its result lines.
                        if (!string.IsNullOrEmpty(drug.DrugNameField))
                            WriteSetting(sw, "Antibiotic name", JoinColumns(drug.DrugNameField, drug.DrugNameTwoField, drug.DrugNameThreeField), true);
                        string specification = string.Empty;
                        if (!string.IsNullOrEmpty(drug.DrugCalnevioCode))
                        {
                            // For example, code AMP with potency 10 and method 0 gives "
                            // (AMP10-DISK)". A method outside 0..2, such as -1 when the record
                            // names the method, gives " (AMP10)".
                            specification = drug.DrugCalnevioCode + drug.DrugCalnevioPotency;
                            if (drug.DrugTestMethod >= 0 && drug.DrugTestMethod < s_testMethodNames.Length)
                                specification += "-" + s_testMethodNames[drug.DrugTestMethod];
                            specification = " (" + specification + ")";
                        }
                        // The result line is written even when the result column is empty, so each
                        // drug from index 1 on leaves a result line in the file.
                        sw.WriteLine("Antibiotic result" + specification + " = " + drug.DrugResultField);
                        // The MIC modifier and interpretation lines are left out when their column
                        // names are empty.
                        WriteSetting(sw, "Antibiotic MIC modifier", drug.DrugMicModifierFieldName);
                        WriteSetting(sw, "Antibiotic interpretation", drug.DrugQualResultField);
                    }

                    // Code list and code dictionary sections, as kept in the temporary file
                    if (File.Exists(codeSectionsFile))
                    {
                        sw.WriteLine();
                        // The lines are copied unchanged; when the file does not exist, the whole
                        // section is skipped.
                        foreach (string line in File.ReadAllLines(codeSectionsFile))
                            sw.WriteLine(line);
                    }

                    // The export filter comes last: every line after its header is a criterion.
                    sw.WriteLine();
                    sw.WriteLine("[Export filter]");
                    // Written as TRUE or FALSE; TRUE means an isolate needs to meet only one of
                    // the criteria.
                    sw.WriteLine("Isolates satisfy at least one of the criteria = " + (config.ExportFile.FilterOrCriteria ? "TRUE" : "FALSE"));
                    // A null criteria array writes only the filter header and the TRUE/FALSE line;
                    // index 0 is skipped.
                    for (int c = 1; c < (criteria?.Length ?? 0); c++)
                    {
                        int fieldNumber = criteria[c].VariableFieldNumber;
                        // A criterion whose field number is 0 or lies outside the fields array is
                        // dropped instead of throwing.
                        if (fieldNumber <= 0 || fieldNumber >= fields.Length)
                            continue;
                        // The line starts with the field's dbName, and a criterion that leaves
                        // isolates out ends with two spaces and "(Exclude)".
                        sw.WriteLine(fields[fieldNumber].ExportField.dbName + " = " + CriteriaValue(criteria[c], fields[fieldNumber].ExportField) + (criteria[c].ExcludeIsolate ? "  (Exclude)" : string.Empty));
                    }
                }
                return true;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                // The message shows the full target path, a blank line, then the exception text.
                MessageBox.Show(config.ConfigurationFilePath + config.ConfigurationFileName + "\r\n\r\n" + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// A null or empty value omits the whole line, unless writeEmpty asks for "key = " with
        /// nothing after it.
        /// </summary>
        private static void WriteSetting(StreamWriter sw, string key, string value, bool writeEmpty = false)
        {
            if (writeEmpty || !string.IsNullOrEmpty(value))
                sw.WriteLine(key + " = " + value);
        }

        /// <summary>
        /// Yes/no settings are written in capitals.
        /// </summary>
        private static string YesNo(bool value) => value ? "YES" : "NO";

        /// <summary>
        /// Codes are joined with commas and no spaces.
        /// </summary>
        private static string JoinCodes(List<string> codes) => codes == null ? string.Empty : string.Join(",", codes);

        /// <summary>
        /// Joining stops at the first empty column, so ("A", "B", null) gives "A+++B" and ("A", "",
        /// "C") gives only "A".
        /// </summary>
        private static string JoinColumns(params string[] columns)
            => string.Join(MultipleFieldConfigurationFileDelimiter, columns.TakeWhile(c => !string.IsNullOrEmpty(c)));

        /// <summary>
        /// The folder and file name are joined by concatenation, so DictFilePath must end with a
        /// separator.
        /// </summary>
        private static string DictionaryFile(DictionaryInfo dictionary)
            => string.IsNullOrEmpty(dictionary.DictFileName) ? string.Empty : dictionary.DictFilePath + dictionary.DictFileName;

        /// <summary>
        /// The value of a criterion line: "start-end" for an age range, "start - end" (dd MMM yyyy)
        /// for a date range, else the codes separated by commas (English specimen codes). The
        /// caller adds "  (Exclude)" for a criterion that leaves out the isolates it matches.
        /// </summary>
        private static string CriteriaValue(Criteria criteria, DataField field)
        {
            // Dates use the invariant culture: a two-digit day, an English month abbreviation and
            // a four-digit year, with " - " between start and end.
            if (field.dbType == "DATE")
                return criteria.StartDate.ToString("dd MMM yyyy", CultureInfo.InvariantCulture) + " - " + criteria.EndDate.ToString("dd MMM yyyy", CultureInfo.InvariantCulture);
            if (field.dbName == CommonFields.Origin.Age)
                return criteria.StartAge + "-" + criteria.EndAge;
            // Specimen types come from the English display text; blanks are trimmed and empty
            // parts dropped, so " BL, UR ," gives "BL,UR".
            if (field.dbName == CommonFields.Specimen.SpecimenType)
                return string.Join(",", (criteria.DisplayTextEnglish ?? string.Empty).Split(',').Select(s => s.Trim()).Where(s => s.Length > 0));
            // Other criteria keep their values tab-separated; "A\tB\t" is written as "A,B".
            return string.Join(",", (criteria.TextValues ?? string.Empty).Split('\t').Where(s => s.Length > 0));
        }
    }
}
