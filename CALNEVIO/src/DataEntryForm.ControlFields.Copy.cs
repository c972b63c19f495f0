/*
 * Declares the data entry form's Windows Forms controls, its private constants and its working
 * fields, as one part of a partial class whose other parts hold the behavior. The controls are
 * public or internal fields, so other code in the same assembly can reach them, while the working
 * state stays private. Generic lists of labels, text boxes, radio buttons, panels and group boxes
 * sit beside the individually named controls, so same-kind controls can be held and walked as a
 * set rather than one field at a time.
 */
using System.IO.Ports;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// The data entry form allows data entry for isolates, and is designed to enforce standardized data entry.
    /// </summary>
    internal partial class DataEntryForm : TorroTec.FormTemplate
    {
        /// <summary>
        /// Public members of an internal class can only be reached inside this assembly, so these
        /// fields are in effect internal.
        /// </summary>
        public System.Windows.Forms.ComboBox AntibioticPanelsComboBox;
        public System.Windows.Forms.Button ExitButton;
        public System.Windows.Forms.Button ViewDatabaseButton;
        public System.Windows.Forms.Button SaveIsolateButton;
        public System.Windows.Forms.Button FormViewPrintButton;
        public System.Windows.Forms.Button CaliperConfigurationButton;
        public System.Windows.Forms.Button ClearFormInputsButton;
        public System.Windows.Forms.Button BacTrackSummaryButton;
        public System.Windows.Forms.Panel DataEntryCommandsPanel_0;
        public System.Windows.Forms.Button ContinueButton;
        public System.Windows.Forms.Button DeleteIsolateButton;
        public System.Windows.Forms.Button EditIsolateButton;
        public System.Windows.Forms.Button DataGridPrintButton;
        public System.Windows.Forms.Button EditTableButton;
        public System.Windows.Forms.Button ReplaceButton;
        public System.Windows.Forms.Button FindButton;
        public System.Windows.Forms.Panel DataEntryCommandsPanel_1;
        internal System.Windows.Forms.Label NumberOfRecordsLabel;
        internal System.Windows.Forms.Panel SearchPanel;
        public System.Windows.Forms.ListBox AlertsListBox;
        public System.Windows.Forms.TextBox SearchValueTextBox;
        public System.Windows.Forms.Label SearchLabel;
        public System.Windows.Forms.ListBox CodeValueListBox;
        /// <summary>
        /// Typed as DoubleBufferedDataGridView rather than the stock
        /// System.Windows.Forms.DataGridView, as is CodeDataGridView further down.
        /// </summary>
        internal DoubleBufferedDataGridView IsolateDisplayGrid;
        public System.Windows.Forms.Label AlertsLabel;
        public System.Windows.Forms.GroupBox ValidEntriesGroupBox;
        public System.Windows.Forms.Label IncludeAllTestedAntibioticsLabel;
        public System.Windows.Forms.Label IncludeOrExcludeAntibioticsLabel;
        public System.Windows.Forms.GroupBox SelectiveAntibioticReportingGroupBox;
        /// <summary>
        /// The global:: prefix makes the name resolve from the root namespace, so no System
        /// namespace or type nested under CALNEVIO or TorroTec can capture it.
        /// </summary>
        internal global::System.Windows.Forms.ComboBox ListLengthBox;
        internal DoubleBufferedDataGridView CodeDataGridView;
        internal System.Windows.Forms.Panel OriginPanel;
        public System.Windows.Forms.ComboBox OriginTypeComboBox;
        public System.Windows.Forms.Panel AntibioticResultsPanel_2;
        public System.Windows.Forms.Panel AntibioticResultsPanel_1;
        public System.Windows.Forms.RadioButton EtestRadioButton;
        public System.Windows.Forms.RadioButton MicRadioButton;
        public System.Windows.Forms.RadioButton DiskRadioButton;
        public System.Windows.Forms.TextBox AntibioticsTextBox_0;
        public System.Windows.Forms.Label AntibioticsLabel_0;
        /// <summary>
        /// Unlike the controls around it, this label is private, so only code in DataEntryForm
        /// itself can use it.
        /// </summary>
        private System.Windows.Forms.Label AntibioticInterpretationLabel_0;
        public System.Windows.Forms.Panel AntibioticResultsPanel_0;
        public System.Windows.Forms.TextBox DataEntryTextBox_0;
        public System.Windows.Forms.Label AntibioticPanelsLabel;
        public System.Windows.Forms.Label DataEntryDescriptionLabel_0;
        public System.Windows.Forms.Label DataEntryLabel_0;
        public System.Windows.Forms.GroupBox DataEntryGroupBox_0;
        public System.Windows.Forms.Label OriginLabel;
        public System.Windows.Forms.Panel DataEntryPanel;

    #region Form Constants

        /// <summary>
        /// A const string equal to the class name; private constants are visible to every part of
        /// this partial class and nowhere else.
        /// </summary>
        private const string ModuleName = "DataEntryForm";
        /// <summary>
        /// Constants are substituted at compile time, so a change to this value of 4 only takes
        /// effect in code that reads it once that code is rebuilt.
        /// </summary>
        private const int AbxPerRow = 4;
        private const string GlassOriginFieldControlName = "GLASS_Origin";
        private const string GlassOriginLabelControlName = "GLASS_Origin_Label";
        private const string DataEntryContainerLabel = "picDataEntry";

        /// <summary>
        /// Fixed at 9 for every instance; nothing can change it at run time.
        /// </summary>
        private const int FrameCount = 9;
        #endregion Form_Constants

    #region Form_Variables

        /// <summary>
        /// Per-instance state with no initializer, so both fields start as null until code in the
        /// class assigns them.
        /// </summary>
        private ClinicalReportFormat _dataEntryClinicalReportFormat;
        private TorroTec.Organism _dataEntryOrg;

        /// <summary>
        /// Starts as null; the type comes from the System.IO.Ports namespace imported at the top.
        /// </summary>
        private System.IO.Ports.SerialPort _commPort;

        /// <summary>
        /// None of these lists is created in its declaration, so each is null until assigned, and
        /// calling a member on one before then throws NullReferenceException.
        /// </summary>
        private System.Collections.Generic.List<System.Windows.Forms.GroupBox> _dataEntrySections;
        private System.Collections.Generic.List<System.Windows.Forms.Label> _standardTextBoxLabels;
        private System.Collections.Generic.List<System.Windows.Forms.TextBox> _standardTextBoxes;
        private System.Collections.Generic.List<System.Windows.Forms.Label> _codeDescriptionLabels;
        private System.Collections.Generic.List<System.Windows.Forms.Label> _antibioticLabels;
        private System.Collections.Generic.List<System.Windows.Forms.TextBox> _antibioticTextBoxes;
        private System.Collections.Generic.List<System.Windows.Forms.Label> _antibioticInterpretationLabels;
        private System.Collections.Generic.List<System.Windows.Forms.RadioButton> _testMethodOptions;
        private System.Collections.Generic.List<System.Windows.Forms.Panel> _testMethodPanels;
        private System.Collections.Generic.List<System.Windows.Forms.Panel> _buttonPanels;
        #endregion
    }
}
