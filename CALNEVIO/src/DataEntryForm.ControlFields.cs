/*
 * Declares the state of DataEntryForm: constants for the module name, control names and counts,
 * references to a clinical report format, an organism and a serial port, lists that gather
 * repeated controls of one kind, and single control fields, several of them carrying a _0, _1 or
 * _2 suffix.
 */
using System.Collections.Generic;
using System.IO.Ports;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using System.Runtime;
using DocumentFormat.OpenXml.ExtendedProperties;
using System.Data.SQLite;
using System.Data.Common;
using DocumentFormat.OpenXml.Vml.Spreadsheet;
using DocumentFormat.OpenXml.Drawing.Diagrams;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        /// <summary>
        /// nameof yields the literal text DataEntryForm at compile time, so renaming the class also
        /// changes this value.
        /// </summary>
        private const string ModuleName = nameof(DataEntryForm);
        private const int AbxPerRow = 4;
        /// <summary>
        /// These names are plain strings, so nothing checks them against any control at compile
        /// time.
        /// </summary>
        private const string GlassOriginFieldControlName = "GLASS_Origin";
        private const string GlassOriginLabelControlName = "GLASS_Origin_Label";
        private ClinicalReportFormat _dataEntryClinicalReportFormat;
        private Organism _dataEntryOrg;
        /// <summary>
        /// Without an initializer this stays null until assigned, as do the report format and
        /// organism fields above.
        /// </summary>
        private SerialPort _commPort;
        private const string DataEntryContainerLabel = "picDataEntry";
        private const int FrameCount = 9;

        /// <summary>
        /// None of these lists has an initializer, so each one is null until it is created, and
        /// adding to or indexing it before then throws NullReferenceException.
        /// </summary>
        private List<GroupBox> _dataEntrySections;
        private List<Label> _standardTextBoxLabels;
        private List<TextBox> _standardTextBoxes;
        private List<Label> _codeDescriptionLabels;
        private List<Label> _antibioticLabels;
        private List<TextBox> _antibioticTextBoxes;
        private List<Label> _antibioticInterpretationLabels;
        private List<RadioButton> _testMethodOptions;
        private List<Panel> _testMethodPanels;
        private List<Panel> _buttonPanels;
        /// <summary>
        /// These fields are internal, unlike the public fields below, so only code in the same
        /// assembly can reach them.
        /// </summary>
        internal Label NumberOfRecordsLabel;
        internal Panel SearchPanel;
        internal Panel OriginPanel;
        internal DoubleBufferedDataGridView IsolateDisplayGrid;
        internal ComboBox ListLengthBox;
        internal DoubleBufferedDataGridView CodeDataGridView;
        /// <summary>
        /// This field is private, while every other _0 control field below is public.
        /// </summary>
        private Label AntibioticInterpretationLabel_0;

        /// <summary>
        /// These are public fields, so any code holding a reference to the form can read or replace
        /// these control references directly.
        /// </summary>
        public ComboBox AntibioticPanelsComboBox;
        public Button ExitButton;
        public Button ViewDatabaseButton;
        public Button SaveIsolateButton;
        public Button FormViewPrintButton;
        public Button CaliperConfigurationButton;
        public Button ClearFormInputsButton;
        public Button BacTrackSummaryButton;
        public Panel DataEntryCommandsPanel_0;
        public Button ContinueButton;
        public Button DeleteIsolateButton;
        public Button EditIsolateButton;
        public Button DataGridPrintButton;
        public Button EditTableButton;
        public Button ReplaceButton;
        public Button FindButton;
        public Panel DataEntryCommandsPanel_1;
        public ListBox AlertsListBox;
        public TextBox SearchValueTextBox;
        public Label SearchLabel;
        public ListBox CodeValueListBox;
        public Label AlertsLabel;
        public GroupBox ValidEntriesGroupBox;
        public Label IncludeAllTestedAntibioticsLabel;
        public Label IncludeOrExcludeAntibioticsLabel;
        public GroupBox SelectiveAntibioticReportingGroupBox;
        public ComboBox OriginTypeComboBox;
        public Panel AntibioticResultsPanel_2;
        public Panel AntibioticResultsPanel_1;
        public RadioButton EtestRadioButton;
        public RadioButton MicRadioButton;
        public RadioButton DiskRadioButton;
        public TextBox AntibioticsTextBox_0;
        public Label AntibioticsLabel_0;
        public Panel AntibioticResultsPanel_0;
        public TextBox DataEntryTextBox_0;
        public Label AntibioticPanelsLabel;
        public Label DataEntryDescriptionLabel_0;
        public Label DataEntryLabel_0;
        public GroupBox DataEntryGroupBox_0;
        public Label OriginLabel;
        public Panel DataEntryPanel;
    }
}
