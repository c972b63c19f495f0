/*
 * Settings of the analysis being run: its study type, output mode, the row and column variables of
 * each kind of summary and the tables and graphs it shows. A structure, as callers copy it to keep
 * the previous or the default settings and compare them field by field.
 */
using System.Collections.Generic;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Assigning one Analysis to another copies every field, but HistogramAntibiotics,
    /// RisSummaryColumnVariables and ExportedGraphs are references. The copy therefore shares the
    /// same array and lists with the source until one of them is replaced by a new instance.
    /// </summary>
    internal struct Analysis
    {
        /// <summary>
        /// Which parts of a cluster alerts analysis are produced.
        /// </summary>
        internal struct ClusterAlertsAnalysisSelection
        {
            /// <summary>
            /// Holds only bools, so when an Analysis is copied, this selection is copied by value
            /// with it, and the copy can change it without affecting the source.
            /// </summary>
            public bool DailySignals;
            public bool Summary;
            public bool Isolates;
        }

        /// <summary>
        /// In a default value, Study and OutputMode hold their enums' zero members, the strings and
        /// collections are null, the numbers are zero and the flags are false.
        /// </summary>
        public AnalysisStudyTypes Study;
        public OutputModes OutputMode;
        public string MacroName;
        public string MacroFileName;
        public string MacroFilePath;
        public string ReportName;
        public string ReportFileName;
        public string ReportFilePath;

        public bool SeparateFileUser;
        public bool GroupOrganismsUser;
        public bool SummarizeAgeGroup;
        public bool OrCriteria;
        public bool ExcludeQC;
        public bool ExcludeScreening;

        public int XAxisAntibioticNum;
        public int YAxisAntibioticNum;
        public bool ScatterPlotQualitative;
        public bool AllAntibiotics;
        /// <summary>
        /// Null in a default value, so code that reads it needs an array to have been assigned
        /// first.
        /// </summary>
        public int[] HistogramAntibiotics;
        public bool MultiSuscAndRis;

        /// <summary>
        /// Each summary section keeps up to three numbered row variables as ints and, beside them,
        /// three time-interval strings with the same numbers. The struct itself sets no link or
        /// range between them.
        /// </summary>
        public int RisRowVariable1;
        public int RisRowVariable2;
        public int RisRowVariable3;
        public string RisRowTimeInterval1;
        public string RisRowTimeInterval2;
        public string RisRowTimeInterval3;
        public bool RisShowTables;
        public bool RisShowGraphs;

        public int RisSummaryRowVariable1;
        public int RisSummaryRowVariable2;
        public int RisSummaryRowVariable3;
        public string RisSummaryRowTimeInterval1;
        public string RisSummaryRowTimeInterval2;
        public string RisSummaryRowTimeInterval3;
        /// <summary>
        /// The other summaries each hold a single int column variable, but the RIS summary keeps a
        /// list of column types. The list is null until it is assigned.
        /// </summary>
        public List<SusceptibilitySummaryTypes> RisSummaryColumnVariables;
        public bool RisSummaryShowTables;
        public bool RisSummaryShowGraphs;

        public ResistanceProfileAnalysisOptions ProfileListingAndSummaryOption;
        public int ProfileSelectionNumber;
        public int ProfileSummaryRowVariable1;
        public int ProfileSummaryRowVariable2;
        public int ProfileSummaryRowVariable3;
        public string ProfileSummaryRowTimeInterval1;
        public string ProfileSummaryRowTimeInterval2;
        public string ProfileSummaryRowTimeInterval3;
        public int ProfileSummaryColumnVariable;
        public string ProfileSummaryColumnTimeInterval;
        public bool ProfileSummaryShowTables;
        public bool ProfileSummaryShowGraphs;
        public bool ProfileSummaryClusterDetection;

        public bool LineListingAndSummary;
        public bool LineListingIsolateAlerts;
        public int ListingSummaryRowVariable1;
        public int ListingSummaryRowVariable2;
        public int ListingSummaryRowVariable3;
        public string ListingSummaryRowTimeInterval1;
        public string ListingSummaryRowTimeInterval2;
        public string ListingSummaryRowTimeInterval3;
        public int ListingSummaryColumnVariable;
        public string ListingSummaryColumnTimeInterval;
        public bool LineListingSummaryShowTables;
        public bool LineListingSummaryShowGraphs;
        public bool LineListingSummaryClusterDetection;

        public bool IsolateAlertListing;
        public bool IsolateAlertSummary;

        public string ClusterAlertsType;
        /// <summary>
        /// Held by value, so copying an Analysis copies these three flags as well.
        /// </summary>
        public ClusterAlertsAnalysisSelection ClusterAlertsSelectedAnalyses;
        public int ClusterAlertsRowVariable1;
        public int ClusterAlertsRowVariable2;
        public int ClusterAlertsRowVariable3;
        public int ClusterAlertsColumnVariable;
        public string ClusterAlertsColumnTimeInterval;
        public int ClusterAlertsProfileSelectionNumber;
        public bool ClusterAlertsDetailsShowTables;
        public bool ClusterAlertsDetailsShowGraphs;
        public bool ClusterAlertsSummaryShowTables;
        public bool ClusterAlertsSummaryShowGraphs;

        /// <summary>
        /// Graphs written to files by the analysis.
        /// </summary>
        public List<GraphExportInfo> ExportedGraphs;
    }
}
