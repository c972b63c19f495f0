/*
 * Resetting the analysis settings: InitializeAnalysisParameters gives the five settings structures
 * their defaults (the values a macro leaves out), and InitializeAnalysis also clears the organisms,
 * isolate criteria and antibiotic criteria chosen for the analysis.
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
                RisSummaryColumnVariables = new List<SusceptibilitySummaryTypes>(),
                ExportedGraphs = new List<GraphExportInfo>(),
            };

            // Disk zones from 6 to 40 mm; MICs over the whole range the option screens offer (0.002
            // to 2048, as DefineAcceptableMicValues lays it out). The interpretation engine starts from its default settings.
            analysisOptions = new AnalysisOptions
            {
                OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.NotSet,
                ByPhenotypeAntibiotics = new int[1],
                NumBarsHistogram = new short[3],
                LowDiskValue = 6,
                HighDiskValue = 40,
                LowMicValue = 0.002f,
                HighMicValue = 2048f,
                AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration(),
            };

            analysisAlerts = new AnalysisAlerts { BacTrackUncommonPerct = new int[4] };

            analysisExportFiles = new AnalysisExportFiles();
            TorroTec.DHIS2.Options.Initailize(ref analysisExportFiles.DHIS2_Options);

            clusterAlertOptions = new ClusterAlertOptions();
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
            Globals.s_criteria = new Criteria[1];
            Globals.s_drugCriteria = new Criteria[1];
            Globals.s_drugCriteriaAbridged = new Criteria[1];
        }
    }
}
