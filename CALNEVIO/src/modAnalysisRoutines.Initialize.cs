/*
 * Resetting the analysis settings: InitializeAnalysisParameters gives the five settings structures
 * their defaults (the values a macro leaves out), and InitializeAnalysis also clears the organisms,
 * data files, isolate criteria and antibiotic criteria chosen for the analysis.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static void InitializeAnalysisParameters(ref Analysis analysis, ref AnalysisOptions analysisOptions, ref AnalysisAlerts analysisAlerts,
            ref AnalysisExportFiles analysisExportFiles, ref ClusterAlertOptions clusterAlertOptions)
        {
            analysis = new Analysis
            {
                Study = AnalysisStudyTypes.NotSet,
                OutputMode = OutputModes.NotSet,
                HistogramAntibiotics = new int[1],
                // no antibiotics chosen: all of them, as a macro naming none
                AllAntibiotics = true,
                RisSummaryColumnVariables = new List<SusceptibilitySummaryTypes>(),
                ExportedGraphs = new List<GraphExportInfo>(),
            };
            // Time intervals start at month, as the analysis screen's interval lists and a macro naming none do;
            // the summaries show tables and graphs, as a macro naming neither does
            analysis.RisShowTables = analysis.RisShowGraphs = analysis.RisSummaryShowTables = analysis.RisSummaryShowGraphs = true;
            analysis.ProfileSummaryShowTables = analysis.ProfileSummaryShowGraphs = analysis.LineListingSummaryShowTables = analysis.LineListingSummaryShowGraphs = true;
            analysis.ClusterAlertsDetailsShowTables = analysis.ClusterAlertsDetailsShowGraphs = analysis.ClusterAlertsSummaryShowTables = analysis.ClusterAlertsSummaryShowGraphs = true;
            analysis.RisRowTimeInterval1 = analysis.RisRowTimeInterval2 = analysis.RisRowTimeInterval3 = "m";
            analysis.RisSummaryRowTimeInterval1 = analysis.RisSummaryRowTimeInterval2 = analysis.RisSummaryRowTimeInterval3 = "m";
            analysis.ProfileSummaryRowTimeInterval1 = analysis.ProfileSummaryRowTimeInterval2 = analysis.ProfileSummaryRowTimeInterval3 = "m";
            analysis.ListingSummaryRowTimeInterval1 = analysis.ListingSummaryRowTimeInterval2 = analysis.ListingSummaryRowTimeInterval3 = "m";
            analysis.ProfileSummaryColumnTimeInterval = analysis.ListingSummaryColumnTimeInterval = analysis.ClusterAlertsColumnTimeInterval = "m";

            // Disk zones from 6 to 41 mm (the option screens offer 7 to 81 mm in odd steps); MICs over the whole range the option screens offer (0.002
            // to 2048, as DefineAcceptableMicValues lays it out). The interpretation engine starts from its default settings.
            analysisOptions = new AnalysisOptions
            {
                OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.NotSet,
                ByPhenotypeAntibiotics = new int[1],
                NumBarsHistogram = new short[3],
                LowDiskValue = 6,
                HighDiskValue = 41,
                LowMicValue = 0.002f,
                HighMicValue = 2048f,
                AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration(),
                // antibiotic results in columns, as the export forms start
                HorizontalAntimicrobialResults = true,
                // the minimum numbers of the analysis screen
                RIS_MinimumNumberOfIsolates = 20,
                RIS_MinimumPercentageOfIsolates = 20,
                ProfilesOmitNumMissingAbx = 1,
            };

            analysisAlerts = new AnalysisAlerts { BacTrackUncommonPerct = new int[4] };

            analysisExportFiles = new AnalysisExportFiles();
            TorroTec.DHIS2.Options.Initailize(ref analysisExportFiles.DHIS2_Options);

            // The cluster alert screen's and the macro reader's fallbacks (p-value 0.05, recurrence interval 365 days,
            // 365 baseline days, clusters of at most 7 days, 9999 Monte Carlo replications, at least 2 cases) and
            // the largest spatial window the parameter file allows (50% of the population at risk)
            clusterAlertOptions = new ClusterAlertOptions
            {
                ThresholdPvalue = 0.05f,
                ThresholdRecurrenceInterval = 365,
                NumberOfBaselineDays = 365,
                MaxClusterLength = 7,
                NumMonteCarloSimulations = 9999,
                MinimumNumberOfCases = 2,
                MaxSpatialSizeInPopulationAtRisk = 50,
            };
        }

        /// <summary>
        /// Resets the given settings and the analysis selections held in Globals (selections are
        /// 1-based, so a one-element array is empty).
        /// </summary>
        internal static void InitializeAnalysis(ref Analysis analysis, ref AnalysisOptions analysisOptions, ref AnalysisAlerts analysisAlerts,
            ref AnalysisExportFiles analysisExportFiles, ref ClusterAlertOptions clusterAlertOptions)
        {
            InitializeAnalysisParameters(ref analysis, ref analysisOptions, ref analysisAlerts, ref analysisExportFiles, ref clusterAlertOptions);
            Globals.s_analysisOrganisms = new Organism[1];
            Globals.s_analysisFiles = new FileNameInfo[1];
            Globals.s_criteria = new Criteria[1];
            Globals.s_drugCriteria = new Criteria[1];
            Globals.s_drugCriteriaAbridged = new Criteria[1];
        }
    }
}
