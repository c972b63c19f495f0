using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// BacLink's application state: the configuration being edited or run, its field and drug
    /// tables, the program's folders and the state of a running conversion.
    /// </summary>
    internal static class Globals
    {
        /// <summary>Pseudo field names under which antibiotic codes and results are matched.</summary>
        internal static class StandardWhokeys
        {
            internal const string Antibiotic = "ANTIBIOTIC";
            internal const string AntibioticResult = "ANTIBIOTIC RESULT";
        }

        // The configuration (.cfg) in memory
        internal static Type_BacLinkConfiguration BaclinkConfig;
        internal static Type_ImportExportFields[] BacLinkFields = new Type_ImportExportFields[1];
        internal static Type_ImportAntibioticFields[] ImportFileDrugs = new Type_ImportAntibioticFields[1];
        internal static Criteria[] Criteria = new Criteria[1];
        internal static Type_StandardFields FieldNumber;
        /// <summary>"CONFIGURATION" while the configuration editor is open</summary>
        internal static string ConfigurationStatus = string.Empty;

        // Folders and files
        internal static string ApplicationPath = string.Empty;
        internal static string ApplicationCodePath = string.Empty;
        internal static string ApplicationDataPath = string.Empty;
        internal static string ApplicationMachinePath = string.Empty;
        internal static string TemporaryFilesPath = string.Empty;
        internal static Dictionary<string, bool> TempFiles = new Dictionary<string, bool>();
        internal static string ValidEntriesTempFile = "BacLinkValidEntries.tmp";
        internal static string BacLinkSqlSessionTempFile = "BacLinkSession.sqlite";
        internal const string BaclinkNewCodeFile = "BacLinkNewCodes.txt";
        internal const string BacLinkLogSQLiteFileName = "BacLinkLog.sqlite";
        /// <summary>The messages of the last conversion</summary>
        internal const string BacLinkMessageFile = "BacLinkMessages.txt";
        internal static string OutputFileName = string.Empty;

        // CALNEVIO codes read for matching
        internal static DataTable CountriesTable = new DataTable(); // filled by SetupDefaults (CountryColumns.NewTable can make its table only once)
        internal static Specimen[] CalnevioSpecimens = new Specimen[1];
        /// <summary>Positions in CalnevioSpecimens of each specimen type number</summary>
        internal static Dictionary<int, List<int>> SpecimenTypeNumberListPositions = new Dictionary<int, List<int>>();
        internal static Type_CalnevioOrganism[] CalnevioOrganisms = new Type_CalnevioOrganism[1];
        internal static DataTable AntibioticsTable = new DataTable();
        internal static CalnevioLocation[] Locations = new CalnevioLocation[1];
        internal static string[] Institutions = new string[1];
        internal static string[] Departments = new string[1];
        internal static string[] IncludeExclude = { "Include", "Exclude" };
        internal static DictionaryInfo MasterAntibioticDictionary;
        internal static DictionaryInfo MasterSpecimenDictionary;
        internal static DictionaryInfo MasterOrganismDictionary;
        internal static bool DoubleByteSystem;

        // Running mode and the conversion in progress
        internal static bool BatchMode;
        internal static bool SystemCancelConversion;
        internal static bool UserCancelConversion;
        internal static bool ConversionProgressLoadCompleted;
        internal static bool UserHasDefinedCode;
        internal static Guid CurrentConversionID;
        internal static Stopwatch ConversionTimer = new Stopwatch();
        internal static bool InputDatesDefineRange;
        internal static DateTime InputDataStartDate;
        internal static DateTime InputDataEndDate;
        internal static string InputDatesRangeDisplay = string.Empty;
    }

    /// <summary>A CALNEVIO location code with its full name.</summary>
    internal struct CalnevioLocation
    {
        public string CalnevioCode;
        public string FullName;
    }
}
