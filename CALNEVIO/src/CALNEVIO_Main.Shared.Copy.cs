/*
 * Holds the shared limits and constants, the encoding helpers and the two start-up steps Main
 * calls in order: ReadCodeFiles, then SetGlobalVariables. ReadCodeFiles loads the code and lookup
 * tables into Globals at the same time on several threads and reports whether all of them loaded.
 * SetGlobalVariables depends on the country table loaded there, because it chooses the OEM
 * encoding through it. It then fills other Globals arrays and lists, and loads or seeds the
 * favourite data folders. AnalysisRequiresAntibioticInterpretations decides, from the current
 * analysis options and criteria, whether test interpretations must be computed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using OfficeOpenXml;
using CALNEVIO.DalmeRix.Library;
using CALNEVIO.GLASS.Library;
using CALNEVIO.Properties;
using CALNEVIO.WelveTecExports;
using TorroTec;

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
        internal const int VbLeftJustifyOld = 0;
        internal const int VbCenterOld = 1;
        internal const int VbRightJustifyOld = 2;

        /// <summary>
        /// Used as the date pattern when no other format is given, e.g. 5 March 2024 is shown as
        /// 5-Mar-2024.
        /// </summary>
        internal const string DefaultDateFormatText = "d-MMM-yyyy";

        /// <summary>
        /// Main compares the upper-cased second argument with this prefix to find a run-as-of date
        /// such as "TODAY=2022-04-01".
        /// </summary>
        internal const string TodayFlag = "TODAY";

        /// <summary>
        /// The private setter means only code inside this class can change the 1280 by 720 starting
        /// size.
        /// </summary>
        internal static System.Drawing.Size MaximumInitialFormSize { get; private set; } = new System.Drawing.Size(1280, 720);

        /// <summary>
        /// Returns false only when all three conditions hold: the duplicate rule is not by time
        /// interval or phenotype, or phenotype definitions are off; no antibiotic criterion uses
        /// one of the five call or test comparisons; and the study is one of the three listed
        /// kinds. Every other case returns true.
        /// </summary>
        internal static bool AnalysisRequiresAntibioticInterpretations()
        {
            if (Globals.s_analysisOptions.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype || !Globals.s_analysisOptions.PhenotypeDefinitionUse)
            {
                // no filter criteria on antibiotics
                if (Globals.s_drugCriteria.Count() <= 1 || !Globals.s_drugCriteria.Skip(1).Any(c => c.AntibioticComparisonType == Criteria.AntibioticComparisonTypes.DoesNotCallAny || c.AntibioticComparisonType == Criteria.AntibioticComparisonTypes.CallsAny || c.AntibioticComparisonType == Criteria.AntibioticComparisonTypes.CallsAll || c.AntibioticComparisonType == Criteria.AntibioticComparisonTypes.DoesNotTestAny || c.AntibioticComparisonType == Criteria.AntibioticComparisonTypes.DoesNotTestAll))
                {
                    // these analyses do not need the test interpretations
                    if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary ||
                        Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing &&
                        !Globals.s_analysisOptions.LineListTestInterpretations && !Globals.Analysis.LineListingIsolateAlerts && Globals.s_analysisOptions.OnePerPatientOption != AnalysisOptions.OnePerPatientOptions.EARSNetRules && !Globals.s_analysisOptions.CombineTestMethods ||
                        Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts && Globals.Analysis.ClusterAlertsRowVariable1 != -1 && Globals.Analysis.ClusterAlertsRowVariable2 != -1 && Globals.Analysis.ClusterAlertsRowVariable3 != -1)
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Picks the ANSI encoding for a country: the country table's code page when it is above 1,
        /// otherwise the current culture's ANSI code page, and 1252 when that is also 1 or less.
        /// </summary>
        internal static System.Text.Encoding WindowsSystemDefaultAnsiEncoding(string countryCode)
        {
            switch (CodeLookup.LookupDefaultANSICodePage(Globals.s_countryTable, countryCode))
            {
                case > 1:
                    // The lookup runs a second time here to get the same code page the switch
                    // tested.
                    return System.Text.Encoding.GetEncoding(CodeLookup.LookupDefaultANSICodePage(Globals.s_countryTable, countryCode));
                default:
                    {
                        int codePage = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage;

                        // A code page of 0 or 1 is not used for encoding and is replaced by the
                        // fallback.
                        if (codePage <= 1)
                        {
                            // 1252 Default Windows ANSI code page (Western)
                            codePage = 1252;
                        }

                        return System.Text.Encoding.GetEncoding(codePage);
                    }
            }
        }

        /// <summary>
        /// Same choice for the OEM encoding: the country table's code page when above 1, otherwise
        /// the culture's OEM code page, and 437 when that is also 1 or less.
        /// </summary>
        internal static System.Text.Encoding WindowsSystemDefaultOemEncoding(string countryCode)
        {
            switch (CodeLookup.LookupDefaultOEMCodePage(Globals.s_countryTable, countryCode))
            {
                case > 1:
                    return System.Text.Encoding.GetEncoding(CodeLookup.LookupDefaultOEMCodePage(Globals.s_countryTable, countryCode));
                default:
                    {
                        int codePage = System.Globalization.CultureInfo.CurrentCulture.TextInfo.OEMCodePage;

                        if (codePage <= 1)
                        {
                            // 437 MS-DOS United States
                            codePage = 437;
                        }

                        return System.Text.Encoding.GetEncoding(codePage);
                    }
            }
        }


        private static void SetGlobalVariables()
        {
            // handle encoding for non-ascii characters
            Globals.s_twoByteSystem = !WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode).IsSingleByte;

            // detect right-to-left languages such as Arabic
            Globals.s_arabicSystem = Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(DateTimeExtensions.ToInvarientString(DateTime.Parse("1980-01-01"), "d/MMM/y"), 4, 1)) == 63;

            // A three-element array is filled with 0, 1 and 1 at indexes 0 to 2.
            Globals.s_mic = new int[3];
            Globals.s_mic[0] = 0;
            Globals.s_mic[1] = 1;
            Globals.s_mic[2] = 1;

            // long names, for text output
            Globals.s_testMethodText = TestMethodText.GetLongTestMethodTexts();

            // short names, for use in cross tabulations
            Globals.s_testMethodTextShort = TestMethodText.GetShortTestMethodTexts();

            // flag codes and descriptions
            Globals.s_bacTrackFlags = BacTrackFlags.GetBacTrackFlags();

            Globals.s_qualityControlAlerts = QualityControlAlerts.GetQualityControlAlerts();

            // month abbreviations, month full names and "Unknown"
            Globals.s_monthNames = Dates.MonthNamesIncludingUnknown();

            // preload with array dimension to avoid early binding error
            Globals.s_labDrugs = new Drug[1];

            // Profile names are set after the drug array above has been given its placeholder
            // entry.
            modConfigurationRoutines.SetProfileNames();

            // preload with array dimension to avoid early binding error
            Globals.s_departments = new CodeText[1];

            // Outbreak and cluster detection algorithms

            Globals.s_clusterDetectionAlgorithms = ClusterDetectionAlgorithms.GetClusterDetectionAlgorithms();

            // preload with array dimension to avoid early binding error
            Globals.s_criteria = new Criteria[1];
            Globals.s_drugCriteria = new Criteria[1];
            Globals.s_drugCriteriaAbridged = new Criteria[1];

            Globals.s_expertRulesAlertCombined = new ExpertRule[1];
            Globals.s_expertRulesUserDefined = new ExpertRule[1];
            Globals.s_expertRulesPreDefined = new ExpertRule[1];
            Globals.s_expertRulesAbxReporting = new ExpertRule[1];
            Globals.s_expertRulesAbxInterpretation = new ExpertRule[1];

            Globals.s_organismTypes = OrganismGroups.GetOrganismTypes();

            // file manager quick access list
            if (string.IsNullOrEmpty(Settings.Default.DataFileFavorites))
            {
                if (System.IO.Directory.Exists(Globals.s_applicationDataPathDefault))
                {
                    Globals.s_dataFileFavorites = new List<Tuple<string, string>>(1) { new Tuple<string, string>(new System.IO.DirectoryInfo(Globals.s_applicationDataPathDefault).Name, Globals.s_applicationDataPathDefault) };
                }
                else
                {
                    Globals.s_dataFileFavorites = new List<Tuple<string, string>>();
                }
            }
            else
            {
                var js = new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(List<Tuple<string, string>>));
                // The stored JSON text is turned into UTF-16 bytes for the serializer; an invalid
                // stored value throws, and Main's surrounding catch handles that as a code-file
                // loading failure.
                using (var ms = new System.IO.MemoryStream(System.Text.Encoding.Unicode.GetBytes(Settings.Default.DataFileFavorites)))
                {
                    Globals.s_dataFileFavorites = (List<Tuple<string, string>>)js.ReadObject(ms);
                }
            }
        }


        /// <summary>
        /// Loads seven groups of code tables at the same time and returns true only if every one
        /// loaded; Main keeps calling it until it succeeds or the user gives up.
        /// </summary>
        private static bool ReadCodeFiles()
        {
            // The shared flag is only ever set to true by the actions, and Parallel.Invoke waits
            // for all of them, so any failure is seen once it returns; an exception in an action
            // comes back from Parallel.Invoke as an AggregateException.
            bool resourceFailedToLoad = default;

            Parallel.Invoke(() =>
            {
                // The organism loader fills both the common list and the full table; the DataView
                // below runs even when the loader reports failure.
                if (!CodeLookup.LoadOrganismLists(ref Globals.s_commonOrganisms, ref Globals.s_allOrganismsTable))
                {
                    resourceFailedToLoad = true;
                }

                using (var dataView = new DataView(Globals.s_allOrganismsTable))
                {
                    // The current-organism table keeps only rows with status C, sorted by organism
                    // name, status and code.
                    dataView.RowFilter = "[STATUS] = 'C'";
                    dataView.Sort = "[ORGANISM] ASC, [STATUS] ASC, [ORG] ASC";
                    Globals.s_currentOrganismsTable = dataView.ToTable();

                    // remove the filter from the lookup table, the code is going to evaluate the status
                    dataView.RowFilter = string.Empty;
                    Globals.s_allOrganismsTable = dataView.ToTable();
                }
            }, () =>
            {
                // The country table loaded here is later used by SetGlobalVariables to choose the
                // encodings, so it must load before that step runs.
                if (!CodeLookup.LoadCountryTable(Globals.s_applicationCodePath, ref Globals.s_countryTable))
                {
                    resourceFailedToLoad = true;
                }
            }, () =>
            {
                // The distinct modules are built from the data-fields table, so a failed field
                // load returns from this action before that step.
                if (!CodeLookup.LoadDataFields(Globals.s_applicationCodePath, "FIELDLST.txt", ref Globals.s_dataFieldsTable))
                {
                    resourceFailedToLoad = true;
                    return;
                }

                if (!CodeLookup.LoadDistinctModules(Globals.s_dataFieldsTable, ref Globals.s_distinctModules))
                {
                    resourceFailedToLoad = true;
                }
            }, () =>
            {
                if (!CodeLookup.LoadAntibiotics(Globals.s_applicationCodePath, ref Globals.s_antibioticsTable))
                {
                    resourceFailedToLoad = true;
                }
            }, () =>
            {
                // The species-specific breakpoint lookup is built by transforming breakpoints and
                // not from a code-path file.
                if (!LegacyBreakpoints.TransformBreakpoints(ref Globals.s_speciesSpecificBreakpointLookup))
                {
                    resourceFailedToLoad = true;
                }
            }, () =>
            {
                if (!CodeLookup.LoadExpertRules(Globals.s_applicationCodePath, ref Globals.s_expertRulesTable))
                {
                    resourceFailedToLoad = true;
                }
            }, () =>
            {
                if (!CodeLookup.LoadMIC_Panels(Globals.s_applicationCodePath, ref Globals.s_micPanelsTable))
                {
                    resourceFailedToLoad = true;
                }
            });

            // Breakpoint references are fetched only after every table loaded, and the method then
            // reports success.
            if (!resourceFailedToLoad)
            {
                modDatabaseTools.RetrieveBreakpointReferences();
                return true;
            }

            return false;
        }
    }
}
