using System;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    /// <summary>BacLink's file, field and text helpers.</summary>
    internal static class modDatabaseRoutines
    {
        /// <summary>
        /// Fills slot index of a BacLink field table: where the field is read in the input
        /// (localName, the date format dbFormat of a date field) and what it becomes in the output
        /// (dbName, description fieldName, type, length, code list importDictionary and code dictionary importDisplay).
        /// </summary>
        internal static void DefineBacLinkField(int fieldNum, ref Type_ImportExportFields[] fields, string localName, string fieldName, string dbName,
            string dbType, int dBLength, string dbFormat, ref DictionaryInfo importDictionary, ref DictionaryInfo importDisplay,
            bool includeInDisplay, bool includeInExport, string localFixedValue = "", string calnevioDescription = "")
        {
            ref Type_ImportExportFields field = ref fields[fieldNum];
            field.ImportField.LocalFieldName = localName;
            field.ImportField.LocalFixedValue = localFixedValue;
            // the field list shows (and translates) the field's own description unless the caller names another
            field.ImportField.CalnevioDescription = string.IsNullOrEmpty(calnevioDescription) ? fieldName : calnevioDescription;
            field.ImportField.IncludeInDisplay = includeInDisplay;
            field.ImportField.IncludeInExport = includeInExport;
            field.ImportField.CurrentLocalValue = string.Empty;
            field.ImportField.CurrentCalnevioText = string.Empty;
            field.ImportField.DateField.Initialize();
            field.ImportField.DateField.DateFormat = dbFormat;
            field.ExportField.dbName = dbName;
            field.ExportField.Description = fieldName;
            field.ExportField.dbType = dbType;
            field.ExportField.dbLength = dBLength;
            field.ExportField.CodeList = importDictionary;
            field.ExportField.CodeDictionary = importDisplay;
        }

        /// <summary>Fills slot index of an output field table with a plain field.</summary>
        internal static void DefineDataField(int index, ref DataField[] fields, string name, int length, string type, string description, bool isDrugField)
        {
            fields[index].dbName = ValidateDBaseFieldName(name);
            fields[index].dbLength = length;
            fields[index].dbType = type;
            fields[index].Description = description;
        }

        /// <summary>
        /// True when the file exists. pathIsValid tells a missing file (true) from an empty or
        /// invalid name (false), as BacLink's callers read it; with giveMessage (outside batch
        /// mode) the user is told of an invalid name.
        /// </summary>
        internal static bool FileExists(string filePath, string fileName, ref bool pathIsValid, ref bool giveMessage)
        {
            pathIsValid = !(string.IsNullOrWhiteSpace(fileName) || fileName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0
                || (filePath ?? string.Empty).IndexOfAny(Path.GetInvalidPathChars()) >= 0);
            if (!pathIsValid)
            {
                if (giveMessage && !Globals.BatchMode)
                    MessageBox.Show(filePath + fileName + "\r\n\r\n" + TorroTec.TorroTec_Resources.Resources.ThisIsNotAValidFileName);
                return false;
            }
            return File.Exists(filePath + fileName);
        }

        /// <summary>
        /// Splits a file name with its folder. A name without a folder is placed in defaultPath
        /// (when that folder exists); a rooted name keeps its own folder, ending with a separator.
        /// </summary>
        internal static void ExtractFileNamePath(ref string fileNameAndPath, ref string filePath, ref string fileName, ref string defaultPath)
        {
            if (string.IsNullOrWhiteSpace(fileNameAndPath))
            {
                filePath = string.Empty;
                fileName = string.Empty;
                return;
            }
            int separator = Math.Max(fileNameAndPath.LastIndexOf('\\'), fileNameAndPath.LastIndexOf('/'));
            if (separator >= 0)
            {
                filePath = fileNameAndPath.Substring(0, separator + 1);
                fileName = fileNameAndPath.Substring(separator + 1);
            }
            else if (Directory.Exists(defaultPath))
            {
                filePath = defaultPath;
                fileName = fileNameAndPath;
            }
            else
            {
                filePath = string.Empty;
                fileName = string.Empty;
            }
        }

        /// <summary>Upper-cases the letters a to z only, leaving other characters as they are.</summary>
        internal static string SmartUpperCase(string word)
        {
            if (string.IsNullOrEmpty(word))
                return word;
            char[] letters = word.ToCharArray();
            for (int i = 0; i < letters.Length; i++)
                if (letters[i] >= 'a' && letters[i] <= 'z')
                    letters[i] = (char)(letters[i] - 32);
            return new string(letters);
        }

        /// <summary>Lower-cases the letters A to Z only, leaving other characters as they are.</summary>
        internal static string SmartLowerCase(string word)
        {
            if (string.IsNullOrEmpty(word))
                return word;
            char[] letters = word.ToCharArray();
            for (int i = 0; i < letters.Length; i++)
                if (letters[i] >= 'A' && letters[i] <= 'Z')
                    letters[i] = (char)(letters[i] + 32);
            return new string(letters);
        }

        /// <summary>
        /// A field name that dBASE accepts: punctuation and spaces become underscores, a leading
        /// digit becomes an underscore and the name is cut to ten characters.
        /// </summary>
        internal static string ValidateDBaseFieldName(string theOriginalName)
        {
            string name = (theOriginalName ?? string.Empty).Trim();
            foreach (string c in new[] { "-", ".", ",", "?", " ", ">", "<", "=" })
                name = name.Replace(c, "_");
            name = name.Replace("ø", "o").Replace("Ø", "O").Replace("æ", "a").Replace("Æ", "A");
            if (name.Length > 0 && char.IsDigit(name[0]))
                name = "_" + name.Substring(1);
            return name.Length > 10 ? name.Substring(0, 10) : name;
        }

        /// <summary>
        /// A date read from a spreadsheet cell as text in the given .NET format; any other value
        /// is passed on unchanged.
        /// </summary>
        internal static object ConvertDateToString(object value, string format)
        {
            if (value is DateTime date)
                return date.ToString(format, CultureInfo.InvariantCulture);
            if (value is double oaDate && !string.IsNullOrEmpty(format))
                return DateTime.FromOADate(oaDate).ToString(format, CultureInfo.InvariantCulture);
            return value;
        }

        /// <summary>
        /// The CALNEVIO antibiotic field name of a drug: code, "_", guideline letter (N = CLSI,
        /// E = EUCAST, ...), test method letter (D, M, E) and for disks the potency, e.g. AMP_ND10.
        /// </summary>
        internal static string MakeDrugCodeComplete(string drugCode, string guideline, int testMethod, string potency)
        {
            string guidelineLetter;
            switch ((guideline ?? string.Empty).ToUpperInvariant())
            {
                case "EUCAST": guidelineLetter = "E"; break;
                case "SFM": guidelineLetter = "F"; break;
                case "SRGA": guidelineLetter = "S"; break;
                case "DIN": guidelineLetter = "D"; break;
                case "NEO": guidelineLetter = "T"; break;
                case "BSAC": guidelineLetter = "B"; break;
                case "AFA": guidelineLetter = "A"; break;
                case "OTHER": guidelineLetter = "O"; break;
                default: guidelineLetter = "N"; break;
            }
            string methodLetter = testMethod == 0 ? "D" : testMethod == 1 ? "M" : testMethod == 2 ? "E" : string.Empty;
            string shortPotency = testMethod == 0 ? (potency ?? string.Empty).Replace(".", "_").Trim() : string.Empty;
            return ValidateDBaseFieldName(drugCode + "_" + guidelineLetter + methodLetter + shortPotency);
        }
    }

    /// <summary>BacLink's older file routines (formerly on ADO).</summary>
    internal static class modDatabaseRoutinesADO
    {
        /// <summary>
        /// Copies a text file whose lines end with a bare carriage return into outputFileName in
        /// outputPath, with CR-LF line ends, so it can be read line by line.
        /// </summary>
        internal static void ConvertFile_CarriageReturns(string inputPath, string inputFileName, string outputPath, string outputFileName)
        {
            string text = File.ReadAllText(inputPath + inputFileName, System.Text.Encoding.Default);
            text = text.Replace("\r\n", "\n").Replace("\r", "\n").Replace("\n", "\r\n");
            File.WriteAllText(outputPath + outputFileName, text, System.Text.Encoding.Default);
        }

        internal static void ConvertFile_CarriageReturns(ref string inputPath, ref string inputFileName, ref string outputPath, ref string outputFileName)
        {
            ConvertFile_CarriageReturns(inputPath, inputFileName, outputPath, outputFileName);
        }
    }
}
