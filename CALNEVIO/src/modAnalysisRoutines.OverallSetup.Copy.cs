/*
 * Prepares shared static state for one analysis run over laboratory isolate data. SetupOverall
 * runs once per analysis. It validates the selection criteria, adjusts the one-per-patient option,
 * decides organism grouping and whether the study has one or two parts, and copies the study's
 * summary row and column settings into module fields. It also sizes the histograms, fills default
 * profile drug lists and, when test methods are combined, builds each drug's prioritized proxy
 * lists. SetupOrg then runs once per organism iteration: it uses the grouping flag to build a
 * search string of organism codes, loads the current organism and, for single organisms only, sets
 * up drug breakpoints and RIS statistics. Both methods pass their results through Globals and the
 * m1_ and s_ module fields rather than return values, so SetupOverall must run before SetupOrg.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;
using AMRIE.Library;
using static OfficeOpenXml.ExcelErrorValue;
using CALNEVIO.Modules;
using TorroTec;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        //'******************************************************************************
        //'* Initializes the analysis, sets many parameters, calculates things like search 
        //'* dates, and does some analysis prep work specific only to the lab file based
        //'* on the analysis type.
        //'******************************************************************************

        private static bool SetupOverall()
        {
            // Stays false until every check has passed; the only early return before it becomes
            // true is the mixed criteria check below.
            bool functionReturnValue = false;
            int i = 0;
            

            // The standard lab fields are located first, because the BacTrack branch further down
            // reads SpecimenDate from this lookup.
            s_labFieldsFieldNumber.FindStandardFields(m1_AnalysisLabDataFields, 1);

            //*** Setup lab drugs ***
            Globals.s_analysisCurrentLabDrugs = new CurrentDrug[Information.UBound((s_analysisLabDrugs), 1) + 1];
            // The current-drug array matches s_analysisLabDrugs index for index, and the
            // additional-breakpoint array starts with a single slot; SetupOrg recreates both for
            // each organism.
            Globals.s_analysisCurrentDrugAdditionalBreakpoints = new CurrentDrug[1];

            //* for saTScan
            if (!(Globals.s_batchMode == true) && !(Globals.s_quickAnalysisRunning))
            {
                // The cluster count is cleared only for interactive full analyses, so batch mode
                // and quick analyses keep their running count across calls.
                Globals.s_saTScanClusterCount = 0;
            }

            //* Determine if we group organisms in the analysis together
            s_groupOrganisms = false;
            // Grouping defaults to off and is switched on for the listing, summary, alert and
            // BacTrack studies; resistance profiles stay per organism, and any study type not
            // listed keeps the default of false.
            switch (Globals.Analysis.Study)
            {
                case // resistance profiles
                AnalysisStudyTypes.ResistanceProfiles:

                    // only do the profiles for one organism, not multiple together
                    s_groupOrganisms = false;
                    break;
                case AnalysisStudyTypes.SusceptibilitySummary:
                case // line listing
                AnalysisStudyTypes.IsolateListing:
                case // line listing and summary
                AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.BacTrack:
                case AnalysisStudyTypes.IsolateAlerts:
                case AnalysisStudyTypes.ClusterAlerts:
                case AnalysisStudyTypes.NosocomialListing:

                    s_groupOrganisms = true;
                    break;
            }
            // The user's choice can only turn grouping on, never off, so it also overrides the
            // per-organism rule for resistance profiles.
            if (Globals.Analysis.GroupOrganismsUser == true)
            {
                s_groupOrganisms = true;
            }

            // check ok to proceed with antibiotic criteria selections
            if (Information.UBound((Globals.s_criteria), 1) != 0 && Information.UBound((Globals.s_drugCriteria), 1) != 0 && Globals.Analysis.OrCriteria == true)
            {
                // Reached when both criteria arrays extend past index 0 and OR logic is chosen, a
                // combination that is refused. The message appears only when message boxes are
                // enabled, so in other runs setup simply fails with false.
                if (m1_DisplayMessageBoxes == true)
                {
                    string theMessage = TorroTec.TorroTec_Resources.Resources.YouHaveSelectedTheOption + ":\r\r";
                    theMessage += "'" + TorroTec.TorroTec_Resources.Resources.IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria + "'\r\r";
                    theMessage += TorroTec.TorroTec_Resources.Resources.ForThisAnalysisYouMayNotIncludeBothAntibioticAndNonAntibioticCriteria + "\r";
                    theMessage += TorroTec.TorroTec_Resources.Resources.PleaseChangeYourSelectionCriteria;
                    Interaction.MsgBox(theMessage, MsgBoxStyle.OkOnly);
                }
                // Returning here leaves the two-part flags, summary variables and histogram
                // settings untouched from any previous run.
                functionReturnValue = false;
                return functionReturnValue;
            }

            //* Check for one-per-patient options and make sure they are compatible with the current analysis type
            if (!(Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.NoPatientFilter))
            {
                // RIS and susceptibility summary studies accept every one-per-patient option. All
                // other studies accept only first isolate, first isolate per year and EARS-Net
                // rules; any other choice is overwritten in the shared options with first isolate,
                // so later steps see the corrected value.
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        // these are fine
                        break;
                    default:

                        switch (Globals.s_analysisOptions.OnePerPatientOption)
                        {
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolatePerYear:
                            case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                // these are ok
                                break;

                            default:
                                Globals.s_analysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolate;
                                break;
                        }

                        break;
                }
            }

            //* Determine if 1 part or 2 part study
            m1_TwoPartStudy = false;
            // Both flags are reset on every run so values from a previous analysis cannot carry
            // over; the cases below only ever set them to true, except for cluster alerts.
            s_analyzeFilesSeparately = false;

            // The user's separate-file choice is ignored while quick-analysis special reports are
            // running.
            if (Globals.Analysis.SeparateFileUser == true & s_quickAnalysisSpecialReports == false)
            {
                s_analyzeFilesSeparately = true;
            }

            // A second part is used only when the study asks for two outputs at once, such as a
            // listing plus a summary, or a susceptibility summary plus RIS. The multi-file studies
            // always analyse files separately, whatever the user chose.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:

                    if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary)
                    {
                        m1_TwoPartStudy = true;
                    }

                    break;

                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:

                    s_analyzeFilesSeparately = true;

                    if (Globals.Analysis.MultiSuscAndRis)
                    {
                        m1_TwoPartStudy = true;
                    }

                    break;

                case AnalysisStudyTypes.MultiFileRisAndDistributions:

                    s_analyzeFilesSeparately = true;
                    break;

                case AnalysisStudyTypes.IsolateListing:

                    if (Globals.Analysis.LineListingAndSummary == true)
                    {
                        m1_TwoPartStudy = true;
                    }

                    break;

                case AnalysisStudyTypes.IsolateAlerts:

                    if (Globals.Analysis.IsolateAlertListing && Globals.Analysis.IsolateAlertSummary)
                    {
                        m1_TwoPartStudy = true;
                    }

                    break;

                case AnalysisStudyTypes.ClusterAlerts:

                    switch (Globals.s_analysisClusterDetectionOptions.AnalysisMethod)
                    {
                        // for these options we need a proper ordering of the records, so we always have a 2 part study
                        // earlier we disallowed the ones that don't work with the 2nd part
                        case ClusterAnalysisMethod.ExactOBrienFleming:
                        case ClusterAnalysisMethod.ExactOBrienFlemingIsolateOrderDependent:
                        case ClusterAnalysisMethod.ExactOBrienFlemingIsolateOrderIndependent:
                        case ClusterAnalysisMethod.SaTScanBernoulli:
                        case ClusterAnalysisMethod.SaTScanPoisson:
                        case ClusterAnalysisMethod.ExactOBrienFlemingDateIsolateOrderIndependentModel:
                        case ClusterAnalysisMethod.ExactOBrienFlemingDateIsolateOrderDependentModel:
                            {
                                // Even for these methods, a second part is used only when both
                                // daily signals and the summary are requested.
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
                            // for the other methods, we need to preserve the incoming ordering of the records
                            // for example for the CUSUM method it requires a time-ordered list
                            // If this is 2-part, then the 2nd part will do a default ordering and the analysis
                            // will therefore not work properly.

                            m1_TwoPartStudy = false;

                            break;
                    }

                    break;
            }

            //* Setup summary rows and columns

            ref Analysis analysis = ref Globals.Analysis;
            // All row and column variables are zeroed first, so study types without a case below,
            // and profiles in listing-only mode, end with no summary variables. The time-interval
            // fields are not reset and keep their earlier values in those cases.
            m1_AnalysisSummaryRowVariable1 = 0;
            m1_AnalysisSummaryRowVariable2 = 0;
            m1_AnalysisSummaryRowVariable3 = 0;
            m1_AnalysisSummaryColumnVariable = 0;
            switch (Globals.Analysis.Study)
            {
                // Each study keeps its own set of row settings on Analysis; the matching set is
                // copied into the shared m1_ fields, with enum values cast to int.
                case AnalysisStudyTypes.RIS:

                    m1_AnalysisSummaryRowVariable1 = (int)analysis.RisRowVariable1;
                    m1_AnalysisSummaryRowVariable2 = (int)analysis.RisRowVariable2;
                    m1_AnalysisSummaryRowVariable3 = (int)analysis.RisRowVariable3;
                    m1_AnalysisSummaryRowTimeInterval1 = Globals.Analysis.RisRowTimeInterval1;
                    m1_AnalysisSummaryRowTimeInterval2 = Globals.Analysis.RisRowTimeInterval2;
                    m1_AnalysisSummaryRowTimeInterval3 = Globals.Analysis.RisRowTimeInterval3;

                    break;

                case AnalysisStudyTypes.SusceptibilitySummary:

                    m1_AnalysisSummaryRowVariable1 = (int)analysis.RisSummaryRowVariable1;
                    m1_AnalysisSummaryRowVariable2 = (int)analysis.RisSummaryRowVariable2;
                    m1_AnalysisSummaryRowVariable3 = (int)analysis.RisSummaryRowVariable3;
                    m1_AnalysisSummaryRowTimeInterval1 = analysis.RisSummaryRowTimeInterval1;
                    m1_AnalysisSummaryRowTimeInterval2 = analysis.RisSummaryRowTimeInterval2;
                    m1_AnalysisSummaryRowTimeInterval3 = analysis.RisSummaryRowTimeInterval3;

                    break;

                case AnalysisStudyTypes.ResistanceProfiles:

                    // Summary variables are needed only when the profile study produces a summary,
                    // that is, for any option other than listing alone.
                    if (Globals.Analysis.ProfileListingAndSummaryOption != ResistanceProfileAnalysisOptions.Listing)
                    {
                        m1_AnalysisSummaryRowVariable1 = (int)analysis.ProfileSummaryRowVariable1;
                        m1_AnalysisSummaryRowVariable2 = (int)analysis.ProfileSummaryRowVariable2;
                        m1_AnalysisSummaryRowVariable3 = (int)analysis.ProfileSummaryRowVariable3;
                        m1_AnalysisSummaryRowTimeInterval1 = analysis.ProfileSummaryRowTimeInterval1;
                        m1_AnalysisSummaryRowTimeInterval2 = analysis.ProfileSummaryRowTimeInterval2;
                        m1_AnalysisSummaryRowTimeInterval3 = analysis.ProfileSummaryRowTimeInterval3;
                        m1_AnalysisSummaryColumnVariable = (int)analysis.ProfileSummaryColumnVariable;
                        m1_AnalysisSummaryColumnTimeInterval = analysis.ProfileSummaryColumnTimeInterval;
                    }

                    break;

                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:

                    // For IsolateListing the summary variables are copied only when the
                    // listing-and-summary option is on; IsolateListingSummary always copies them.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary | (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing & Globals.Analysis.LineListingAndSummary))
                    {
                        m1_AnalysisSummaryRowVariable1 = (int)analysis.ListingSummaryRowVariable1;
                        m1_AnalysisSummaryRowVariable2 = (int)analysis.ListingSummaryRowVariable2;
                        m1_AnalysisSummaryRowVariable3 = (int)analysis.ListingSummaryRowVariable3;
                        m1_AnalysisSummaryRowTimeInterval1 = analysis.ListingSummaryRowTimeInterval1;
                        m1_AnalysisSummaryRowTimeInterval2 = analysis.ListingSummaryRowTimeInterval2;
                        m1_AnalysisSummaryRowTimeInterval3 = analysis.ListingSummaryRowTimeInterval3;
                        m1_AnalysisSummaryColumnVariable = (int)analysis.ListingSummaryColumnVariable;
                        m1_AnalysisSummaryColumnTimeInterval = analysis.ListingSummaryColumnTimeInterval;
                    }

                    break;

                case AnalysisStudyTypes.BacTrack:

                    // Here the column variable is a lab field number: the specimen date field when
                    // the lab file has one, otherwise the profile summary column setting.
                    if (s_labFieldsFieldNumber.SpecimenDate > 0)
                    {
                        m1_AnalysisSummaryColumnVariable = (int)s_labFieldsFieldNumber.SpecimenDate;
                    }
                    else
                    {
                        m1_AnalysisSummaryColumnVariable = (int)analysis.ProfileSummaryColumnVariable;
                    }

                    break;

                case AnalysisStudyTypes.ClusterAlerts:

                    switch (Globals.s_analysisClusterDetectionOptions.AnalysisMethod)
                    {
                        // only these methods can do more than daily signals
                        case ClusterAnalysisMethod.ExactOBrienFleming:
                        case ClusterAnalysisMethod.ExactOBrienFlemingIsolateOrderDependent:
                        case ClusterAnalysisMethod.ExactOBrienFlemingIsolateOrderIndependent:
                        case ClusterAnalysisMethod.SaTScanBernoulli:
                        case ClusterAnalysisMethod.SaTScanPoisson:
                        case ClusterAnalysisMethod.ExactOBrienFlemingDateIsolateOrderIndependentModel:
                        case ClusterAnalysisMethod.ExactOBrienFlemingDateIsolateOrderDependentModel:

                            break;

                        // Methods outside the listed ones are forced in the shared settings to
                        // daily signals only, with summary and isolate output turned off. This
                        // matches the earlier two-part decision, which is also false for these
                        // methods.
                        default:
                            analysis.ClusterAlertsSelectedAnalyses.DailySignals = true;
                            analysis.ClusterAlertsSelectedAnalyses.Summary = false;
                            analysis.ClusterAlertsSelectedAnalyses.Isolates = false;
                            break;
                    }


                    m1_AnalysisSummaryRowVariable1 = (int)analysis.ClusterAlertsRowVariable1;
                    m1_AnalysisSummaryRowVariable2 = (int)analysis.ClusterAlertsRowVariable2;
                    m1_AnalysisSummaryRowVariable3 = (int)analysis.ClusterAlertsRowVariable3;
                    // Cluster alert rows always use the interval "m", whatever the user chose,
                    // while the column interval comes from the cluster settings.
                    m1_AnalysisSummaryRowTimeInterval1 = "m";
                    m1_AnalysisSummaryRowTimeInterval2 = "m";
                    m1_AnalysisSummaryRowTimeInterval3 = "m";
                    m1_AnalysisSummaryColumnVariable = (int)analysis.ClusterAlertsColumnVariable;
                    m1_AnalysisSummaryColumnTimeInterval = analysis.ClusterAlertsColumnTimeInterval;

                    break;
            }

            // everything was ok
            functionReturnValue = true;

            // Success is already recorded, and nothing after this point can make the method return
            // false. The histogram settings are written through a reference, so the changes go
            // straight into the shared options.
            ref AnalysisOptions analysisOptions = ref Globals.s_analysisOptions;
            // Set up disk analysis parameters
            // RIS Histogram 1
            DefineAcceptableMicValues(ref analysisOptions.LowMicValue, ref analysisOptions.HighMicValue);

            // The disk histogram gets one bar per unit between the low and high disk values; for
            // example, 6 to 40 gives 34 bars. DefineAcceptableMicValues receives the MIC bounds by
            // reference just above, so the MIC bar count below uses the values as that call leaves
            // them.
            analysisOptions.NumBarsHistogram[0] = (short)(analysisOptions.HighDiskValue - analysisOptions.LowDiskValue);
            // Histograms 2 and 3
            analysisOptions.NumBarsHistogram[1] = (short)(System.Math.Round(System.Math.Log((analysisOptions.HighMicValue / analysisOptions.LowMicValue)) / System.Math.Log(2)) * 2 + 5);
            // Histogram 3 reuses histogram 2's bar count.
            analysisOptions.NumBarsHistogram[2] = analysisOptions.NumBarsHistogram[1];

            int totalDrugs;
            // The default profile length is capped at eight drugs: 12 lab drugs give 8, and 5 give
            // 5. The lab drug list is used from index 1, so its upper bound equals its drug count.
            if (Information.UBound((s_analysisLabDrugs), 1) >= 8)
            {
                totalDrugs = 8;
            }
            else
            {
                totalDrugs = Information.UBound((s_analysisLabDrugs), 1);
            }

            // Set up profile defaults for antimicrobial drugs
            for (int h = 0, loopTo = Information.UBound((Globals.s_numProfileDrugsTotal), 1); h <= loopTo; h++)
            {
                // Only named profiles with no drugs set get defaults, taking the first totalDrugs
                // lab drugs in order so that profile slot i points to lab drug i. Profiles that
                // already list drugs are left as they are.
                if (!string.IsNullOrEmpty(Globals.s_profileNames[h]))
                {
                    if (Globals.s_numProfileDrugsTotal[h] == 0)
                    {
                        Globals.s_numProfileDrugsPrimary[h] = (short)totalDrugs;
                        Globals.s_numProfileDrugsTotal[h] = (short)totalDrugs;
                        for (i = 1; i <= Globals.s_numProfileDrugsPrimary[h]; i++)
                        {
                            Globals.s_profileDrugs[h, i] = i;
                        }
                    }
                }
            }

            //* Do we combine test methods in a lab with 678 data?
            if (Globals.s_analysisOptions.CombineTestMethods == true)
            {

                // Marks drugs already folded into an earlier drug with the same code, so each drug
                // code is processed once, by its first occurrence.
                bool[] thisMethodDrugAlreadyProcessed = new bool[Information.UBound((s_analysisLabDrugs), 1) + 1];

                // set up the priority ordering for % calculations
                s_priorityMethods = new int[3];
                // Slots 0, 1 and 2 of these arrays stand for the disk, MIC and Etest methods, as
                // the labels attached further down show. Each drug's TestMethod value is used
                // directly as its slot index.
                string[] drugProxyNumberString = new string[3];

                // s_priorityMethods[k] holds the position, 1 to 3, at which method slot k is
                // appended, and each setting from 0 to 5 is one of the six orderings. For setting
                // 0, the values 3, 2, 1 put Etest first, MIC second and disk last.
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

                // These hold the drug numbers and the label of the method chosen at each position;
                // they are reused across positions and drugs.
                string myOrganismFilter = string.Empty;
                string myOrganismFilter2 = string.Empty;

                // find the matching drugs

                for (int drugNum = 1, loopTo1 = Information.UBound((s_analysisLabDrugs), 1); drugNum <= loopTo1; drugNum++)
                {
                    // Drug slot 0 is never visited. Drugs marked while scanning an earlier drug
                    // are skipped, so only the first drug with a given code receives proxy lists,
                    // and the later ones keep theirs unchanged.
                    if (thisMethodDrugAlreadyProcessed[drugNum] == false)
                    {
                        ref TorroTec.Drug thisDrug = ref s_analysisLabDrugs[drugNum];
                        // clear these
                        for (int x = 0; x <= 2; x++)
                            drugProxyNumberString[x] = string.Empty;
                        // Proxy lists are rebuilt from empty so that repeated setup does not
                        // append to old values.
                        thisDrug.ProxyDrugNumbers = string.Empty;
                        thisDrug.ProxyTestMethods = string.Empty;

                        // add in the standard one for this test method
                        drugProxyNumberString[(int)thisDrug.TestMethod] = drugNum.ToString("000#");

                        // The format "000#" pads drug numbers to at least three digits, so 7
                        // becomes "007" and 1234 stays "1234". Later drugs with the same code are
                        // added to their own method's slot, joined by ^ when that slot already
                        // holds a number.
                        for (int b = drugNum + 1, loopTo2 = Information.UBound((s_analysisLabDrugs), 1); b <= loopTo2; b++)
                        {
                            if ((thisDrug.DrugCode ?? "") == (s_analysisLabDrugs[b].DrugCode ?? ""))
                            {
                                if (!string.IsNullOrEmpty(drugProxyNumberString[(int)s_analysisLabDrugs[b].TestMethod]))
                                {
                                    drugProxyNumberString[(int)s_analysisLabDrugs[b].TestMethod] += "^";
                                }
                                drugProxyNumberString[(int)s_analysisLabDrugs[b].TestMethod] += b.ToString("000#");
                                thisMethodDrugAlreadyProcessed[b] = true;
                            }
                        }
                        // Walks positions 1 to 3 and, at each one, takes the method slot whose
                        // priority equals that position; empty slots add nothing. For example,
                        // with setting 0, disk drugs 1 and 7 and MIC drug 4 sharing a code give
                        // disk "001^007" and MIC "004". ProxyDrugNumbers then becomes
                        // "004^001^007", and ProxyTestMethods lists MIC, then Disk.
                        for (int m = 1; m <= 3; m++) // prioritize these..
                        {
                            switch (m)
                            {
                                case int _ when m == s_priorityMethods[0]:
                                    {
                                        myOrganismFilter = drugProxyNumberString[0];
                                        myOrganismFilter2 = TorroTec.TorroTec_Resources.Resources.Disk;
                                        break;
                                    }

                                case int _ when m == s_priorityMethods[1]:
                                    {
                                        myOrganismFilter = drugProxyNumberString[1];
                                        myOrganismFilter2 = TorroTec.TorroTec_Resources.Resources.MIC;
                                        break;
                                    }

                                case int _ when m == s_priorityMethods[2]:
                                    {
                                        myOrganismFilter = drugProxyNumberString[2];
                                        myOrganismFilter2 = TorroTec.TorroTec_Resources.Resources.Etest;
                                        break;
                                    }
                            }
                            // Separators are added only when a list already has content, so
                            // neither list starts with a separator.
                            if (!string.IsNullOrEmpty(myOrganismFilter))
                            {
                                if (!string.IsNullOrEmpty(thisDrug.ProxyDrugNumbers))
                                {
                                    thisDrug.ProxyDrugNumbers += "^";
                                }
                                if (!string.IsNullOrEmpty(thisDrug.ProxyTestMethods))
                                {
                                    thisDrug.ProxyTestMethods += ", ";
                                }
                                thisDrug.ProxyDrugNumbers += myOrganismFilter;
                                thisDrug.ProxyTestMethods += myOrganismFilter2;
                            }
                        }
                        // Every drug processed here ends with a trailing ^, giving "004^001^007^"
                        // in the example above, which leaves an empty last entry.
                        thisDrug.ProxyDrugNumbers += "^"; // for the not found

                    }
                }
            }
            // True whenever the criteria check passed; the later steps only adjust settings.
            return functionReturnValue;
        }

        /// <summary>
        /// Reports whether a code exactly matches, case-sensitively, one of the eight broad group
        /// codes: gram-positive, gram-negative, anaerobes, mycobacteria, fungi, parasites, other
        /// bacteria and other organisms. A null group code is compared as an empty string. SetupOrg
        /// uses this check both to choose the type-based lookup and to skip drug setup for groups.
        /// </summary>
        private static bool IsOrganismGroupCode(string code)
        {
            return code == (TorroTec.OrganismGroups.GramPositiveOrganisms.Code ?? "")
                || code == (TorroTec.OrganismGroups.GramNegativeOrganisms.Code ?? "")
                || code == (TorroTec.OrganismGroups.Anaerobes.Code ?? "")
                || code == (TorroTec.OrganismGroups.Mycobacteria.Code ?? "")
                || code == (TorroTec.OrganismGroups.Fungi.Code ?? "")
                || code == (TorroTec.OrganismGroups.Parasites.Code ?? "")
                || code == (TorroTec.OrganismGroups.OtherBacteria.Code ?? "")
                || code == (TorroTec.OrganismGroups.OtherOrganisms.Code ?? "");
        }

        /// <summary>
        /// Prepares one analysis iteration. In grouped mode it covers every organism from index 1
        /// up; otherwise it covers only the organism at iterationNumber. The search string built
        /// from each organism's code or expanded group comes back through theOrganismCodeString. It
        /// also fills m1_CurrentAnalysisOrg, resets the per-organism drug arrays and, for a single
        /// non-group organism, sets up breakpoints and RIS statistics. Both parameters are ref, but
        /// only the string is written.
        /// </summary>
        private static void SetupOrg(ref int iterationNumber, ref string theOrganismCodeString)
        {
            // Per-iteration state is cleared first so nothing from the previous organism survives
            // into this one.
            Globals.s_currentProfileNumber = 0;
            s_scatterPlotBothDrugsTested = false;
            theOrganismCodeString = string.Empty;
            m1_CurrentAnalysisOrg.Code = string.Empty;
            m1_CurrentAnalysisOrg.Name = string.Empty;

            int myIteration;
            int upperBound;
            // Grouped mode ignores iterationNumber for the loop range and takes all organisms from
            // index 1 to the last.
            if (s_groupOrganisms == true)
            {
                myIteration = 1;
                upperBound = Information.UBound((Globals.s_analysisOrganisms), 1);
            }
            else
            {
                theOrganismCodeString = string.Empty;
                myIteration = iterationNumber;
                upperBound = iterationNumber;
            }

            // Set by the ALL, broad group, GROUP, SUB_GROUP and genus branches below, but not by
            // the SPECIES or common commensal branches, so it tells whether any code was expanded
            // as a group.
            s_groupOrganismCodeIteration = false;

            int orgLoopMax = upperBound;
            int orgLoopIndex = myIteration;

            // Each local function wraps CodeLookup.FindSpecies for one lookup group. It reads the
            // organism at orgLoopIndex, which is captured from the loop, and writes back the value
            // FindSpecies may change through its ref argument. This first one looks up by
            // TypeString under ORGTYPE; the others look up by Code.
            string localFindSpecies()
            {
                string theOrgTypeString = Globals.s_analysisOrganisms[orgLoopIndex].TypeString;
                string theGroup = "ORGTYPE";
                var ret = CodeLookup.FindSpecies(ref theOrgTypeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].TypeString = theOrgTypeString;
                return ret;
            }
            string localFindSpecies1()
            {
                string anOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code;
                string theGroup = "GROUP";
                var ret = CodeLookup.FindSpecies(ref anOrgCodeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].Code = anOrgCodeString;
                return ret;
            }

            string localFindSpecies2()
            {
                string anOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code;
                string theGroup = "SUB_GROUP";
                var ret = CodeLookup.FindSpecies(ref anOrgCodeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].Code = anOrgCodeString;
                return ret;
            }

            string localFindSpecies3()
            {
                string anOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code;
                string theGroup = "SPECIES";
                var ret = CodeLookup.FindSpecies(ref anOrgCodeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].Code = anOrgCodeString;
                return ret;
            }

            string localFindSpecies4()
            {
                string anOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code;
                string theGroup = "COMMON_COMMENSAL";
                var ret = CodeLookup.FindSpecies(ref anOrgCodeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].Code = anOrgCodeString;
                return ret;
            }

            string localFindSpecies5()
            {
                string anOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code;
                string theGroup = "GENUS";
                var ret = CodeLookup.FindSpecies(ref anOrgCodeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
                Globals.s_analysisOrganisms[orgLoopIndex].Code = anOrgCodeString;
                return ret;
            }

            // Build search string for all organisms of interest
            while (orgLoopIndex <= orgLoopMax)
            {
                // Each code adds one piece to theOrganismCodeString: group-like codes add the
                // FindSpecies result for their lookup group, and plain codes add the code followed
                // by a tab.
                string thisOrgCodeString = Globals.s_analysisOrganisms[orgLoopIndex].Code ?? "";
                switch (thisOrgCodeString)
                {
                    case "ALL":

                        string myOrgTypeString = string.Empty;
                        string theGroup = "ALL";
                        // ALL looks up the whole ALL group with an empty type string, rather than
                        // using this organism's fields.
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), CodeLookup.FindSpecies(ref myOrgTypeString, ref theGroup, Globals.s_currentOrganismsTable, Globals.s_narmsLab)));
                        s_groupOrganismCodeIteration = true;
                        break;

                    // Broad group codes are expanded by organism type through TypeString, not by
                    // Code.
                    case string _ when IsOrganismGroupCode(thisOrgCodeString):
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies()));
                        s_groupOrganismCodeIteration = true;
                        break;

                    // These codes expand through the GROUP lookup and mark the iteration as a
                    // group.
                    case "EBC":
                    case "NFR":
                    case "BS-":
                    case "SVI":
                    case "SCN":
                    case "BCX":
                    case "COF":
                    case "MAX":
                    case "MTX":
                    case "SGM":
                    case "RGM":
                    case "XXX":
                        s_groupOrganismCodeIteration = true;
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies1()));
                        break;

                    // These codes expand through the SUB_GROUP lookup and also mark a group
                    // iteration.
                    case "ECO":
                    case "GRA":
                    case "GRB":
                    case "GRC":
                    case "GRD":
                        s_groupOrganismCodeIteration = true;
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies2()));
                        break;

                    // These codes expand through the SPECIES lookup but leave the group flag
                    // unset.
                    case "BSB":
                    case "BSA":
                    case "NME":
                    case "HIN":
                    case "CDF":
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies3()));
                        break;

                    // Expanded through the COMMON_COMMENSAL lookup, also without setting the group
                    // flag.
                    case "CMS": // Common commensal
                        theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies4()));
                        break;

                    default:

                        // A code that changes when lower-cased, meaning one with upper-case
                        // letters, is treated as a genus and expanded through GENUS. An all
                        // lower-case code is added as it is, followed by a tab, so "abc" adds
                        // "abc\t".
                        if ((Globals.s_analysisOrganisms[orgLoopIndex].Code.NullSafeLowerInvariant() ?? "") != (Globals.s_analysisOrganisms[orgLoopIndex].Code ?? ""))
                        {
                            s_groupOrganismCodeIteration = true;
                            theOrganismCodeString = Conversions.ToString(Operators.ConcatenateObject(Interaction.IIf((theOrganismCodeString ?? "") == "\t", "\t", theOrganismCodeString), localFindSpecies5()));
                        }
                        else
                        {
                            theOrganismCodeString = theOrganismCodeString + Globals.s_analysisOrganisms[orgLoopIndex].Code + "\t";
                        }

                        break;
                }

                // Set the current iteration name

                if (myIteration != upperBound)
                {
                    // add to the analysis name so we can accurately reconstruct the analysis file name later
                    m1_CurrentAnalysisOrg.Name += Globals.s_analysisOrganisms[orgLoopIndex].Code;
                    // Codes are joined by commas except after the last organism, so abc, def and
                    // ghi give "abc,def,ghi". When the start and end of the range are equal, which
                    // is always the case in single mode, the name stays empty here.
                    if (orgLoopIndex != Information.UBound((Globals.s_analysisOrganisms), 1))
                    {
                        m1_CurrentAnalysisOrg.Name += ",";
                    }
                }

                // The index advances once per organism; in single mode the start and end are
                // equal, so the loop runs once.
                orgLoopIndex++;
            }

            // The drug arrays are recreated for this organism, discarding breakpoints from the
            // previous iteration; ResetCurrentDrugs and ExceptionLoop below fill them again.
            Globals.s_analysisCurrentLabDrugs = new CurrentDrug[Information.UBound((s_analysisLabDrugs), 1) + 1];
            Globals.s_analysisCurrentDrugAdditionalBreakpoints = new CurrentDrug[1];

            // QC ranges for the chosen QC strain are read only for RIS studies that show graphs
            // with histogram QC lines.
            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS && Globals.Analysis.RisShowGraphs && Globals.s_analysisOptions.HistogramQCLines)
            {
                string theLimitType = string.Empty;
                modConfigurationRoutines.ReadQCRanges(Globals.s_analysisOptions.HistogramQCStrain, ref theLimitType, ref (s_analysisLabDrugs), ref Globals.s_analysisCurrentLabDrugs);
            }

            // if grouping organisms reset these otherwise they have the group
            if (s_groupOrganisms == true && Information.UBound((Globals.s_analysisOrganisms), 1) > 1)
            {
                // In a grouped run with more than one organism, the first organism supplies the
                // code, type, genus and groups, while the comma-joined name built above is kept.
                // The method returns here, so such runs never set up drugs or RIS statistics.
                ref readonly var orgRef = ref Globals.s_analysisOrganisms[1];
                m1_CurrentAnalysisOrg.Code = orgRef.Code;
                m1_CurrentAnalysisOrg.TypeValue = orgRef.TypeValue;
                m1_CurrentAnalysisOrg.GenusCode = orgRef.GenusCode;
                m1_CurrentAnalysisOrg.SetGroups(orgRef.Groups);
                return;
            }
            else
            {
                // Used for single mode and for grouped runs with only one organism; here
                // iterationNumber must index a valid organism even though grouped mode ignored it
                // for the loop.
                ref readonly var orgRef = ref Globals.s_analysisOrganisms[iterationNumber];
                m1_CurrentAnalysisOrg.Code = orgRef.Code;
                // The name is translated only when present; an empty or null name is copied
                // unchanged.
                if (string.IsNullOrEmpty(orgRef.Name))
                    m1_CurrentAnalysisOrg.Name = orgRef.Name;
                else
                    m1_CurrentAnalysisOrg.Name = TorroTec.DynamicTranslator.Organism(orgRef.Name);
                m1_CurrentAnalysisOrg.GenusCode = orgRef.GenusCode;
                m1_CurrentAnalysisOrg.TypeValue = orgRef.TypeValue;
                m1_CurrentAnalysisOrg.SetGroups(orgRef.Groups);
            }

            // organism groups get no drug setup of their own
            string currentOrgCode = m1_CurrentAnalysisOrg.Code ?? "";
            // This list covers the codes the search-string loop expands through ALL, GROUP,
            // SUB_GROUP and COMMON_COMMENSAL; together with IsOrganismGroupCode below, it makes
            // those codes return before any drug setup.
            switch (currentOrgCode)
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
                    return;
            }
            if (IsOrganismGroupCode(currentOrgCode))
            {
                return;
            }

            // Setup current lab antibiotics based on com58 file, set up current antibiotic and non-antibiotic drug numbers appropriately
            if (!((m1_CurrentAnalysisOrg.Code ?? "") == (m1_CurrentAnalysisOrg.Code.NullSafeUpperInvariant() ?? "")))
            {
                // Drug setup runs only when the code differs from its upper-cased form, meaning it
                // has lower-case letters, so all upper-case codes get none. ResetCurrentDrugs
                // fills the current drugs for this organism and returns a value that is passed on
                // to ExceptionLoop.
                var drugLogAssist = modDatabaseTools.ResetCurrentDrugs(m1_CurrentAnalysisOrg, s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs, Globals.s_analysisOptions.UseDynamicBreakpoints, Globals.s_analysisOptions.AMR_EngineConfig);

                // Species-specific breakpoint exceptions are applied only when the analysis needs
                // antibiotic interpretations; the additional-breakpoint array is passed by
                // reference, so ExceptionLoop can replace it.
                if (CALNEVIO_Main.AnalysisRequiresAntibioticInterpretations())
                {
                    modDatabaseTools.ExceptionLoop(
                        m1_CurrentAnalysisOrg,
                        s_analysisLabDrugs,
                        ref Globals.s_analysisCurrentLabDrugs,
                        Globals.s_configFileSpeciesSpecificBreakpoints,
                        ref Globals.s_analysisCurrentDrugAdditionalBreakpoints,
                        Globals.s_analysisOptions.UseDynamicBreakpoints,
                        Globals.s_analysisOptions.AMR_EngineConfig, drugLogAssist);
                }

                // RIS statistics are initialized only for RIS and the susceptibility summary
                // studies; other study types need nothing more here.
                switch (Globals.Analysis.Study)
                {
                    case // RIS
                    AnalysisStudyTypes.RIS:

                    case AnalysisStudyTypes.SusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:

                        bool oneTimePerPatientMessage = true;
                        // The statistics are sized by adding the two arrays' upper bounds; for
                        // example, 20 lab drugs and a one-slot additional array give 20 + 0 = 20.
                        var numLabDrugs = Information.UBound((Globals.s_analysisCurrentLabDrugs), 1) + Information.UBound((Globals.s_analysisCurrentDrugAdditionalBreakpoints), 1);
                        RisAnalysisRoutines.InitializeRisStats(ref (oneTimePerPatientMessage), ref (numLabDrugs));

                        // Per-drug one-per-patient flags are initialized only for options other
                        // than no filter, first isolate and first isolate per year, such as
                        // EARS-Net rules.
                        switch (Globals.s_analysisOptions.OnePerPatientOption)
                        {
                            case AnalysisOptions.OnePerPatientOptions.NoPatientFilter:
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                            case AnalysisOptions.OnePerPatientOptions.FirstIsolatePerYear:
                                break;

                            default:
                                RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false, Information.UBound((Globals.s_analysisCurrentLabDrugs), 1) + Information.UBound((Globals.s_analysisCurrentDrugAdditionalBreakpoints), 1));
                                break;
                        }

                        break;

                    default:
                        break;
                }

            }

        }

    }
}
