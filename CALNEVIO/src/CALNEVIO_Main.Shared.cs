/*
 * The members of CALNEVIO_Main that the rest of the program uses (limits, encodings, paths, culture,
 * the code tables and the shared exit path), apart from the command-line entry point in CALNEVIO_Main.cs.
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
    internal static partial class CALNEVIO_Main
    {
        internal const int NumTestMethods = 2;
        internal const int NumPanelsMax = 20;
        internal const int NumDefaultProfiles = 20;
        internal const int NumProfilesMax = 30;
        internal const int DefaultMaxCodeListLength = 10000;
        internal const int NumLocationsMax = 10000;
        internal const int NumDepartmentsMax = 10000;
        internal const int NumInstitutionsMax = 10000;
        internal const int NumSpeciesBreakpointsMax = 10000;
        internal const int NumFieldsMicrosoftMax = 255;
        internal const int NumIsolateListingSummaryMax = 200;
        internal const int NumAlertFields = 15;
        /// <summary>
        /// Numeric alignment codes kept as plain integers for code that still passes them around.
        /// </summary>
        internal const int VbLeftJustifyOld = 0;
        internal const int VbCenterOld = 1;
        internal const int VbRightJustifyOld = 2;
        internal const string DefaultDateFormatText = "d-MMM-yyyy";
        /// <summary>
        /// Prefix of an optional second command-line argument of the form TODAY=&lt;date&gt;, read
        /// in Main to fix the as-of date used for cluster runs.
        /// </summary>
        internal const string TodayFlag = "TODAY";

        /// <summary>
        /// Upper bound on the size a window opens at; it only has a private setter, so callers
        /// cannot change it.
        /// </summary>
        internal static Size MaximumInitialFormSize { get; private set; } = new Size(1280, 720);

        /// <summary>
        /// Decides whether the current analysis needs each isolate's antibiotic results
        /// interpreted. The checks run in order and the first match wins, so the two rules that
        /// force true (phenotype-based duplicate removal, or any antibiotic criterion of comparison
        /// type 0 to 4) apply even to study types that would otherwise return false.
        /// </summary>
        internal static bool AnalysisRequiresAntibioticInterpretations()
        {
            if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype && Globals.s_analysisOptions.PhenotypeDefinitionUse)
                return true;

            // s_drugCriteria is used as a 1-based array, so Skip(1) ignores the unused slot 0;
            // with only that slot present, Count() is 1 and the rule is skipped.
            if (Globals.s_drugCriteria.Count() > 1 && Globals.s_drugCriteria.Skip(1).Any(c =>
                    c.AntibioticComparisonType == 0 || c.AntibioticComparisonType == 1 || c.AntibioticComparisonType == 2 ||
                    c.AntibioticComparisonType == 3 || c.AntibioticComparisonType == 4))
                return true;

            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary)
                return false;

            // A plain isolate listing needs no interpretations only when test interpretations,
            // isolate alerts, the EARS-Net one-per-patient rule and combined test methods are all
            // off; turning on any one of them falls through to true.
            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing &&
                !Globals.s_analysisOptions.LineListTestInterpretations &&
                !Globals.Analysis.LineListingIsolateAlerts &&
                Globals.s_analysisOptions.OnePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules &&
                !Globals.s_analysisOptions.CombineTestMethods)
                return false;

            // Cluster alerts skip interpretations only when all three row variables are set (none
            // is -1); if any one is -1 the method returns true.
            if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts &&
                Globals.Analysis.ClusterAlertsRowVariable1 != -1 &&
                Globals.Analysis.ClusterAlertsRowVariable2 != -1 &&
                Globals.Analysis.ClusterAlertsRowVariable3 != -1)
                return false;

            return true;
        }

        /// <summary>
        /// Picks the ANSI text encoding for a country. A code page of 0 or 1 from the country table
        /// counts as none, so the current culture's ANSI page is tried next, and code page 1252 is
        /// used when that also gives 0 or 1.
        /// </summary>
        internal static Encoding WindowsSystemDefaultAnsiEncoding(string countryCode)
        {
            int codePage = CodeLookup.LookupDefaultANSICodePage(Globals.s_countryTable, countryCode);
            if (codePage <= 1)
            {
                codePage = CultureInfo.CurrentCulture.TextInfo.ANSICodePage;
                if (codePage <= 1)
                    codePage = 1252;
            }
            return Encoding.GetEncoding(codePage);
        }

        /// <summary>
        /// Same fallback chain as the ANSI method but for the OEM code page, ending at code page
        /// 437. SetGlobalVariables uses the result to tell whether the system uses a multi-byte
        /// character set.
        /// </summary>
        internal static Encoding WindowsSystemDefaultOemEncoding(string countryCode)
        {
            int codePage = CodeLookup.LookupDefaultOEMCodePage(Globals.s_countryTable, countryCode);
            if (codePage <= 1)
            {
                codePage = CultureInfo.CurrentCulture.TextInfo.OEMCodePage;
                if (codePage <= 1)
                    codePage = 437;
            }
            return Encoding.GetEncoding(codePage);
        }

        /// <summary>
        /// Shared exit path for every run; it never returns. It closes any open files, removes the
        /// session's valid-entries file, shows the message only in interactive mode, saves the data
        /// file favorites, cleans the session's temporary files and Word, then exits. Any exception
        /// during cleanup exits with code 99.
        /// </summary>
        internal static void CloseApplication(string closeApplicationMessage)
        {
            try
            {
                FileSystem.FileClose();

                bool validEntriesFlag = false;
                if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, true, ref validEntriesFlag))
                    File.Delete(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession);

                if (!Globals.s_batchMode && !string.IsNullOrWhiteSpace(closeApplicationMessage))
                    Interaction.MsgBox(closeApplicationMessage, MsgBoxStyle.OkOnly, null);

                // Favorites are saved only after interactive runs, so batch jobs never write to
                // user settings. They are stored as a JSON list of string pairs, encoded as UTF-8
                // text.
                if (!Globals.s_batchMode && Globals.s_dataFileFavorites != null)
                {
                    DataContractJsonSerializer serializer = new DataContractJsonSerializer(typeof(List<Tuple<string, string>>));
                    using (MemoryStream stream = new MemoryStream())
                    {
                        serializer.WriteObject(stream, Globals.s_dataFileFavorites);
                        Properties.Settings.Default.DataFileFavorites = Encoding.UTF8.GetString(stream.ToArray());
                        Properties.Settings.Default.Save();
                    }
                }

                SessionCloseCalnevioSession();

                // In batch mode a nonzero exit code also writes the message to standard error; an
                // interactive run always exits with code 0.
                if (Globals.s_batchMode && Globals.s_batchModeExitCode != 0)
                {
                    if (!string.IsNullOrEmpty(closeApplicationMessage))
                        Console.Error.WriteLine(closeApplicationMessage);
                    Environment.Exit(Globals.s_batchModeExitCode);
                }
                else
                {
                    Environment.Exit(0);
                }
            }
            catch
            {
                Environment.Exit(99);
            }
        }

        /// <summary>
        /// Applies a language and date display format to the application and the current thread. An
        /// unsupported language falls back to the default culture. The same short date pattern is
        /// set on all three culture objects, so parsing and display agree. Right-to-left layout
        /// follows the culture, and month names are rebuilt in the new language.
        /// </summary>
        internal static void SetApplicationCulture(string cultureCode, string dateFormat, bool useFourDigitYear)
        {
            if (!StaticTranslations.EnableLanguage(cultureCode, Globals.ApplicationPath))
                cultureCode = StaticTranslations.DefaultCultureCode;

            Application.CurrentCulture = new CultureInfo(cultureCode);
            dateFormat = LanguageAndDates.GenerateDateDisplayFormat(dateFormat, useFourDigitYear);
            Application.CurrentCulture.DateTimeFormat.ShortDatePattern = dateFormat;
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(cultureCode);
            Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern = dateFormat;
            Thread.CurrentThread.CurrentCulture = new CultureInfo(cultureCode);
            Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern = dateFormat;

            if (Application.CurrentCulture.TextInfo.IsRightToLeft)
                FormTemplate.Global_RightToLeft = RightToLeft.Yes;
            else
                FormTemplate.Global_RightToLeft = RightToLeft.No;

            Globals.s_monthNames = Dates.MonthNamesIncludingUnknown();
        }

        /// <summary>
        /// Builds the specimen list for the laboratory's country and a lookup from specimen type
        /// number to list position. For example, type numbers 3 and 7 at positions 1 and 2 give an
        /// array of length 8 with [3]=1 and [7]=2, and every other entry 0. Slot 0 of the list is
        /// skipped. A type number that is not an integer throws, and a repeated number keeps its
        /// last position.
        /// </summary>
        internal static void LoadSpecimenList()
        {
            Globals.s_specimens = SpecimenTranslator.GenerateExternalSpecimenList(Globals.Laboratory.CountryCode, Globals.s_applicationLanguagePath);
            int maximumTypeNumber = Globals.s_specimens.Skip(1).Max(s => int.Parse(s.SpecimenTypeNumber));
            Globals.s_specimenTypeNumberListPositions = new int[maximumTypeNumber + 1];
            for (int index = 1; index <= Globals.s_specimens.Count() - 1; index++)
            {
                int typeNumber = int.Parse(Globals.s_specimens[index].SpecimenTypeNumber);
                Globals.s_specimenTypeNumberListPositions[typeNumber] = index;
            }
        }

        /// <summary>
        /// Returns the search folder when the file is found there, otherwise the program folder;
        /// the file is not checked in the program folder.
        /// </summary>
        internal static string FindFilePath(ref string theSearchPath, ref string theCodeFile)
        {
            bool fileFlag = false;
            if (modDatabaseTools.FileExists(theSearchPath, theCodeFile, true, ref fileFlag))
                return theSearchPath;
            return Globals.ApplicationPath;
        }

        /// <summary>
        /// Returns the folder if it exists as a directory, otherwise the program folder.
        /// </summary>
        internal static string UsePath(ref string theSearchPath)
        {
            if (modDatabaseTools.IsDirectory(ref theSearchPath))
                return theSearchPath;
            return Globals.ApplicationPath;
        }

        internal static string GetSoftwareTitle()
        {
            // Reads the entry assembly's first title attribute; an assembly with no title
            // attribute makes the [0] index throw.
            AssemblyTitleAttribute titleAttribute = (AssemblyTitleAttribute)Assembly.GetEntryAssembly().GetCustomAttributes(typeof(AssemblyTitleAttribute), false)[0];
            return titleAttribute.Title;
        }

        internal static void UpgradeSystemSettings()
        {
            // The flag is checked again inside the locked update, so only one process performs the
            // upgrade and clears the flag, even when several start at once.
            Properties.Settings.Default.UpdateLocked(new Action<Properties.Settings>(settings =>
            {
                if (settings.UpgradeSettings)
                {
                    settings.Upgrade();
                    settings.UpgradeSettings = false;
                }
            }));
        }

        internal static void ResetSystemSettings()
        {
            // Resetting restores default values, and the upgrade flag is cleared so the next start
            // does not copy old settings back over the defaults.
            Properties.Settings.Default.UpdateLocked(new Action<Properties.Settings>(settings =>
            {
                settings.Reset();
                settings.UpgradeSettings = false;
            }));
        }

        private static void SessionCloseCalnevioSession()
        {
            WordLibrary.CleanupWord();
            FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, true, Globals.SessionKey);
        }

        /// <summary>
        /// Fills the globals that depend on the loaded code tables and the laboratory's country.
        /// Many arrays are created with a single element because they are used 1-based, so "empty"
        /// means only the unused slot 0. Data file favorites come from settings when present;
        /// otherwise the default data folder, if it exists, becomes the only favorite.
        /// </summary>
        private static void SetGlobalVariables()
        {
            Globals.s_twoByteSystem = !WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode).IsSingleByte;
            // The Arabic flag depends on the fourth character of a fixed date formatted as
            // d/MMM/y: the system counts as Arabic when that character's code is 63, which is '?'.
            Globals.s_arabicSystem = Strings.Asc(Strings.Mid(DateTimeExtensions.ToInvarientString(DateTime.Parse("1980-01-01"), "d/MMM/y"), 4, 1)) == 63;

            // Indexed by test method number; slot 0 is unused.
            Globals.s_mic = new int[3];
            Globals.s_mic[0] = 0;
            Globals.s_mic[1] = 1;
            Globals.s_mic[2] = 1;

            Globals.s_testMethodText = TestMethodText.GetLongTestMethodTexts();
            Globals.s_testMethodTextShort = TestMethodText.GetShortTestMethodTexts();
            Globals.s_bacTrackFlags = BacTrackFlags.GetBacTrackFlags();
            Globals.s_qualityControlAlerts = QualityControlAlerts.GetQualityControlAlerts();
            Globals.s_monthNames = Dates.MonthNamesIncludingUnknown();
            Globals.s_labDrugs = new Drug[1];
            modConfigurationRoutines.SetProfileNames();
            Globals.s_departments = new CodeText[1];
            Globals.s_clusterDetectionAlgorithms = ClusterDetectionAlgorithms.GetClusterDetectionAlgorithms();
            Globals.s_criteria = new Criteria[1];
            Globals.s_drugCriteria = new Criteria[1];
            Globals.s_drugCriteriaAbridged = new Criteria[1];
            Globals.s_expertRulesAlertCombined = new ExpertRule[1];
            Globals.s_expertRulesUserDefined = new ExpertRule[1];
            Globals.s_expertRulesPreDefined = new ExpertRule[1];
            Globals.s_expertRulesAbxReporting = new ExpertRule[1];
            Globals.s_expertRulesAbxInterpretation = new ExpertRule[1];
            Globals.s_organismTypes = OrganismGroups.GetOrganismTypes();

            if (string.IsNullOrEmpty(Properties.Settings.Default.DataFileFavorites))
            {
                if (Directory.Exists(Globals.s_applicationDataPathDefault))
                {
                    Globals.s_dataFileFavorites = new List<Tuple<string, string>>(1)
                    {
                        new Tuple<string, string>(new DirectoryInfo(Globals.s_applicationDataPathDefault).Name, Globals.s_applicationDataPathDefault)
                    };
                    return;
                }
                Globals.s_dataFileFavorites = new List<Tuple<string, string>>();
                return;
            }

            DataContractJsonSerializer serializer = new DataContractJsonSerializer(typeof(List<Tuple<string, string>>));
            using (MemoryStream stream = new MemoryStream(Encoding.Unicode.GetBytes(Properties.Settings.Default.DataFileFavorites)))
            {
                Globals.s_dataFileFavorites = (List<Tuple<string, string>>)serializer.ReadObject(stream);
            }
        }

        /// <summary>
        /// Loads all code tables in parallel and returns false if any loader fails. Each task
        /// writes only its own globals, and the shared failure flag is only ever set to true, so
        /// the order in which tasks finish does not matter. Breakpoint references are retrieved
        /// only after every table has loaded.
        /// </summary>
        private static bool ReadCodeFiles()
        {
            bool resourceFailedToLoad = false;

            Parallel.Invoke(
                () =>
                {
                    if (!CodeLookup.LoadOrganismLists(ref Globals.s_commonOrganisms, ref Globals.s_allOrganismsTable))
                        resourceFailedToLoad = true;
                    // From one sorted view, the current-organism table keeps only rows with status
                    // 'C'. The all-organisms table is then replaced by the same sort with no
                    // filter, so both are ordered by organism name, status and code.
                    using (DataView organismView = new DataView(Globals.s_allOrganismsTable))
                    {
                        organismView.RowFilter = "[STATUS] = 'C'";
                        organismView.Sort = "[ORGANISM] ASC, [STATUS] ASC, [ORG] ASC";
                        Globals.s_currentOrganismsTable = organismView.ToTable();
                        organismView.RowFilter = string.Empty;
                        Globals.s_allOrganismsTable = organismView.ToTable();
                    }
                },
                () =>
                {
                    if (!CodeLookup.LoadCountryTable(Globals.s_applicationCodePath, ref Globals.s_countryTable))
                        resourceFailedToLoad = true;
                },
                () =>
                {
                    // Distinct modules come from the data field list, so a field list that fails
                    // to load skips the module step and marks the load failed.
                    if (!CodeLookup.LoadDataFields(Globals.s_applicationCodePath, "FIELDLST.txt", ref Globals.s_dataFieldsTable))
                    {
                        resourceFailedToLoad = true;
                        return;
                    }
                    if (!CodeLookup.LoadDistinctModules(Globals.s_dataFieldsTable, ref Globals.s_distinctModules))
                        resourceFailedToLoad = true;
                },
                () =>
                {
                    if (!CodeLookup.LoadAntibiotics(Globals.s_applicationCodePath, ref Globals.s_antibioticsTable))
                        resourceFailedToLoad = true;
                },
                () =>
                {
                    // A new reading renews the breakpoint table's columns, so the rows of an earlier one go.
                    Globals.s_speciesSpecificBreakpointLookup = new Dictionary<string, Dictionary<string, List<DataRow>>>();
                    if (!LegacyBreakpoints.TransformBreakpoints(ref Globals.s_speciesSpecificBreakpointLookup))
                        resourceFailedToLoad = true;
                },
                () =>
                {
                    if (!CodeLookup.LoadExpertRules(Globals.s_applicationCodePath, ref Globals.s_expertRulesTable))
                        resourceFailedToLoad = true;
                },
                () =>
                {
                    if (!CodeLookup.LoadMIC_Panels(Globals.s_applicationCodePath, ref Globals.s_micPanelsTable))
                        resourceFailedToLoad = true;
                });

            if (!resourceFailedToLoad)
            {
                modDatabaseTools.RetrieveBreakpointReferences();
                return true;
            }
            return false;
        }
    }
}
