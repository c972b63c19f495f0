using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Data.SQLite;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;

namespace CALNEVIO
{
    // Declaration: internal (Module-level access)
    internal partial class AnalysisOutput : FormTemplate
    {
        private IContainer components;
        public ToolTip ToolTip1;
        public ToolStripMenuItem SaveTableMenuItem;
        public ToolStripMenuItem SaveGraphMenuItem;
        public ToolStripMenuItem mnuGraphOptions;
        public ToolStripSeparator mnuSep1;
        public ToolStripMenuItem PrintTableMenuItem;
        public ToolStripMenuItem PrintGraphMenuItem;
        public ToolStripMenuItem mnuPrinterSetup;
        public ToolStripSeparator mnuSep2;
        public ToolStripMenuItem mnuSelectLanguage;
        public ToolStripSeparator mnuSep3;
        public ToolStripMenuItem mnuContinue;
        public ToolStripMenuItem mnuStopAnalysis;
        public ToolStripMenuItem mnuFile;
        public ToolStripMenuItem CopyTableMenuItem;
        public ToolStripMenuItem CopyGraphMenuItem;
        public ToolStripMenuItem mnuEdit;
        public ListBox GraphSelectionTestMeasurements;
        public ListBox GraphSelectionRIS;
        public Button cmdContinue;
        public Button SaveTableButton;
        public Button SaveGraphButton;
        public CheckBox chkShowHiddenColumns;
        public Button CopyGraphButton;
        public ListBox lstSelectionCriteria;
        public Button CopyTableButton;
        public Label Label1;
        public DoubleBufferedDataGridView dataGrid;
        internal Chart GraphicalOutput;
        internal SplitContainer MainSplitterPanel;
        internal MenuStrip MainMenu1;
        internal SplitContainer ButtonsAndLegendSplitterPanel;
        internal SplitContainer LegendSplitter;
        private ListBox lstProfileAbxLegend;
        internal GroupBox RowVariableGroupBox;
        internal GroupBox ColumnVariableGroupBox;
        internal TableLayoutPanel GraphContainer;
        internal TableLayoutPanel RowsAndColumnsTableLayout;

        #region InternalMemberVariables

        #endregion

        #region MemberVariables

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





    } // End of Class AnalysisOutput
} // End of Root Namespace
