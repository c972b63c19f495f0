/*
 * Prepares the shared static state that an analysis run reads. SetupOverall runs once per
 * analysis. It copies the loaded laboratory fields and drugs into the analysis work tables, then
 * sets the grouping, two-part and separate-file flags from the study type. It also copies that
 * study's summary row and column choices into the m1_ fields, appends calculated work-table fields
 * when rows need them, sizes the histogram bins, fills default profiles, and, when test methods
 * are combined, builds proxy lists on each drug. SetupOrg then runs for each organism: it builds a
 * tab-separated organism code string, loads m1_CurrentAnalysisOrg and rebuilds the current drug
 * tables, relying on s_groupOrganisms and s_analysisLabDrugs from SetupOverall.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static TorroTec.String_Ext;
using static TorroTec.TorroTec_Resources.Resources;
using Information = Microsoft.VisualBasic.Information;
using OrganismGroups = TorroTec.OrganismGroups;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Organism being analyzed. SetupOrg clears its Code and Name, then refills them from the
        /// Globals.s_analysisOrganisms entry, or from the first entry when several organisms are
        /// grouped.
        /// </summary>
        public static Organism m1_CurrentAnalysisOrg = default;
        /// <summary>
        /// When false, the criteria conflict in SetupOverall still makes it return false, but with
        /// no message shown.
        /// </summary>
        public static bool m1_DisplayMessageBoxes = false;

        // Common Lab Data Analysis Options
        // m1_AnalysisLabDataFields is declared once, in modAnalysisRoutines.AnalysisTempFile.cs
        public static int m1_AnalysisSummaryRowVariable2 = 0;
        /// <summary>
        /// Row variables hold indexes into m1_AnalysisLabDataFields; 0 means no row variable, and
        /// RowsBy in SetupOverall skips any value of 0 or less. SetupOverall zeroes all three
        /// before copying the current study's choices.
        /// </summary>
        public static int m1_AnalysisSummaryRowVariable1 = 0;
        public static int m1_AnalysisSummaryRowVariable3 = 0;
        /// <summary>
        /// Time interval strings are copied from the study settings but are not reset by
        /// SetupOverall, so a study that assigns none keeps the strings of the previous call.
        /// </summary>
        public static string m1_AnalysisSummaryRowTimeInterval2 = null;
        public static string m1_AnalysisSummaryRowTimeInterval1 = null;
        public static string m1_AnalysisSummaryRowTimeInterval3 = null;
        /// <summary>
        /// Column variable is a field index like the row variables; for BacTrack it is the specimen
        /// date field when one was found.
        /// </summary>
        public static int m1_AnalysisSummaryColumnVariable = 0;
        public static string m1_AnalysisSummaryColumnTimeInterval = null;

        /// <summary>
        /// True only when SetupOverall finds a study configured for both a listing part and a
        /// summary part; it is cleared at the start of each SetupOverall call.
        /// </summary>
        public static bool m1_TwoPartStudy = false;

        /// <summary>
        /// When true, the user's separate-file choice is ignored, though the multi-file studies
        /// still set s_analyzeFilesSeparately themselves.
        /// </summary>
        private static bool s_quickAnalysisSpecialReports = false;
        /// <summary>
        /// Holds the same array object as Globals.s_labDrugs, so the proxy strings SetupOverall
        /// writes through a ref element are seen through both names.
        /// </summary>
        private static Drug[] s_analysisLabDrugs = null;
        /// <summary>
        /// Three ranks, one per test method: index 0 for disk, 1 for MIC and 2 for Etest, each
        /// holding 1 to 3, where rank 1 is listed first in a drug's proxy strings.
        /// </summary>
        private static int[] s_priorityMethods = null;
        /// <summary>
        /// Set by SetupOverall from the user's separate-file choice or forced on by the multi-file
        /// study types.
        /// </summary>
        private static bool s_analyzeFilesSeparately = false;
        /// <summary>
        /// Reset to false by SetupOrg at the start of each organism.
        /// </summary>
        private static bool s_scatterPlotBothDrugsTested = false;
        /// <summary>
        /// True for the listing, summary, alert and tracking studies or the user's grouping choice;
        /// SetupOrg then covers every analysis organism in one pass instead of only the current
        /// iteration.
        /// </summary>
        private static bool s_groupOrganisms;
        /// <summary>
        /// Set by SetupOrg when any code in its pass resolves through an ALL, organism type, group,
        /// subgroup or genus lookup; species and CMS lookups leave it unchanged.
        /// </summary>
        private static bool s_groupOrganismCodeIteration = false;

        // s_labFieldsFieldNumber is declared once, in modAnalysisRoutines.AnalysisTempFile.cs

        /// <summary>
        /// This function is calculated once to setup critieria, options, drug labels, structural variables, profiles, etc.
        /// </summary>
        private static bool SetupOverall()
        {
            // Stays false if the criteria conflict check exits early; it becomes true once the
            // study settings are in place.
            bool retval = false;
            int i;

            // newDisk and methodString live outside the priority loop and carry the method label
            // and drug number list chosen for each rank.
            string newDisk = string.Empty;
            string methodString = string.Empty;
            // the analysis runs on the fields and drugs of the laboratory loaded
            m1_AnalysisLabDataFields = Globals.s_labDataFields;
            // Lab drugs share the array of the loaded lab; index 0 is unused by the loops below,
            // which start at 1.
            s_analysisLabDrugs = Globals.s_labDrugs;
            // The other-info array gets one slot per field index 0 through UBound, so it stays
            // parallel to the field array; AddWorkTableField keeps that length match.
            m1_AnalysisLabDataFieldsOtherInfo = new DataFieldOtherInfo[Information.UBound(m1_AnalysisLabDataFields) + 1];
            // Records where the standard fields sit in the work table, for example SpecimenDate,
            // AgeGroup and HospitalDay, read later in this method.
            s_labFieldsFieldNumber.FindStandardFields(m1_AnalysisLabDataFields, 1);

            // One current-drug slot per lab drug index, and a single-element table of additional
            // breakpoints; SetupOrg reallocates both for every organism.
            Globals.s_analysisCurrentLabDrugs = new CurrentDrug[Information.UBound(s_analysisLabDrugs, 1) + 1];
            Globals.s_analysisCurrentDrugAdditionalBreakpoints = new CurrentDrug[1];
            // All the laboratory's drugs are in the analysis work table
            s_numAnalysisAntibiotics = Information.UBound(s_analysisLabDrugs, 1);
            // The truncated count starts equal to the full drug count (the UBound of the drug
            // array).
            s_numAnalysisAntibioticsTruncated = s_numAnalysisAntibiotics;

            // The cluster count is zeroed only for interactive runs, so batch and quick analyses
            // keep their running count across calls.
            if (!Globals.s_batchMode && !Globals.s_quickAnalysisRunning)
            {
                Globals.s_saTScanClusterCount = 0;
            }

            // Reset on every call because the field is static and would otherwise keep the
            // previous analysis's grouping.
            s_groupOrganisms = false;

            // These study types always analyze the selected organisms together in one pass.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.SusceptibilitySummary:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.BacTrack:
                case AnalysisStudyTypes.IsolateAlerts:
                case AnalysisStudyTypes.ClusterAlerts:
                case AnalysisStudyTypes.NosocomialListing:
                    {
                        s_groupOrganisms = true;
                        break;
                    }
            }

            // The user's grouping option can only turn grouping on; it never turns off the
            // grouping forced above.
            if (Globals.Analysis.GroupOrganismsUser)
            {
                s_groupOrganisms = true;
            }

            // Uses non-short-circuit &, so both array bounds are always read. The run is refused
            // when both the isolate criteria and the drug criteria arrays have a UBound other than
            // 0 and the criteria are combined with OR. The work tables and grouping flag are
            // already replaced when this exits.
            if (Information.UBound(Globals.s_criteria, 1) != 0 & Information.UBound(Globals.s_drugCriteria, 1) != 0 & Globals.Analysis.OrCriteria)
            {
                if (m1_DisplayMessageBoxes)
                {
                    Interaction.MsgBox(YouHaveSelectedTheOption + ":\r\r" + "'" + IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria + "'\r\r" + ForThisAnalysisYouMayNotIncludeBothAntibioticAndNonAntibioticCriteria + "\r" + PleaseChangeYourSelectionCriteria);
                }

                // The caller receives false and none of the study, profile or proxy setup below
                // runs.
                retval = false;
                return retval;
            }

            // RIS and the listing studies keep any one-per-patient option. Every other study only
            // accepts FirstIsolate, FullYear or EARSNetRules, and any other non-None value becomes
            // FirstIsolate. For example, a susceptibility summary with an unlisted option runs as
            // FirstIsolate.
            if (Globals.s_analysisOptions.OnePerPatientOption != AnalysisOptions.OnePerPatientOptions.None)
            {
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                    case AnalysisStudyTypes.NosocomialListing:
                        {
                            // rely on user to know what they are doing
                            break;
                        }

                    default:
                        {
                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                            {
                                case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                case AnalysisOptions.OnePerPatientOptions.FullYear:
                                case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                    {
                                        break;
                                    }

                                default:
                                    {
                                        Globals.s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolate;
                                        break;
                                    }
                            }

                            break;
                        }
                }
            }

            // Both flags are cleared here so that only this call's settings decide them.
            m1_TwoPartStudy = false;
            s_analyzeFilesSeparately = false;

            // Non-short-circuit &; the user's separate-file request is honored unless special
            // quick-analysis reports are running.
            if (Globals.Analysis.SeparateFileUser & !s_quickAnalysisSpecialReports)
            {
                s_analyzeFilesSeparately = true;
            }

            // Decides which studies need two parts (listing plus summary) and which always process
            // files separately.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary)
                        {
                            m1_TwoPartStudy = true;
                        }

                        break;
                    }

                // Multi-file summaries always analyze files separately; asking for RIS as well
                // makes them two-part.
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    {
                        s_analyzeFilesSeparately = true;
                        if (Globals.Analysis.MultiSuscAndRis)
                        {
                            m1_TwoPartStudy = true;
                        }

                        break;
                    }

                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        s_analyzeFilesSeparately = true;
                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                    {
                        if (Globals.Analysis.LineListingAndSummary)
                        {
                            m1_TwoPartStudy = true;
                        }

                        break;
                    }

                case AnalysisStudyTypes.IsolateAlerts:
                    {
                        if (Globals.Analysis.IsolateAlertListing && Globals.Analysis.IsolateAlertSummary)
                        {
                            m1_TwoPartStudy = true;
                        }

                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Only the four methods named below can produce two parts, and only when
                        // both daily signals and a summary are selected; every other method is
                        // single-part.
                        switch (Globals.s_analysisClusterDetectionOptions.AnalysisMethod)
                        {
                            case ClusterAnalysisMethod.CUSUM:
                            case ClusterAnalysisMethod.EWMA:
                            case ClusterAnalysisMethod.FARRINGTON:
                            case ClusterAnalysisMethod.TwoLevel:
                                {
                                    // the isolate and summary lists are optional and implemented only for backwards compatibility
                                    if (Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals && Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                                    {
                                        m1_TwoPartStudy = true;
                                    }
                                    else
                                    {
                                        m1_TwoPartStudy = false;
                                    }

                                    break;
                                }

                            default:
                                {
                                    m1_TwoPartStudy = false;
                                    break;
                                }
                        }

                        break;
                    }

                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    {
                        break;
                    }

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        break;
                    }

                case AnalysisStudyTypes.NosocomialListing:
                    {
                        break;
                    }
            }

            // Row and column variables are zeroed so that studies not handled below, such as the
            // scatterplots, end up with no row or column variables.
            m1_AnalysisSummaryRowVariable1 = 0;
            m1_AnalysisSummaryRowVariable2 = 0;
            m1_AnalysisSummaryRowVariable3 = 0;
            m1_AnalysisSummaryColumnVariable = 0;
            // Copies the row, column and interval choices that belong to the current study into
            // the shared summary fields.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                    {
                        m1_AnalysisSummaryRowVariable1 = Globals.Analysis.RisRowVariable1;
                        m1_AnalysisSummaryRowVariable2 = Globals.Analysis.RisRowVariable2;
                        m1_AnalysisSummaryRowVariable3 = Globals.Analysis.RisRowVariable3;
                        m1_AnalysisSummaryRowTimeInterval1 = Globals.Analysis.RisRowTimeInterval1;
                        m1_AnalysisSummaryRowTimeInterval2 = Globals.Analysis.RisRowTimeInterval2;
                        m1_AnalysisSummaryRowTimeInterval3 = Globals.Analysis.RisRowTimeInterval3;
                        break;
                    }

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        m1_AnalysisSummaryRowVariable1 = Globals.Analysis.RisSummaryRowVariable1;
                        m1_AnalysisSummaryRowVariable2 = Globals.Analysis.RisSummaryRowVariable2;
                        m1_AnalysisSummaryRowVariable3 = Globals.Analysis.RisSummaryRowVariable3;
                        m1_AnalysisSummaryRowTimeInterval1 = Globals.Analysis.RisSummaryRowTimeInterval1;
                        m1_AnalysisSummaryRowTimeInterval2 = Globals.Analysis.RisSummaryRowTimeInterval2;
                        m1_AnalysisSummaryRowTimeInterval3 = Globals.Analysis.RisSummaryRowTimeInterval3;
                        break;
                    }

                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        // Profile summary layout is used for every profile option other than
                        // listing only, which includes ListingAndSummary.
                        if (Globals.Analysis.ProfileListingAndSummaryOption != ResistanceProfileAnalysisOptions.Listing)
                        {
                            m1_AnalysisSummaryRowVariable1 = Globals.Analysis.ProfileSummaryRowVariable1;
                            m1_AnalysisSummaryRowVariable2 = Globals.Analysis.ProfileSummaryRowVariable2;
                            m1_AnalysisSummaryRowVariable3 = Globals.Analysis.ProfileSummaryRowVariable3;
                            m1_AnalysisSummaryRowTimeInterval1 = Globals.Analysis.ProfileSummaryRowTimeInterval1;
                            m1_AnalysisSummaryRowTimeInterval2 = Globals.Analysis.ProfileSummaryRowTimeInterval2;
                            m1_AnalysisSummaryRowTimeInterval3 = Globals.Analysis.ProfileSummaryRowTimeInterval3;
                            m1_AnalysisSummaryColumnVariable = Globals.Analysis.ProfileSummaryColumnVariable;
                            m1_AnalysisSummaryColumnTimeInterval = Globals.Analysis.ProfileSummaryColumnTimeInterval;
                        }

                        break;
                    }

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        // & binds tighter than |, so the condition means ListingSummary, or
                        // IsolateListing with LineListingAndSummary set. A plain listing keeps the
                        // zeroed variables.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary | Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing & Globals.Analysis.LineListingAndSummary)
                        {
                            m1_AnalysisSummaryRowVariable1 = Globals.Analysis.ListingSummaryRowVariable1;
                            m1_AnalysisSummaryRowVariable2 = Globals.Analysis.ListingSummaryRowVariable2;
                            m1_AnalysisSummaryRowVariable3 = Globals.Analysis.ListingSummaryRowVariable3;
                            m1_AnalysisSummaryRowTimeInterval1 = Globals.Analysis.ListingSummaryRowTimeInterval1;
                            m1_AnalysisSummaryRowTimeInterval2 = Globals.Analysis.ListingSummaryRowTimeInterval2;
                            m1_AnalysisSummaryRowTimeInterval3 = Globals.Analysis.ListingSummaryRowTimeInterval3;
                            m1_AnalysisSummaryColumnVariable = Globals.Analysis.ListingSummaryColumnVariable;
                            m1_AnalysisSummaryColumnTimeInterval = Globals.Analysis.ListingSummaryColumnTimeInterval;
                        }

                        break;
                    }

                case AnalysisStudyTypes.BacTrack:
                    {
                        // BacTrack has no row variables; its column is the specimen date field
                        // when FindStandardFields located one (index > 0), otherwise the profile
                        // column setting.
                        if (s_labFieldsFieldNumber.SpecimenDate > 0)
                        {
                            m1_AnalysisSummaryColumnVariable = s_labFieldsFieldNumber.SpecimenDate;
                        }
                        else
                        {
                            m1_AnalysisSummaryColumnVariable = Globals.Analysis.ProfileSummaryColumnVariable;
                        }

                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        // Cluster methods other than CUSUM, EWMA, FARRINGTON and TwoLevel support only
                        // daily signals, so the user's summary and isolate choices are overwritten; a
                        // SaTScan scan over time (the methods up to SpaceTimeMultinomial but the spatial
                        // multinomial) keeps a summary asked for (FinishClusterAlerts consolidates its signals).
                        ClusterAnalysisMethod clusterMethod = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;
                        // The test depends on the numeric order of ClusterAnalysisMethod members,
                        // so reordering that enum changes which methods keep a summary.
                        bool scanKeepsSummary = clusterMethod <= ClusterAnalysisMethod.SpaceTimeMultinomial && clusterMethod != ClusterAnalysisMethod.SpatialMultinomial && Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary;
                        // For example, a method outside the four named ones with no summary
                        // selected is forced to daily signals only, and its isolate and summary
                        // choices are cleared in Globals.Analysis itself.
                        if (!scanKeepsSummary && clusterMethod != ClusterAnalysisMethod.CUSUM && clusterMethod != ClusterAnalysisMethod.EWMA && clusterMethod != ClusterAnalysisMethod.FARRINGTON && clusterMethod != ClusterAnalysisMethod.TwoLevel)
                        {
                            Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals = true;
                            Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary = false;
                            Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates = false;
                        }

                        // No column chosen (a macro naming none) is the specimen date, as on the analysis screens
                        if (Globals.Analysis.ClusterAlertsColumnVariable == 0)
                            Globals.Analysis.ClusterAlertsColumnVariable = s_labFieldsFieldNumber.SpecimenDate;
                        {
                            // A ref to Globals.Analysis reads the stored settings directly,
                            // including the column variable just defaulted to the specimen date.
                            ref var withBlock = ref Globals.Analysis;
                            m1_AnalysisSummaryRowVariable1 = withBlock.ClusterAlertsRowVariable1;
                            m1_AnalysisSummaryRowVariable2 = withBlock.ClusterAlertsRowVariable2;
                            m1_AnalysisSummaryRowVariable3 = withBlock.ClusterAlertsRowVariable3;
                            // All three row intervals are fixed to "m" for cluster alerts,
                            // whatever the saved row intervals are.
                            m1_AnalysisSummaryRowTimeInterval1 = "m";
                            m1_AnalysisSummaryRowTimeInterval2 = "m";
                            m1_AnalysisSummaryRowTimeInterval3 = "m";
                            m1_AnalysisSummaryColumnVariable = withBlock.ClusterAlertsColumnVariable;
                            m1_AnalysisSummaryColumnTimeInterval = withBlock.ClusterAlertsColumnTimeInterval;
                        }

                        break;
                    }

                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        break;
                    }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    {
                        break;
                    }

                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    {
                        break;
                    }

                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        break;
                    }
            }

            // Rows by age are rows by age group (GetSummaryRowSortVariable sorts them by AGE_GROUP), rows by date of
            // admission rows by infection origin (sorted by HOSP_DAY): the work table gets that field, which
            // ReadDataRecords fills from each record (CalculateAgeGroup, CalculateGLASSInfectionOrigin)
            bool RowsBy(string field) => new[] { m1_AnalysisSummaryRowVariable1, m1_AnalysisSummaryRowVariable2, m1_AnalysisSummaryRowVariable3 }.Any(row => row > 0 && m1_AnalysisLabDataFields[row].dbName == field);
            // Appends a field to the work table and then resizes the other-info array to the new
            // length. It reruns FindStandardFields so that the AgeGroup, HospitalDay or
            // SpecimenTypeNumber index points at the new field. After the first append, the work
            // table is a new array and no longer the same object as Globals.s_labDataFields.
            void AddWorkTableField(DataField field)
            {
                m1_AnalysisLabDataFields = m1_AnalysisLabDataFields.Append(field).ToArray();
                Array.Resize(ref m1_AnalysisLabDataFieldsOtherInfo, m1_AnalysisLabDataFields.Length);
                s_labFieldsFieldNumber.FindStandardFields(m1_AnalysisLabDataFields, 1);
            }
            // Text field wide enough for the Unknown resource text, with a minimum of 10. For
            // example, an Unknown of 7 characters gives 10, or 14 on a two-byte system.
            DataField CalculatedField(string name, string description) => new DataField { dbName = name, Description = description, dbType = FieldTypes.Text, dbLength = Math.Max(10, Resources.Unknown.Length * (Globals.s_twoByteSystem ? 2 : 1)), IsolateListing = true };
            // The field is added only when rows use age and the data has no age group field of its
            // own; the flag stays set either way, so records still get an age group computed.
            s_calculateAgeGroupRows = RowsBy(CommonFields.Origin.Age);
            if (s_calculateAgeGroupRows && s_labFieldsFieldNumber.AgeGroup <= 0)
                AddWorkTableField(CalculatedField(CommonFields.Origin.AgeGroup, Resources.AgeGroup));
            // Same pattern for admission date rows: the hospital day field is added only if the
            // data lacks one.
            s_calculateHospitalDayRows = RowsBy(CommonFields.Location.DateOfAdmission);
            if (s_calculateHospitalDayRows && s_labFieldsFieldNumber.HospitalDay <= 0)
                AddWorkTableField(CalculatedField(CommonFields.Specimen.HospitalDay, Resources.HospitalDay));
            // Rows by specimen type read the hidden numeric specimen code (GetAnalysisSummaryValue), found
            // from the specimen type where the data file has none: the work table gets that field
            if (RowsBy(CommonFields.Specimen.SpecimenType) && s_labFieldsFieldNumber.SpecimenTypeNumber <= 0)
                AddWorkTableField(new DataField { dbName = CommonFields.Hidden.SpecimenTypeNumeric, Description = "Specimen type (Numeric)", dbType = FieldTypes.Text, dbLength = 3, Category = DataFieldSections.Hidden });

            // The setup steps that follow cannot fail, so the method reports success from here on.
            retval = true;

            // Setup bin numbers for histogram graph times

            ref AnalysisOptions options = ref Globals.s_analysisOptions;
            // The MIC limits are passed by ref and may be adjusted before the bins are computed
            // from them. Disk bars are HighDiskValue minus LowDiskValue. MIC bars are
            // log2(high/low), rounded, times 2 plus 5; for example, 0.125 to 128 gives a ratio of
            // 1024, log2 of 10, and 25 bars. Etest reuses the MIC count.
            DefineAcceptableMicValues(ref options.LowMicValue, ref options.HighMicValue);

            // Disk test histogram bins
            options.NumBarsHistogram[0] = (short)(options.HighDiskValue - options.LowDiskValue);
            // MIC test histogram bins
            options.NumBarsHistogram[1] = (short)(Math.Round(Math.Log((double)(options.HighMicValue / options.LowMicValue)) / Math.Log(2)) * 2 + 5); // 2 dilutions above and below, log_2 MICs

            // Etest histogram bins
            options.NumBarsHistogram[2] = options.NumBarsHistogram[1];

            // Set up default profiles only up to 8 drugs
            // Loop required only because user options for antibiotic records might not be default

            int joinNumber = Math.Min(Information.UBound(s_analysisLabDrugs, 1), 8);

            // Each named profile that has no drugs gets the first min(UBound, 8) lab drugs,
            // numbered from 1. For example, 12 lab drugs give profile drugs 1 to 8, and 5 lab
            // drugs give 1 to 5. Profiles that already have drugs, or have no name, are left
            // unchanged.
            int kLoopTo = Information.UBound(Globals.s_numProfileDrugsTotal, 1);

            for (i = 0; i <= kLoopTo; i++)
            {
                // Both the primary and the total drug counts are set to the same number, so the
                // default profile has no extra drugs beyond the primary ones.
                if (!string.IsNullOrEmpty(Globals.s_profileNames[i]) && Globals.s_numProfileDrugsTotal[i] == 0)
                {
                    Globals.s_numProfileDrugsPrimary[i] = joinNumber;
                    Globals.s_numProfileDrugsTotal[i] = joinNumber;
                    int jLoopTo = Globals.s_numProfileDrugsPrimary[i];
                    for (var j = 1; j <= jLoopTo; j++)
                        Globals.s_profileDrugs[i, j] = j;
                }
            }

            // Drugs sharing a DrugCode across test methods are linked, so that each code's first
            // drug lists all its same-code drugs in priority order.
            if (Globals.s_analysisOptions.CombineTestMethods)
            {
                // Test method priority coded on a scale from 0 to 5, step 1.

                // Array to search for guide drugs
                bool[] usedDrug = new bool[Information.UBound(s_analysisLabDrugs, 1) + 1];
                // Maps the priority setting 0 to 5 to a rank per method. For example, 0 gives
                // Etest, then MIC, then disk; 5 gives disk, MIC, Etest; 1 gives Etest, disk, MIC.
                // For a setting outside 0 to 5, all three ranks stay 0.
                s_priorityMethods = new int[3];
                var drugString = new string[3];

                switch (Globals.s_analysisOptions.CombineTestMethodsPriority)
                {
                    case 0:
                        {
                            s_priorityMethods[0] = 3;
                            s_priorityMethods[1] = 2;
                            s_priorityMethods[2] = 1;
                            break;
                        }

                    case 1:
                        {
                            s_priorityMethods[0] = 2;
                            s_priorityMethods[1] = 3;
                            s_priorityMethods[2] = 1;
                            break;
                        }

                    case 2:
                        {
                            s_priorityMethods[0] = 3;
                            s_priorityMethods[1] = 1;
                            s_priorityMethods[2] = 2;
                            break;
                        }

                    case 3:
                        {
                            s_priorityMethods[0] = 2;
                            s_priorityMethods[1] = 1;
                            s_priorityMethods[2] = 3;
                            break;
                        }

                    case 4:
                        {
                            s_priorityMethods[0] = 1;
                            s_priorityMethods[1] = 3;
                            s_priorityMethods[2] = 2;
                            break;
                        }

                    case 5:
                        {
                            s_priorityMethods[0] = 1;
                            s_priorityMethods[1] = 2;
                            s_priorityMethods[2] = 3;
                            break;
                        }
                }

                // usedDrug marks later drugs already merged under an earlier drug with the same
                // code; only the first drug of each code has its proxy strings rebuilt.
                int iLoopTo1 = Information.UBound(s_analysisLabDrugs, 1);
                for (i = 1; i <= iLoopTo1; i++)
                {
                    if (!usedDrug[i])
                    {
                        // A ref to the array element, so the proxy strings are written into the
                        // shared lab drug array.
                        ref var withBlock3 = ref s_analysisLabDrugs[i];
                        for (var j = 0; j <= 2; j++)
                            drugString[j] = string.Empty;
                        withBlock3.ProxyDrugNumbers = string.Empty;
                        withBlock3.ProxyTestMethods = string.Empty;
                        // The drug's own number goes in the slot of its test method, so TestMethod
                        // must cast to 0, 1 or 2. "000#" pads to four digits, for example 7
                        // becomes "0007".
                        drugString[(int)withBlock3.TestMethod] = i.ToString("000#");
                        int jLoopTo1 = Information.UBound(s_analysisLabDrugs, 1);
                        for (var j = i + 1; j <= jLoopTo1; j++)
                        {
                            // A null DrugCode compares equal to an empty one, so drugs without
                            // codes are grouped together.
                            if ((withBlock3.DrugCode ?? "") == (s_analysisLabDrugs[j].DrugCode ?? ""))
                            {
                                if (!string.IsNullOrEmpty(drugString[(int)s_analysisLabDrugs[j].TestMethod]))
                                {
                                    // Several same-code drugs with the same method are joined with
                                    // "^", for example "0003^0011".
                                    drugString[(int)s_analysisLabDrugs[j].TestMethod] = drugString[(int)s_analysisLabDrugs[j].TestMethod] + "^";
                                }

                                drugString[(int)s_analysisLabDrugs[j].TestMethod] = drugString[(int)s_analysisLabDrugs[j].TestMethod] + j.ToString("000#");
                                usedDrug[j] = true;
                            }
                        }

                        // Now calculate the priority guide
                        for (var j = 1; j <= 3; j++)
                        {
                            // j walks ranks 1 to 3 and picks the method holding that rank, so the
                            // proxy lists follow the priority order.
                            int selectCaseVar = j;
                            if (selectCaseVar == s_priorityMethods[0])
                            {
                                methodString = drugString[0];
                                newDisk = Disk;
                            }
                            else if (selectCaseVar == s_priorityMethods[1])
                            {
                                methodString = drugString[1];
                                newDisk = MIC;
                            }
                            else if (selectCaseVar == s_priorityMethods[2])
                            {
                                methodString = drugString[2];
                                newDisk = Etest;
                            }

                            // Methods with no drug for this code add nothing; drug lists are
                            // separated by "^" and method labels by ", ".
                            if (!string.IsNullOrEmpty(methodString))
                            {
                                if (!string.IsNullOrEmpty(withBlock3.ProxyDrugNumbers))
                                {
                                    withBlock3.ProxyDrugNumbers = withBlock3.ProxyDrugNumbers + "^";
                                }

                                if (!string.IsNullOrEmpty(withBlock3.ProxyTestMethods))
                                {
                                    withBlock3.ProxyTestMethods = withBlock3.ProxyTestMethods + ", ";
                                }

                                withBlock3.ProxyDrugNumbers = withBlock3.ProxyDrugNumbers + methodString;
                                withBlock3.ProxyTestMethods = withBlock3.ProxyTestMethods + newDisk;
                            }
                        }

                        // Always ends with "^". For example, drug 3 by disk and drug 9 by MIC with
                        // priority 5 give "0003^0009^" and the labels Disk, MIC.
                        withBlock3.ProxyDrugNumbers = withBlock3.ProxyDrugNumbers + "^";
                    }
                }
            }

            return retval;
        }

        /// <summary>
        /// Builds theOrganismCodeString from the selected organism entries and loads
        /// m1_CurrentAnalysisOrg. For a single organism whose code has lowercase letters, it also
        /// rebuilds the current drugs and breakpoints, and for RIS and listing studies resets their
        /// statistics. It needs SetupOverall to have run first, and it reads iterationNumber
        /// without changing it.
        /// </summary>
        private static void SetupOrg(ref int iterationNumber, ref string theOrganismCodeString)
        {
            // Called for each organism in the list before that organism is analyzed

            Globals.s_currentProfileNumber = 0;
            // Per-organism flags and the profile number start fresh, so nothing carries over from
            // the previous organism.
            s_scatterPlotBothDrugsTested = false;

            // Starts empty and is built by appending each organism's code or lookup text.
            theOrganismCodeString = string.Empty;

            // For this organism, reset the organism object, scatter plot flags, current drugs
            m1_CurrentAnalysisOrg.Code = string.Empty;
            // Name is cleared here because the loop below appends codes to it when several
            // organisms are grouped.
            m1_CurrentAnalysisOrg.Name = string.Empty;

            // Sole purpose of this next IF-ELSE is to order the list of organisms in theOrganismsCodesString
            // which gets parsed later.

            int i, endI;
            // With grouping, one pass covers entries 1 through UBound; otherwise only the entry at
            // iterationNumber is read.
            if (s_groupOrganisms)
            {
                i = 1;
                endI = Information.UBound(Globals.s_analysisOrganisms, 1);
            }
            else
            {
                // This loop will iterate organisms in the file themselves (no Group'ing)
                theOrganismCodeString = string.Empty;
                i = iterationNumber;
                endI = iterationNumber;
            }

            // Cleared before the loop, which sets it again if any code resolves through a
            // group-level lookup.
            s_groupOrganismCodeIteration = false;

            int localEndI = endI;
            // Local copies that the local lookup functions capture, so they always read the entry
            // the loop is on.
            int localI = i;

            // Each lookup passes the entry's code by ref with a use code naming the lookup level,
            // writes the code FindSpecies returns back into the entry, and returns the full
            // species text to append. This one uses TypeString; the others use Code.
            string localFindSpeciesOrgType()
            {
                string code = Globals.s_analysisOrganisms[localI].TypeString;
                string useCode = "ORGTYPE";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].TypeString = code;
                return fullSpeciesName;
            }

            string localFindSpeciesGroup()
            {
                string code = Globals.s_analysisOrganisms[localI].Code;
                string useCode = "GROUP";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].Code = code;
                return fullSpeciesName;
            }

            string localFindSpeciesSubGroup()
            {
                string code = Globals.s_analysisOrganisms[localI].Code;
                string useCode = "SUB_GROUP";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].Code = code;
                return fullSpeciesName;
            }

            string localFindSpeciesSpecies()
            {
                string code = Globals.s_analysisOrganisms[localI].Code;
                string useCode = "SPECIES";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].Code = code;
                return fullSpeciesName;
            }

            string localFindSpeciesCommonCommensal()
            {
                string code = Globals.s_analysisOrganisms[localI].Code;
                string useCode = "COMMON_COMMENSAL";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].Code = code;
                return fullSpeciesName;
            }

            string localFindSpeciesGenus()
            {
                string code = Globals.s_analysisOrganisms[localI].Code;
                string useCode = "GENUS";
                string fullSpeciesName = CodeLookup.FindSpecies(ref code, ref useCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[localI].Code = code;
                return fullSpeciesName;
            }

            // localI advances while i and endI stay fixed; those two decide the naming step below.
            while (localI <= localEndI)
            {
                // A null code is treated as empty, so it reaches the default branch.
                switch (Globals.s_analysisOrganisms[localI].Code ?? "")
                {
                    case "ALL":
                        {
                            // This includes all organisms
                            string allCode = string.Empty;
                            string allUseCode = "ALL";
                            // ALL looks up with an empty code and appends the text FindSpecies
                            // returns for the whole table.
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), CodeLookup.FindSpecies(ref allCode, ref allUseCode, Globals.s_currentOrganismsTable, Globals.s_narmsLab)));
                            s_groupOrganismCodeIteration = true;
                            break;
                        }

                    // Organism type groups compare against each group's Code, with a null group
                    // code matching an empty organism code, and look up the entry's TypeString
                    // instead of its Code.
                    case var gramPositiveCode when gramPositiveCode == (OrganismGroups.GramPositiveOrganisms.Code ?? ""):
                    case var gramNegativeCode when gramNegativeCode == (OrganismGroups.GramNegativeOrganisms.Code ?? ""):
                    case var anaerobesCode when anaerobesCode == (OrganismGroups.Anaerobes.Code ?? ""):
                    case var mycobacteriaCode when mycobacteriaCode == (OrganismGroups.Mycobacteria.Code ?? ""):
                    case var fungiCode when fungiCode == (OrganismGroups.Fungi.Code ?? ""):
                    case var parasitesCode when parasitesCode == (OrganismGroups.Parasites.Code ?? ""):
                    case var otherBacteriaCode when otherBacteriaCode == (OrganismGroups.OtherBacteria.Code ?? ""):
                    case var otherOrganismsCode when otherOrganismsCode == (OrganismGroups.OtherOrganisms.Code ?? ""):
                        {
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesOrgType()));
                            s_groupOrganismCodeIteration = true;
                            break;
                        }

                    // These codes are looked up at group level and mark the pass as a grouped
                    // iteration.
                    case "EBC":
                    case "NFR":
                    case "BS-":
                    case "SVI":
                    case "SCN":
                    case "BCX":
                    // Burkholderia cepacia complex
                    case "COF":
                    case "MAX":
                    case "MTX":
                    // Mycobacterium tuberculosis complex
                    case "SGM":
                    case "RGM":
                    // Rapidly Growing Mycobacteria
                    case "XXX":
                        {
                            s_groupOrganismCodeIteration = true;
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesGroup()));
                            break;
                        }

                    // These codes are looked up at subgroup level.
                    case "ECO":
                    case "GRA":
                    case "GRB":
                    case "GRC":
                    case "GRD":
                        {
                            s_groupOrganismCodeIteration = true;
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesSubGroup()));
                            break;
                        }

                    // Species-level codes are looked up but do not mark a grouped iteration.
                    case "BSB":
                    case "BSA":
                    case "NME":
                    case "HIN":
                    case "CDF":
                        {
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesSpecies()));
                            break;
                        }

                    // CMS goes through the common commensal lookup and, like species codes, does
                    // not mark a grouped iteration.
                    case "CMS":
                        {
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesCommonCommensal()));
                            break;
                        }

                    // A code whose lowercase form differs, that is one with any uppercase letter
                    // such as "Xyz", is looked up as a genus code. An all-lowercase or letterless
                    // code such as "xyz" is appended as is, followed by a tab.
                    default:
                        {
                            // Additional genus codes
                            if ((Globals.s_analysisOrganisms[localI].Code.NullSafeLowerInvariant() ?? "") != (Globals.s_analysisOrganisms[localI].Code ?? ""))
                            {
                                s_groupOrganismCodeIteration = true;
                                theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpeciesGenus()));
                            }
                            else
                            {
                                theOrganismCodeString += Globals.s_analysisOrganisms[localI].Code + "\t";
                            }

                            break;
                        }
                }

                // True only when grouping spans more than one entry. Each code is then added to
                // the title name, with a comma after all but the last array entry; for example,
                // codes a, b, c give "a,b,c".
                if (i != endI)
                {
                    // put a comma between organisms in title
                    m1_CurrentAnalysisOrg.Name += Globals.s_analysisOrganisms[localI].Code;
                    if (localI != Information.UBound(Globals.s_analysisOrganisms, 1))
                        m1_CurrentAnalysisOrg.Name += ",";
                }

                localI++;
            }

            // Fresh drug tables for every organism, so breakpoints from the previous organism do
            // not carry over.
            Globals.s_analysisCurrentLabDrugs = new CurrentDrug[Information.UBound(s_analysisLabDrugs, 1) + 1];
            Globals.s_analysisCurrentDrugAdditionalBreakpoints = new CurrentDrug[1];
            string breakpointVersionControl;

            // QC ranges are read only for RIS with graphs and histogram QC lines, filling the
            // newly created current drug table.
            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS && Globals.Analysis.RisShowGraphs && Globals.s_analysisOptions.HistogramQCLines)
            {
                breakpointVersionControl = string.Empty;
                modConfigurationRoutines.ReadQCRanges(Globals.s_analysisOptions.HistogramQCStrain, ref breakpointVersionControl, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs);
            }

            // Grouped runs over more than one organism take the first entry's code, type, genus
            // and groups, and keep the comma-joined name built above. A grouped run with a single
            // entry falls through to the per-iteration branch.
            if (s_groupOrganisms && Information.UBound(Globals.s_analysisOrganisms, 1) > 1)
            {
                {
                    ref var withBlock = ref Globals.s_analysisOrganisms[1];
                    m1_CurrentAnalysisOrg.Code = withBlock.Code;
                    m1_CurrentAnalysisOrg.TypeValue = withBlock.TypeValue;
                    m1_CurrentAnalysisOrg.GenusCode = withBlock.GenusCode;
                    m1_CurrentAnalysisOrg.SetGroups(withBlock.Groups);
                }
            }
            else
            {
                {
                    ref var withBlock = ref Globals.s_analysisOrganisms[iterationNumber];
                    m1_CurrentAnalysisOrg.Code = withBlock.Code;
                    // An empty or null name is kept as it is; any other name is translated.
                    if (string.IsNullOrEmpty(withBlock.Name))
                    {
                        m1_CurrentAnalysisOrg.Name = withBlock.Name;
                    }
                    else
                    {
                        m1_CurrentAnalysisOrg.Name = DynamicTranslator.Organism(withBlock.Name);
                    }

                    m1_CurrentAnalysisOrg.GenusCode = withBlock.GenusCode;
                    m1_CurrentAnalysisOrg.TypeValue = withBlock.TypeValue;
                    m1_CurrentAnalysisOrg.SetGroups(withBlock.Groups);
                }

                // Group codes share drug tables across species, so the drug reset is skipped for
                // them.
                switch (m1_CurrentAnalysisOrg.Code ?? "")
                {
                    case "ALL":
                    case "EBC":
                    case "GRC":
                    case "NFR":
                    case "BS-":
                    case "SVI":
                    case "SCN":
                    case "COF":
                    case "GRA":
                    case "GRB":
                    case "GRD":
                    case "MTX":
                    case "MAX":
                    case "XXX":
                    case "BCX":
                    case "SGM":
                    case "RGM":
                    case "ECO":
                    case "CMS":
                    case var gramPositiveGroup when gramPositiveGroup == (OrganismGroups.GramPositiveOrganisms.Code ?? ""):
                    case var gramNegativeGroup when gramNegativeGroup == (OrganismGroups.GramNegativeOrganisms.Code ?? ""):
                    case var anaerobesGroup when anaerobesGroup == (OrganismGroups.Anaerobes.Code ?? ""):
                    case var mycobacteriaGroup when mycobacteriaGroup == (OrganismGroups.Mycobacteria.Code ?? ""):
                    case var fungiGroup when fungiGroup == (OrganismGroups.Fungi.Code ?? ""):
                    case var parasitesGroup when parasitesGroup == (OrganismGroups.Parasites.Code ?? ""):
                    case var otherBacteriaGroup when otherBacteriaGroup == (OrganismGroups.OtherBacteria.Code ?? ""):
                    case var otherOrganismsGroup when otherOrganismsGroup == (OrganismGroups.OtherOrganisms.Code ?? ""):
                        {
                            // this is a group, do not need to recalculate drugs
                            break;
                        }

                    default:
                        {
                            // Only codes that differ from their uppercase form, that is codes with
                            // lowercase letters, get organism-specific drugs; all-uppercase codes
                            // not listed above skip the reset.
                            if ((m1_CurrentAnalysisOrg.Code ?? "") != (m1_CurrentAnalysisOrg.Code.NullSafeUpperInvariant() ?? ""))
                            {
                                // Fills the current drug table for this organism and returns the
                                // breakpoints found, which the exception loop reuses.
                                var availableBreakpoints = modDatabaseTools.ResetCurrentDrugs(m1_CurrentAnalysisOrg, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);
                                // Exception handling runs only when the analysis needs
                                // interpretations, and it may add entries to the additional
                                // breakpoint table.
                                if (CALNEVIO_Main.AnalysisRequiresAntibioticInterpretations())
                                {
                                    modDatabaseTools.ExceptionLoop(m1_CurrentAnalysisOrg, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_configFileSpeciesSpecificBreakpoints, ref Globals.s_analysisCurrentDrugAdditionalBreakpoints, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig, availableBreakpoints);
                                }

                                switch (Globals.Analysis.Study)
                                {
                                    case AnalysisStudyTypes.RIS:
                                    case AnalysisStudyTypes.IsolateListing:
                                    case AnalysisStudyTypes.IsolateListingSummary:
                                    case AnalysisStudyTypes.NosocomialListing:
                                        {
                                            bool initializeAll = true;
                                            // The last drug index is the sum of both tables'
                                            // UBounds; for example, 40 current drugs and 2
                                            // additional breakpoints give 42.
                                            int lastDrug = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                            RisAnalysisRoutines.InitializeRisStats(ref initializeAll, ref lastDrug);

                                            // One-per-patient flags are initialized only for
                                            // options other than None, FirstIsolate and FullYear,
                                            // such as EARSNetRules.
                                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                                            {
                                                case AnalysisOptions.OnePerPatientOptions.None:
                                                case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                                case AnalysisOptions.OnePerPatientOptions.FullYear:
                                                    {
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        // Uses the same drug count as the statistics above,
                                                        // so the flags cover every current and additional
                                                        // drug.
                                                        RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false, Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1));
                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }
                            }

                            break;
                        }
                }
            }
        }
    }
}
