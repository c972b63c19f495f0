/*
 * Holds the constructor and the working state of the AnalysisOutput form: result-table and field
 * metadata, sort settings, date-cluster and summary-column data, statistics arrays, regression
 * values, percentages, chart element names and print pagination state. The constructor only runs
 * InitializeComponent, and every other member here is a field or constant that other methods of
 * the class read and write.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;

namespace CALNEVIO
{
    // Declaration: internal (Module-level access)
    internal partial class AnalysisOutput : FormTemplate
    {
        #region Constructor
        [System.Diagnostics.DebuggerNonUserCode]
        public AnalysisOutput() : base()
        {
            // Builds the form's controls; fields declared in the designer part stay null until
            // this call has run.
            InitializeComponent();
        }

        #endregion
        #region InternalMemberVariables
        /// <summary>
        /// Starts at zero for a new form; other methods of the class decide when it advances.
        /// </summary>
        private int _printPart = 0;

        private string _currentResultsTable;

        private bool _m1DisplayMessageBoxes = false;

        private DataField[] _databaseFields;

        private DataFieldOtherInfo[] _databaseFieldsOtherInfo;

        private bool[] _columnHasData;

        private Dictionary<string, string> _longestStrings;

        private string[] _sortFieldNames;

        private bool[] _sortFieldAscending;

        private string _summaryColumnFieldType;

        private Type_ClusterDates[] _clusterDates;

        private DateTime _lowestDate;

        private string _m1AnalysisSummaryColumnTimeInterval;

        /// <summary>
        /// A long, unlike the int counters below, and starts at zero until other methods of the
        /// class set it.
        /// </summary>
        private long _numSummaryColumns = 0;

        private bool _retrieveClusterInfo;

        private int[] _importantSpeciesFieldNumber;

        private string _graphType;

        private bool _showGraph = false;

        private Type_RisStats[] _risStats;

        private Type_RisSummary[] _risSummaryStats;

        private Type_LineListSummary[] _lineListSummary;

        private bool[] _methodHasQuant;

        private int _numIsolates = 0;

        private int _graphTot = 0;

        private int _regressTot = 0;

        private float _regressionLineYIntercept = 0;

        private float _regressionLineSlope = 0;

        private float _regressionR = 0;

        private string _analysisOrganismText;

        private int[] _currentRisStatsIndexFromList;

        private float _perctUnk;

        private float _perctInt;

        private float _perctRes;

        private float _perctSusc;

        private float _perctSDD;

        private float _perctNonSusc;
        #endregion
        #region MemberVariables
        private const string DefaultLegend = "DefaultLegend";
        private const string DefaultSeries = "DefaultSeries";
        private const string DefaultChartArea = "DefaultChartArea";
        /// <summary>
        /// The braces are part of each key, so any text search or replacement must match
        /// "{OrganismName}" or "{RowVariable}" including them.
        /// </summary>
        private const string OrganismNameReplacementKey = "{OrganismName}";

        private const string RowVariableReplacementKey = "{RowVariable}";

        private string[] _profileAbxHeadings;

        private string _splitPrintoutVariable;

        private int[] _statsIndexSelected;

        private int[] _graphTypeSelected;

        /// <summary>
        /// These start as 1x1 arrays, so only index [0,0] is valid; any other index throws
        /// IndexOutOfRangeException unless the array is reallocated to a larger size first.
        /// </summary>
        private Type_ColumnWidths[,] _columnWidths = new Type_ColumnWidths[1, 1]; // Base 1x1
        private bool _showTable;

        private float[,] _drugQuantResults = new float[1, 1];  // Base 1x1

        private int[,] _scatterplotPointCounts = new int[1, 1]; // Base 1x1
        /// <summary>
        /// Readonly fixes only the reference: its rows and columns can still change, but the field
        /// can never point to another table.
        /// </summary>
        private readonly DataTable _outputDataTable = new DataTable();
        private Dictionary<int, PageDetails> _pages;
        /// <summary>
        /// The default string comparer is ordinal and case-sensitive, so "r!" or "R" alone is not a
        /// member; each entry is one character followed by "!".
        /// </summary>
        private HashSet<string> RedCellValues { get; set; } = new HashSet<string>
        {
            "R!",
            "S!",
            "I!",
            "?!"
        };
        /// <summary>
        /// One PrintDocument is created with the form and then reused for every print job.
        /// </summary>
        private PrintDocument _printDocument = new PrintDocument();
        private int _maxPagesWide;
        private int _maxPagesTall;
        private int _pdPrintPageStartPage = 0;
        #endregion
        #region ErrorHandlingRoutines
        #endregion
        #region PropertyGridInformation
        #endregion
        #region FormDrawingstuff
        #endregion
        #region GeneralFormHandlers
        #endregion
        #region LeftPanelStuff
        #endregion
        #region LegendPanelStuff
        #endregion

        #region BreakpointVerticalBarStripOptions
        private const double BreakpointVerticalBarStripWidth = 0.05;
        #endregion


    } // End of Class AnalysisOutput
} // End of Root Namespace
