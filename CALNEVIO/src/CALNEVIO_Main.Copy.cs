/*
 * Starts the Windows Forms program and decides, from the command line, whether to open the main
 * window or to run one export or report without a user interface. Main loads the settings,
 * optional institution paths and the code files, and sets shared state in Globals. In batch mode
 * it runs the mode named by the first argument. Every way out goes through CloseApplication, which
 * cleans up and calls Environment.Exit, so no code after that call ever runs. Because of this,
 * each mode exits from inside its nested checks when it succeeds, and a failed check drops through
 * to a trailing ConfigurationProblem exit. The rest of the file holds helpers for culture, the
 * specimen index, path fallbacks and settings upgrade and reset.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using OfficeOpenXml;
using CALNEVIO.DalmeRix.Library;
using CALNEVIO.GLASS.Library;
using CALNEVIO.Properties;
using CALNEVIO.WelveTecExports;
using TorroTec;
using TorroTec.TorroTec_Resources;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    internal static partial class CALNEVIO_Main
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            // Visual styles and text rendering must be set before any window is created, because
            // WinForms throws from SetCompatibleTextRenderingDefault once a window exists; the
            // settings dialog and main form are opened later in Main.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // Exceptions not handled by the inner try below land in the final catch, which logs
            // them, turns the exception type into a batch exit code and closes the process.
            try
            {
                // The persisted settings are loaded first, so the UpgradeSettings flag tested next
                // holds the stored value.
                SettingsTransaction.LoadLocked(Settings.Default);

                // This outer test skips the update entirely when no upgrade is pending;
                // UpgradeSystemSettings tests the flag again inside its update callback before
                // upgrading and clearing it.
                if (Settings.Default.UpgradeSettings)
                {
                    UpgradeSystemSettings();
                }

                // get the command line arguments
                string[] commandLineArguments = Environment.GetCommandLineArgs();

                // EPPlus requires a license setting, use the non-commercial organization
                ExcelPackage.License.SetNonCommercialOrganization(TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO);
                // These two receive the folder and name of a macro or report file in the default
                // command-line case and are read again by the batch default branch, which chooses
                // macro or report from the last four characters of fileName.
                var fileNamePath = string.Empty;
                var fileName = string.Empty;

                // These start as empty arrays rather than null because they are passed by ref to
                // the macro and report runners in the batch default branch, which fill them in.
                TorroTec.FileNameInfo[] allAnalysisDataFiles = Array.Empty<TorroTec.FileNameInfo>();
                AnalysisExportFiles allExportFiles = default;
                Criteria[] allCriteria = Array.Empty<Criteria>();
                ReportComponent[] reports = Array.Empty<ReportComponent>();
                bool[] showChart = Array.Empty<bool>();

                // The laboratory object must exist before any batch mode assigns
                // Laboratory.ConfigurationFile and reads the configuration file through it.
                Globals.Laboratory = new LaboratoryInfo();
                // If an Institutions.INI file is found below, its entry replaces the current data,
                // output and macro paths after this call.
                modMiscellaneous.LoadApplicationSettings();

                // test for the existence of an Institutions.INI file.
                InstitutionPaths[] allInstitutions;
                int iIndex;
                int numInstitutions;
                bool institutionsFileFlag = false;

                if (modDatabaseTools.FileExists(Globals.ApplicationPath, "Institutions.INI", false, ref institutionsFileFlag))
                {
                    allInstitutions = Array.Empty<InstitutionPaths>();
                    // iIndex starts at -1 and the reader passes back by ref the position of the
                    // institution entry to use, together with the filled array.
                    iIndex = -1;
                    modMiscellaneous.ReadInstitutionINIFile(ref allInstitutions, ref iIndex, "Institutions.INI");
                    numInstitutions = allInstitutions.Count();
                    // The three current paths change only when at least one institution was read;
                    // the selected entry is then taken at the index the reader returned.
                    if (numInstitutions > 0)
                    {
                        Globals.s_applicationDataPathCurrent = allInstitutions[iIndex].DataPath;
                        Globals.s_applicationOutputPathCurrent = allInstitutions[iIndex].OutputPath;
                        Globals.s_applicationMacroPathCurrent = allInstitutions[iIndex].MacrosPath;
                    }
                }

                // Both names are reset to empty, so in modes other than the default macro or
                // report case they stay empty for the batch default branch.
                fileName = string.Empty;
                fileNamePath = string.Empty;

                // Mode handling only happens when there is at least one argument after the
                // executable name; with none, nothing here sets batch mode and the main window
                // opens.
                if (commandLineArguments.Length > 1)
                {
                    // The mode is upper-cased with the invariant culture, so "ears-net" matches
                    // "EARS-NET"; a null result falls back to an empty string, which reaches the
                    // default case.
                    string commandLineMode = commandLineArguments[1].NullSafeUpperInvariant() ?? "";

                    switch (commandLineMode)
                    {
                        // Each named export mode only switches on batch mode here; the real work
                        // is done by the second switch on the same argument, after the code files
                        // and global variables are loaded.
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

                            // Setting batch mode this early matters: the failure handler around
                            // code-file loading checks it to decide between an error exit and a
                            // settings reset.
                            Globals.s_batchMode = true;

                            break;

                        // RESET_PREFERENCES leaves batch mode off, so the run continues to the
                        // interactive window like a plain start.
                        case CommandLineModes.ResetPreferences:
                            break;

                        default:
                            {
                                // otherwise the argument is a macro or report file to run
                                bool macroFileFlag = false;
                                // The argument is split into folder and file name; the fallback
                                // folder comes from UsePath, which returns the default macro path
                                // only when it is a directory and the application folder
                                // otherwise.
                                modDatabaseTools.ExtractFileNamePath(commandLineArguments[1], ref fileNamePath, ref fileName, UsePath(ref Globals.s_applicationMacroPathDefault));
                                // Batch mode is turned on only when the named file exists; a
                                // missing macro or report file leaves batch mode off and the
                                // interactive window opens instead.
                                Globals.s_batchMode = modDatabaseTools.FileExists(fileNamePath, fileName, false, ref macroFileFlag);

                                break;
                            }
                    }

                    // run-as-of date for cluster detection from the command line, for example "Today=2022-04-01"
                    // The argument format is the specific portion after "today="
                    if (commandLineArguments.Length > 2 &&
                        commandLineArguments[2].NullSafeUpperInvariant().StartsWith(TodayFlag))
                    {
                        // Splitting "TODAY=2022-04-01" on '=' gives two parts, "TODAY" and
                        // "2022-04-01"; an argument with a second '=' gives three parts and is
                        // ignored by the length check.
                        string[] clusterRunAsOfDate = commandLineArguments[2].Split('=');
                        // The date is parsed with the current culture; any argument that does not
                        // parse leaves the cluster run-as-of date unchanged without an error.
                        if (clusterRunAsOfDate.Length == 2 && DateTime.TryParse(clusterRunAsOfDate[1], out DateTime runAsOfDate))
                        {
                            // Only the date part is kept, so "TODAY=2022-04-01 13:30" is stored as
                            // midnight on 1 April 2022.
                            Globals.s_clusterRunAsOfDate = runAsOfDate.Date;
                        }
                    }
                }


                // Number of arguments after the executable name, so "CALNEVIO.exe EARS-NET a b c d e
                // f" gives 7.
                int numArgumentsCommandLine = commandLineArguments.Length - 1;

                // Failures while loading code files or setting globals are caught here so the
                // program can either exit with an error code in batch mode or reset the path
                // settings interactively.
                try
                {
                    // ReadCodeFiles returns false when any lookup table failed to load; the loop
                    // keeps asking until every file loads or the user declines, which ends the
                    // process.
                    while (!ReadCodeFiles())
                    {
                        // Answering Yes opens the configuration dialog on its file-locations tab;
                        // after the dialog closes the loop calls ReadCodeFiles again with whatever
                        // code path was chosen.
                        if (MessageBox.Show(Resources.DoYouWantToIndicateTheLocationOfTheCodeFiles, Resources.Codes, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            using (var configurationForm = new SystemConfiguration())
                            {
                                configurationForm.ViewSpecificTab(SystemConfiguration.TabIndexes.FileLocations);
                                configurationForm.ShowDialog();
                            }
                        }
                        else
                        {
                            // Answering No shows a warning and then CloseApplication ends the
                            // process, so the loop never repeats after a refusal.
                            modMiscellaneous.WarningMsg(Resources.TheProgramCannotRunWithoutTheCodeFiles, "");

                            CloseApplication(string.Empty);
                        }
                    }

                    // SetGlobalVariables must follow ReadCodeFiles because it picks the OEM
                    // encoding from the country table that ReadCodeFiles loads; the
                    // language-dependent globals and the translations come after it.
                    SetGlobalVariables();
                    modConfigurationRoutines.SetGlobalVariablesWithLanguage();

                    // The dynamic translations are loaded from the language path after the
                    // language-dependent globals have been set.
                    DynamicTranslator.LoadAllDynamicTranslations(Globals.s_applicationLanguagePath);
                }
                catch (Exception exception)
                {
                    // In batch mode a loading failure sets the error exit code and passes the
                    // exception message to CloseApplication, which writes it to standard error and
                    // exits.
                    if (Globals.s_batchMode)
                    {
                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                        CloseApplication(exception.Message);
                        return;
                    }
                    else
                    {
                        // Interactively, the six path settings are reset to the application
                        // defaults and saved, so the next start reads code files from the default
                        // locations.
                        modMiscellaneous.SetDefaultApplicationPaths();

                        Settings.Default.DataPath = Globals.s_applicationDataPathDefault;
                        Settings.Default.OutputPath = Globals.s_applicationOutputPathDefault;
                        Settings.Default.MacroPath = Globals.s_applicationMacroPathDefault;
                        Settings.Default.CodePath = Globals.s_applicationCodePath;
                        Settings.Default.LanguagePath = Globals.s_applicationLanguagePath;
                        Settings.Default.DocumentPath = Globals.s_applicationDocumentPath;

                        Settings.Default.Save();

                        if (!Globals.s_batchMode)
                        {
                            // This message box appears first; CloseApplication then shows the
                            // settings-reset message in a second box, because it displays
                            // non-empty messages whenever batch mode is off.
                            MessageBox.Show(Resources.ThereWasAProblemReadingTheSystemSettingsPleaseRestartTheApplication);
                        }

                        CloseApplication(Resources.TheSystemSettingsHaveBeenReset); // this message will show
                    }
                }


                // Interactive runs show the main form modally; when it closes, control falls
                // through to the final CloseApplication call.
                if (!Globals.s_batchMode)
                {
                    using (var mainForm = new CALNEVIO_MainForm())
                    {
                        mainForm.ShowDialog();
                    }
                }
                else // Command line version
                {
                    // delete the session temp files
                    bool sessionFileFlag = false;
                    // The session database is deleted and then created again, so each batch run
                    // starts with an empty session database rather than one left by an earlier
                    // run.
                    if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite, true, ref sessionFileFlag))
                    {
                        Microsoft.VisualBasic.FileSystem.Kill(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
                    }

                    // create a new instance of the session SQLite database
                    SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);

                    // delete the batch log file
                    bool logFileFlag = false;
                    // The batch log of any earlier session is removed before the chosen mode runs.
                    if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.CalnevioBatchLogFileSession, false, ref logFileFlag))
                    {
                        Microsoft.VisualBasic.FileSystem.Kill(Globals.TemporaryFilesPath + Globals.CalnevioBatchLogFileSession);
                    }

                    // The same upper-cased mode as in the first switch chooses the work to do; for
                    // the default case, fileNamePath and fileName were set during the first
                    // switch.
                    switch (commandLineArguments[1].NullSafeUpperInvariant() ?? "")
                    {
                        // ENCRYPT takes an input data file and an optional output path and writes
                        // a protected copy of the input.
                        case CommandLineModes.Encrypt:
                            {
                                // Common Routine to 'Clear out' module level variables so that consecutive macro runs aren't contaminating
                                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

                                // These four receive the folder and file parts of the input and
                                // output paths from ExtractFileNamePath further down.
                                var inputDataFileNamePath = string.Empty;
                                var inputDataFileName = string.Empty;
                                var outputDataFileNamePath = string.Empty;
                                var outputDataFileName = string.Empty;
                                string outputFileNamePath = string.Empty;

                                // The argument count decides where the output name comes from: one
                                // argument is an error, two builds a name from the input file, and
                                // three or more takes argument 3.
                                switch (numArgumentsCommandLine)
                                {
                                    // "CALNEVIO.exe ENCRYPT" alone gives a count of 1 and no input
                                    // file, so the run ends with a configuration error.
                                    case 1:
                                        {
                                            // Invalid arguments
                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                            CloseApplication(Resources.ConfigurationProblem);
                                            break;
                                        }
                                    case 2:
                                        {
                                            // A relative input name is joined directly to the
                                            // current data path and normalised by
                                            // Path.GetFullPath.
                                            inputDataFileName = commandLineArguments[2];
                                            if (!Path.IsPathRooted(inputDataFileName))
                                            {
                                                inputDataFileName = Path.GetFullPath(Globals.s_applicationDataPathCurrent + inputDataFileName);
                                            }

                                            // A missing input file ends the run here, because
                                            // CloseApplication exits the process.
                                            if (!File.Exists(inputDataFileName))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.TheFileWasNotFound);
                                            }

                                            // The loop tries counters from 1 upward until the name
                                            // is free, e.g. input C:\data\lab.txt gives
                                            // C:\data\lab_ENC_1.txt, or C:\data\lab_ENC_2.txt when
                                            // the first already exists.
                                            for (int iCounter = 1; ; iCounter++)
                                            {
                                                outputFileNamePath = $"{Path.GetDirectoryName(inputDataFileName)}\\{Path.GetFileNameWithoutExtension(inputDataFileName)}_ENC_{iCounter}{Path.GetExtension(inputDataFileName)}";
                                                if (!File.Exists(outputFileNamePath))
                                                {
                                                    break;
                                                }
                                            }

                                            break;
                                        }

                                    default:
                                        {
                                            // With three or more arguments, argument 2 is the
                                            // input and argument 3 the output; both are resolved
                                            // against the current data path when relative, and any
                                            // further arguments are ignored.
                                            inputDataFileName = commandLineArguments[2];
                                            if (!Path.IsPathRooted(inputDataFileName))
                                            {
                                                inputDataFileName = Path.GetFullPath(Globals.s_applicationDataPathCurrent + inputDataFileName);
                                            }

                                            outputFileNamePath = commandLineArguments[3];
                                            if (!Path.IsPathRooted(outputFileNamePath))
                                            {
                                                outputFileNamePath = Path.GetFullPath(Globals.s_applicationDataPathCurrent + outputFileNamePath);
                                            }

                                            // The existence of the input file is checked only
                                            // after both paths are resolved; the output file may
                                            // or may not exist.
                                            if (!File.Exists(inputDataFileName))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.TheFileWasNotFound);
                                            }

                                            break;
                                        }
                                }

                                // get the file name and path info for the data files

                                modDatabaseTools.ExtractFileNamePath(inputDataFileName, ref inputDataFileNamePath, ref inputDataFileName, UsePath(ref Globals.s_applicationDataPathDefault));
                                // Both full paths are split again into folder and file name, which
                                // is the form the protection routine takes; UsePath supplies the
                                // fallback folder.
                                modDatabaseTools.ExtractFileNamePath(outputFileNamePath, ref outputDataFileNamePath, ref outputDataFileName, UsePath(ref Globals.s_applicationDataPathDefault));

                                // this creates a protected copy of the input file
                                modAnalysisRoutines.ProtectDataFileWithUserSettings(inputDataFileNamePath, inputDataFileName, outputDataFileNamePath, outputDataFileName);

                                // The protected copy has been written, so the run ends with an
                                // empty message; the exit code is whatever s_batchModeExitCode
                                // holds at this point.
                                CloseApplication(string.Empty);
                                break;
                            }

                        // EARS-NET needs exactly seven arguments: configuration file, population
                        // column name, data year, show-chart flag, analysis file and output file,
                        // at positions 2 to 7.
                        case CommandLineModes.EARS_Net:
                            {
                                // Any other count skips straight to the configuration-problem exit
                                // at the end of this case.
                                if (numArgumentsCommandLine == 7)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    // A rooted configuration path must exist as given; any other
                                    // name is looked for by joining it directly to the application
                                    // configuration folder.
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            // Only the bare file name is stored, so C:\cfg\lab.cfg
                                            // is kept as "lab.cfg" and the folder part of a rooted
                                            // path is not kept in ConfigurationFile.
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        // The configuration is read from the file just named; a
                                        // failed read drops through to the configuration-problem
                                        // exit.
                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // The analysis file is argument 6; a relative name is
                                            // looked for in the current data path.
                                            string analysisFileName = commandLineArguments[6];
                                            if ((Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName)) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                            {
                                                TorroTec.FileNameInfo analysisFile;
                                                if (Path.IsPathRooted(analysisFileName))
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                    // The file is stored as name plus folder with a
                                                    // trailing separator, e.g. C:\data\a.txt becomes
                                                    // ("a.txt", "C:\data\").
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }
                                                else
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }

                                                // A blank output argument drops through to the
                                                // configuration-problem exit; a relative one is
                                                // joined to the current data path.
                                                string outputFileNamePath = commandLineArguments[7];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);

                                                    // The output folder must already exist; it is not
                                                    // created here.
                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        // Index 0 is left null and the analysis file placed
                                                        // at index 1, matching the one-based file arrays
                                                        // used by the export routines in this file.
                                                        allAnalysisDataFiles = new FileNameInfo[] { null, analysisFile };

                                                        // Argument 3 is passed to the export as the
                                                        // population column name and argument 4 must be a
                                                        // whole number giving the data year.
                                                        string populationColName = commandLineArguments[3].NullSafeString();
                                                        string dataYearColName = commandLineArguments[4].NullSafeString();

                                                        var dataYear = 0;
                                                        if (dataYearColName.TryToInvariantInt(ref dataYear))
                                                        {
                                                            // The data year must lie from 2025 up to the
                                                            // breakpoint-table revision year constant; a year
                                                            // outside that range ends the run with a data-year
                                                            // error.
                                                            if (dataYear < 2025 || dataYear > AMR_Engine.Constants.BreakpointTableRevisionYear)
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication($"{Resources.DataYear} {Resources.InvalidEntry}");
                                                            }
                                                            else if (bool.TryParse(commandLineArguments[5].NullSafeString(), out bool showEarsChart))
                                                            {
                                                                // DateTime.MinValue is passed for both date limits,
                                                                // and the checked year goes last.
                                                                modAnalysisRoutines.EARSNetRoutines.RunExport(DataFileFormats.EARSNetCAESAR, allAnalysisDataFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), populationColName, showEarsChart
                                                                    , DateTime.MinValue, DateTime.MinValue, dataYear);

                                                                // Success is judged only by whether the output file
                                                                // now exists; a missing file is reported as no
                                                                // records found.
                                                                if (File.Exists(outputFileNamePath))
                                                                {
                                                                    CloseApplication(string.Empty);
                                                                }
                                                                else
                                                                {
                                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                    CloseApplication(Resources.NoRecordsWereFound);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // This is reached only when one of the checks above failed,
                                // because every successful or handled outcome has already ended
                                // the process through CloseApplication.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // WHO_INDIVIDUAL needs exactly seven arguments: configuration file, a
                        // value read but not passed on, heatmap flag, facility code, analysis file
                        // and output file, at positions 2 to 7.
                        case CommandLineModes.WHO_Individual:
                            {
                                if (numArgumentsCommandLine == 7)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    // The configuration file is resolved the same way as in
                                    // EARS-NET: rooted and existing, or found in the application
                                    // configuration folder.
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        // Only a configuration file that reads back successfully
                                        // lets the run go on to the analysis file in argument 6.
                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            string analysisFileName = commandLineArguments[6];
                                            if (Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                            {
                                                TorroTec.FileNameInfo analysisFile;
                                                if (Path.IsPathRooted(analysisFileName))
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }
                                                else
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }

                                                // A relative output name is joined to the current
                                                // data path, and the folder of the normalised path
                                                // must already exist.
                                                string outputFileNamePath = commandLineArguments[7];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);

                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        // The single analysis file goes at index 1 with a
                                                        // null at index 0.
                                                        allAnalysisDataFiles = new FileNameInfo[] { null, analysisFile };

                                                        string dbPopulatedStr = commandLineArguments[3].NullSafeString();
                                                        string showOnHeatmapStr = commandLineArguments[4].NullSafeString();
                                                        // Converted without validation, unlike the range
                                                        // check used for IXROVIO-Net facility codes.
                                                        int facilityCode = commandLineArguments[5].NullSafeString().ToInvariantInt();
                                                        // The heatmap flag in argument 4 must parse as a
                                                        // bool; otherwise no export runs and the
                                                        // configuration-problem exit follows.
                                                        if (bool.TryParse(showOnHeatmapStr, out bool showOnHeatmap))
                                                        {
                                                            // The export receives the output folder with a
                                                            // trailing separator and the bare output file name
                                                            // separately.
                                                            IndividualExportType.IndividualExport(allAnalysisDataFiles, showOnHeatmap, facilityCode, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath));

                                                            // A missing output file after the export is reported
                                                            // as no records found.
                                                            if (File.Exists(outputFileNamePath))
                                                            {
                                                                CloseApplication(string.Empty);
                                                            }
                                                            else
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.NoRecordsWereFound);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Any failed check above ends up here with the error exit code and
                                // the configuration-problem message.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // WHO_CANDIDA and WHO_FUNGAL share this branch and need exactly eight
                        // arguments: configuration, database-populated flag, facility code, start
                        // date, end date, analysis file and output file, at positions 2 to 8.
                        case CommandLineModes.WHO_Candida or CommandLineModes.WHO_Fungal:
                            {
                                if (numArgumentsCommandLine == 8)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    // Unlike the other modes, a configuration file found in
                                    // neither place ends the run with a not-found message that
                                    // quotes the given name.
                                    if (Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName))
                                    {
                                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                    }
                                    else if (File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                    }
                                    else
                                    {
                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                        CloseApplication(Resources.TheFileWasNotFound + string.Format(" \"{0}\"", configurationFileName));
                                    }

                                    // A configuration file that cannot be read ends the run with
                                    // an invalid-configuration message naming it, not the generic
                                    // configuration-problem exit.
                                    if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                    {
                                        // The analysis file is argument 7 and the output file
                                        // argument 8.
                                        string analysisFileName = commandLineArguments[7];
                                        if ((Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName)) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                        {
                                            TorroTec.FileNameInfo analysisFile;
                                            if (Path.IsPathRooted(analysisFileName))
                                            {
                                                var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                            }
                                            else
                                            {
                                                var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                            }

                                            string outputFileNamePath = commandLineArguments[8];
                                            if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                            {
                                                if (!Path.IsPathRooted(outputFileNamePath))
                                                {
                                                    outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                }

                                                outputFileNamePath = Path.GetFullPath(outputFileNamePath);

                                                if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                {
                                                    allAnalysisDataFiles = new FileNameInfo[] { null, analysisFile };

                                                    // Argument 4 is the facility code, converted
                                                    // directly to an integer.
                                                    int facilityCode = commandLineArguments[4].NullSafeString().ToInvariantInt();
                                                    string startDateStr = commandLineArguments[5].NullSafeString();
                                                    string endDateStr = commandLineArguments[6].NullSafeString();
                                                    // Both dates must use the exact form yyyyMMdd, e.g.
                                                    // "20240131" for 31 January 2024; a date in any
                                                    // other form drops through to the
                                                    // configuration-problem exit.
                                                    if (DateTime.TryParseExact(startDateStr, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out DateTime startDate) && DateTime.TryParseExact(endDateStr, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out DateTime endDate))
                                                    {
                                                        // A start date after the end date only writes a
                                                        // message to standard error here; the run then
                                                        // continues to the configuration-problem exit at the
                                                        // end of this case.
                                                        if (startDate > endDate)
                                                        {
                                                            Console.Error.WriteLine(Resources.TheEndDateCannotPrecedeTheStartDate);
                                                        }
                                                        else if (bool.TryParse(commandLineArguments[3].NullSafeString(), out bool dbPopulated))
                                                        {
                                                            // Facility code, output folder and file name, and
                                                            // the inclusive-looking start and end dates are
                                                            // passed as parsed.
                                                            FungalExportType.FungalExport(allAnalysisDataFiles, dbPopulated, facilityCode, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), startDate, endDate);

                                                            // Success is judged by whether the output file
                                                            // exists after the export.
                                                            if (File.Exists(outputFileNamePath))
                                                            {
                                                                CloseApplication(string.Empty);
                                                            }
                                                            else
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.NoRecordsWereFound);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                        CloseApplication(Resources.InvalidConfigurationFile + string.Format(" \"{0}\"", configurationFileName));
                                    }
                                }

                                // Reached after any failed date, flag, path or count check above,
                                // since the successful and named-error paths have already exited.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // PAHO needs exactly five arguments: configuration file,
                        // database-populated flag, analysis file and output file, at positions 2
                        // to 5.
                        case CommandLineModes.PAHO:
                            {
                                if (numArgumentsCommandLine == 5)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    // The configuration file is accepted if it exists as a rooted
                                    // path or inside the application configuration folder.
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // The analysis file is argument 4; a relative name is
                                            // resolved against the current data path.
                                            string analysisFileName = commandLineArguments[4];
                                            if ((Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName)) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                            {
                                                TorroTec.FileNameInfo analysisFile;
                                                if (Path.IsPathRooted(analysisFileName))
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }
                                                else
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }

                                                // The output file is argument 5; its folder must
                                                // exist after resolving a relative name against the
                                                // current data path.
                                                string outputFileNamePath = commandLineArguments[5];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);

                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        allAnalysisDataFiles = new FileNameInfo[] { null, analysisFile };

                                                        // Argument 3 must parse as a bool; it is passed to
                                                        // the shared export routine in the same position as
                                                        // the chart flag in EARS-NET.
                                                        if (bool.TryParse(commandLineArguments[3].NullSafeString(), out bool dbPopulated))
                                                        {
                                                            // PAHO reuses the EARS-NET export routine with the
                                                            // PAHO format, an empty population column name,
                                                            // DateTime.MinValue for both dates and -1 as the
                                                            // year.
                                                            modAnalysisRoutines.EARSNetRoutines.RunExport(DataFileFormats.PAHO_ReLAVRA, allAnalysisDataFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), string.Empty, dbPopulated, DateTime.MinValue, DateTime.MinValue, -1);

                                                            // A missing output file after the export is reported
                                                            // as no records found.
                                                            if (File.Exists(outputFileNamePath))
                                                            {
                                                                CloseApplication(string.Empty);
                                                            }
                                                            else
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.NoRecordsWereFound);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Any failed check in this case falls through to the error exit
                                // code and the configuration-problem message.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // GLASS needs exactly eight arguments: configuration file, year, week,
                        // database-populated flag, analysis file, output file and log file, at
                        // positions 2 to 8.
                        case CommandLineModes.WHO_GLASS:
                            {
                                if (numArgumentsCommandLine == 8)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    // The configuration file is resolved as rooted-and-existing or
                                    // inside the application configuration folder.
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (System.IO.Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // The analysis file is argument 6 and must exist, as a
                                            // rooted path or inside the current data path.
                                            string analysisFileName = commandLineArguments[6];
                                            if ((Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName)) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                            {
                                                TorroTec.FileNameInfo analysisFile;
                                                if (Path.IsPathRooted(analysisFileName))
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }
                                                else
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }

                                                // The output file is argument 7; a relative name
                                                // goes into the current data path, and its folder
                                                // must exist.
                                                string outputFileNamePath = commandLineArguments[7];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);
                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        // The log file is argument 8 and follows the same
                                                        // rules as the output file: not blank, resolved
                                                        // against the current data path, and in an existing
                                                        // folder.
                                                        var logFilePath = commandLineArguments[8];
                                                        if (!string.IsNullOrWhiteSpace(logFilePath))
                                                        {
                                                            if (!Path.IsPathRooted(logFilePath))
                                                            {
                                                                logFilePath = Globals.s_applicationDataPathCurrent + logFilePath;
                                                            }

                                                            logFilePath = Path.GetFullPath(logFilePath);
                                                            if (Directory.Exists(Path.GetDirectoryName(logFilePath)))
                                                            {
                                                                // The year must be an integer above 1900, the week
                                                                // an integer from 1 to 99, and argument 5 a bool;
                                                                // any failure drops through to the
                                                                // configuration-problem exit.
                                                                if (int.TryParse(commandLineArguments[3].NullSafeString(), out int year) && year > 1900 && int.TryParse(commandLineArguments[4].NullSafeString(), out int week) && week > 0 && week < 100 && bool.TryParse(commandLineArguments[5].NullSafeString(), out bool dbPopulated))
                                                                {
                                                                    // The analysis file sits at index 1 with index 0
                                                                    // left null, and the same array is used to prepare
                                                                    // the macros for the export.
                                                                    var allFilesFullPath = new TorroTec.FileNameInfo[] { null, analysisFile };
                                                                    MacroPreparation.AnalysisFiles macros = MacroPreparation.CreateReportAndMacros(allFilesFullPath, MacroTemplates.AllMacros);

                                                                    // The week becomes the dataset label, e.g. week 7
                                                                    // gives "DS7"; zero-tick dates and -1 are passed for
                                                                    // the date limits and the last numeric argument.
                                                                    CALNEVIO.GLASS.Output.RunExport(allFilesFullPath, macros, year, outputFileNamePath, logFilePath, $"DS{week}", dbPopulated, new DateTime(0), new DateTime(0), -1, false); // start date, end date not currently supported for GLASS

                                                                    // The run counts as successful only when both the
                                                                    // output file and the log file exist.
                                                                    if (File.Exists(outputFileNamePath) && File.Exists(logFilePath))
                                                                    {
                                                                        CloseApplication(string.Empty);
                                                                    }
                                                                    else
                                                                    {
                                                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                        CloseApplication(Resources.NoRecordsWereFound);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Reached when the argument count, a path or one of the parsed
                                // values failed its check.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // DALMERIX and the CALSAZA mode share this branch; it accepts six to nine
                        // arguments, and the extra ones carry an optional facility code and an
                        // optional report month and year.
                        case CommandLineModes.DalmeRix or CommandLineModes.CALSAZA_Deprecated:
                            {
                                // With 6 arguments only the base values are given: configuration,
                                // database-populated flag, heatmap flag, analysis file and output
                                // file at positions 2 to 6.
                                if (new[] { 6, 7, 8, 9 }.Contains(numArgumentsCommandLine))
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        // The configuration must read successfully and arguments 3
                                        // and 4 must both parse as bools before any optional
                                        // argument is looked at.
                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false) && bool.TryParse(commandLineArguments[3].NullSafeString(), out bool dbPopulated) && bool.TryParse(commandLineArguments[4].NullSafeString(), out bool showOnHeatmap))
                                        {
                                            // The report month stays at the default DateTime (1
                                            // January of year 1) unless a month and year are
                                            // given, and the facility code stays at the library's
                                            // no-override value unless one is given.
                                            var reportMonth = new DateTime();
                                            int overrideFacilityCode = CommonRoutines.DoNotOverrideFacilityCode;

                                            switch (numArgumentsCommandLine)
                                            {
                                                case 6:
                                                    break;

                                                // override the facility code with an argument
                                                case 7:
                                                    // With seven arguments, argument 7 is a facility
                                                    // code that must be an integer from 1000 to 99999;
                                                    // anything else ends the run.
                                                    if (!int.TryParse(commandLineArguments[7], out overrideFacilityCode) || overrideFacilityCode < 1000 || overrideFacilityCode > 99999)
                                                    {
                                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                        CloseApplication(Resources.ConfigurationProblem);
                                                    }

                                                    break;

                                                // report month and year arguments
                                                case 8:
                                                    {
                                                        // With eight arguments, argument 7 is the month (1
                                                        // to 12) and argument 8 the year (above 1900), e.g.
                                                        // "3" and "2024" give a report month of 1 March
                                                        // 2024.
                                                        if (int.TryParse(commandLineArguments[7].NullSafeString(), out int month) && month is >= 1 and <= 12)
                                                        {
                                                            if (int.TryParse(commandLineArguments[8].NullSafeString(), out int year) && year > 1900)
                                                            {
                                                                reportMonth = new DateTime(year, month, 1);
                                                            }
                                                            else
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.ConfigurationProblem);
                                                            }
                                                        }
                                                        else
                                                        {
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.ConfigurationProblem);
                                                        }

                                                        break;
                                                    }

                                                // facility code, report month and year arguments
                                                case 9:
                                                    {
                                                        // With nine arguments, argument 7 is the facility
                                                        // code (1000 to 99999) and arguments 8 and 9 are the
                                                        // month and year, checked the same way as the
                                                        // eight-argument form.
                                                        if (!int.TryParse(commandLineArguments[7], out overrideFacilityCode) || overrideFacilityCode < 1000 || overrideFacilityCode > 99999)
                                                        {
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.ConfigurationProblem);
                                                        }

                                                        if (int.TryParse(commandLineArguments[8].NullSafeString(), out int month) && month is >= 1 and <= 12)
                                                        {
                                                            if (int.TryParse(commandLineArguments[9].NullSafeString(), out int year) && year > 1900)
                                                            {
                                                                // The report month is always the first day of the
                                                                // given month.
                                                                reportMonth = new DateTime(year, month, 1);
                                                            }
                                                            else
                                                            {
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.ConfigurationProblem);
                                                            }
                                                        }
                                                        else
                                                        {
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.ConfigurationProblem);
                                                        }

                                                        break;
                                                    }

                                                // Counts outside six to nine were already excluded
                                                // by the outer check, so this branch only guards the
                                                // switch.
                                                default:
                                                    // abort entirely
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.ConfigurationProblem);
                                                    break;
                                            }

                                            // The analysis file is argument 5 for every accepted
                                            // count, so the optional values never shift it.
                                            var analysisFileName = commandLineArguments[5];
                                            if ((Path.IsPathRooted(analysisFileName) && File.Exists(analysisFileName)) || File.Exists(Globals.s_applicationDataPathCurrent + analysisFileName))
                                            {
                                                TorroTec.FileNameInfo analysisFile;
                                                if (Path.IsPathRooted(analysisFileName))
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }
                                                else
                                                {
                                                    var file = new FileInfo(Path.GetFullPath(Globals.s_applicationDataPathCurrent + analysisFileName));
                                                    analysisFile = new TorroTec.FileNameInfo(file.Name, file.DirectoryName + Path.DirectorySeparatorChar);
                                                }

                                                // The output file is argument 6; a relative name
                                                // goes into the current data path, and its folder
                                                // must exist.
                                                var outputFileNamePath = commandLineArguments[6];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationDataPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);
                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        // The file array is built inline with a null at
                                                        // index 0; the parsed report month, flags and
                                                        // facility code are passed to the shared export.
                                                        CommonRoutines.RunExport(new[] { null, analysisFile }, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), reportMonth, dbPopulated, showOnHeatmap, overrideFacilityCode);

                                                        // A missing output file after the export is reported
                                                        // as no records found.
                                                        if (File.Exists(outputFileNamePath))
                                                        {
                                                            CloseApplication(string.Empty);
                                                        }
                                                        else
                                                        {
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.NoRecordsWereFound);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Any failed check in this case, including an unreadable
                                // configuration or a non-boolean flag, ends here.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // creates Epi Word report from existing Analysis File, no UI OR embedded report
                        case CommandLineModes.EpidemiologyWordExport:
                            {
                                // These Word report modes need at least four arguments and hand
                                // the whole argument array, mode included, to the report
                                // generator, which reads its own values from it.
                                if (numArgumentsCommandLine >= 4)
                                {
                                    EPI_DQ_ReportLibrary.EpidemiologyReport.GenerateReportBatchMode(commandLineArguments, true);
                                }

                                // If the generator returns instead of ending the process, or fewer
                                // than four arguments were given, the run ends with the
                                // configuration-problem exit.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // creates Antibiogram Word report from existing Analysis File, no UI OR embedded report
                        case CommandLineModes.AntibiogramWord:
                            {
                                // The antibiogram report follows the same pattern: at least four
                                // arguments, whole array passed on, configuration-problem exit if
                                // control comes back.
                                if (numArgumentsCommandLine >= 4)
                                {
                                    EPI_DQ_ReportLibrary.AntibiogramWord.GenerateReportBatchMode(commandLineArguments, true);
                                }

                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // creates Data Quality Word report from existing Analysis File, no UI OR embedded report
                        case CommandLineModes.DataQualityWordExport:
                            {
                                // The data-quality report also needs at least four arguments and
                                // receives the complete argument array.
                                if (numArgumentsCommandLine >= 4)
                                {
                                    EPI_DQ_ReportLibrary.DataQualityReport.GenerateReportBatchMode(commandLineArguments, true);
                                }

                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }
                        case CommandLineModes.QUARIVAN_WordExport:
                            {
                                // The QUARIVAN report needs at least four arguments; when control
                                // returns, the run ends with the configuration-problem exit.
                                if (numArgumentsCommandLine >= 4)
                                {
                                    EPI_DQ_ReportLibrary.QUARIVAN_EpidemiologyReport.GenerateReportBatchMode(commandLineArguments, true);
                                }

                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }
                        case CommandLineModes.PapuaNewGuineaWordExport:
                            {
                                // Unlike the Word modes above, these two only break out of the
                                // switch, so both a short argument list and a returned report call
                                // reach the final CloseApplication with an empty message and no
                                // error code set here.
                                if (numArgumentsCommandLine < 4)
                                {
                                    break;
                                }
                                EPI_DQ_ReportLibrary.MIMETIA_EpidemiologyReport.GenerateReportBatchMode(commandLineArguments, true);
                                break;
                            }
                        case CommandLineModes.CYRETIX:
                            {
                                if (numArgumentsCommandLine < 4)
                                {
                                    break;
                                }
                                EPI_DQ_ReportLibrary.CYRETIX_EpidemiologyReport.GenerateReportBatchMode(commandLineArguments, true);
                                break;
                            }
                        case CommandLineModes.CALTELIO or CommandLineModes.CALTELIO_NoReport:
                            {
                                // Both CALTELIO modes need at least seven arguments: configuration
                                // file, Excel template, output file, start date and end date at
                                // positions 2 to 6, then one or more analysis files from position
                                // 7.
                                if (commandLineArguments.Count() - 1 >= 7)
                                {
                                    // The plain CALTELIO mode asks the export to include its
                                    // report; CALTELIO_NO_REPORT passes false.
                                    var exportReport = (commandLineArguments[1].ToUpperInvariant() == CommandLineModes.CALTELIO);
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // A relative template name is joined to the current
                                            // output path, not the data path.
                                            string excelTemplateFileName = commandLineArguments[3];
                                            if (!Path.IsPathRooted(excelTemplateFileName))
                                            {
                                                excelTemplateFileName = Globals.s_applicationOutputPathCurrent + excelTemplateFileName;
                                            }

                                            // The template must exist and pass the export's own
                                            // template check; otherwise the run ends with a
                                            // message that includes the resolved template path.
                                            if (!File.Exists(excelTemplateFileName) || !CALNEVIO.CALTELIO.Export.CheckExcelInputTemplate(excelTemplateFileName))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.YouMustChooseAnEgaspExcelTemplateFile + "\r\n" + excelTemplateFileName);
                                            }

                                            // A relative output name is also joined to the current
                                            // output path; it is not normalised and its folder is
                                            // not checked here.
                                            string outputFileNamePath = commandLineArguments[4];
                                            if (!Path.IsPathRooted(outputFileNamePath))
                                            {
                                                outputFileNamePath = Globals.s_applicationOutputPathCurrent + outputFileNamePath;
                                            }

                                            // Both dates must be in yyyyMMdd form; a later start
                                            // date only writes a message to standard error before
                                            // the configuration-problem exit.
                                            if (DateTime.TryParseExact(commandLineArguments[5].NullSafeString(), "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out DateTime testDateFrom) && DateTime.TryParseExact(commandLineArguments[6].NullSafeString(), "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out DateTime testDateTo))
                                            {
                                                if (testDateFrom > testDateTo)
                                                {
                                                    Console.Error.WriteLine(Resources.TheEndDateCannotPrecedeTheStartDate);
                                                }
                                                else
                                                {
                                                    var analysisFiles = new List<string>();
                                                    // Every argument from position 7 to the end is an
                                                    // analysis file, resolved against the current data
                                                    // path when relative, e.g. nine arguments give files
                                                    // at positions 7, 8 and 9.
                                                    for (int iCounter = 7, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                                    {
                                                        string analysisFilePath = commandLineArguments[iCounter];
                                                        if (!Path.IsPathRooted(analysisFilePath))
                                                        {
                                                            analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                        }

                                                        analysisFiles.Add(analysisFilePath);
                                                    }

                                                    // A one-element array holding null is prepended, so
                                                    // the analysis files start at index 1 like the
                                                    // single-file modes.
                                                    var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                                    allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                                    // Template and output are each passed as folder with
                                                    // trailing separator plus bare file name.
                                                    CALNEVIO.CALTELIO.Export.ExportToEGASP(allAnalysisFiles, testDateFrom, testDateTo, Path.GetDirectoryName(excelTemplateFileName) + Path.DirectorySeparatorChar, Path.GetFileName(excelTemplateFileName), Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), exportReport);

                                                    if (File.Exists(excelTemplateFileName))
                                                    {
                                                        CloseApplication(string.Empty);
                                                    }
                                                    else
                                                    {
                                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                        CloseApplication(Resources.ThereWasAnErrorDuringTheConversion);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // A failed argument count, configuration read or date parse ends
                                // the run here.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // Both TelviRen modes need at least twelve arguments: positions 2 to 11
                        // hold settings and the output file, and position 12 onward the analysis
                        // files.
                        case CommandLineModes.TelviRen_ModelA_Export or CommandLineModes.TelviRen_ModelB_Export:
                            {
                                if (commandLineArguments.Count() - 1 >= 12)
                                {
                                    // TELVIREN_A selects model A; TELVIREN_B passes false for the
                                    // same parameter.
                                    var exportModelA = ((commandLineArguments[1].ToUpperInvariant() ?? "") == CommandLineModes.TelviRen_ModelA_Export);

                                    // The configuration name, like the data year, dataset type and
                                    // source type below, is trimmed before use.
                                    string configurationFileName = commandLineArguments[2].Trim();
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // The data year in argument 3 must be an integer of at
                                            // least 2015; otherwise the run ends with a data-year
                                            // message.
                                            if (!int.TryParse(commandLineArguments[3].Trim(), out int dataYear) || dataYear < 2015)
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.InvalidValues + " - " + Resources.DataYear);
                                            }

                                            // Dataset type (argument 5) and surveillance source
                                            // type (argument 7) are upper-cased before use.
                                            string datasetType = commandLineArguments[5].ToUpperInvariant().Trim();
                                            string sourceType = commandLineArguments[7].ToUpperInvariant().Trim();
                                            // Arguments 4, 6 and 8 must all parse as bools:
                                            // individual data, serotyping and the all-syndromes
                                            // core method override.
                                            if (bool.TryParse(commandLineArguments[4], out bool dataIsIndividual) && bool.TryParse(commandLineArguments[6], out bool includeSerotyping) && bool.TryParse(commandLineArguments[8], out bool allSyndromesCoreMethodOverride))
                                            {
                                                var validOptions = TelviRen.Constants.SurveillanceProgram.AllTypes;
                                                // The source type must be one of the library's
                                                // surveillance program types; otherwise the run ends
                                                // with a surveillance-program message.
                                                if (!validOptions.Contains(sourceType))
                                                {
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.InvalidValues + " - " + Resources.SurveillanceProgram);
                                                }

                                                // Arguments 9 and 10 must also parse as bools: show
                                                // the export summary of records and de-identify the
                                                // laboratory and clinical IDs.
                                                if (bool.TryParse(commandLineArguments[9], out bool showExportSummatyOfRecords) && bool.TryParse(commandLineArguments[10], out bool deidentifyLabClinicalIDs))
                                                {
                                                    // A relative output name is joined to the current
                                                    // output path.
                                                    string outputFileNamePath = commandLineArguments[11];
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationOutputPathCurrent + outputFileNamePath;
                                                    }

                                                    var analysisFiles = new List<string>();
                                                    // Analysis files run from position 12 to the last
                                                    // argument; thirteen or more arguments in total are
                                                    // guaranteed by the count check above.
                                                    for (int iCounter = 12, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                                    {
                                                        string analysisFilePath = commandLineArguments[iCounter];
                                                        if (!Path.IsPathRooted(analysisFilePath))
                                                        {
                                                            analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                        }

                                                        analysisFiles.Add(analysisFilePath);
                                                    }

                                                    var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                                    allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                                    // The export succeeds only when it returns 0 and the
                                                    // output file exists; the data-check report goes to
                                                    // the output folder with a time-stamped name such as
                                                    // "<format> - <report title> 2024-03-01
                                                    // 14-05-09.xlsx".
                                                    if (CALNEVIO.TelviRen.Library.PrilaLia_Exports.ExportToPrilaLia(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), exportModelA, dataYear, dataIsIndividual, datasetType, includeSerotyping, sourceType, allSyndromesCoreMethodOverride, showExportSummatyOfRecords, deidentifyLabClinicalIDs, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, $"{(exportModelA ? DataFileFormats.TelviRen_Model_A : DataFileFormats.TelviRen_Model_B)} - {Resources.DataCheckAndMonitoringReport} {DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss")}.xlsx") == 0 && File.Exists(outputFileNamePath))
                                                    {
                                                        CloseApplication(string.Empty);
                                                    }
                                                    else
                                                    {
                                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                        CloseApplication(Resources.ThereWasAnErrorDuringTheConversion);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // A short argument list, unreadable configuration or non-boolean
                                // flag ends the run here.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // EARS-VET needs at least six arguments: configuration file, reporting
                        // year, country of interest and output file at positions 2 to 5, then
                        // analysis files from position 6.
                        case CommandLineModes.EARS_Vet:
                            {
                                if (numArgumentsCommandLine >= 6)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        // The reporting year in argument 3 must be an integer of
                                        // at least 2000; a lower year or a non-number drops
                                        // through to the configuration-problem exit.
                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false) && int.TryParse(commandLineArguments[3], out int reportingYear) && reportingYear >= 2000)
                                        {
                                            // The country of interest is trimmed and passed to the
                                            // export unchanged otherwise.
                                            string countryOfInterest = commandLineArguments[4].Trim();

                                            // A relative output name is joined to the current
                                            // output path, not the data path.
                                            string outputFileNamePath = commandLineArguments[5];
                                            if (!Path.IsPathRooted(outputFileNamePath))
                                            {
                                                outputFileNamePath = Globals.s_applicationOutputPathCurrent + outputFileNamePath;
                                            }

                                            var analysisFiles = new List<string>();
                                            // With exactly six arguments the loop runs once, so at
                                            // least one analysis file is always passed.
                                            for (int iCounter = 6, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                            {
                                                string analysisFilePath = commandLineArguments[iCounter];
                                                if (!Path.IsPathRooted(analysisFilePath))
                                                {
                                                    analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                }

                                                analysisFiles.Add(analysisFilePath);
                                            }

                                            var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                            allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                            CALNEVIO.EARS_Vet.Constants.ReturnCodes exportSuccess = EARS_Vet.EARS_Vet_Export.EarsVetExport(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), reportingYear, countryOfInterest);

                                            // Each return code from the export maps to its own
                                            // outcome: success needs the output file to exist, no
                                            // results gives its own message, and any other code
                                            // reports a processing error.
                                            switch (exportSuccess)
                                            {
                                                case CALNEVIO.EARS_Vet.Constants.ReturnCodes.Success:
                                                    if (File.Exists(outputFileNamePath))
                                                    {
                                                        CloseApplication(string.Empty);
                                                    }

                                                    // A success code without an output file only breaks
                                                    // out here and reaches the configuration-problem
                                                    // exit below.
                                                    break;
                                                case CALNEVIO.EARS_Vet.Constants.ReturnCodes.AnalysisProducedNoResults:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.TheAnalysisProducedNoResults);
                                                    break;
                                                default:
                                                    {
                                                        Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                        CloseApplication(Resources.ThereWasAnErrorDuringProcessing);
                                                        break;
                                                    }
                                            }
                                        }
                                    }
                                }

                                // Reached after any failed check or a success code with no output
                                // file.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // AMRIS needs at least seven arguments: configuration file, sample type,
                        // urinary-excretion flag, a value passed through to the export, and output
                        // file at positions 2 to 6, then analysis files from position 7.
                        case CommandLineModes.AMRIS:
                            {
                                if (numArgumentsCommandLine >= 7)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            string sampleType = commandLineArguments[3].ToUpperInvariant().Trim();
                                            // The sample type must be HUMAN, ANIMAL or
                                            // ENVIRONMENTAL in any case, and argument 4 must parse
                                            // as a bool.
                                            if (new[] { "HUMAN", "ANIMAL", "ENVIRONMENTAL" }.Contains(sampleType) && bool.TryParse(commandLineArguments[4].NullSafeString(), out bool onlyIncludeUrinaryExcretion))
                                            {
                                                string unusedVetAnalysisGroup = commandLineArguments[5];
                                                // The output file resolves against the current
                                                // output path when relative, and its folder must
                                                // exist.
                                                string outputFileNamePath = commandLineArguments[6];
                                                if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                                {
                                                    if (!Path.IsPathRooted(outputFileNamePath))
                                                    {
                                                        outputFileNamePath = Globals.s_applicationOutputPathCurrent + outputFileNamePath;
                                                    }

                                                    outputFileNamePath = Path.GetFullPath(outputFileNamePath);
                                                    if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                    {
                                                        var analysisFiles = new List<string>();
                                                        // Analysis files run from position 7 to the end and
                                                        // are resolved against the current data path when
                                                        // relative.
                                                        for (int iCounter = 7, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                                        {
                                                            string analysisFilePath = commandLineArguments[iCounter];
                                                            if (!Path.IsPathRooted(analysisFilePath))
                                                            {
                                                                analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                            }

                                                            analysisFiles.Add(analysisFilePath);
                                                        }

                                                        var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                                        allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                                        // The export code starts as Success, but one of the
                                                        // three sample types always matches because the type
                                                        // was checked above.
                                                        CALNEVIO.AMRIS.Constants.ReturnCodes exportSuccess = CALNEVIO.AMRIS.Constants.ReturnCodes.Success;

                                                        // The sample type picks the record class for the
                                                        // generic export; all three calls take the same
                                                        // file, output, flag and pass-through arguments.
                                                        switch (sampleType ?? "")
                                                        {
                                                            case "HUMAN":
                                                                exportSuccess = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.HumanRecord>(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), onlyIncludeUrinaryExcretion, unusedVetAnalysisGroup);
                                                                break;
                                                            case "ANIMAL":
                                                                exportSuccess = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.AnimalRecord>(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), onlyIncludeUrinaryExcretion, unusedVetAnalysisGroup);
                                                                break;
                                                            case "ENVIRONMENTAL":
                                                                exportSuccess = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.EnvironmentalRecord>(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), onlyIncludeUrinaryExcretion, unusedVetAnalysisGroup);
                                                                break;
                                                        }

                                                        // Success needs the output file to exist; no
                                                        // isolates and an unwritable output get their own
                                                        // messages, and any other code, or success without a
                                                        // file, falls through to the configuration-problem
                                                        // exit.
                                                        switch (exportSuccess)
                                                        {
                                                            case CALNEVIO.AMRIS.Constants.ReturnCodes.Success:
                                                                if (File.Exists(outputFileNamePath))
                                                                {
                                                                    CloseApplication(string.Empty);
                                                                }

                                                                break;
                                                            case CALNEVIO.AMRIS.Constants.ReturnCodes.NoIsolatesFound:
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.NoRecordsWereFound);
                                                                break;
                                                            case CALNEVIO.AMRIS.Constants.ReturnCodes.UnableToGenerateOutputFile:
                                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                                CloseApplication(Resources.ThereWasAnErrorDuringProcessing);
                                                                break;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Reached after a failed argument check or an export result not
                                // handled above.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // INFECT-AMR needs at least five arguments: configuration file, program
                        // areas and output file at positions 2 to 4, then analysis files from
                        // position 5.
                        case CommandLineModes.INFECT_AMR:
                            {
                                if (numArgumentsCommandLine >= 5)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            string programAreas = commandLineArguments[3];
                                            // The word "none" in any case means no program areas
                                            // and is passed on as an empty string; any other value
                                            // is passed through unchanged.
                                            if (programAreas.ToLowerInvariant() == "none")
                                            {
                                                programAreas = string.Empty;
                                            }

                                            // A blank output argument fails; otherwise a relative
                                            // name is joined to the current output path and its
                                            // folder must exist.
                                            string outputFileNamePath = commandLineArguments[4];
                                            if (!string.IsNullOrWhiteSpace(outputFileNamePath))
                                            {
                                                if (!Path.IsPathRooted(outputFileNamePath))
                                                {
                                                    outputFileNamePath = Globals.s_applicationOutputPathCurrent + outputFileNamePath;
                                                }

                                                outputFileNamePath = Path.GetFullPath(outputFileNamePath);
                                                if (Directory.Exists(Path.GetDirectoryName(outputFileNamePath)))
                                                {
                                                    var analysisFiles = new List<string>();
                                                    // Every argument from position 5 onward is an
                                                    // analysis file, resolved against the current data
                                                    // path when relative.
                                                    for (int iCounter = 5, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                                    {
                                                        string analysisFilePath = commandLineArguments[iCounter];
                                                        if (!Path.IsPathRooted(analysisFilePath))
                                                        {
                                                            analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                        }

                                                        analysisFiles.Add(analysisFilePath);
                                                    }

                                                    var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                                    allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                                    CALNEVIO.INFECT_AMR.ReturnCodes exportSuccess = CALNEVIO.INFECT_AMR.Export.GenerateExport(allAnalysisFiles, Path.GetDirectoryName(outputFileNamePath) + Path.DirectorySeparatorChar, Path.GetFileName(outputFileNamePath), programAreas);

                                                    // Success ends the run without checking for the
                                                    // output file; other known codes give their own
                                                    // messages, and unknown codes fall through to the
                                                    // configuration-problem exit.
                                                    switch (exportSuccess)
                                                    {
                                                        case CALNEVIO.INFECT_AMR.ReturnCodes.Success:
                                                            CloseApplication(string.Empty);
                                                            break;
                                                        case CALNEVIO.INFECT_AMR.ReturnCodes.NoIsolatesFound:
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.NoRecordsWereFound);
                                                            break;
                                                        case CALNEVIO.INFECT_AMR.ReturnCodes.UnableToGenerateOutputFile:
                                                            Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                            CloseApplication(Resources.ThereWasAnErrorDuringProcessing);
                                                            break;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Reached after a failed check or an unhandled export code.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // GARRARIX needs at least twelve arguments: configuration, delivery date,
                        // laboratory name and code, two flags, test year, start and end dates and
                        // output folder at positions 2 to 11, then analysis files from position
                        // 12.
                        case CommandLineModes.GARRARIX:
                            {
                                if (numArgumentsCommandLine >= 12)
                                {
                                    string configurationFileName = commandLineArguments[2];
                                    if ((Path.IsPathRooted(configurationFileName) && File.Exists(configurationFileName)) || File.Exists(Globals.s_applicationConfigPath + configurationFileName))
                                    {
                                        if (Path.IsPathRooted(configurationFileName))
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(configurationFileName));
                                        }
                                        else
                                        {
                                            Globals.Laboratory.ConfigurationFile = Path.GetFileName(Path.GetFullPath(Globals.s_applicationConfigPath + configurationFileName));
                                        }

                                        if (modConfigurationRoutines.ReadConfigurationFile(false, false))
                                        {
                                            // Dates are accepted as "yyyy/MM/dd" or "yyyy/M/d", so
                                            // "2024/03/05" and "2024/3/5" both parse; with a null
                                            // provider the '/' stands for the current culture's
                                            // date separator.
                                            if (!DateTime.TryParseExact(commandLineArguments[3], "yyyy/MM/dd", null, System.Globalization.DateTimeStyles.None, out DateTime deliveryDate) && !DateTime.TryParseExact(commandLineArguments[3], "yyyy/M/d", null, System.Globalization.DateTimeStyles.None, out deliveryDate))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.PlannedDeliveryDate);
                                            }

                                            // A blank laboratory name ends the run; the laboratory
                                            // code in argument 5 is not checked.
                                            string laboratoryName = commandLineArguments[4];
                                            if (string.IsNullOrWhiteSpace(laboratoryName))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.LaboratoryCode);
                                            }

                                            string laboratoryCode = commandLineArguments[5];

                                            // Arguments 6 and 7 must parse as bools: whether to
                                            // interpret susceptibility results and whether to
                                            // resolve ambiguous bacteria automatically.
                                            if (!bool.TryParse(commandLineArguments[6], out bool performSusceptibilityInterpretation))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.ConfigurationProblem);
                                            }

                                            if (!bool.TryParse(commandLineArguments[7], out bool automaticlyResolveAmbiguousBacteria))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.ConfigurationProblem);
                                            }

                                            var testYear = 0;
                                            // The test year in argument 8 must be an integer of at
                                            // least 1.
                                            if (!commandLineArguments[8].TryToInvariantInt(ref testYear) || testYear < 1)
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.ConfigurationProblem);
                                            }

                                            if (!DateTime.TryParseExact(commandLineArguments[9], "yyyy/MM/dd", null, System.Globalization.DateTimeStyles.None, out DateTime startDate) && !DateTime.TryParseExact(commandLineArguments[9], "yyyy/M/d", null, System.Globalization.DateTimeStyles.None, out startDate))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.StartDate);
                                            }

                                            if (!DateTime.TryParseExact(commandLineArguments[10], "yyyy/MM/dd", null, System.Globalization.DateTimeStyles.None, out DateTime endDate) && !DateTime.TryParseExact(commandLineArguments[10], "yyyy/M/d", null, System.Globalization.DateTimeStyles.None, out endDate))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.EndDate);
                                            }

                                            // A start date later than the end date ends the run
                                            // with its own message.
                                            if (startDate > endDate)
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.TheEndDateCannotPrecedeTheStartDate);
                                            }

                                            // Argument 11 names an output folder, not a file; it
                                            // must exist and hold no files, though subfolders are
                                            // allowed.
                                            string outputDataPath = Path.GetFullPath(commandLineArguments[11]);
                                            if (!Directory.Exists(outputDataPath))
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.TheFolderWasNotFound);
                                            }
                                            else if (Directory.EnumerateFiles(outputDataPath).Any())
                                            {
                                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                CloseApplication(Resources.TheOutputDirectoryMustBeEmpty);
                                            }

                                            // A trailing backslash is added when missing, e.g.
                                            // C:\out becomes C:\out\, because the export receives
                                            // the folder as a prefix.
                                            if (!outputDataPath.EndsWith("\\"))
                                            {
                                                outputDataPath += "\\";
                                            }

                                            var analysisFiles = new List<string>();
                                            // Analysis files run from position 12 to the end and
                                            // are resolved against the current data path when
                                            // relative.
                                            for (int iCounter = 12, loopTo = commandLineArguments.Count() - 1; iCounter <= loopTo; iCounter++)
                                            {
                                                string analysisFilePath = commandLineArguments[iCounter];
                                                if (!Path.IsPathRooted(analysisFilePath))
                                                {
                                                    analysisFilePath = Globals.s_applicationDataPathCurrent + analysisFilePath;
                                                }

                                                analysisFiles.Add(analysisFilePath);
                                            }

                                            var allAnalysisFiles = new TorroTec.FileNameInfo[1];
                                            allAnalysisFiles = allAnalysisFiles.Concat(analysisFiles.Select(f => new TorroTec.FileNameInfo(f))).ToArray();
                                            // The literal true passed after the laboratory code is
                                            // fixed in batch mode; the parsed dates, flags and
                                            // year follow.
                                            CALNEVIO.GARRARIX.PublicConstants.ReturnCodes exportSuccess = CALNEVIO.GARRARIX.Export.GenerateExport(allAnalysisFiles, outputDataPath, deliveryDate, laboratoryName, laboratoryCode, true, performSusceptibilityInterpretation, automaticlyResolveAmbiguousBacteria, testYear, startDate, endDate);

                                            // Every export code is mapped to an exit message, and
                                            // the default arm covers any code not listed, so this
                                            // switch always ends the process.
                                            switch (exportSuccess)
                                            {
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.Success:
                                                    CloseApplication(string.Empty);
                                                    break;
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryDoesNotExist:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.TheFolderWasNotFound);
                                                    break;
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryIsNotEmpty:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.TheOutputDirectoryMustBeEmpty);
                                                    break;
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.NoIsolatesFound:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.NoRecordsWereFound);
                                                    break;
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.UnableToGenerateOutputFiles:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.TheFileCouldNotBeCreated);
                                                    break;
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.AnalysisCancelled:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.Cancel);
                                                    break;
                                                default:
                                                    Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                                    CloseApplication(Resources.ThereWasAnErrorDuringProcessing);
                                                    break;
                                            }
                                        }
                                    }
                                }

                                // Reached only when the argument count or configuration read
                                // failed, since every branch after a successful read ends the
                                // process.
                                Globals.s_batchModeExitCode = (int)Constants.BatchModeStatus.Error;
                                CloseApplication(Resources.ConfigurationProblem);
                                break;
                            }

                        // The default case runs the macro or report file found during the first
                        // switch; batch mode is only on here when that file exists.
                        default:
                            {
                                // Init the analysis global variables
                                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

                                // The cluster count is reset separately, because
                                // InitializeAnalysis is not given it.
                                Globals.s_saTScanClusterCount = 0;

                                // test to see if we are running a macro/report
                                // note fileName could be a macro or a report
                                if ((Microsoft.VisualBasic.Strings.Right(fileName.NullSafeUpperInvariant(), 4) ?? "") == (FileExtensions.Macro.ToUpperInvariant() ?? ""))
                                {
                                    // The "BATCH_MODE" mode string tells the macro runner it is
                                    // running without the user interface; the other values are
                                    // starting values the runner may overwrite by ref.
                                    string macroMode = "BATCH_MODE";
                                    bool reportIsNew = false;
                                    string outputFileName = string.Empty;
                                    bool firstDateEntrySetting = false;
                                    bool useTestDateSetting = true;

                                    OutputModes outputDestination = OutputModes.NotSet;

                                    var loadFileExtension = -1;

                                    // The macro runner fills the file, criteria, output
                                    // destination and export arrays by ref.
                                    modAnalysisRoutines.MacroAnalyses.ReadRunMacro(
                                      ref macroMode,
                                      ref fileNamePath,
                                      ref fileName,
                                      ref reportIsNew,
                                      ref outputFileName,
                                      ref firstDateEntrySetting,
                                      ref useTestDateSetting,
                                      ref allAnalysisDataFiles,
                                      ref allCriteria,
                                      ref outputDestination,
                                      ref allExportFiles,
                                      loadFileExtension,
                                      false,
                                      -1,
                                      ASTTestPanel.PopularForThisRevision,
                                      ASTTestPanel.PopularForThisRevision,
                                      false,
                                      default,
                                      default);
                                }
                                else if ((Microsoft.VisualBasic.Strings.Right(fileName.NullSafeUpperInvariant(), 4) ?? "") == (FileExtensions.Report.ToUpperInvariant() ?? ""))
                                {
                                    // Two-element arrays are used with the report at index 1 and
                                    // index 0 unused, matching the one-based arrays elsewhere in
                                    // this file.
                                    reports = new ReportComponent[2];
                                    showChart = new bool[2];
                                    reports[1].ComponentFilePath = fileNamePath;
                                    reports[1].ComponentFileName = fileName;
                                    showChart[1] = true;

                                    string reportMode = "BATCH_MODE";

                                    OutputModes outputDestination = OutputModes.NotSet;

                                    bool reportIsNew = true;
                                    bool chartIsNew = true;
                                    var loadFileExtension = 0;

                                    // The report runner receives the report list and chart flags
                                    // by ref along with the same analysis arrays as the macro
                                    // path.
                                    modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref reportMode,
                                        ref fileNamePath,
                                        fileName,
                                        ref reports,
                                        ref showChart,
                                        ref allAnalysisDataFiles,
                                        ref allCriteria,
                                        ref outputDestination,
                                        ref allExportFiles,
                                        ref reportIsNew,
                                        ref chartIsNew,
                                        ref loadFileExtension,
                                        -1,
                                        false,
                                        default,
                                        default,
                                        -1,
                                        false,
                                        ASTTestPanel.PopularForThisRevision,
                                        ASTTestPanel.PopularForThisRevision,
                                        false);

                                    // delete the session temp database after all needed information from it is safe 'in memory' for this run
                                    if (File.Exists(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite))
                                    {
                                        // The session database is removed once the report has run;
                                        // in the macro path it is left for CloseApplication's
                                        // session cleanup.
                                        File.Delete(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
                                    }
                                }
                                break;
                            }
                    }
                }

                // Interactive runs arrive here after the main form closes, and batch modes that
                // merely break out of the switch arrive here too.
                CloseApplication(string.Empty);
            }
            catch (Exception theException)
            {
                // The handler reports the error; resourceFailedToLoad is required by its signature
                // and is not read afterwards here.
                var resourceFailedToLoad = false;
                modMiscellaneous.SystemErrorHandler(theException, nameof(Main), nameof(CALNEVIO_Main), Globals.s_batchMode, ref resourceFailedToLoad, false); // only produces error messages

                // Two exception types get their own batch exit codes, a locked output file and a
                // busy shared resource, and anything else gets the general error code.
                Globals.s_batchModeExitCode = theException switch
                {
                    TorroTec.OutputDestinationInUseException => (int)Constants.BatchModeStatus.FileLocked,
                    TorroTec.SharedResourceBusyException => (int)Constants.BatchModeStatus.DatabaseLocked,
                    _ => (int)Constants.BatchModeStatus.Error
                };

                // The exception message is shown or written to standard error by CloseApplication,
                // depending on batch mode.
                CloseApplication(theException.Message);
            }
        }



        /// <summary>
        /// Ends the process after cleaning up; it never returns normally, because both branches and
        /// the catch call Environment.Exit.
        /// </summary>
        internal static void CloseApplication(string closeApplicationMessage)
        {
            // Any exception during cleanup falls to the catch below, which still exits the
            // process, with code 99.
            try
            {
                // Close any open files (log files etc.)
                Microsoft.VisualBasic.FileSystem.FileClose();

                // remove the session 'set of valid entries' SQLite file
                bool validEntriesFileFlag = false;
                // The valid-entries session file is deleted on every exit, in both batch and
                // interactive runs.
                if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, true, ref validEntriesFileFlag))
                {
                    File.Delete(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession);
                }

                // Messages appear in a box only interactively and only when not blank; batch runs
                // send them to standard error below.
                if (!Globals.s_batchMode && !string.IsNullOrWhiteSpace(closeApplicationMessage))
                {
                    Microsoft.VisualBasic.Interaction.MsgBox(closeApplicationMessage, Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
                }

                // The favourite folders are saved as JSON in the settings only in interactive
                // runs, so a batch run never changes them.
                if (!Globals.s_batchMode && Globals.s_dataFileFavorites is not null)
                {
                    var js = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(List<Tuple<string, string>>));
                    using (var ms = new MemoryStream())
                    {
                        // The serializer writes UTF-8 bytes, which are turned into text before
                        // being stored in the DataFileFavorites setting.
                        js.WriteObject(ms, Globals.s_dataFileFavorites);
                        Settings.Default.DataFileFavorites = System.Text.Encoding.UTF8.GetString(ms.ToArray());
                        Settings.Default.Save();
                    }
                }

                // Word and temporary-file cleanup runs before the exit code is chosen, on every
                // exit path.
                SessionCloseCalnevioSession();

                // A batch run exits with its stored code when that code is not NoError and writes
                // any non-empty message to standard error first; every other run exits with 0.
                if (Globals.s_batchMode && Globals.s_batchModeExitCode != (int)Constants.BatchModeStatus.NoError)
                {
                    if (!string.IsNullOrEmpty(closeApplicationMessage))
                        Console.Error.WriteLine(closeApplicationMessage);

                    Environment.Exit(Globals.s_batchModeExitCode);
                }
                else
                    Environment.Exit(0);

            }
            catch
            {
                // Last attempt to close the application in spite of errors
                Environment.Exit(99);
            }
        }

        /// <summary>
        /// Switches the application and the current thread to the given culture, with a custom
        /// short date pattern.
        /// </summary>
        internal static void SetApplicationCulture(string cultureCode, string dateFormat, bool useFourDigitYear)
        {
            // A culture whose language files cannot be enabled is replaced by the default culture
            // code, so the rest of this method always works with a culture that has translations.
            if (!StaticTranslations.EnableLanguage(cultureCode, Globals.ApplicationPath))
            {
                cultureCode = StaticTranslations.DefaultCultureCode;
            }

            Application.CurrentCulture = new System.Globalization.CultureInfo(cultureCode);

            // The stored date format is turned into the display pattern, with the four-digit-year
            // choice applied.
            dateFormat = LanguageAndDates.GenerateDateDisplayFormat(dateFormat, useFourDigitYear);

            Application.CurrentCulture.DateTimeFormat.ShortDatePattern = dateFormat;

            // The UI culture and the thread culture each get a new CultureInfo and the same short
            // date pattern, so formatting and resource lookup agree.
            System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(cultureCode);
            System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern = dateFormat;
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(cultureCode);
            System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern = dateFormat;
            // Right-to-left cultures switch every template form to right-to-left layout; all
            // others set it back to left-to-right.
            if (Application.CurrentCulture.TextInfo.IsRightToLeft)
            {
                FormTemplate.Global_RightToLeft = RightToLeft.Yes;
            }
            else
            {
                FormTemplate.Global_RightToLeft = RightToLeft.No;
            }

            // month names
            Globals.s_monthNames = Dates.MonthNamesIncludingUnknown();
        }

        /// <summary>
        /// Loads the specimen list for the laboratory's country and builds a lookup from specimen
        /// type number to list position.
        /// </summary>
        internal static void LoadSpecimenList()
        {
            Globals.s_specimens = SpecimenTranslator.GenerateExternalSpecimenList(Globals.Laboratory.CountryCode, Globals.s_applicationLanguagePath);

            // The lookup array is sized to the largest type number plus one, skipping the unused
            // entry at index 0; a list with no entries beyond index 0 makes Max throw, and a
            // non-numeric type number makes int.Parse throw.
            Globals.s_specimenTypeNumberListPositions = new int[Globals.s_specimens.Skip(1).Max(s => int.Parse(s.SpecimenTypeNumber)) + 1];
            // Positions are filled from index 1, e.g. type numbers "5", "2" and "9" at positions 1
            // to 3 give an array of length 10 with [5]=1, [2]=2, [9]=3 and 0 elsewhere.
            for (int iCounter = 1, loopTo = Globals.s_specimens.Count() - 1; iCounter <= loopTo; iCounter++)
            {
                int iSpecimenTypeNum = int.Parse(Globals.s_specimens[iCounter].SpecimenTypeNumber);
                Globals.s_specimenTypeNumberListPositions[iSpecimenTypeNum] = iCounter;
            }
        }

        /// <summary>
        /// Returns the search path when it holds the code file and the application folder
        /// otherwise; neither ref argument is changed here.
        /// </summary>
        internal static string FindFilePath(ref string theSearchPath, ref string theCodeFile)
        {
            string ReturnValue;
            bool codeFileFlag = false;

            // check the search path
            if (modDatabaseTools.FileExists(theSearchPath, theCodeFile, true, ref codeFileFlag))
            {
                ReturnValue = theSearchPath;
            }
            // else return "Application" path
            else
            {
                ReturnValue = Globals.ApplicationPath;
            }

            return ReturnValue;
        }

        /// <summary>
        /// Returns the given path when it is a directory and the application folder otherwise; Main
        /// uses it as the fallback folder when splitting file names.
        /// </summary>
        internal static string UsePath(ref string theSearchPath)
        {
            if (modDatabaseTools.IsDirectory(ref theSearchPath))
            {
                return theSearchPath;
            }
            else
            {
                return Globals.ApplicationPath;
            }
        }

        internal static string GetSoftwareTitle()
        {
            // Reads the entry assembly's title attribute; index 0 assumes the attribute is
            // present, since an assembly without one gives an empty array and the lookup throws.
            var attributes = System.Reflection.Assembly.GetEntryAssembly().GetCustomAttributes(typeof(System.Reflection.AssemblyTitleAttribute), false);
            return ((System.Reflection.AssemblyTitleAttribute)attributes[0]).Title;
        }

        internal static void UpgradeSystemSettings()
        {
            // The upgrade flag is tested again on the settings object handed to the callback, so
            // the upgrade runs at most once and the flag is cleared in the same update.
            Settings.Default.UpdateLocked(settings =>
           {
               if (settings.UpgradeSettings)
               {
                   // Upgrade carries values over from a previous installation's settings, and the
                   // flag is then cleared so the next start skips this step.
                   settings.Upgrade();
                   settings.UpgradeSettings = false;
               }
           });
        }

        internal static void ResetSystemSettings()
        {
            // All settings return to their defaults, and the upgrade flag is cleared so the next
            // start does not upgrade over the reset values.
            Settings.Default.UpdateLocked(settings =>
            {
                settings.Reset();
                settings.UpgradeSettings = false;
            });
        }



        /// <summary>
        /// Runs on every exit through CloseApplication: Word is cleaned up before the session's
        /// temporary files are removed.
        /// </summary>
        private static void SessionCloseCalnevioSession()
        {
            WordLibrary.CleanupWord();

            FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, true, Globals.SessionKey);
        }

        /// <summary>
        /// Batch mode names compared with the upper-cased first argument; every value is upper case
        /// so matching ignores the case the user typed.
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
