/*
 * Starts the desktop program and decides whether it runs interactively or as an unattended
 * command-line job. Main loads the saved settings, the institution paths and the code tables in a
 * fixed order. It then either shows the main window or reads args[1] as a job name, or as a macro
 * or report file, and sends the remaining arguments to one of the Run* helpers or export
 * libraries. The helpers read their inputs from shared Globals state, and every job ends in
 * CloseApplication, which cleans up the session and exits the process with a batch exit code.
 * Because of that exit, a helper that returns has failed, and its caller reports a configuration
 * problem.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization.Json;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using LibraryResources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Static entry class; its members share state only through Globals and
    /// Properties.Settings.Default, so the order of the startup calls in Main matters.
    /// </summary>
    internal static partial class CALNEVIO_Main
    {
        /// <summary>
        /// Entry point. All real work happens inside the outer try, so that an uncaught exception
        /// is turned into a process exit code instead of a crash dialog.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            // Visual styles and text rendering have to be set before any form or message box is
            // created, and later steps can show either.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            try
            {
                // Timing starts here and is disposed after the code tables and translations load,
                // so the measurement covers startup up to the main window or the batch job.
                IDisposable startupMeasure = ReportPerformance.Measure("startup");
                // A process started as a macro worker has MacroProcessReport.Current set after
                // this call; the worker skips loading and upgrading user settings, so it runs only
                // on the values it was given.
                MacroProcessReport.InitializeWorker();

                if (MacroProcessReport.Current == null)
                    SettingsTransaction.LoadLocked(Properties.Settings.Default);
                // The upgrade copies settings forward from an earlier install once;
                // UpgradeSystemSettings clears the flag so later launches skip it.
                if (MacroProcessReport.Current == null && Properties.Settings.Default.UpgradeSettings)
                    UpgradeSystemSettings();

                string[] args = Environment.GetCommandLineArgs();
                // EPPlus 8 needed its license context set here before any ExcelPackage was created;
                // the EPPlus 4.5 this build uses has no license setting.

                string macroPath = string.Empty;
                string macroFileName = string.Empty;
                FileNameInfo[] dataFiles = Array.Empty<FileNameInfo>();
                AnalysisExportFiles exportFiles = default(AnalysisExportFiles);
                Criteria[] criteria = Array.Empty<Criteria>();
                ReportComponent[] reportComponents = Array.Empty<ReportComponent>();
                bool[] reportComponentsSelected = Array.Empty<bool>();

                // LoadApplicationSettings reads into the Laboratory object, so the object has to
                // exist before the call.
                Globals.Laboratory = new LaboratoryInfo();
                modMiscellaneous.LoadApplicationSettings();

                bool institutionsFlag = false;
                // When Institutions.INI exists beside the program, the entry picked by
                // currentInstitution replaces the current data, output and macro folders. An empty
                // list leaves the folders from the settings in place.
                if (modDatabaseTools.FileExists(Globals.ApplicationPath, "Institutions.INI", false, ref institutionsFlag))
                {
                    InstitutionPaths[] institutionPaths = Array.Empty<InstitutionPaths>();
                    int currentInstitution = -1;
                    modMiscellaneous.ReadInstitutionINIFile(ref institutionPaths, ref currentInstitution, "Institutions.INI");
                    if (institutionPaths.Count() > 0)
                    {
                        Globals.s_applicationDataPathCurrent = institutionPaths[currentInstitution].DataPath;
                        Globals.s_applicationOutputPathCurrent = institutionPaths[currentInstitution].OutputPath;
                        Globals.s_applicationMacroPathCurrent = institutionPaths[currentInstitution].MacrosPath;
                    }
                }
                // Runs after the institution paths are set, so paths given to a macro worker take
                // precedence over both the settings and the INI file.
                MacroProcessReport.ApplyWorkerPaths();

                // args[0] from GetCommandLineArgs is the program path, so args[1] is the job name.
                // The comparison is case-insensitive because the argument is upper-cased and the
                // CommandLineModes values are all upper case.
                if (args.Length > 1)
                {
                    switch (String_Ext.NullSafeUpperInvariant(args[1]) ?? "")
                    {
                        case CommandLineModes.Encrypt:
                        case CommandLineModes.GARRARIX:
                        case CommandLineModes.EARS_Net:
                        case CommandLineModes.EARS_Vet:
                        case CommandLineModes.WHO_Individual:
                        case CommandLineModes.WHO_Candida:
                        case CommandLineModes.AntibiogramWord:
                        case CommandLineModes.WHO_Fungal:
                        case CommandLineModes.DalmeRix:
                        case CommandLineModes.INFECT_AMR:
                        case CommandLineModes.PAHO:
                        case CommandLineModes.WHO_GLASS:
                        case CommandLineModes.CALSAZA_Deprecated:
                        case CommandLineModes.AMRIS:
                        case CommandLineModes.EpidemiologyWordExport:
                        case CommandLineModes.QUARIVAN_WordExport:
                        case CommandLineModes.PapuaNewGuineaWordExport:
                        case CommandLineModes.CYRETIX:
                        case CommandLineModes.DataQualityWordExport:
                        case CommandLineModes.CALTELIO:
                        case CommandLineModes.CALTELIO_NoReport:
                        case CommandLineModes.TelviRen_ModelA_Export:
                        case CommandLineModes.TelviRen_ModelB_Export:
                            // Naming a known job always turns batch mode on, even if its later
                            // arguments turn out to be invalid; those are checked after the code
                            // files load.
                            Globals.s_batchMode = true;
                            break;
                        // RESET_PREFERENCES restores the default preferences and reloads them; it
                        // leaves batch mode off here, so startup continues to the main window.
                        case CommandLineModes.ResetPreferences:
                            ResetSystemSettings();
                            modMiscellaneous.LoadApplicationSettings();
                            break;
                        // Any other first argument is read as a path to a macro or report file,
                        // resolved against the default macro folder when relative. Batch mode is
                        // on only if that file exists; otherwise the argument is ignored and the
                        // main window opens.
                        default:
                            modDatabaseTools.ExtractFileNamePath(args[1], ref macroPath, ref macroFileName, UsePath(ref Globals.s_applicationMacroPathDefault));
                            bool macroFlag = false;
                            Globals.s_batchMode = modDatabaseTools.FileExists(macroPath, macroFileName, false, ref macroFlag);
                            break;
                    }

                    // Optional TODAY=<date> second argument; the prefix match is case-insensitive.
                    // The value must split into exactly two parts on '=' and parse as a date in
                    // the current culture, and only its date part is kept. Any other form is
                    // silently ignored.
                    if (args.Count() > 2 && String_Ext.NullSafeUpperInvariant(args[2]).StartsWith(TodayFlag))
                    {
                        string[] todayParts = args[2].Split('=');
                        if (todayParts.Count() == 2 && DateTime.TryParse(todayParts[1], out DateTime asOfDate))
                            Globals.s_clusterRunAsOfDate = asOfDate.Date;
                    }
                }

                // Number of user arguments, excluding the program path; the job cases test this
                // count (for example, EARS-NET needs exactly 7).
                int argumentCount = args.Count() - 1;

                try
                {
                    // Loops until every code table loads. Interactively the user may point to the
                    // code folder and retry as often as they like; answering No shows a warning
                    // and CloseApplication ends the process, so the loop never runs again.
                    while (!ReadCodeFiles())
                    {
                        // A macro worker cannot ask the user anything, so a load failure becomes
                        // an exception that the worker catch below reports on standard error with
                        // exit code 1.
                        if (MacroProcessReport.Current != null)
                            throw new InvalidDataException("The macro worker could not load its captured code files.");

                        if (MessageBox.Show(LibraryResources.DoYouWantToIndicateTheLocationOfTheCodeFiles, LibraryResources.Codes, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            using (SystemConfiguration configurationForm = new SystemConfiguration())
                            {
                                configurationForm.ViewSpecificTab(SystemConfiguration.TabIndexes.FileLocations);
                                configurationForm.ShowDialog();
                            }
                            continue;
                        }

                        modMiscellaneous.WarningMsg(LibraryResources.TheProgramCannotRunWithoutTheCodeFiles, "");
                        CloseApplication("");
                    }

                    // These steps need the code tables already loaded: SetGlobalVariables looks up
                    // code pages in the country table, and the language-dependent globals and
                    // translations follow after it.
                    SetGlobalVariables();
                    modConfigurationRoutines.SetGlobalVariablesWithLanguage();
                    DynamicTranslator.LoadAllDynamicTranslations(Globals.s_applicationLanguagePath);
                }
                catch (Exception ex)
                {
                    // Any failure while loading code files or globals ends a batch job at once
                    // with exit code 1, and the exception message goes to standard error.
                    if (Globals.s_batchMode)
                    {
                        Globals.s_batchModeExitCode = 1;
                        CloseApplication(ex.Message);
                        return;
                    }

                    // Interactively, the stored folder settings are reset to their defaults and
                    // saved, so the next start does not fail on the same bad paths; the user is
                    // then told to restart.
                    modMiscellaneous.SetDefaultApplicationPaths();
                    Properties.Settings.Default.DataPath = Globals.s_applicationDataPathDefault;
                    Properties.Settings.Default.OutputPath = Globals.s_applicationOutputPathDefault;
                    Properties.Settings.Default.MacroPath = Globals.s_applicationMacroPathDefault;
                    Properties.Settings.Default.CodePath = Globals.s_applicationCodePath;
                    Properties.Settings.Default.LanguagePath = Globals.s_applicationLanguagePath;
                    Properties.Settings.Default.DocumentPath = Globals.s_applicationDocumentPath;
                    Properties.Settings.Default.Save();
                    if (!Globals.s_batchMode)
                        MessageBox.Show(LibraryResources.ThereWasAProblemReadingTheSystemSettingsPleaseRestartTheApplication);
                    CloseApplication(LibraryResources.TheSystemSettingsHaveBeenReset);
                }

                if (startupMeasure != null)
                    startupMeasure.Dispose();

                // Interactive run: the main form is shown modally, and when it closes the process
                // exits through CloseApplication. The return is only reached if CloseApplication's
                // own Exit fails.
                if (!Globals.s_batchMode)
                {
                    using (CALNEVIO_MainForm mainForm = new CALNEVIO_MainForm())
                    {
                        mainForm.ShowDialog();
                    }
                    CloseApplication(string.Empty);
                    return;
                }

                // Each batch run starts with a fresh session SQLite database and no leftover batch
                // log from an earlier run.
                bool sessionFlag = false;
                if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite, true, ref sessionFlag))
                    FileSystem.Kill(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
                SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);

                bool logFlag = false;
                if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.CalnevioBatchLogFileSession, false, ref logFlag))
                    FileSystem.Kill(Globals.TemporaryFilesPath + Globals.CalnevioBatchLogFileSession);

                // From here on every case ends the process. The export cases call CloseWhenCreated
                // or CloseApplication only after every check passes. Because those calls exit the
                // process, the ExitWithError(ConfigurationProblem) after each if-block is reached
                // only when a check failed.
                string batchCommand = String_Ext.NullSafeUpperInvariant(args[1]) ?? "";
                switch (batchCommand)
                {
                    case CommandLineModes.Encrypt:
                        RunEncryption(args);
                        break;

                    case CommandLineModes.EARS_Net:
                        // EARS-NET arguments: config file, export code, data year, true/false
                        // option, data file, output file. Relative data and output files are
                        // resolved against the current data folder.
                        if (argumentCount == 7 && LoadBatchConfiguration(args[2]))
                        {
                            FileNameInfo dataFile = ResolveDataFile(args[6]);
                            if (dataFile != null)
                            {
                                string outputFile = ResolveOutputFile(args[7], Globals.s_applicationDataPathCurrent);
                                if (outputFile != null)
                                {
                                    // Export libraries take 1-based file arrays, so slot 0 is left
                                    // null and the single data file sits at index 1.
                                    FileNameInfo[] exportDataFiles = { null, dataFile };
                                    string exportCode = DatabaseHelper.NullSafeString(args[3]);
                                    string dataYearText = DatabaseHelper.NullSafeString(args[4]);
                                    int dataYear = 0;
                                    if (NumericExtensions.TryToInvariantInt(dataYearText, ref dataYear))
                                    {
                                        // The data year must lie between 2025 and the breakpoint
                                        // table's revision year, inclusive; for example, 2024 is
                                        // rejected with an invalid data year message.
                                        if (dataYear < 2025 || dataYear > AMRIE.Library.Constants.BreakpointTableRevisionYear)
                                        {
                                            ExitWithError(LibraryResources.DataYear + " " + LibraryResources.InvalidEntry);
                                        }
                                        else if (bool.TryParse(DatabaseHelper.NullSafeString(args[5]), out bool exportOption))
                                        {
                                            modAnalysisRoutines.EARSNetRoutines.RunExport(DataFileFormats.EARSNetCAESAR, exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), exportCode, exportOption, DateTime.MinValue, DateTime.MinValue, dataYear);
                                            CloseWhenCreated(outputFile);
                                        }
                                    }
                                }
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.WHO_Individual:
                        // WHO_INDIVIDUAL arguments: config file, an unused slot at args[3],
                        // true/false option, numeric value, data file, output file.
                        if (argumentCount == 7 && LoadBatchConfiguration(args[2]))
                        {
                            FileNameInfo dataFile = ResolveDataFile(args[6]);
                            if (dataFile != null)
                            {
                                string outputFile = ResolveOutputFile(args[7], Globals.s_applicationDataPathCurrent);
                                if (outputFile != null)
                                {
                                    FileNameInfo[] exportDataFiles = { null, dataFile };
                                    string exportOptionText = DatabaseHelper.NullSafeString(args[4]);
                                    int exportValue = NumericExtensions.ToInvariantInt(DatabaseHelper.NullSafeString(args[5]));
                                    if (bool.TryParse(exportOptionText, out bool exportOption))
                                    {
                                        WelveTecExports.IndividualExportType.IndividualExport(exportDataFiles, exportOption, exportValue, FolderOf(outputFile), Path.GetFileName(outputFile));
                                        CloseWhenCreated(outputFile);
                                    }
                                }
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.WHO_Candida:
                    case CommandLineModes.WHO_Fungal:
                        // WHO_CANDIDA and WHO_FUNGAL take eight arguments: config file, true/false
                        // option, numeric value, start and end dates as yyyyMMdd, data file,
                        // output file. The config file is located inline here instead of through
                        // LoadBatchConfiguration, so that a missing file gets its own message.
                        if (argumentCount == 8)
                        {
                            string configurationFile = args[2];
                            if (Path.IsPathRooted(configurationFile) && File.Exists(configurationFile))
                            {
                                Globals.s_applicationConfigPath = Path.GetDirectoryName(Path.GetFullPath(configurationFile)) + Path.DirectorySeparatorChar;
                                Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFile));
                            }
                            else if (File.Exists(Globals.s_applicationConfigPath + configurationFile))
                                Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFile));
                            else
                                ExitWithError(LibraryResources.TheFileWasNotFound + string.Format(" \"{0}\"", configurationFile));

                            // ReadConfigurationFile is reached only when the config file was
                            // found, because ExitWithError in the else branch above exits the
                            // process.
                            if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                            {
                                FileNameInfo dataFile = ResolveDataFile(args[7]);
                                if (dataFile != null)
                                {
                                    string outputFile = ResolveOutputFile(args[8], Globals.s_applicationDataPathCurrent);
                                    if (outputFile != null)
                                    {
                                        FileNameInfo[] exportDataFiles = { null, dataFile };
                                        int exportValue = NumericExtensions.ToInvariantInt(DatabaseHelper.NullSafeString(args[4]));
                                        string startDateText = DatabaseHelper.NullSafeString(args[5]);
                                        string endDateText = DatabaseHelper.NullSafeString(args[6]);
                                        if (DateTime.TryParseExact(startDateText, "yyyyMMdd", null, DateTimeStyles.None, out DateTime startDate) &&
                                            DateTime.TryParseExact(endDateText, "yyyyMMdd", null, DateTimeStyles.None, out DateTime endDate))
                                        {
                                            // A start date after the end date prints a message to
                                            // standard error, then falls through to the
                                            // configuration-problem exit below, so the run fails
                                            // with exit code 1.
                                            if (startDate > endDate)
                                            {
                                                Console.Error.WriteLine(LibraryResources.TheEndDateCannotPrecedeTheStartDate);
                                            }
                                            else if (bool.TryParse(DatabaseHelper.NullSafeString(args[3]), out bool exportOption))
                                            {
                                                WelveTecExports.FungalExportType.FungalExport(exportDataFiles, exportOption, exportValue, FolderOf(outputFile), Path.GetFileName(outputFile), startDate, endDate);
                                                CloseWhenCreated(outputFile);
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                ExitWithError(LibraryResources.InvalidConfigurationFile + string.Format(" \"{0}\"", configurationFile));
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.PAHO:
                        // PAHO arguments: config file, true/false option, data file, output file.
                        // It uses the same export routine as EARS-Net with no export code, no date
                        // limits and data year -1.
                        if (argumentCount == 5 && LoadBatchConfiguration(args[2]))
                        {
                            FileNameInfo dataFile = ResolveDataFile(args[4]);
                            if (dataFile != null)
                            {
                                string outputFile = ResolveOutputFile(args[5], Globals.s_applicationDataPathCurrent);
                                if (outputFile != null)
                                {
                                    FileNameInfo[] exportDataFiles = { null, dataFile };
                                    if (bool.TryParse(DatabaseHelper.NullSafeString(args[3]), out bool exportOption))
                                    {
                                        modAnalysisRoutines.EARSNetRoutines.RunExport(DataFileFormats.PAHO_ReLAVRA, exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), string.Empty, exportOption, DateTime.MinValue, DateTime.MinValue, -1);
                                        CloseWhenCreated(outputFile);
                                    }
                                }
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.WHO_GLASS:
                        // GLASS arguments: config file, reporting year above 1900, data set number
                        // 1 to 99, true/false option, data file and two output files. Data set 7
                        // becomes the label "DS7".
                        if (argumentCount == 8 && LoadBatchConfiguration(args[2]))
                        {
                            FileNameInfo dataFile = ResolveDataFile(args[6]);
                            if (dataFile != null)
                            {
                                string firstOutputFile = ResolveOutputFile(args[7], Globals.s_applicationDataPathCurrent);
                                if (firstOutputFile != null)
                                {
                                    string secondOutputFile = ResolveOutputFile(args[8], Globals.s_applicationDataPathCurrent);
                                    if (secondOutputFile != null &&
                                        int.TryParse(DatabaseHelper.NullSafeString(args[3]), out int reportingYear) && reportingYear > 1900 &&
                                        int.TryParse(DatabaseHelper.NullSafeString(args[4]), out int dataSetNumber) && dataSetNumber > 0 && dataSetNumber < 100 &&
                                        bool.TryParse(DatabaseHelper.NullSafeString(args[5]), out bool exportOption))
                                    {
                                        FileNameInfo[] exportDataFiles = { null, dataFile };
                                        // GLASS first builds its analysis macros and report from
                                        // the data file, then writes both outputs from them;
                                        // success requires both output files to exist afterwards.
                                        GLASS.Library.MacroPreparation.AnalysisFiles analysisFiles = GLASS.Library.MacroPreparation.CreateReportAndMacros(exportDataFiles, GLASS.Library.MacroTemplates.AllMacros);
                                        GLASS.Output.RunExport(exportDataFiles, analysisFiles, reportingYear, firstOutputFile, secondOutputFile, string.Format("DS{0}", dataSetNumber), exportOption, new DateTime(0L), new DateTime(0L), -1, false);
                                        if (File.Exists(firstOutputFile) && File.Exists(secondOutputFile))
                                            CloseApplication(string.Empty);
                                        else
                                            ExitWithError(LibraryResources.NoRecordsWereFound);
                                    }
                                }
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.DalmeRix:
                    case CommandLineModes.CALSAZA_Deprecated:
                        // DALMERIX and CALSAZA take 6 to 9 arguments: config file, two true/false
                        // options, data file, output file, then optional extras chosen by count.
                        // With 7, a facility code follows; with 8, a report month and year; with
                        // 9, a facility code, month and year.
                        if (new[] { 6, 7, 8, 9 }.Contains(argumentCount) && LoadBatchConfiguration(args[2]) &&
                            bool.TryParse(DatabaseHelper.NullSafeString(args[3]), out bool firstOption) &&
                            bool.TryParse(DatabaseHelper.NullSafeString(args[4]), out bool secondOption))
                        {
                            DateTime reportMonth = DateTime.MinValue;
                            // Stays at the do-not-override value unless a facility code argument
                            // is given. A given code must be 1000 to 99999, so 999 or 100000 ends
                            // the run.
                            int facilityCode = DalmeRix.Library.CommonRoutines.DoNotOverrideFacilityCode;
                            switch (argumentCount)
                            {
                                case 7:
                                    if (!int.TryParse(args[7], out facilityCode) || facilityCode < 1000 || facilityCode > 99999)
                                        ExitWithError(LibraryResources.ConfigurationProblem);
                                    break;
                                case 8:
                                    // With no month and year given, reportMonth stays
                                    // DateTime.MinValue.
                                    reportMonth = ParseReportMonth(args[7], args[8]);
                                    break;
                                case 9:
                                    if (!int.TryParse(args[7], out facilityCode) || facilityCode < 1000 || facilityCode > 99999)
                                        ExitWithError(LibraryResources.ConfigurationProblem);
                                    reportMonth = ParseReportMonth(args[8], args[9]);
                                    break;
                            }

                            FileNameInfo dataFile = ResolveDataFile(args[5]);
                            if (dataFile != null)
                            {
                                string outputFile = ResolveOutputFile(args[6], Globals.s_applicationDataPathCurrent);
                                if (outputFile != null)
                                {
                                    FileNameInfo[] exportDataFiles = { null, dataFile };
                                    DalmeRix.Library.CommonRoutines.RunExport(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), reportMonth, firstOption, secondOption, facilityCode);
                                    CloseWhenCreated(outputFile);
                                }
                            }
                        }
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.EpidemiologyWordExport:
                        // The Word report jobs get the whole argument array and parse it
                        // themselves; at least four user arguments are required. If the call
                        // returns without exiting, the configuration-problem exit follows.
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.EpidemiologyReport.GenerateReportBatchMode(args, true);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.AntibiogramWord:
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.AntibiogramWord.GenerateReportBatchMode(args, true);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.DataQualityWordExport:
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.DataQualityReport.GenerateReportBatchMode(args, true);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.QUARIVAN_WordExport:
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.QUARIVAN_EpidemiologyReport.GenerateReportBatchMode(args, true);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.PapuaNewGuineaWordExport:
                        // Unlike the other Word report cases, this case and the CYRETIX case have no
                        // error exit after them, so fewer than four arguments, or a generator that
                        // returns, leads to the final CloseApplication with exit code 0.
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.MIMETIA_EpidemiologyReport.GenerateReportBatchMode(args, true);
                        break;

                    case CommandLineModes.CYRETIX:
                        if (argumentCount >= 4)
                            EPI_DQ_ReportLibrary.CYRETIX_EpidemiologyReport.GenerateReportBatchMode(args, true);
                        break;

                    case CommandLineModes.CALTELIO:
                    case CommandLineModes.CALTELIO_NoReport:
                        // The same helper serves both EGASP jobs; only CALTELIO asks it to create
                        // the report as well.
                        RunEgaspExport(args, argumentCount, batchCommand == CommandLineModes.CALTELIO);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.TelviRen_ModelA_Export:
                    case CommandLineModes.TelviRen_ModelB_Export:
                        RunPrilaLiaExport(args, argumentCount);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.EARS_Vet:
                        RunEarsVetExport(args, argumentCount);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.AMRIS:
                        RunAmrisExport(args, argumentCount);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.INFECT_AMR:
                        RunInfectAmrExport(args, argumentCount);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    case CommandLineModes.GARRARIX:
                        RunGarrarixExport(args, argumentCount);
                        ExitWithError(LibraryResources.ConfigurationProblem);
                        break;

                    default:
                        // Macro and report runs need the analysis globals reset to their defaults
                        // before the file is read.
                        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                        // A worker continues cluster numbering from the offset it was given; a
                        // standalone run starts at 0.
                        Globals.s_saTScanClusterCount = MacroProcessReport.Current?.ClusterOffset ?? 0;

                        // The last four characters of the upper-cased file name pick the run type,
                        // so the comparison ignores case. A name matching neither extension breaks
                        // out and exits with code 0 without running anything.
                        string extension = Strings.Right(String_Ext.NullSafeUpperInvariant(macroFileName), 4) ?? "";
                        if (extension == (FileExtensions.Macro.ToUpperInvariant() ?? ""))
                        {
                            string runName = "BATCH_MODE";
                            bool macroOption = false;
                            string macroText = "";
                            bool runningAsWorker = MacroProcessReport.Current != null;
                            bool runOption = true;
                            OutputModes outputMode = OutputModes.NotSet;
                            MacroProcessReport.WorkerContext worker = MacroProcessReport.Current;
                            // A standalone run uses minimums of 20 isolates and 20 percent with
                            // the non-resistant option off; a worker takes all three from its
                            // context.
                            int minimumIsolates = worker == null ? 20 : worker.MinimumIsolates;
                            int minimumPercentage = worker == null ? 20 : worker.MinimumPercentage;
                            bool nonResistant = worker == null ? false : worker.NonResistant;

                            bool macroSucceeded = modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref runName, ref macroPath, ref macroFileName, ref macroOption, ref macroText, ref runningAsWorker, ref runOption, ref dataFiles, ref criteria, ref outputMode, ref exportFiles, -1, false, -1, minimumIsolates, minimumPercentage, nonResistant, default(DateTime), default(DateTime));
                            // The worker is told whether the macro succeeded before the process
                            // exits; without a worker context this call is reached as well.
                            MacroProcessReport.CompleteWorker(macroSucceeded);
                        }
                        else if (extension == (FileExtensions.Report.ToUpperInvariant() ?? ""))
                        {
                            // Report components are used as a 1-based array: slot 0 stays empty
                            // and the single report file goes in slot 1, marked as selected.
                            reportComponents = new ReportComponent[2];
                            reportComponentsSelected = new bool[2];
                            reportComponents[1].ComponentFilePath = macroPath;
                            reportComponents[1].ComponentFileName = macroFileName;
                            reportComponentsSelected[1] = true;

                            string runName = "BATCH_MODE";
                            OutputModes outputMode = OutputModes.NotSet;
                            bool firstReportOption = true;
                            bool secondReportOption = true;
                            int reportValue = 0;
                            modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref runName, ref macroPath, macroFileName, ref reportComponents, ref reportComponentsSelected, ref dataFiles, ref criteria, ref outputMode, ref exportFiles, ref firstReportOption, ref secondReportOption, ref reportValue, -1, false, default(DateTime), default(DateTime), -1, false, 20, 20, false, 0);

                            // After a report run the session database is removed here, before
                            // CloseApplication's general cleanup.
                            if (File.Exists(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite))
                                File.Delete(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
                        }
                        break;
                }

                // Normal end of a batch run that did not exit earlier; exit code 0 unless
                // something set s_batchModeExitCode.
                CloseApplication(string.Empty);
            }
            catch (Exception ex) when (!string.IsNullOrWhiteSpace(Environment.GetEnvironmentVariable("CALNEVIO_MACRO_WORKER")))
            {
                Console.Error.WriteLine("CALNEVIO macro worker failed: " + ex?.ToString());
                Environment.Exit(1);
            }
            catch (Exception ex)
            {
                bool errorHandled = false;
                modMiscellaneous.SystemErrorHandler(ex, "Main", "CALNEVIO_Main", Globals.s_batchMode, ref errorHandled, false);
                // Exit codes: 3 when the output destination is in use, 4 when a shared resource is
                // busy, 1 for any other error. The exception message is written to standard error
                // by CloseApplication.
                Globals.s_batchModeExitCode = ex is OutputDestinationInUseException ? 3 : ex is SharedResourceBusyException ? 4 : 1;
                CloseApplication(ex.Message);
            }
        }

        /// <summary>
        /// ENCRYPT job: writes a protected copy of a data file using the user's protection
        /// settings. A relative input or output path is joined to the current data folder by plain
        /// string concatenation.
        /// </summary>
        private static void RunEncryption(string[] args)
        {
            modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

            string inputPath = string.Empty;
            string inputFile = string.Empty;
            string inputName = string.Empty;
            string outputPath = string.Empty;
            string outputFile = string.Empty;
            string outputName = string.Empty;

            // args.Length - 1 is the user argument count; ENCRYPT on its own (count 1) has no
            // input file and fails.
            switch (args.Length - 1)
            {
                case 1:
                    ExitWithError(LibraryResources.ConfigurationProblem);
                    break;
                case 2:
                    inputFile = args[2];
                    if (!Path.IsPathRooted(inputFile))
                        inputFile = Path.GetFullPath(Globals.s_applicationDataPathCurrent + inputFile);
                    if (!File.Exists(inputFile))
                        ExitWithError(LibraryResources.TheFileWasNotFound);

                    // With no output name given, the first free name beside the input is used: for
                    // data.sqlite, data_ENC_1.sqlite is tried first, then data_ENC_2.sqlite and so
                    // on, until no file of that name exists.
                    int suffix = 1;
                    do
                    {
                        outputFile = string.Format("{0}\\{1}_ENC_{2}{3}", Path.GetDirectoryName(inputFile), Path.GetFileNameWithoutExtension(inputFile), suffix, Path.GetExtension(inputFile));
                        suffix++;
                    }
                    while (File.Exists(outputFile));
                    break;
                // Three or more arguments: args[3] is the output file and anything after it is
                // ignored. The output file may already exist.
                default:
                    inputFile = args[2];
                    if (!Path.IsPathRooted(inputFile))
                        inputFile = Path.GetFullPath(Globals.s_applicationDataPathCurrent + inputFile);
                    outputFile = args[3];
                    if (!Path.IsPathRooted(outputFile))
                        outputFile = Path.GetFullPath(Globals.s_applicationDataPathCurrent + outputFile);
                    if (!File.Exists(inputFile))
                        ExitWithError(LibraryResources.TheFileWasNotFound);
                    break;
            }

            // Each path is split into folder and file name for the protection routine, with the
            // default data folder used when a path has no folder.
            modDatabaseTools.ExtractFileNamePath(inputFile, ref inputPath, ref inputName, UsePath(ref Globals.s_applicationDataPathDefault));
            modDatabaseTools.ExtractFileNamePath(outputFile, ref outputPath, ref outputName, UsePath(ref Globals.s_applicationDataPathDefault));
            modAnalysisRoutines.ProtectDataFileWithUserSettings(inputPath, inputName, outputPath, outputName);
            CloseApplication(string.Empty);
        }

        /// <summary>
        /// EGASP arguments: config file, Excel template, report file, start and end dates as
        /// yyyyMMdd, then one or more data files. Relative template and report paths are joined to
        /// the current output folder. Every early return leaves the caller to exit with a
        /// configuration problem.
        /// </summary>
        private static void RunEgaspExport(string[] args, int argumentCount, bool createReport)
        {
            if (argumentCount < 7 || !LoadBatchConfiguration(args[2]))
                return;

            string templateFile = args[3];
            if (!Path.IsPathRooted(templateFile))
                templateFile = Globals.s_applicationOutputPathCurrent + templateFile;
            // The template must exist and pass the EGASP template check; otherwise the run ends,
            // showing the resolved template path on a second line.
            if (!File.Exists(templateFile) || !CALTELIO.Export.CheckExcelInputTemplate(templateFile))
                ExitWithError(LibraryResources.YouMustChooseAnEgaspExcelTemplateFile + "\r\n" + templateFile);

            string reportFile = args[4];
            if (!Path.IsPathRooted(reportFile))
                reportFile = Globals.s_applicationOutputPathCurrent + reportFile;

            string startDateText = DatabaseHelper.NullSafeString(args[5]);
            string endDateText = DatabaseHelper.NullSafeString(args[6]);
            if (!DateTime.TryParseExact(startDateText, "yyyyMMdd", null, DateTimeStyles.None, out DateTime startDate) ||
                !DateTime.TryParseExact(endDateText, "yyyyMMdd", null, DateTimeStyles.None, out DateTime endDate))
                return;

            if (startDate > endDate)
            {
                Console.Error.WriteLine(LibraryResources.TheEndDateCannotPrecedeTheStartDate);
                return;
            }

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 7);
            CALTELIO.Export.ExportToEGASP(exportDataFiles, startDate, endDate, FolderOf(templateFile), Path.GetFileName(templateFile), FolderOf(reportFile), Path.GetFileName(reportFile), createReport);
            // The export writes into the template, so success is judged by the template file still
            // existing; the report file is not checked.
            if (File.Exists(templateFile))
                CloseApplication(string.Empty);
            else
                ExitWithError(LibraryResources.ThereWasAnErrorDuringTheConversion);
        }

        /// <summary>
        /// PrilaLia arguments, at least 12: config file, data year from 2015, true/false flag, code,
        /// flag, surveillance program, three more flags, output file, then data files. args[1]
        /// picks model A or B. A bad year or program exits at once; a flag that does not parse
        /// returns to the caller's configuration-problem exit.
        /// </summary>
        private static void RunPrilaLiaExport(string[] args, int argumentCount)
        {
            if (argumentCount < 12)
                return;

            bool modelA = (args[1].ToUpperInvariant() ?? "") == CommandLineModes.TelviRen_ModelA_Export;
            if (!LoadBatchConfiguration(args[2].Trim()))
                return;

            if (!int.TryParse(args[3].Trim(), out int dataYear) || dataYear < 2015)
                ExitWithError(LibraryResources.InvalidValues + " - " + LibraryResources.DataYear);

            if (!bool.TryParse(args[4], out bool flagArgument4))
                return;
            string codeArgument5 = args[5].ToUpperInvariant().Trim();
            if (!bool.TryParse(args[6], out bool flagArgument6))
                return;
            string surveillanceProgram = args[7].ToUpperInvariant().Trim();
            if (!bool.TryParse(args[8], out bool flagArgument8))
                return;
            // The surveillance program is compared after upper-casing and trimming, so its value
            // from args[7] is matched case-insensitively.
            if (!TelviRen.Constants.SurveillanceProgram.AllTypes.Contains(surveillanceProgram))
                ExitWithError(LibraryResources.InvalidValues + " - " + LibraryResources.SurveillanceProgram);
            if (!bool.TryParse(args[9], out bool flagArgument9))
                return;
            if (!bool.TryParse(args[10], out bool flagArgument10))
                return;

            string outputFile = args[11];
            if (!Path.IsPathRooted(outputFile))
                outputFile = Globals.s_applicationOutputPathCurrent + outputFile;

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 12);
            // The data check report file is named from the model format, a fixed title and the
            // current local time as yyyy-MM-dd HH-mm-ss. The time keeps reruns from overwriting
            // each other, and the file goes in the output file's folder.
            string reportFileName = string.Format("{0} - {1} {2}.xlsx",
                modelA ? DataFileFormats.TelviRen_Model_A : DataFileFormats.TelviRen_Model_B,
                LibraryResources.DataCheckAndMonitoringReport,
                DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss"));

            TelviRen.Constants.ReturnCodes result = TelviRen.Library.PrilaLia_Exports.ExportToPrilaLia(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), modelA, dataYear, flagArgument4, codeArgument5, flagArgument6, surveillanceProgram, flagArgument8, flagArgument9, flagArgument10, FolderOf(outputFile), reportFileName);
            // Success needs both the Success return code and the output file on disk; anything
            // else reports a conversion error.
            if (result == TelviRen.Constants.ReturnCodes.Success && File.Exists(outputFile))
                CloseApplication(string.Empty);
            else
                ExitWithError(LibraryResources.ThereWasAnErrorDuringTheConversion);
        }

        /// <summary>
        /// EARS-VET arguments: config file, data year from 2000, export code, output file, then
        /// data files. A relative output path is joined to the current output folder.
        /// </summary>
        private static void RunEarsVetExport(string[] args, int argumentCount)
        {
            if (argumentCount < 6 || !LoadBatchConfiguration(args[2]))
                return;
            if (!int.TryParse(args[3], out int dataYear) || dataYear < 2000)
                return;

            string exportCode = args[4].Trim();
            string outputFile = args[5];
            if (!Path.IsPathRooted(outputFile))
                outputFile = Globals.s_applicationOutputPathCurrent + outputFile;

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 6);
            EARS_Vet.Constants.ReturnCodes result = EARS_Vet.EARS_Vet_Export.EarsVetExport(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), dataYear, exportCode);
            switch (result)
            {
                // Success with no output file on disk breaks out without exiting, so the caller's
                // configuration-problem exit applies.
                case EARS_Vet.Constants.ReturnCodes.Success:
                    if (File.Exists(outputFile))
                        CloseApplication(string.Empty);
                    break;
                case EARS_Vet.Constants.ReturnCodes.AnalysisProducedNoResults:
                    ExitWithError(LibraryResources.TheAnalysisProducedNoResults);
                    break;
                default:
                    ExitWithError(LibraryResources.ThereWasAnErrorDuringProcessing);
                    break;
            }
        }

        private static void RunAmrisExport(string[] args, int argumentCount)
        {
            // AMRIS arguments: config file, record type HUMAN, ANIMAL or ENVIRONMENTAL (any case),
            // true/false option, export code, output file, then data files. The output folder must
            // exist.
            if (argumentCount < 7 || !LoadBatchConfiguration(args[2]))
                return;

            string recordType = args[3].ToUpperInvariant().Trim();
            if (!new[] { "HUMAN", "ANIMAL", "ENVIRONMENTAL" }.Contains(recordType))
                return;
            if (!bool.TryParse(DatabaseHelper.NullSafeString(args[4]), out bool exportOption))
                return;

            string exportCode = args[5];
            string outputFile = ResolveOutputFile(args[6], Globals.s_applicationOutputPathCurrent);
            if (outputFile == null)
                return;

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 7);
            // The record type picks which record class the shared export routine builds. A return
            // code other than the three tested below returns to the caller's configuration-problem
            // exit.
            AMRIS.Constants.ReturnCodes result = AMRIS.Constants.ReturnCodes.Success;
            switch (recordType)
            {
                case "HUMAN":
                    result = AMRIS.AMRIS_RecordBase.GenerateCommonExport<AMRIS.HumanRecord>(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), exportOption, exportCode);
                    break;
                case "ANIMAL":
                    result = AMRIS.AMRIS_RecordBase.GenerateCommonExport<AMRIS.AnimalRecord>(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), exportOption, exportCode);
                    break;
                case "ENVIRONMENTAL":
                    result = AMRIS.AMRIS_RecordBase.GenerateCommonExport<AMRIS.EnvironmentalRecord>(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), exportOption, exportCode);
                    break;
            }

            if (result == AMRIS.Constants.ReturnCodes.Success && File.Exists(outputFile))
                CloseApplication(string.Empty);
            else if (result == AMRIS.Constants.ReturnCodes.NoIsolatesFound)
                ExitWithError(LibraryResources.NoRecordsWereFound);
            else if (result == AMRIS.Constants.ReturnCodes.UnableToGenerateOutputFile)
                ExitWithError(LibraryResources.ThereWasAnErrorDuringProcessing);
        }

        /// <summary>
        /// INFECT-AMR arguments: config file, export code, output file, then data files. An export
        /// code of "none", in any case, means no code.
        /// </summary>
        private static void RunInfectAmrExport(string[] args, int argumentCount)
        {
            if (argumentCount < 5 || !LoadBatchConfiguration(args[2]))
                return;

            string exportCode = args[3];
            if (exportCode.ToLowerInvariant() == "none")
                exportCode = string.Empty;

            string outputFile = ResolveOutputFile(args[4], Globals.s_applicationOutputPathCurrent);
            if (outputFile == null)
                return;

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 5);
            INFECT_AMR.ReturnCodes result = INFECT_AMR.Export.GenerateExport(exportDataFiles, FolderOf(outputFile), Path.GetFileName(outputFile), exportCode);
            // Success closes with exit code 0 without checking that the output file exists; other
            // unlisted codes return to the caller's configuration-problem exit.
            if (result == INFECT_AMR.ReturnCodes.Success)
                CloseApplication(string.Empty);
            else if (result == INFECT_AMR.ReturnCodes.NoIsolatesFound)
                ExitWithError(LibraryResources.NoRecordsWereFound);
            else if (result == INFECT_AMR.ReturnCodes.UnableToGenerateOutputFile)
                ExitWithError(LibraryResources.ThereWasAnErrorDuringProcessing);
        }

        /// <summary>
        /// GARRARIX arguments, at least 12: config file, planned delivery date, laboratory code,
        /// export code, two true/false options, a whole number of at least 1, start and end dates,
        /// an output folder, then data files. Each bad value exits with a message naming the value
        /// that failed.
        /// </summary>
        private static void RunGarrarixExport(string[] args, int argumentCount)
        {
            if (argumentCount < 12 || !LoadBatchConfiguration(args[2]))
                return;

            if (!TryParseSlashDate(args[3], out DateTime plannedDeliveryDate))
                ExitWithError(LibraryResources.PlannedDeliveryDate);

            string laboratoryCode = args[4];
            if (string.IsNullOrWhiteSpace(laboratoryCode))
                ExitWithError(LibraryResources.LaboratoryCode);

            string exportCode = args[5];
            if (!bool.TryParse(args[6], out bool firstOption))
                ExitWithError(LibraryResources.ConfigurationProblem);
            if (!bool.TryParse(args[7], out bool secondOption))
                ExitWithError(LibraryResources.ConfigurationProblem);

            int exportValue = 0;
            if (!NumericExtensions.TryToInvariantInt(args[8], ref exportValue) || exportValue < 1)
                ExitWithError(LibraryResources.ConfigurationProblem);

            if (!TryParseSlashDate(args[9], out DateTime startDate))
                ExitWithError(LibraryResources.StartDate);
            if (!TryParseSlashDate(args[10], out DateTime endDate))
                ExitWithError(LibraryResources.EndDate);
            if (startDate > endDate)
                ExitWithError(LibraryResources.TheEndDateCannotPrecedeTheStartDate);

            // The output folder must already exist and contain no files (subfolders are not
            // checked). A trailing backslash is added because the export is given a folder, not a
            // file.
            string outputFolder = Path.GetFullPath(args[11]);
            if (!Directory.Exists(outputFolder))
                ExitWithError(LibraryResources.TheFolderWasNotFound);
            else if (Directory.EnumerateFiles(outputFolder).Any())
                ExitWithError(LibraryResources.TheOutputDirectoryMustBeEmpty);
            if (!outputFolder.EndsWith("\\"))
                outputFolder += "\\";

            FileNameInfo[] exportDataFiles = CollectDataFiles(args, 12);
            GARRARIX.PublicConstants.ReturnCodes result = GARRARIX.Export.GenerateExport(exportDataFiles, outputFolder, plannedDeliveryDate, laboratoryCode, exportCode, true, firstOption, secondOption, exportValue, startDate, endDate);
            // Each GARRARIX return code gets its own message; any code not listed counts as a
            // processing error.
            switch (result)
            {
                case GARRARIX.PublicConstants.ReturnCodes.Success:
                    CloseApplication(string.Empty);
                    break;
                case GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryDoesNotExist:
                    ExitWithError(LibraryResources.TheFolderWasNotFound);
                    break;
                case GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryIsNotEmpty:
                    ExitWithError(LibraryResources.TheOutputDirectoryMustBeEmpty);
                    break;
                case GARRARIX.PublicConstants.ReturnCodes.NoIsolatesFound:
                    ExitWithError(LibraryResources.NoRecordsWereFound);
                    break;
                case GARRARIX.PublicConstants.ReturnCodes.UnableToGenerateOutputFiles:
                    ExitWithError(LibraryResources.TheFileCouldNotBeCreated);
                    break;
                case GARRARIX.PublicConstants.ReturnCodes.AnalysisCancelled:
                    ExitWithError(LibraryResources.Cancel);
                    break;
                default:
                    ExitWithError(LibraryResources.ThereWasAnErrorDuringProcessing);
                    break;
            }
        }

        /// <summary>
        /// Accepts year/month/day with or without leading zeros, for example both 2024/03/05 and
        /// 2024/3/5 parse. With a null provider, the '/' in the pattern matches the current
        /// culture's date separator.
        /// </summary>
        private static bool TryParseSlashDate(string text, out DateTime date)
        {
            return DateTime.TryParseExact(text, "yyyy/MM/dd", null, DateTimeStyles.None, out date) ||
                   DateTime.TryParseExact(text, "yyyy/M/d", null, DateTimeStyles.None, out date);
        }

        /// <summary>
        /// Builds the first day of the given month, for example month 3 and year 2024 give 1 March
        /// 2024. The month must be 1 to 12 and the year above 1900; otherwise the run exits, so the
        /// MinValue return is never used.
        /// </summary>
        private static DateTime ParseReportMonth(string monthText, string yearText)
        {
            if (int.TryParse(DatabaseHelper.NullSafeString(monthText), out int month) && month >= 1 && month <= 12)
            {
                if (int.TryParse(DatabaseHelper.NullSafeString(yearText), out int year) && year > 1900)
                    return new DateTime(year, month, 1);
            }
            ExitWithError(LibraryResources.ConfigurationProblem);
            return DateTime.MinValue;
        }

        /// <summary>
        /// Accepts a config file given either as a full path that exists or as a name found in the
        /// config folder. Only the file name is stored in Laboratory.ConfigurationFile, and the
        /// result of reading the configuration is returned.
        /// </summary>
        private static bool LoadBatchConfiguration(string configurationFile)
        {
            if ((!Path.IsPathRooted(configurationFile) || !File.Exists(configurationFile)) && !File.Exists(Globals.s_applicationConfigPath + configurationFile))
                return false;

            if (Path.IsPathRooted(configurationFile))
            {
                // ReadConfigurationFile reads from the config folder: a full path names its own folder
                Globals.s_applicationConfigPath = Path.GetDirectoryName(Path.GetFullPath(configurationFile)) + Path.DirectorySeparatorChar;
                Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFile));
            }
            else
                Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFile));

            return modConfigurationRoutines.ReadConfigurationFile(false, false);
        }

        /// <summary>
        /// Resolves a data file the same way as the config file, against the current data folder,
        /// and returns null when neither form exists. The folder is stored with a trailing
        /// separator.
        /// </summary>
        private static FileNameInfo ResolveDataFile(string dataFile)
        {
            if ((!Path.IsPathRooted(dataFile) || !File.Exists(dataFile)) && !File.Exists(Globals.s_applicationDataPathCurrent + dataFile))
                return null;

            FileInfo info;
            if (Path.IsPathRooted(dataFile))
                info = new FileInfo(Path.GetFullPath(dataFile));
            else
                info = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + dataFile));
            return new FileNameInfo(info.Name, info.DirectoryName + Path.DirectorySeparatorChar);
        }

        /// <summary>
        /// Returns the full output path, or null when the argument is blank or its folder does not
        /// exist. The file itself need not exist yet.
        /// </summary>
        private static string ResolveOutputFile(string outputFile, string basePath)
        {
            if (string.IsNullOrWhiteSpace(outputFile))
                return null;
            if (!Path.IsPathRooted(outputFile))
                outputFile = basePath + outputFile;
            outputFile = Path.GetFullPath(outputFile);
            return Directory.Exists(Path.GetDirectoryName(outputFile)) ? outputFile : null;
        }

        /// <summary>
        /// Folder of a path with a trailing separator, which is the form the export routines take
        /// for their folder argument.
        /// </summary>
        private static string FolderOf(string filePath)
        {
            return Path.GetDirectoryName(filePath) + Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// Every argument from firstIndex to the end is treated as a data file, so data files must
        /// come last on the command line. Slot 0 stays null for the 1-based convention. Relative
        /// names are joined to the current data folder, and no file is checked for existence.
        /// </summary>
        private static FileNameInfo[] CollectDataFiles(string[] args, int firstIndex)
        {
            List<FileNameInfo> dataFiles = new List<FileNameInfo> { null };
            for (int index = firstIndex; index <= args.Count() - 1; index++)
            {
                string dataFile = args[index];
                if (!Path.IsPathRooted(dataFile))
                    dataFile = Globals.s_applicationDataPathCurrent + dataFile;
                dataFiles.Add(new FileNameInfo(dataFile));
            }
            return dataFiles.ToArray();
        }

        /// <summary>
        /// Treats a missing output file as an export that found no records: exit code 1 with that
        /// message. Otherwise exits with code 0.
        /// </summary>
        private static void CloseWhenCreated(string outputFile)
        {
            if (File.Exists(outputFile))
                CloseApplication(string.Empty);
            else
                ExitWithError(LibraryResources.NoRecordsWereFound);
        }

        /// <summary>
        /// Sets exit code 1 before closing, so CloseApplication writes the message to standard
        /// error in batch mode.
        /// </summary>
        private static void ExitWithError(string message)
        {
            Globals.s_batchModeExitCode = 1;
            CloseApplication(message);
        }

        /// <summary>
        /// Job names accepted as the first command-line argument, all upper case because Main
        /// upper-cases the argument before comparing.
        /// </summary>
        private class CommandLineModes
        {
            public const string ResetPreferences = "RESET_PREFERENCES";
            public const string Encrypt = "ENCRYPT";
            public const string EARS_Net = "EARS-NET";
            public const string WHO_Individual = "WHO_INDIVIDUAL";
            public const string WHO_Candida = "WHO_CANDIDA";
            public const string WHO_Fungal = "WHO_FUNGAL";
            public const string PAHO = "PAHO";
            public const string WHO_GLASS = "GLASS";
            public const string CALSAZA_Deprecated = "CALSAZA";
            public const string DalmeRix = "DALMERIX";
            public const string EpidemiologyWordExport = "EPI";
            public const string DataQualityWordExport = "DQ";
            public const string QUARIVAN_WordExport = "QUARIVAN";
            public const string CALTELIO = "CALTELIO";
            public const string CALTELIO_NoReport = "CALTELIO_NO_REPORT";
            public const string PapuaNewGuineaWordExport = "PNG";
            public const string TelviRen_ModelA_Export = "TELVIREN_A";
            public const string TelviRen_ModelB_Export = "TELVIREN_B";
            public const string CYRETIX = "CYRETIX";
            public const string EARS_Vet = "EARS-VET";
            public const string AMRIS = "AMRIS";
            public const string GARRARIX = "GARRARIX";
            public const string INFECT_AMR = "INFECT-AMR";
            public const string AntibiogramWord = "ANTIBIOGRAM";
        }
    }
}
