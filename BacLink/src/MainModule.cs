using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// BacLink's application routines: start-up defaults, error reports, file dialogs, encodings
    /// and the shared helpers of the screens.
    /// </summary>
    internal static class MainModule
    {
        private const string ModuleName = "MainModule";
        private static readonly string s_lineOfDashes = new string('-', 100);

        /// <summary>
        /// Sets the program's folders and reads the country table. The code and data folders sit
        /// beside the program; temporary files go to the user's temporary folder.
        /// </summary>
        internal static void SetupDefaults()
        {
            Globals.ApplicationPath = FixPath(AppDomain.CurrentDomain.BaseDirectory);
            Globals.ApplicationCodePath = FixPath(Globals.ApplicationPath + "Codes");
            Globals.ApplicationDataPath = FixPath(Globals.ApplicationPath + "Data");
            // The machine's BacLink files (the master code dictionaries, the format presets' code
            // files) ship with the code tables
            Globals.ApplicationMachinePath = Globals.ApplicationCodePath;
            Globals.TemporaryFilesPath = FixPath(Path.GetTempPath());
            Globals.BaclinkConfig.ConfigurationFilePath = Globals.ApplicationPath;
            CodeLookup.LoadCountryTable(Globals.ApplicationCodePath, ref Globals.CountriesTable);
            LoadCalnevioCodes();
            Globals.DoubleByteSystem = Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage).IsSingleByte == false;
            Globals.InputDataStartDate = DateTime.Today;
            Globals.InputDataEndDate = DateTime.Today;
        }

        /// <summary>
        /// Reads the CALNEVIO codes that local codes are matched against: the specimen list (with
        /// the list positions of each specimen type number), the organisms and the antibiotics.
        /// Slot 0 of the specimen and organism arrays is unused.
        /// </summary>
        internal static void LoadCalnevioCodes()
        {
            LoadCalnevioSpecimens();

            Organism[] commonOrganisms = null;
            DataTable allOrganisms = null;
            if (CodeLookup.LoadOrganismLists(ref commonOrganisms, ref allOrganisms))
            {
                Globals.CalnevioOrganisms = new[] { new Type_CalnevioOrganism() }.Concat(allOrganisms.Rows.Cast<DataRow>().Select(r => new Type_CalnevioOrganism
                {
                    CalnevioOrganismCode = r[CodeLookup.OrganismColumns.OrgCode].ToString(),
                    CalnevioOrganismName = r[CodeLookup.OrganismColumns.Organism].ToString(),
                    CalnevioOrganismType = r[CodeLookup.OrganismColumns.Gram].ToString(),
                    CalnevioOrganismStatus = r[CodeLookup.OrganismColumns.Status].ToString(),
                    CalnevioOrganismCommon = r[CodeLookup.OrganismColumns.Common].ToString() == "X"
                })).ToArray();
            }
            CodeLookup.LoadAntibiotics(Globals.ApplicationCodePath, ref Globals.AntibioticsTable);
        }

        // The specimen list and the positions of each specimen type number in it.
        internal static void LoadCalnevioSpecimens()
        {
            // Specimen names in the language of the messages (BacLink has no setting of its own for them)
            SpecimenTranslator.SetSpecimenLanguage(Properties.Settings.Default.MessagesCultureCode);
            Globals.CalnevioSpecimens = SpecimenTranslator.GenerateExternalSpecimenList(Globals.BaclinkConfig.CountryCode ?? string.Empty, Globals.ApplicationPath + "Language" + Path.DirectorySeparatorChar);
            Globals.SpecimenTypeNumberListPositions = Enumerable.Range(1, Globals.CalnevioSpecimens.Length - 1)
                .GroupBy(i => int.Parse(Globals.CalnevioSpecimens[i].SpecimenTypeNumber, CultureInfo.InvariantCulture))
                .ToDictionary(g => g.Key, g => g.ToList());
        }

        /// <summary>
        /// Writes an error report to ErrorLog_yyyyMMdd_HHmm.txt in the program folder and shows it.
        /// With showAlert the dialog asks whether to cancel: the user may stop the current work: ifUserCancel is then set. In batch
        /// mode nothing is shown and the conversion is cancelled.
        /// </summary>
        internal static void SystemErrorHandler(Exception ex, string subName, string moduleName, bool showAlert, ref bool ifUserCancel)
        {
            SystemErrorHandler(0, $"{ex.Message}\r\n\r\n{s_lineOfDashes}\r\n\r\n{ex.StackTrace}", subName, moduleName, showAlert, ref ifUserCancel);
        }

        internal static void SystemErrorHandler(int errorNumber, string errorMessage, string subName, string moduleName, bool showAlert, ref bool ifUserCancel)
        {
            string str = string.Join("\r\n", new[]
            {
                $"Error number = {errorNumber}", $"Error description = {errorMessage}", string.Empty, $"Subroutine = {subName}",
                $"Program file = {moduleName}"
            });
            if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName))
                str += "\r\n" + $"Configuration file: {Globals.BaclinkConfig.ConfigurationFilePath}{Globals.BaclinkConfig.ConfigurationFileName}";
            string fileName = $"{Globals.ApplicationPath}ErrorLog_{DateTime.Now.ToString("yyyyMMdd_HHmm", CultureInfo.InvariantCulture)}.txt";
            try
            {
                using (var sw = new StreamWriter(fileName, true))
                {
                    sw.WriteLine();
                    sw.WriteLine("ERROR REPORT");
                    sw.WriteLine(str);
                    sw.WriteLine();
                }
            }
            catch (IOException)
            {
            }

            if (Globals.BatchMode)
            {
                Globals.SystemCancelConversion = true;
                return;
            }
            using (var frmErrors = new ErrorDialog(str, fileName, Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName, showAlert))
            {
                DialogResult result = frmErrors.ShowDialog();
                if (showAlert)
                {
                    ifUserCancel = result == DialogResult.OK;
                    if (ifUserCancel)
                        Globals.UserCancelConversion = true;
                    return;
                }
                Globals.SystemCancelConversion = true;
            }
        }

        /// <summary>Ends BacLink: removes its temporary files and closes every window.</summary>
        internal static void CloseApplication(string message)
        {
            if (!string.IsNullOrEmpty(message) && !Globals.BatchMode)
                MessageBox.Show(message);
            FileHelper.CleanUpTemporaryFiles(Globals.TempFiles, Globals.TemporaryFilesPath, true);
            Application.Exit();
        }

        /// <summary>The folder itself when it exists, else the program folder.</summary>
        internal static string UsePath(ref string theSearchPath)
        {
            if (!string.IsNullOrEmpty(theSearchPath) && Directory.Exists(theSearchPath))
                return theSearchPath;
            return Globals.ApplicationPath;
        }

        /// <summary>The folder with a closing separator (an empty folder stays empty).</summary>
        internal static string FixPath(string folderPath)
        {
            return (!string.IsNullOrWhiteSpace(folderPath) && !folderPath.EndsWith(Path.DirectorySeparatorChar.ToString()) && !folderPath.EndsWith("\\"))
                ? folderPath + Path.DirectorySeparatorChar : folderPath;
        }

        /// <summary>
        /// The OEM encoding of the country (country table), else of the system, else code page
        /// 437. A code page of 0 or 1 counts as none.
        /// </summary>
        internal static Encoding WindowsSystemDefaultOemEncoding(string countryCode) =>
            EncodingOrFallback(CodeLookup.LookupDefaultOEMCodePage(Globals.CountriesTable, countryCode), CultureInfo.CurrentCulture.TextInfo.OEMCodePage, 437);

        /// <summary>As WindowsSystemDefaultOemEncoding, for the ANSI code page (else 1252).</summary>
        internal static Encoding WindowsSystemDefaultAnsiEncoding(string countryCode) =>
            EncodingOrFallback(CodeLookup.LookupDefaultANSICodePage(Globals.CountriesTable, countryCode), CultureInfo.CurrentCulture.TextInfo.ANSICodePage, 1252);

        private static Encoding EncodingOrFallback(int codePage, int systemCodePage, int fallbackCodePage) =>
            Encoding.GetEncoding(codePage > 1 ? codePage : systemCodePage > 1 ? systemCodePage : fallbackCodePage);

        /// <summary>
        /// The first characters of a text that fit in a field of the given length, counting two
        /// places for each character that takes two bytes in the system's ANSI code page.
        /// </summary>
        internal static string LeftDoubleByte(string text, int fieldLength)
        {
            if (string.IsNullOrEmpty(text))
                return string.Empty;
            if (!Globals.DoubleByteSystem)
                return Strings.Left(text, fieldLength);
            Encoding ansi = WindowsSystemDefaultAnsiEncoding(Globals.BaclinkConfig.CountryCode);
            int used = 0;
            int i = 0;
            for (; i < text.Length; i++)
            {
                int size = ansi.GetByteCount(text.Substring(i, 1));
                if (used + size > fieldLength)
                    break;
                used += size;
            }
            return text.Substring(0, i);
        }

        /// <summary>
        /// Shows a file-open dialog in initialDirectory (or the program folder) with the given
        /// filter. The chosen folder and file come back in filePath/fileName, the folder also in
        /// initialDirectory; cancel is set when the user closes the dialog without a file.
        /// </summary>
        internal static void FileOpenDialog(ref string filePath, ref string fileName, ref string initialDirectory, string filter, ref bool cancel) =>
            ShowFileDialog(new OpenFileDialog { CheckFileExists = true }, ref filePath, ref fileName, ref initialDirectory, filter, ref cancel);

        /// <summary>
        /// Shows a file-save dialog; as FileOpenDialog. With confirmOverwrite the user is asked
        /// before an existing file is replaced.
        /// </summary>
        internal static void FileSaveDialog(ref string filePath, ref string fileName, ref string initialDirectory, string filter, ref bool cancel, bool confirmOverwrite) =>
            ShowFileDialog(new SaveFileDialog { OverwritePrompt = confirmOverwrite }, ref filePath, ref fileName, ref initialDirectory, filter, ref cancel);

        private static void ShowFileDialog(FileDialog dialog, ref string filePath, ref string fileName, ref string initialDirectory, string filter, ref bool cancel)
        {
            using (dialog)
            {
                dialog.Filter = filter;
                dialog.InitialDirectory = UsePath(ref initialDirectory);
                dialog.FileName = fileName ?? string.Empty;
                cancel = dialog.ShowDialog() != DialogResult.OK;
                if (cancel)
                    return;
                filePath = FixPath(Path.GetDirectoryName(dialog.FileName));
                fileName = Path.GetFileName(dialog.FileName);
                initialDirectory = filePath;
            }
        }

        /// <summary>
        /// Shows the table list for the formats read by table: the sheets of an Excel input file,
        /// the table of an Access file (the callers type the configured one in), the year of a
        /// NARMS file and the date range of a MIKRA file (the Dates button fills it); it is hidden
        /// for other formats. The callers pass the file's folder and name in either order; the one
        /// that is a folder is taken as the folder. With updateTables an Excel file's sheets are read.
        /// </summary>
        internal static void EnableTableName(ref bool resetRows, ref ComboBox tableNameComboBox, ref Label tableNameLabel, ref string first, ref string second, ref bool updateTables)
        {
            bool firstIsFolder = !string.IsNullOrEmpty(first) && (first.EndsWith("\\") || first.EndsWith("/") || Directory.Exists(first));
            string filePath = firstIsFolder ? first : second;
            string fileName = firstIsFolder ? second : first;
            string format = Globals.BaclinkConfig.ImportFile.FileFormat ?? string.Empty;
            bool isExcel = BacLinkInputFileFormats.ExcelFormats.Contains(format);
            bool hasTables = isExcel ? !string.IsNullOrEmpty(fileName) && File.Exists(FixPath(filePath) + fileName)
                : format == BacLinkInputFileFormats.Access || format == BacLinkInputFileFormats.NARMS || format == BacLinkInputFileFormats.MIKRA_Croatia;
            tableNameComboBox.Visible = hasTables;
            tableNameLabel.Visible = hasTables;
            if (!hasTables || !updateTables)
                return;
            tableNameComboBox.Items.Clear();
            if (!isExcel)
                return;
            foreach (string table in ExcelLibrary.GetTableNames(FixPath(filePath), fileName))
                tableNameComboBox.Items.Add(table);
            if (tableNameComboBox.Items.Count > 0)
                tableNameComboBox.SelectedIndex = 0;
            resetRows = true;
        }

        /// <summary>
        /// The default output file name: country code, laboratory code, the input file's name
        /// (and table, when one was chosen) and the extension, e.g. "FRA-LAB1-jan2024.sqlite".
        /// </summary>
        internal static string GenerateDefaultOutputFileName(string countryCode, string laboratoryCode, string inputFileName, string extension, string tableName)
        {
            string name = Path.GetFileNameWithoutExtension(inputFileName ?? string.Empty);
            if (!string.IsNullOrEmpty(tableName))
                name += "_" + tableName;
            foreach (char c in Path.GetInvalidFileNameChars())
                name = name.Replace(c, '_');
            return $"{countryCode}-{laboratoryCode}-{name}{extension}";
        }

        /// <summary>Fills a combo box with the date formats a configuration may use.</summary>
        internal static void LoadDateFormats(ref ComboBox theComboBox, bool addEmptyEntry = false)
        {
            theComboBox.Items.Clear();
            if (addEmptyEntry)
                theComboBox.Items.Add(string.Empty);
            foreach (string format in new[] { "D/M/Y", "M/D/Y", "Y/M/D", "DD/MM/YYYY", "MM/DD/YYYY", "YYYY/MM/DD", "DD-MM-YYYY", "DD.MM.YYYY", "YYYY-MM-DD", "YYYYMMDD", "DDMMYYYY", "DD-MMM-YYYY", "D/M/Y H:M", "M/D/Y H:M", "Y/M/D H:M" })
                theComboBox.Items.Add(format);
        }

        /// <summary>
        /// The default folder and name of a new code list or dictionary file of a field:
        /// "CodeList_" or "CodeDict_", the field name and the laboratory code, in the code folder.
        /// </summary>
        internal static void GetDefaultCodeFileName(ref string fieldName, CodeListDictionaryConfiguration.FormModes codeListOrDictionary, ref string fileFormat, ref string filePath, ref string fileName)
        {
            string prefix = codeListOrDictionary == CodeListDictionaryConfiguration.FormModes.CodeList ? "CodeList_" : "CodeDict_";
            string extension = (fileFormat ?? string.Empty) == DictionaryFileFormats.DBASE ? FileExtensions.dBASE : FileExtensions.Text;
            filePath = Globals.ApplicationCodePath;
            fileName = prefix + modDatabaseRoutines.SmartLowerCase(fieldName ?? string.Empty) + "_" + modDatabaseRoutines.SmartLowerCase(Globals.BaclinkConfig.LaboratoryCode ?? string.Empty) + extension;
        }
    }
}
