/*
 * Shared state of the program: the current laboratory and its code tables, the application
 * folders, the session's temporary file names, run flags and the settings of the current analysis.
 * MainModule.vb is the older twin (its g_ names).
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// The members are fields where callers take them by ref or set their parts (structures), and
    /// read-only properties for the folders and file names that follow from others.
    /// </summary>
    internal static partial class Globals
    {
        #region Application folders

        /// <summary>
        /// Folder of the program, with a trailing separator.
        /// </summary>
        public static string ApplicationPath { get; } = AppDomain.CurrentDomain.BaseDirectory;

        /// <summary>
        /// Folder of the temporary files of this session, with a trailing separator. Set by
        /// SetTemporaryFilesPath.
        /// </summary>
        public static string TemporaryFilesPath { get; private set; } = Path.GetTempPath();

        /// <summary>
        /// The SaTScan log is written with the temporary files.
        /// </summary>
        public static string LogPath => TemporaryFilesPath;

        /// <summary>
        /// The path is stored exactly as given, with no separator added. Callers build file paths
        /// by plain concatenation with TemporaryFilesPath, so the caller must pass a folder that
        /// ends in a separator, or names run into its last segment.
        /// </summary>
        public static void SetTemporaryFilesPath(string path)
        {
            // Nothing here checks that the folder exists or creates it. LogPath and every later
            // concatenation read the new value at once.
            TemporaryFilesPath = path;
        }

        /// <summary>
        /// Macro templates folder below the program folder; resolved to an absolute path on every
        /// read. The other template folders are below it.
        /// </summary>
        private static string ApplicationMacroTemplatePath => Path.GetFullPath(ApplicationPath + @"MacroTemplates\");

        /// <summary>
        /// Each of these is rebuilt on every read from the macro templates base, which GetFullPath
        /// has already made absolute with a trailing backslash, so each result is an absolute
        /// folder ending in a backslash. This one runs GetFullPath a second time on the joined
        /// string.
        /// </summary>
        public static string ApplicationStandardReportsMacroTemplatePath => Path.GetFullPath(ApplicationMacroTemplatePath + @"StandardReports\");
        /// <summary>
        /// With the program in C:\App\, this gives C:\App\MacroTemplates\GLASS\. Callers append a
        /// template file name directly, so the trailing backslash must stay.
        /// </summary>
        public static string ApplicationGLASSMacroTemplatePath => ApplicationMacroTemplatePath + @"GLASS\";
        public static string ApplicationGLASS_FungalMacroTemplatePath => ApplicationMacroTemplatePath + @"GLASS_Fungal\";
        public static string ApplicationGLASS_IndividualMacroTemplatePath => ApplicationMacroTemplatePath + @"GLASS_Individual\";
        public static string ApplicationDHIS2_MacroTemplatePath => ApplicationMacroTemplatePath + @"DHIS2\";
        public static string ApplicationEGASP_MacroTemplatePath => ApplicationMacroTemplatePath + @"EGASP\";
        public static string ApplicationAMRIS_MacroTemplatePath => ApplicationMacroTemplatePath + @"AMRIS\";
        public static string Application_GARRARIX_MacroTemplatePath => ApplicationMacroTemplatePath + @"GARRARIX\";
        public static string ApplicationPrilaLia_MacroTemplatePath => ApplicationMacroTemplatePath + @"PrilaLia\";
        public static string ApplicationEARS_Vet_MacroTemplatePath => ApplicationMacroTemplatePath + @"EARS_Vet\";
        /// <summary>
        /// Export.MacroPreparation opens both of its templates by appending their file names to
        /// this folder.
        /// </summary>
        public static string ApplicationINFECT_AMR_MacroTemplatePath => ApplicationMacroTemplatePath + @"INFECT_AMR\";

        /// <summary>
        /// These folder fields have no initializer and stay null until assigned, while the three
        /// Current fields below start as empty strings.
        /// </summary>
        public static string s_applicationCodePath;
        public static string s_applicationConfigPath;
        public static string s_applicationLanguagePath;
        public static string s_applicationDocumentPath;
        public static string s_applicationOutputPathDefault;
        public static string s_applicationDataPathDefault;
        public static string s_applicationMacroPathDefault;
        public static string s_applicationOutputPathCurrent = string.Empty;
        public static string s_applicationDataPathCurrent = string.Empty;
        public static string s_applicationMacroPathCurrent = string.Empty;
        public static string s_commonDialogPath;
        public static string s_sessionLastPath;
        public static string[] s_previousDataFilePaths;
        public static string[] s_previousDataFileNames;
        /// <summary>
        /// The list starts non-null, so callers can add to it without a check.
        /// </summary>
        public static List<Tuple<string, string>> s_dataFileFavorites = new List<Tuple<string, string>>();

        #endregion

        #region Session files

        /// <summary>
        /// One GUID is drawn per process and starts every session file name below, so two
        /// instances side by side never share a temporary file.
        /// </summary>
        public static string SessionKey { get; } = Guid.NewGuid().ToString();

        /// <summary>
        /// Temporary files made by this session, by name (see FileHelper.AddTempFile).
        /// </summary>
        public static Dictionary<string, bool> s_tempFiles = new Dictionary<string, bool>();

        /// <summary>
        /// These are names only, with no folder; a caller joins them to TemporaryFilesPath. Each is
        /// rebuilt on read from the fixed SessionKey, so it is the same string for the whole
        /// process: the key followed by a suffix such as _BatchLog.txt.
        /// </summary>
        public static string CalnevioBatchLogFileSession => SessionKey + "_BatchLog.txt";
        /// <summary>
        /// Each SQLite name has its own suffix, so the session databases never collide in one
        /// folder.
        /// </summary>
        public static string TempFileCalnevioSessionSQLite => SessionKey + "_CALNEVIO.sqlite";
        public static string TempFileBacTrackSession => SessionKey + "_BacTrack.sqlite";
        public static string TempFileQuickAnalysisBacTrackSession => SessionKey + "_QuickAnalysisBacTrack.sqlite";
        public static string TempFileValidEntriesSession => SessionKey + "_ValidEntries.txt";

        // SaTScan names its extra result files after the output file (X.txt gives X.col.txt, ...).
        public static string TempFileSaTScanParameterFile => SessionKey + "_SaTScan.prm";
        /// <summary>
        /// This name is distinct from the parameter file above, so both can exist in the temporary
        /// folder at once.
        /// </summary>
        public static string TempFileSaTScanParameterFile_AlternateTemporaryVersion => SessionKey + "_SaTScanAlternate.prm";
        public static string TempFileSaTScanCasesFile => SessionKey + "_SaTScan.cas";
        public static string TempFileSaTScanGeoFile => SessionKey + "_SaTScan.geo";
        public static string TempFileSaTScanNeighborsFile => SessionKey + "_SaTScan.nei";
        public static string TempFileSaTScanPopulationFile => SessionKey + "_SaTScan.pop";
        public static string TempSaTScanGeneratedMetaFile => SessionKey + "_SaTScan.meta";
        /// <summary>
        /// The four names below are derived from this one. If this suffix changes, the col, sci,
        /// gis and cci names must change with it, or the program will look for files SaTScan never
        /// wrote.
        /// </summary>
        public static string TempFileSaTScanOutputFile => SessionKey + "_SaTScanOutput.txt";
        public static string TempFileSaTScanColFile => SessionKey + "_SaTScanOutput.col.txt";
        public static string TempFileSaTScanSciFile => SessionKey + "_SaTScanOutput.sci.txt";
        public static string TempFileSaTScanGisFile => SessionKey + "_SaTScanOutput.gis.txt";
        public static string TempFileSaTScanCciFile => SessionKey + "_SaTScanOutput.cci.txt";
        public static string TempSaTScanLogFile => SessionKey + "_SaTScanLog.txt";

        #endregion

        #region Run flags

        /// <summary>
        /// IsolateCriteriaList compares this with "LABORATORY CONFIGURATION" and hides its QC and
        /// screening exclusion boxes on a match. The test is an exact, case-sensitive string
        /// comparison.
        /// </summary>
        public static string s_calnevioSection;
        public static bool s_analysisRunning;
        public static bool s_quickAnalysisRunning;
        public static bool s_glassExportRunning;
        public static bool s_batchMode;
        public static int s_batchModeExitCode;
        /// <summary>
        /// Export's RunAnalysis checks this before generating its macros. When it is true, no macro
        /// runs, RunAnalysis returns false, and GenerateExport returns NoIsolatesFound.
        /// </summary>
        public static bool CancelAnalysis;
        public static bool s_userRequestedCancellation;
        public static bool s_errorEncounteredDuringAnalysis;
        public static int s_languageCharacterSet;
        public static bool s_twoByteSystem;
        public static bool s_arabicSystem;
        public static bool s_narmsLab;

        #endregion

        #region Code tables and texts

        /// <summary>
        /// None of these code tables has an initializer; each is null until loaded, so code that
        /// runs earlier must expect null.
        /// </summary>
        public static string s_antibioticCodes;
        public static string[] s_testMethodText;
        public static string[] s_testMethodTextShort;
        public static string[] s_bacTrackFlags;
        public static string[] s_qualityControlAlerts;
        public static Tuple<string, string>[] s_monthNames;
        public static string[] s_clusterDetectionAlgorithms;
        public static int[] s_mic;
        public static string[] s_micUsualValues;
        /// <summary>
        /// Guideline is a struct, so reading an element copies it; to change one, assign through
        /// the array index rather than through a local copy.
        /// </summary>
        public static Guideline[] s_breakpointReferences;
        public static Organism[] s_commonOrganisms;
        public static Organism[] s_organismTypes;
        public static OutputFormat[] s_outputFormats;
        public static FontInfo s_printerAnalysisFont;
        public static FontInfo s_printerReportFont;
        public static FontInfo s_screenFont;
        public static FontInfo s_analysisReportsFont;
        public static FontInfo s_clinicalReportsFont;

        /// <summary>
        /// These tables also start null. The breakpoint lookup below is the exception, since it
        /// starts as an empty dictionary.
        /// </summary>
        public static DataTable s_countryTable;
        public static DataTable s_dataFieldsTable;
        public static DataTable s_allOrganismsTable;
        public static DataTable s_currentOrganismsTable;
        public static DataTable s_antibioticsTable;
        public static DataTable s_expertRulesTable;
        public static DataTable s_micPanelsTable;
        public static DataTable s_distinctModules;
        /// <summary>
        /// Two string keys lead to a list of rows. Because the lookup starts empty rather than
        /// null, TryGetValue works on it before anything is added.
        /// </summary>
        public static Dictionary<string, Dictionary<string, List<DataRow>>> s_speciesSpecificBreakpointLookup = new Dictionary<string, Dictionary<string, List<DataRow>>>();

        #endregion

        #region Laboratory configuration

        /// <summary>
        /// IsolateCriteriaList reads s_specimens through the position array at entries 70 to 72,
        /// 74, 75 and 99. Once a configuration is loaded, the position array therefore needs at
        /// least 100 entries, and those six entries must be valid indexes into s_specimens.
        /// </summary>
        public static Specimen[] s_specimens;
        public static int[] s_specimenTypeNumberListPositions;
        public static Location[] s_locations;
        /// <summary>
        /// Field numbers above this count are antibiotic fields, and IsolateCriteriaList subtracts
        /// the count to get the drug offset. With 25 plain fields, field 27 maps to drug 2, and
        /// field 25 or below maps to 0.
        /// </summary>
        public static int s_numLabDataFieldsWithoutAbx;
        public static ClinicalReportFormat s_clinicalReportFormat;
        public static ClinicalReportFormat s_clinicalReportFormatTemporary;
        public static SpecialBreakpoint[] s_configFileSpeciesSpecificBreakpoints;
        public static int s_numPanels;
        /// <summary>
        /// These three start as 1-by-1 arrays rather than null, so reading their bounds before any
        /// assignment does not throw.
        /// </summary>
        public static int[,] s_drugPanels = new int[1, 1];
        public static int[,] s_drugPanelsSelective = new int[1, 1];
        public static int[,] s_profileDrugs = new int[1, 1];
        public static int[] s_numProfileDrugsPrimary;
        public static int[] s_numProfileDrugsTotal;
        public static string[] s_profileNames;
        public static int s_currentProfileNumber;
        public static int[] s_profileDrugsUsedInDatabasePrimary;
        public static int[] s_profileDrugsUsedInDatabaseTotal;
        public static FileNameInfo s_dataEntryFileInfo;

        public static bool s_ifUseExpertRulesDataEntry;
        public static string[] s_disabledPredefinedExpertRulesSource;
        public static string[] s_disabledPredefinedExpertRulesDescriptionShort;
        public static ExpertAbxSelectivePanels[] s_expertRulesAbxPanels;
        public static bool[] s_expertRuleModifyAbxInterpretationInsufficientInfo;

        #endregion

        #region BacTrack and summary counts

        /// <summary>
        /// The summary counts below have no initializer: arrays are null, and scalars are 0 or
        /// false, until assigned.
        /// </summary>
        public static float[] s_bacTrackPerctSusceptibleLookup;
        public static int[] s_bactrackComment;
        public static bool s_risDictionaryExists;
        public static bool s_profileDictionaryExists;
        public static int[] s_numTestedByDrug;
        public static int[] s_numTestedByDrugLookup;
        public static int s_numIsolatesByOrganismLookup;
        public static int s_numPatientsByOrganismLookup;
        public static int s_numIsolatesByOrganismRISLookup;
        public static int[] s_numIsolatesByMonth;
        public static int[] s_numPatientsByColumn;
        public static int[] s_numPatientsByColumnLookup;
        public static int[] s_numIsolatesByColumn;
        public static int[] s_numIsolatesByColumnLookup;
        public static int[] s_numPatientsByProfileByMonthLookup;
        public static int s_numPatientsByProfileLookup;
        public static int s_numIsolatesByProfileLookup;

        #endregion

        #region Current analysis

        public static string s_analysisName;
        /// <summary>
        /// This is a field, not a property, because Export passes it and the next four fields by
        /// ref to InitializeAnalysis. IsolateCriteriaList also assigns its ExcludeQC,
        /// ExcludeScreening and OrCriteria members in place.
        /// </summary>
        public static Analysis Analysis;
        public static AnalysisOptions s_analysisOptions;
        public static AnalysisAlerts s_analysisAlerts;
        public static AnalysisExportFiles s_analysisExportFiles;
        public static ClusterAlertOptions s_analysisClusterDetectionOptions;
        public static CurrentDrug[] s_analysisCurrentLabDrugs;
        public static CurrentDrug[] s_analysisCurrentDrugAdditionalBreakpoints;
        // Selections are 1-based: slot 0 is unused, so a one-element array is an empty selection.
        public static Organism[] s_analysisOrganisms = new Organism[1];
        public static FileNameInfo[] s_analysisFiles = new FileNameInfo[1];
        public static QuickAnalysisStandardOptions s_quickAnalysisStandardOptions;
        /// <summary>
        /// Export's RunAnalysis sets this to 0 before running its two macros, so each export starts
        /// its cluster count from zero.
        /// </summary>
        public static int s_saTScanClusterCount;

        /// <summary>
        /// Date that cluster detection treats as today; the command line's TODAY= argument sets it.
        /// </summary>
        public static DateTime s_clusterRunAsOfDate = DateTime.Today;

        /// <summary>
        /// Earliest start of a prospective SaTScan run; MinValue means none.
        /// </summary>
        public static DateTime SaTScanProspectiveMinDate = DateTime.MinValue;

        #endregion
    }
}
