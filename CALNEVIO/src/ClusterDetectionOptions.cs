/*
 * Lets the user edit one set of cluster detection settings and hands the same object back once the
 * dialog closes. The constructor fills the algorithm, Monte Carlo and location lists. The Load
 * handler then selects entries from the stored settings, which fires the change handlers that
 * relabel the threshold, show or hide frames and fill the location file box. Those handlers read
 * the stored settings again whenever the method, mode or location changes, so that object is state
 * shared by loading, relabelling and saving. Only the OK handler parses the boxes, applies
 * fallback values for bad input, writes the results back and closes.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.modDatabaseTools;

namespace CALNEVIO
{
    /// <summary>
    /// Settings dialog for cluster detection: it starts from the ClusterAlertOptions passed to the
    /// constructor, writes the user's choices back into them only in the OK handler, and hands them
    /// out through RetrieveFormOptions.
    /// </summary>
    class ClusterDetectionOptions : FormTemplate
    {
        /// <summary>
        /// Owns ToolTip1, which is created with it in InitializeComponent, and is disposed in
        /// Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        public ToolTip ToolTip1;
        public TextBox txtGeoFile;
        public Button cmdBrowse;
        public ComboBox cboLocationInformation;
        public ComboBox cboNumMonteCarloSimulations;
        public TextBox txtNumberOfBaselineDays;
        public TextBox txtMaximumClusterLength;
        public TextBox txtThresholdValue;
        public Label lblLocationFile;
        public Label lblLocationField;
        public Label lblNumberOfBaselineDays;
        public Label Label9;
        public Label _Label11_1;
        public Label Label1;
        public Label Label3;
        public Label lblThresholdUnits;
        public Label lblThresholdModifier;
        public Label ThresholdVariableNameLabel;
        public Label Label2;
        public GroupBox fraClusterAlertParameters;
        public Label lblSaTScanTrademark;
        public GroupBox fraClusterAlertThreshold;
        /// <summary>
        /// Invisible list of time units. Its selected index is the only input the OK handler uses
        /// to choose AnalysisTimeUnit, so the user never sees or changes it directly.
        /// </summary>
        public ComboBox HiddenDateSummaryFormat;
        public RadioButton SimulatedProspectiveRadioButton;
        public RadioButton RetrospectiveRadioButton;
        public RadioButton ProspectiveRadioButton;
        public Panel fraAnalysisTimeType;
        public ComboBox cboClusterAlgorithm;
        public Label _lblAnalysisSummaryVariable_0;
        public GroupBox fraAnalysisMethod;
        public TextBox txtStartDate;
        public RadioButton UserDefinedStartDateRadioButton;
        public RadioButton FirstIsolateFoundRadioButton;
        public Label lblStartDate;
        public Panel Frame4;
        public RadioButton LastIsolateFoundRadioButton;
        public TextBox txtEndDate;
        public RadioButton UserDefinedEndDateRadioButton;
        public Label lblEndDate;
        public Panel Frame5;
        public GroupBox fraDateSelection;
        public Button Cancel_Button;
        public Button Ok_Button;

        private const string ModuleName = "ClusterDetectionOptions";
        /// <summary>
        /// Fixed at construction. LoadInitialSettings uses it only to decide how the label for the
        /// grouping fields is built, and any value it does not list makes loading throw.
        /// </summary>
        private readonly AnalysisStudyTypes _analysisStudyType;
        /// <summary>
        /// Read by AdjustAlertOptions and the location handler every time they run, so they show
        /// stored values rather than what was typed. LoadInitialSettings and the OK handler write
        /// to it.
        /// </summary>
        private ClusterAlertOptions _clusterDetectionSettings;
        /// <summary>
        /// Indexes into Globals.s_labDataFields for the fields that group the data. Values of 0 or
        /// less for the second and third mean the field is absent, and for ClusterAlerts a first
        /// index of -1 stands for the resistance profile.
        /// </summary>
        private int RowVar1Index { get; set; }
        private int RowVar2Index { get; set; }
        private int RowVar3Index { get; set; }

        #region "Windows Form Designer generated code"

        /// <summary>
        /// Disposing is true only for an explicit Dispose call. In that case the designer container
        /// and the components it owns are released before the base form is disposed.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Builds and places every control and wires their events. The placeholder texts such as
        /// "txtGeoFile" or "txtStartDate" are replaced by the Load handler, AdjustAlertOptions or
        /// ApplyTranslations before the user sees them. Load is hooked last, so all controls exist
        /// when LoadInitialSettings runs.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClusterDetectionOptions));
            this.ToolTip1 = new ToolTip(this.components);
            this.fraClusterAlertParameters = new GroupBox();
            this.txtGeoFile = new TextBox();
            this.cmdBrowse = new Button();
            this.cboLocationInformation = new ComboBox();
            this.cboNumMonteCarloSimulations = new ComboBox();
            this.txtNumberOfBaselineDays = new TextBox();
            this.txtMaximumClusterLength = new TextBox();
            this.txtThresholdValue = new TextBox();
            this.lblLocationFile = new Label();
            this.lblLocationField = new Label();
            this.lblNumberOfBaselineDays = new Label();
            this.Label9 = new Label();
            this._Label11_1 = new Label();
            this.Label1 = new Label();
            this.Label3 = new Label();
            this.lblThresholdUnits = new Label();
            this.lblThresholdModifier = new Label();
            this.ThresholdVariableNameLabel = new Label();
            this.Label2 = new Label();
            this.fraClusterAlertThreshold = new GroupBox();
            this.lblSaTScanTrademark = new Label();
            this.fraAnalysisMethod = new GroupBox();
            this.fraAnalysisTimeType = new Panel();
            this.SimulatedProspectiveRadioButton = new RadioButton();
            this.RetrospectiveRadioButton = new RadioButton();
            this.ProspectiveRadioButton = new RadioButton();
            this.cboClusterAlgorithm = new ComboBox();
            this._lblAnalysisSummaryVariable_0 = new Label();
            this.HiddenDateSummaryFormat = new ComboBox();
            this.fraDateSelection = new GroupBox();
            this.Frame4 = new Panel();
            this.txtStartDate = new TextBox();
            this.UserDefinedStartDateRadioButton = new RadioButton();
            this.FirstIsolateFoundRadioButton = new RadioButton();
            this.lblStartDate = new Label();
            this.Frame5 = new Panel();
            this.LastIsolateFoundRadioButton = new RadioButton();
            this.txtEndDate = new TextBox();
            this.UserDefinedEndDateRadioButton = new RadioButton();
            this.lblEndDate = new Label();
            this.Cancel_Button = new Button();
            this.Ok_Button = new Button();
            this.fraClusterAlertParameters.SuspendLayout();
            this.fraClusterAlertThreshold.SuspendLayout();
            this.fraAnalysisMethod.SuspendLayout();
            this.fraAnalysisTimeType.SuspendLayout();
            this.fraDateSelection.SuspendLayout();
            this.Frame4.SuspendLayout();
            this.Frame5.SuspendLayout();
            this.SuspendLayout();
            //
            // fraClusterAlertParameters
            //
            this.fraClusterAlertParameters.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.fraClusterAlertParameters.BackColor = SystemColors.Control;
            this.fraClusterAlertParameters.Controls.Add(this.txtGeoFile);
            this.fraClusterAlertParameters.Controls.Add(this.cmdBrowse);
            this.fraClusterAlertParameters.Controls.Add(this.cboLocationInformation);
            this.fraClusterAlertParameters.Controls.Add(this.cboNumMonteCarloSimulations);
            this.fraClusterAlertParameters.Controls.Add(this.txtNumberOfBaselineDays);
            this.fraClusterAlertParameters.Controls.Add(this.txtMaximumClusterLength);
            this.fraClusterAlertParameters.Controls.Add(this.txtThresholdValue);
            this.fraClusterAlertParameters.Controls.Add(this.lblLocationFile);
            this.fraClusterAlertParameters.Controls.Add(this.lblLocationField);
            this.fraClusterAlertParameters.Controls.Add(this.lblNumberOfBaselineDays);
            this.fraClusterAlertParameters.Controls.Add(this.Label9);
            this.fraClusterAlertParameters.Controls.Add(this._Label11_1);
            this.fraClusterAlertParameters.Controls.Add(this.Label1);
            this.fraClusterAlertParameters.Controls.Add(this.Label3);
            this.fraClusterAlertParameters.Controls.Add(this.lblThresholdUnits);
            this.fraClusterAlertParameters.Controls.Add(this.lblThresholdModifier);
            this.fraClusterAlertParameters.Controls.Add(this.ThresholdVariableNameLabel);
            this.fraClusterAlertParameters.Controls.Add(this.Label2);
            this.fraClusterAlertParameters.Font = this.Font;
            this.fraClusterAlertParameters.ForeColor = SystemColors.ControlText;
            this.fraClusterAlertParameters.Location = new Point(12, 218);
            this.fraClusterAlertParameters.Name = "fraClusterAlertParameters";
            this.fraClusterAlertParameters.Padding = new Padding(0);
            this.fraClusterAlertParameters.RightToLeft = RightToLeft.No;
            this.fraClusterAlertParameters.Size = new Size(639, 142);
            this.fraClusterAlertParameters.TabIndex = 19;
            this.fraClusterAlertParameters.TabStop = false;
            //
            // txtGeoFile
            //
            this.txtGeoFile.AcceptsReturn = true;
            this.txtGeoFile.BackColor = SystemColors.Window;
            this.txtGeoFile.Cursor = Cursors.IBeam;
            this.txtGeoFile.Font = this.Font;
            this.txtGeoFile.ForeColor = SystemColors.WindowText;
            this.txtGeoFile.Location = new Point(156, 113);
            this.txtGeoFile.MaxLength = 0;
            this.txtGeoFile.Name = "txtGeoFile";
            this.txtGeoFile.RightToLeft = RightToLeft.No;
            this.txtGeoFile.Size = new Size(257, 20);
            this.txtGeoFile.TabIndex = 36;
            this.txtGeoFile.Text = "txtGeoFile";
            //
            // cmdBrowse
            //
            this.cmdBrowse.BackColor = SystemColors.Control;
            this.cmdBrowse.Cursor = Cursors.Default;
            this.cmdBrowse.Font = this.Font;
            this.cmdBrowse.ForeColor = SystemColors.ControlText;
            this.cmdBrowse.Location = new Point(418, 112);
            this.cmdBrowse.Name = "cmdBrowse";
            this.cmdBrowse.RightToLeft = RightToLeft.No;
            this.cmdBrowse.Size = new Size(101, 22);
            this.cmdBrowse.TabIndex = 37;
            this.cmdBrowse.Text = "&Browse";
            this.cmdBrowse.UseVisualStyleBackColor = true;
            this.cmdBrowse.Click += new EventHandler(this.cmdBrowse_Click);
            //
            // cboLocationInformation
            //
            this.cboLocationInformation.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cboLocationInformation.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cboLocationInformation.BackColor = SystemColors.Window;
            this.cboLocationInformation.Cursor = Cursors.Default;
            this.cboLocationInformation.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboLocationInformation.Font = this.Font;
            this.cboLocationInformation.ForeColor = SystemColors.WindowText;
            this.cboLocationInformation.Location = new Point(156, 91);
            this.cboLocationInformation.Name = "cboLocationInformation";
            this.cboLocationInformation.RightToLeft = RightToLeft.No;
            this.cboLocationInformation.Size = new Size(149, 21);
            this.cboLocationInformation.TabIndex = 34;
            this.cboLocationInformation.SelectedIndexChanged += new EventHandler(this.cboLocationInformation_SelectedIndexChanged);
            //
            // cboNumMonteCarloSimulations
            //
            this.cboNumMonteCarloSimulations.BackColor = SystemColors.Window;
            this.cboNumMonteCarloSimulations.Cursor = Cursors.Default;
            this.cboNumMonteCarloSimulations.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboNumMonteCarloSimulations.Font = this.Font;
            this.cboNumMonteCarloSimulations.ForeColor = SystemColors.WindowText;
            this.cboNumMonteCarloSimulations.Location = new Point(518, 30);
            this.cboNumMonteCarloSimulations.Name = "cboNumMonteCarloSimulations";
            this.cboNumMonteCarloSimulations.RightToLeft = RightToLeft.No;
            this.cboNumMonteCarloSimulations.Size = new Size(54, 21);
            this.cboNumMonteCarloSimulations.TabIndex = 31;
            //
            // txtNumberOfBaselineDays
            //
            this.txtNumberOfBaselineDays.AcceptsReturn = true;
            this.txtNumberOfBaselineDays.BackColor = SystemColors.Window;
            this.txtNumberOfBaselineDays.Cursor = Cursors.IBeam;
            this.txtNumberOfBaselineDays.Font = this.Font;
            this.txtNumberOfBaselineDays.ForeColor = SystemColors.WindowText;
            this.txtNumberOfBaselineDays.Location = new Point(176, 30);
            this.txtNumberOfBaselineDays.MaxLength = 0;
            this.txtNumberOfBaselineDays.Name = "txtNumberOfBaselineDays";
            this.txtNumberOfBaselineDays.RightToLeft = RightToLeft.No;
            this.txtNumberOfBaselineDays.Size = new Size(54, 20);
            this.txtNumberOfBaselineDays.TabIndex = 24;
            this.txtNumberOfBaselineDays.Text = "txtNumberOfBaselineDays";
            this.txtNumberOfBaselineDays.Enter += new EventHandler(this.txtNumberOfBaselineDays_Enter);
            //
            // txtMaximumClusterLength
            //
            this.txtMaximumClusterLength.AcceptsReturn = true;
            this.txtMaximumClusterLength.BackColor = SystemColors.Window;
            this.txtMaximumClusterLength.Cursor = Cursors.IBeam;
            this.txtMaximumClusterLength.Font = this.Font;
            this.txtMaximumClusterLength.ForeColor = SystemColors.WindowText;
            this.txtMaximumClusterLength.Location = new Point(176, 9);
            this.txtMaximumClusterLength.MaxLength = 0;
            this.txtMaximumClusterLength.Name = "txtMaximumClusterLength";
            this.txtMaximumClusterLength.RightToLeft = RightToLeft.No;
            this.txtMaximumClusterLength.Size = new Size(54, 20);
            this.txtMaximumClusterLength.TabIndex = 21;
            this.txtMaximumClusterLength.Text = "txtMaximumClusterLength";
            this.txtMaximumClusterLength.Enter += new EventHandler(this.txtMaximumClusterLength_Enter);
            //
            // txtThresholdValue
            //
            this.txtThresholdValue.AcceptsReturn = true;
            this.txtThresholdValue.BackColor = SystemColors.Window;
            this.txtThresholdValue.Cursor = Cursors.IBeam;
            this.txtThresholdValue.Font = this.Font;
            this.txtThresholdValue.ForeColor = SystemColors.WindowText;
            this.txtThresholdValue.Location = new Point(518, 9);
            this.txtThresholdValue.MaxLength = 0;
            this.txtThresholdValue.Name = "txtThresholdValue";
            this.txtThresholdValue.RightToLeft = RightToLeft.No;
            this.txtThresholdValue.Size = new Size(54, 20);
            this.txtThresholdValue.TabIndex = 28;
            this.txtThresholdValue.Text = "txtThresholdValue";
            this.txtThresholdValue.Enter += new EventHandler(this.txtThresholdValue_Enter);
            //
            // lblLocationFile
            //
            this.lblLocationFile.BackColor = SystemColors.Control;
            this.lblLocationFile.Cursor = Cursors.Default;
            this.lblLocationFile.Font = this.Font;
            this.lblLocationFile.ForeColor = SystemColors.ControlText;
            this.lblLocationFile.Location = new Point(18, 116);
            this.lblLocationFile.Name = "lblLocationFile";
            this.lblLocationFile.RightToLeft = RightToLeft.No;
            this.lblLocationFile.Size = new Size(145, 21);
            this.lblLocationFile.TabIndex = 35;
            this.lblLocationFile.Text = "File name";
            //
            // lblLocationField
            //
            this.lblLocationField.BackColor = SystemColors.Control;
            this.lblLocationField.Cursor = Cursors.Default;
            this.lblLocationField.Font = this.Font;
            this.lblLocationField.ForeColor = SystemColors.ControlText;
            this.lblLocationField.Location = new Point(18, 94);
            this.lblLocationField.Name = "lblLocationField";
            this.lblLocationField.RightToLeft = RightToLeft.No;
            this.lblLocationField.Size = new Size(132, 16);
            this.lblLocationField.TabIndex = 33;
            this.lblLocationField.Text = "lblLocationField";
            //
            // lblNumberOfBaselineDays
            //
            this.lblNumberOfBaselineDays.BackColor = SystemColors.Control;
            this.lblNumberOfBaselineDays.Cursor = Cursors.Default;
            this.lblNumberOfBaselineDays.Font = this.Font;
            this.lblNumberOfBaselineDays.ForeColor = SystemColors.ControlText;
            this.lblNumberOfBaselineDays.Location = new Point(8, 32);
            this.lblNumberOfBaselineDays.Name = "lblNumberOfBaselineDays";
            this.lblNumberOfBaselineDays.RightToLeft = RightToLeft.No;
            this.lblNumberOfBaselineDays.Size = new Size(162, 13);
            this.lblNumberOfBaselineDays.TabIndex = 23;
            this.lblNumberOfBaselineDays.Text = "Baseline data";
            //
            // Label9
            //
            this.Label9.BackColor = SystemColors.Control;
            this.Label9.Cursor = Cursors.Default;
            this.Label9.Font = this.Font;
            this.Label9.ForeColor = SystemColors.ControlText;
            this.Label9.Location = new Point(232, 32);
            this.Label9.Name = "Label9";
            this.Label9.RightToLeft = RightToLeft.No;
            this.Label9.Size = new Size(58, 17);
            this.Label9.TabIndex = 25;
            this.Label9.Text = "Days";
            //
            // _Label11_1
            //
            this._Label11_1.BackColor = SystemColors.Control;
            this._Label11_1.Cursor = Cursors.Default;
            this._Label11_1.Font = this.Font;
            this._Label11_1.ForeColor = SystemColors.ControlText;
            this._Label11_1.Location = new Point(369, 32);
            this._Label11_1.Name = "_Label11_1";
            this._Label11_1.RightToLeft = RightToLeft.No;
            this._Label11_1.Size = new Size(152, 22);
            this._Label11_1.TabIndex = 30;
            this._Label11_1.Text = "Monte Carlo simulations";
            //
            // Label1
            //
            this.Label1.BackColor = SystemColors.Control;
            this.Label1.Cursor = Cursors.Default;
            this.Label1.Font = this.Font;
            this.Label1.ForeColor = SystemColors.ControlText;
            this.Label1.Location = new Point(8, 12);
            this.Label1.Name = "Label1";
            this.Label1.RightToLeft = RightToLeft.No;
            this.Label1.Size = new Size(162, 21);
            this.Label1.TabIndex = 20;
            this.Label1.Text = "Maximum cluster length";
            //
            // Label3
            //
            this.Label3.BackColor = SystemColors.Control;
            this.Label3.Cursor = Cursors.Default;
            this.Label3.Font = this.Font;
            this.Label3.ForeColor = SystemColors.ControlText;
            this.Label3.Location = new Point(232, 12);
            this.Label3.Name = "Label3";
            this.Label3.RightToLeft = RightToLeft.No;
            this.Label3.Size = new Size(58, 17);
            this.Label3.TabIndex = 22;
            this.Label3.Text = "Days";
            //
            // lblThresholdUnits
            //
            this.lblThresholdUnits.BackColor = SystemColors.Control;
            this.lblThresholdUnits.Cursor = Cursors.Default;
            this.lblThresholdUnits.Font = this.Font;
            this.lblThresholdUnits.ForeColor = SystemColors.ControlText;
            this.lblThresholdUnits.Location = new Point(574, 12);
            this.lblThresholdUnits.Name = "lblThresholdUnits";
            this.lblThresholdUnits.RightToLeft = RightToLeft.No;
            this.lblThresholdUnits.Size = new Size(45, 19);
            this.lblThresholdUnits.TabIndex = 29;
            this.lblThresholdUnits.Text = "Days";
            //
            // lblThresholdModifier
            //
            this.lblThresholdModifier.BackColor = SystemColors.Control;
            this.lblThresholdModifier.Cursor = Cursors.Default;
            this.lblThresholdModifier.Font = this.Font;
            this.lblThresholdModifier.ForeColor = SystemColors.ControlText;
            this.lblThresholdModifier.Location = new Point(500, 12);
            this.lblThresholdModifier.Name = "lblThresholdModifier";
            this.lblThresholdModifier.RightToLeft = RightToLeft.No;
            this.lblThresholdModifier.Size = new Size(20, 17);
            this.lblThresholdModifier.TabIndex = 27;
            this.lblThresholdModifier.Text = ">=";
            //
            // ThresholdVariableNameLabel
            //
            this.ThresholdVariableNameLabel.BackColor = SystemColors.Control;
            this.ThresholdVariableNameLabel.Cursor = Cursors.Default;
            this.ThresholdVariableNameLabel.Font = this.Font;
            this.ThresholdVariableNameLabel.ForeColor = SystemColors.ControlText;
            this.ThresholdVariableNameLabel.Location = new Point(369, 12);
            this.ThresholdVariableNameLabel.Name = "ThresholdVariableNameLabel";
            this.ThresholdVariableNameLabel.RightToLeft = RightToLeft.No;
            this.ThresholdVariableNameLabel.Size = new Size(152, 22);
            this.ThresholdVariableNameLabel.TabIndex = 26;
            this.ThresholdVariableNameLabel.Text = "Recurrence interval";
            //
            // Label2
            //
            this.Label2.BackColor = SystemColors.Control;
            this.Label2.Cursor = Cursors.Default;
            this.Label2.Font = this.Font;
            this.Label2.ForeColor = SystemColors.ControlText;
            this.Label2.Location = new Point(8, 71);
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = RightToLeft.No;
            this.Label2.Size = new Size(155, 22);
            this.Label2.TabIndex = 32;
            this.Label2.Text = "Additional information";
            //
            // fraClusterAlertThreshold
            //
            this.fraClusterAlertThreshold.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.fraClusterAlertThreshold.BackColor = SystemColors.Control;
            this.fraClusterAlertThreshold.Controls.Add(this.lblSaTScanTrademark);
            this.fraClusterAlertThreshold.Font = this.Font;
            this.fraClusterAlertThreshold.ForeColor = SystemColors.ControlText;
            this.fraClusterAlertThreshold.Location = new Point(12, 366);
            this.fraClusterAlertThreshold.Name = "fraClusterAlertThreshold";
            this.fraClusterAlertThreshold.Padding = new Padding(0);
            this.fraClusterAlertThreshold.RightToLeft = RightToLeft.No;
            this.fraClusterAlertThreshold.Size = new Size(639, 92);
            this.fraClusterAlertThreshold.TabIndex = 38;
            this.fraClusterAlertThreshold.TabStop = false;
            //
            // lblSaTScanTrademark
            //
            this.lblSaTScanTrademark.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblSaTScanTrademark.AutoEllipsis = true;
            this.lblSaTScanTrademark.BackColor = SystemColors.Control;
            this.lblSaTScanTrademark.Cursor = Cursors.Default;
            this.lblSaTScanTrademark.Font = this.Font;
            this.lblSaTScanTrademark.ForeColor = SystemColors.ControlText;
            this.lblSaTScanTrademark.Location = new Point(9, 12);
            this.lblSaTScanTrademark.Name = "lblSaTScanTrademark";
            this.lblSaTScanTrademark.RightToLeft = RightToLeft.No;
            this.lblSaTScanTrademark.Size = new Size(627, 72);
            this.lblSaTScanTrademark.TabIndex = 39;
            this.lblSaTScanTrademark.Text = "SaTScan™ is a trademark of Alex Sample...";
            //
            // fraAnalysisMethod
            //
            this.fraAnalysisMethod.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.fraAnalysisMethod.BackColor = SystemColors.Control;
            this.fraAnalysisMethod.Controls.Add(this.fraAnalysisTimeType);
            this.fraAnalysisMethod.Controls.Add(this.cboClusterAlgorithm);
            this.fraAnalysisMethod.Controls.Add(this._lblAnalysisSummaryVariable_0);
            this.fraAnalysisMethod.Font = this.Font;
            this.fraAnalysisMethod.ForeColor = SystemColors.ControlText;
            this.fraAnalysisMethod.Location = new Point(12, 2);
            this.fraAnalysisMethod.Name = "fraAnalysisMethod";
            this.fraAnalysisMethod.Padding = new Padding(0);
            this.fraAnalysisMethod.RightToLeft = RightToLeft.No;
            this.fraAnalysisMethod.Size = new Size(642, 119);
            this.fraAnalysisMethod.TabIndex = 0;
            this.fraAnalysisMethod.TabStop = false;
            //
            // fraAnalysisTimeType
            //
            this.fraAnalysisTimeType.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.fraAnalysisTimeType.BackColor = SystemColors.Control;
            this.fraAnalysisTimeType.Controls.Add(this.SimulatedProspectiveRadioButton);
            this.fraAnalysisTimeType.Controls.Add(this.RetrospectiveRadioButton);
            this.fraAnalysisTimeType.Controls.Add(this.ProspectiveRadioButton);
            this.fraAnalysisTimeType.Cursor = Cursors.Default;
            this.fraAnalysisTimeType.Font = this.Font;
            this.fraAnalysisTimeType.ForeColor = SystemColors.ControlText;
            this.fraAnalysisTimeType.Location = new Point(154, 40);
            this.fraAnalysisTimeType.Name = "fraAnalysisTimeType";
            this.fraAnalysisTimeType.RightToLeft = RightToLeft.No;
            this.fraAnalysisTimeType.Size = new Size(485, 76);
            this.fraAnalysisTimeType.TabIndex = 4;
            //
            // SimulatedProspectiveRadioButton
            //
            this.SimulatedProspectiveRadioButton.AutoSize = true;
            this.SimulatedProspectiveRadioButton.BackColor = SystemColors.Control;
            this.SimulatedProspectiveRadioButton.Cursor = Cursors.Default;
            this.SimulatedProspectiveRadioButton.Font = this.Font;
            this.SimulatedProspectiveRadioButton.ForeColor = SystemColors.ControlText;
            this.SimulatedProspectiveRadioButton.Location = new Point(3, 49);
            this.SimulatedProspectiveRadioButton.Name = "SimulatedProspectiveRadioButton";
            this.SimulatedProspectiveRadioButton.RightToLeft = RightToLeft.No;
            this.SimulatedProspectiveRadioButton.Size = new Size(129, 17);
            this.SimulatedProspectiveRadioButton.TabIndex = 7;
            this.SimulatedProspectiveRadioButton.TabStop = true;
            this.SimulatedProspectiveRadioButton.Text = "Simulated prospective";
            this.SimulatedProspectiveRadioButton.UseVisualStyleBackColor = true;
            this.SimulatedProspectiveRadioButton.CheckedChanged += new EventHandler(this.optAnalysisType_CheckedChanged);
            //
            // RetrospectiveRadioButton
            //
            this.RetrospectiveRadioButton.AutoSize = true;
            this.RetrospectiveRadioButton.BackColor = SystemColors.Control;
            this.RetrospectiveRadioButton.Cursor = Cursors.Default;
            this.RetrospectiveRadioButton.Font = this.Font;
            this.RetrospectiveRadioButton.ForeColor = SystemColors.ControlText;
            this.RetrospectiveRadioButton.Location = new Point(3, 3);
            this.RetrospectiveRadioButton.Name = "RetrospectiveRadioButton";
            this.RetrospectiveRadioButton.RightToLeft = RightToLeft.No;
            this.RetrospectiveRadioButton.Size = new Size(91, 17);
            this.RetrospectiveRadioButton.TabIndex = 5;
            this.RetrospectiveRadioButton.TabStop = true;
            this.RetrospectiveRadioButton.Text = "Retrospective";
            this.RetrospectiveRadioButton.UseVisualStyleBackColor = true;
            this.RetrospectiveRadioButton.CheckedChanged += new EventHandler(this.optAnalysisType_CheckedChanged);
            //
            // ProspectiveRadioButton
            //
            this.ProspectiveRadioButton.AutoSize = true;
            this.ProspectiveRadioButton.BackColor = SystemColors.Control;
            this.ProspectiveRadioButton.Cursor = Cursors.Default;
            this.ProspectiveRadioButton.Font = this.Font;
            this.ProspectiveRadioButton.ForeColor = SystemColors.ControlText;
            this.ProspectiveRadioButton.Location = new Point(3, 26);
            this.ProspectiveRadioButton.Name = "ProspectiveRadioButton";
            this.ProspectiveRadioButton.RightToLeft = RightToLeft.No;
            this.ProspectiveRadioButton.Size = new Size(81, 17);
            this.ProspectiveRadioButton.TabIndex = 6;
            this.ProspectiveRadioButton.TabStop = true;
            this.ProspectiveRadioButton.Text = "Prospective";
            this.ProspectiveRadioButton.UseVisualStyleBackColor = true;
            this.ProspectiveRadioButton.CheckedChanged += new EventHandler(this.optAnalysisType_CheckedChanged);
            //
            // cboClusterAlgorithm
            //
            this.cboClusterAlgorithm.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cboClusterAlgorithm.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cboClusterAlgorithm.BackColor = SystemColors.Window;
            this.cboClusterAlgorithm.Cursor = Cursors.Default;
            this.cboClusterAlgorithm.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboClusterAlgorithm.Font = this.Font;
            this.cboClusterAlgorithm.ForeColor = SystemColors.WindowText;
            this.cboClusterAlgorithm.Location = new Point(154, 13);
            this.cboClusterAlgorithm.Name = "cboClusterAlgorithm";
            this.cboClusterAlgorithm.RightToLeft = RightToLeft.No;
            this.cboClusterAlgorithm.Size = new Size(275, 21);
            this.cboClusterAlgorithm.TabIndex = 2;
            this.cboClusterAlgorithm.SelectedIndexChanged += new EventHandler(this.cboClusterAlgorithm_SelectedIndexChanged);
            //
            // _lblAnalysisSummaryVariable_0
            //
            this._lblAnalysisSummaryVariable_0.BackColor = SystemColors.Control;
            this._lblAnalysisSummaryVariable_0.Cursor = Cursors.Default;
            this._lblAnalysisSummaryVariable_0.Font = this.Font;
            this._lblAnalysisSummaryVariable_0.ForeColor = SystemColors.ControlText;
            this._lblAnalysisSummaryVariable_0.Location = new Point(8, 16);
            this._lblAnalysisSummaryVariable_0.Name = "_lblAnalysisSummaryVariable_0";
            this._lblAnalysisSummaryVariable_0.RightToLeft = RightToLeft.No;
            this._lblAnalysisSummaryVariable_0.Size = new Size(116, 16);
            this._lblAnalysisSummaryVariable_0.TabIndex = 1;
            this._lblAnalysisSummaryVariable_0.Text = "Analysis method";
            //
            // HiddenDateSummaryFormat
            //
            this.HiddenDateSummaryFormat.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.HiddenDateSummaryFormat.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.HiddenDateSummaryFormat.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.HiddenDateSummaryFormat.BackColor = SystemColors.Window;
            this.HiddenDateSummaryFormat.Cursor = Cursors.Default;
            this.HiddenDateSummaryFormat.DropDownStyle = ComboBoxStyle.DropDownList;
            this.HiddenDateSummaryFormat.Font = this.Font;
            this.HiddenDateSummaryFormat.ForeColor = SystemColors.WindowText;
            this.HiddenDateSummaryFormat.Location = new Point(699, 437);
            this.HiddenDateSummaryFormat.Name = "HiddenDateSummaryFormat";
            this.HiddenDateSummaryFormat.RightToLeft = RightToLeft.No;
            this.HiddenDateSummaryFormat.Size = new Size(79, 21);
            this.HiddenDateSummaryFormat.TabIndex = 3;
            this.HiddenDateSummaryFormat.Visible = false;
            //
            // fraDateSelection
            //
            this.fraDateSelection.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.fraDateSelection.BackColor = SystemColors.Control;
            this.fraDateSelection.Controls.Add(this.Frame4);
            this.fraDateSelection.Controls.Add(this.Frame5);
            this.fraDateSelection.Font = this.Font;
            this.fraDateSelection.ForeColor = SystemColors.ControlText;
            this.fraDateSelection.Location = new Point(12, 127);
            this.fraDateSelection.Name = "fraDateSelection";
            this.fraDateSelection.Padding = new Padding(0);
            this.fraDateSelection.RightToLeft = RightToLeft.No;
            this.fraDateSelection.Size = new Size(642, 85);
            this.fraDateSelection.TabIndex = 8;
            this.fraDateSelection.TabStop = false;
            //
            // Frame4
            //
            this.Frame4.BackColor = SystemColors.Control;
            this.Frame4.Controls.Add(this.txtStartDate);
            this.Frame4.Controls.Add(this.UserDefinedStartDateRadioButton);
            this.Frame4.Controls.Add(this.FirstIsolateFoundRadioButton);
            this.Frame4.Controls.Add(this.lblStartDate);
            this.Frame4.Cursor = Cursors.Default;
            this.Frame4.Font = this.Font;
            this.Frame4.ForeColor = SystemColors.ControlText;
            this.Frame4.Location = new Point(7, 7);
            this.Frame4.Name = "Frame4";
            this.Frame4.RightToLeft = RightToLeft.No;
            this.Frame4.Size = new Size(237, 71);
            this.Frame4.TabIndex = 9;
            //
            // txtStartDate
            //
            this.txtStartDate.AcceptsReturn = true;
            this.txtStartDate.BackColor = SystemColors.Window;
            this.txtStartDate.Cursor = Cursors.IBeam;
            this.txtStartDate.Font = this.Font;
            this.txtStartDate.ForeColor = SystemColors.WindowText;
            this.txtStartDate.Location = new Point(19, 48);
            this.txtStartDate.MaxLength = 0;
            this.txtStartDate.Name = "txtStartDate";
            this.txtStartDate.RightToLeft = RightToLeft.No;
            this.txtStartDate.Size = new Size(100, 20);
            this.txtStartDate.TabIndex = 13;
            this.txtStartDate.Text = "txtStartDate";
            this.txtStartDate.Leave += new EventHandler(this.FormatDateTextBoxes);
            this.txtStartDate.Enter += new EventHandler(this.txtStartDate_Enter);
            //
            // UserDefinedStartDateRadioButton
            //
            this.UserDefinedStartDateRadioButton.BackColor = SystemColors.Control;
            this.UserDefinedStartDateRadioButton.Cursor = Cursors.Default;
            this.UserDefinedStartDateRadioButton.Font = this.Font;
            this.UserDefinedStartDateRadioButton.ForeColor = SystemColors.ControlText;
            this.UserDefinedStartDateRadioButton.Location = new Point(3, 50);
            this.UserDefinedStartDateRadioButton.Name = "UserDefinedStartDateRadioButton";
            this.UserDefinedStartDateRadioButton.RightToLeft = RightToLeft.No;
            this.UserDefinedStartDateRadioButton.Size = new Size(18, 14);
            this.UserDefinedStartDateRadioButton.TabIndex = 12;
            this.UserDefinedStartDateRadioButton.TabStop = true;
            this.UserDefinedStartDateRadioButton.UseVisualStyleBackColor = true;
            this.UserDefinedStartDateRadioButton.CheckedChanged += new EventHandler(this.EnableStartDate);
            //
            // FirstIsolateFoundRadioButton
            //
            this.FirstIsolateFoundRadioButton.AutoSize = true;
            this.FirstIsolateFoundRadioButton.BackColor = SystemColors.Control;
            this.FirstIsolateFoundRadioButton.Cursor = Cursors.Default;
            this.FirstIsolateFoundRadioButton.Font = this.Font;
            this.FirstIsolateFoundRadioButton.ForeColor = SystemColors.ControlText;
            this.FirstIsolateFoundRadioButton.Location = new Point(3, 27);
            this.FirstIsolateFoundRadioButton.Name = "FirstIsolateFoundRadioButton";
            this.FirstIsolateFoundRadioButton.RightToLeft = RightToLeft.No;
            this.FirstIsolateFoundRadioButton.Size = new Size(107, 17);
            this.FirstIsolateFoundRadioButton.TabIndex = 11;
            this.FirstIsolateFoundRadioButton.TabStop = true;
            this.FirstIsolateFoundRadioButton.Text = "First isolate found";
            this.FirstIsolateFoundRadioButton.UseVisualStyleBackColor = true;
            this.FirstIsolateFoundRadioButton.CheckedChanged += new EventHandler(this.EnableStartDate);
            //
            // lblStartDate
            //
            this.lblStartDate.BackColor = SystemColors.Control;
            this.lblStartDate.Cursor = Cursors.Default;
            this.lblStartDate.Font = this.Font;
            this.lblStartDate.ForeColor = SystemColors.ControlText;
            this.lblStartDate.Location = new Point(1, 6);
            this.lblStartDate.Name = "lblStartDate";
            this.lblStartDate.RightToLeft = RightToLeft.No;
            this.lblStartDate.Size = new Size(233, 18);
            this.lblStartDate.TabIndex = 10;
            this.lblStartDate.Text = "Start date";
            //
            // Frame5
            //
            this.Frame5.BackColor = SystemColors.Control;
            this.Frame5.Controls.Add(this.LastIsolateFoundRadioButton);
            this.Frame5.Controls.Add(this.txtEndDate);
            this.Frame5.Controls.Add(this.UserDefinedEndDateRadioButton);
            this.Frame5.Controls.Add(this.lblEndDate);
            this.Frame5.Cursor = Cursors.Default;
            this.Frame5.Font = this.Font;
            this.Frame5.ForeColor = SystemColors.ControlText;
            this.Frame5.Location = new Point(397, 7);
            this.Frame5.Name = "Frame5";
            this.Frame5.RightToLeft = RightToLeft.No;
            this.Frame5.Size = new Size(237, 71);
            this.Frame5.TabIndex = 14;
            //
            // LastIsolateFoundRadioButton
            //
            this.LastIsolateFoundRadioButton.AutoSize = true;
            this.LastIsolateFoundRadioButton.BackColor = SystemColors.Control;
            this.LastIsolateFoundRadioButton.Cursor = Cursors.Default;
            this.LastIsolateFoundRadioButton.Font = this.Font;
            this.LastIsolateFoundRadioButton.ForeColor = SystemColors.ControlText;
            this.LastIsolateFoundRadioButton.Location = new Point(3, 27);
            this.LastIsolateFoundRadioButton.Name = "LastIsolateFoundRadioButton";
            this.LastIsolateFoundRadioButton.RightToLeft = RightToLeft.No;
            this.LastIsolateFoundRadioButton.Size = new Size(108, 17);
            this.LastIsolateFoundRadioButton.TabIndex = 16;
            this.LastIsolateFoundRadioButton.TabStop = true;
            this.LastIsolateFoundRadioButton.Text = "Last isolate found";
            this.LastIsolateFoundRadioButton.UseVisualStyleBackColor = true;
            this.LastIsolateFoundRadioButton.CheckedChanged += new EventHandler(this.EnableEndDate);
            //
            // txtEndDate
            //
            this.txtEndDate.AcceptsReturn = true;
            this.txtEndDate.BackColor = SystemColors.Window;
            this.txtEndDate.Cursor = Cursors.IBeam;
            this.txtEndDate.Font = this.Font;
            this.txtEndDate.ForeColor = SystemColors.WindowText;
            this.txtEndDate.Location = new Point(21, 48);
            this.txtEndDate.MaxLength = 0;
            this.txtEndDate.Name = "txtEndDate";
            this.txtEndDate.RightToLeft = RightToLeft.No;
            this.txtEndDate.Size = new Size(100, 20);
            this.txtEndDate.TabIndex = 18;
            this.txtEndDate.Text = "txtEndDate";
            this.txtEndDate.Leave += new EventHandler(this.FormatDateTextBoxes);
            this.txtEndDate.Enter += new EventHandler(this.txtEndDate_Enter);
            //
            // UserDefinedEndDateRadioButton
            //
            this.UserDefinedEndDateRadioButton.BackColor = SystemColors.Control;
            this.UserDefinedEndDateRadioButton.Cursor = Cursors.Default;
            this.UserDefinedEndDateRadioButton.Font = this.Font;
            this.UserDefinedEndDateRadioButton.ForeColor = SystemColors.ControlText;
            this.UserDefinedEndDateRadioButton.Location = new Point(3, 50);
            this.UserDefinedEndDateRadioButton.Name = "UserDefinedEndDateRadioButton";
            this.UserDefinedEndDateRadioButton.RightToLeft = RightToLeft.No;
            this.UserDefinedEndDateRadioButton.Size = new Size(18, 14);
            this.UserDefinedEndDateRadioButton.TabIndex = 17;
            this.UserDefinedEndDateRadioButton.TabStop = true;
            this.UserDefinedEndDateRadioButton.UseVisualStyleBackColor = true;
            this.UserDefinedEndDateRadioButton.CheckedChanged += new EventHandler(this.EnableEndDate);
            //
            // lblEndDate
            //
            this.lblEndDate.BackColor = SystemColors.Control;
            this.lblEndDate.Cursor = Cursors.Default;
            this.lblEndDate.Font = this.Font;
            this.lblEndDate.ForeColor = SystemColors.ControlText;
            this.lblEndDate.Location = new Point(1, 6);
            this.lblEndDate.Name = "lblEndDate";
            this.lblEndDate.RightToLeft = RightToLeft.No;
            this.lblEndDate.Size = new Size(233, 18);
            this.lblEndDate.TabIndex = 15;
            this.lblEndDate.Text = "End date";
            //
            // Cancel_Button
            //
            this.Cancel_Button.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.Cancel_Button.BackColor = SystemColors.Control;
            this.Cancel_Button.Cursor = Cursors.Default;
            this.Cancel_Button.Font = this.Font;
            this.Cancel_Button.ForeColor = SystemColors.ControlText;
            this.Cancel_Button.Location = new Point(660, 40);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.RightToLeft = RightToLeft.No;
            this.Cancel_Button.Size = new Size(118, 23);
            this.Cancel_Button.TabIndex = 41;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            this.Cancel_Button.Click += new EventHandler(this.Cancel_Button_Click);
            //
            // Ok_Button
            //
            this.Ok_Button.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.Ok_Button.BackColor = SystemColors.Control;
            this.Ok_Button.Cursor = Cursors.Default;
            this.Ok_Button.Font = this.Font;
            this.Ok_Button.ForeColor = SystemColors.ControlText;
            this.Ok_Button.Location = new Point(660, 11);
            this.Ok_Button.Name = "Ok_Button";
            this.Ok_Button.RightToLeft = RightToLeft.No;
            this.Ok_Button.Size = new Size(118, 23);
            this.Ok_Button.TabIndex = 40;
            this.Ok_Button.Text = "&OK";
            this.Ok_Button.UseVisualStyleBackColor = true;
            this.Ok_Button.Click += new EventHandler(this.Ok_Button_Click);
            //
            // ClusterDetectionOptions
            //
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.ClientSize = new Size(790, 470);
            this.Controls.Add(this.HiddenDateSummaryFormat);
            this.Controls.Add(this.fraClusterAlertParameters);
            this.Controls.Add(this.fraClusterAlertThreshold);
            this.Controls.Add(this.fraAnalysisMethod);
            this.Controls.Add(this.fraDateSelection);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.Ok_Button);
            this.Cursor = Cursors.Default;
            this.Font = this.Font;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Location = new Point(4, 23);
            this.MinimumSize = new Size(801, 509);
            this.Name = "ClusterDetectionOptions";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Cluster detection";
            this.fraClusterAlertParameters.ResumeLayout(false);
            this.fraClusterAlertParameters.PerformLayout();
            this.fraClusterAlertThreshold.ResumeLayout(false);
            this.fraAnalysisMethod.ResumeLayout(false);
            this.fraAnalysisTimeType.ResumeLayout(false);
            this.fraAnalysisTimeType.PerformLayout();
            this.fraDateSelection.ResumeLayout(false);
            this.Frame4.ResumeLayout(false);
            this.Frame4.PerformLayout();
            this.Frame5.ResumeLayout(false);
            this.Frame5.PerformLayout();
            this.Load += new EventHandler(this.LoadInitialSettings);
            this.ResumeLayout(false);
        }

        #endregion "Windows Form Designer generated code"

        #region "Localization"

        /// <summary>
        /// Sets the visible texts from Resources. ThresholdVariableNameLabel, lblThresholdUnits,
        /// lblStartDate and lblEndDate are also rewritten by AdjustAlertOptions, so whichever of
        /// the two runs later decides what those labels show.
        /// </summary>
        protected override void ApplyTranslations()
        {
            cmdBrowse.Text = Resources.Browse1;
            lblLocationFile.Text = Resources.FileName;
            lblNumberOfBaselineDays.Text = Resources.BaselineData;
            Label9.Text = Resources.Days;
            _Label11_1.Text = Resources.MonteCarloSimulations;
            Label1.Text = Resources.MaximumClusterLength;
            Label3.Text = Resources.Days;
            lblThresholdUnits.Text = Resources.Days;
            // Only a starting text. AdjustAlertOptions replaces it with the name that fits the
            // selected method and mode.
            ThresholdVariableNameLabel.Text = Resources.RecurrenceInterval;
            Label2.Text = Resources.Additionalinformation;
            SimulatedProspectiveRadioButton.Text = Resources.SimulatedProspective;
            RetrospectiveRadioButton.Text = Resources.Retrospective;
            ProspectiveRadioButton.Text = Resources.Prospective;
            _lblAnalysisSummaryVariable_0.Text = Resources.AnalysisMethod;
            FirstIsolateFoundRadioButton.Text = Resources.FirstIsolateFound;
            lblStartDate.Text = Resources.StartDate;
            LastIsolateFoundRadioButton.Text = Resources.LastIsolateFound;
            lblEndDate.Text = Resources.EndDate;
            Cancel_Button.Text = Resources.Cancel1;
            Ok_Button.Text = Resources.OK1;
            Text = Resources.ClusterDetection;
            lblSaTScanTrademark.Text = Resources.SaTScanTrademarkMessage;
        }

        #endregion "Localization"

        /// <summary>
        /// InitializeForm must run after InitializeComponent because it fills combo boxes that
        /// InitializeComponent creates. Selecting items is left to the Load handler, once all lists
        /// are filled.
        /// </summary>
        public ClusterDetectionOptions(AnalysisStudyTypes analysisStudyType_, int var1Index, int var2Index, int var3Index, ClusterAlertOptions initialClusterDetectionOptions)
        {
            InitializeComponent();
            _analysisStudyType = analysisStudyType_;
            RowVar1Index = var1Index;
            RowVar2Index = var2Index;
            RowVar3Index = var3Index;
            _clusterDetectionSettings = initialClusterDetectionOptions;
            InitializeForm();
        }

        /// <summary>
        /// After Cancel this still returns the initial settings, except that LoadInitialSettings
        /// may already have replaced unset start and end dates with the current year's defaults.
        /// </summary>
        public ClusterAlertOptions RetrieveFormOptions()
        {
            return _clusterDetectionSettings;
        }

        #region "Page Selection Events"

        /// <summary>
        /// Runs on every algorithm change. It rebuilds the unit list, resets the selection to its
        /// first entry, and then relabels the threshold.
        /// </summary>
        private void cboClusterAlgorithm_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            // This local shadows the field of the same name, so every change below applies to the
            // hidden combo on the form.
            var HiddenDateSummaryFormat = this.HiddenDateSummaryFormat;
            HiddenDateSummaryFormat.Items.Clear();

            if (cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimePermutation || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimePoisson || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimeUniform || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimeMultinomial)
            {
                // The list holds day, month and year in that order. The OK handler turns the
                // selected index back into a time-unit code, so the positions here must match the
                // switch there.
                HiddenDateSummaryFormat.Items.Add(Resources.Day);
                HiddenDateSummaryFormat.Items.Add(Resources.Month);
                HiddenDateSummaryFormat.Items.Add(Resources.Year);
            }
            else
            {
                HiddenDateSummaryFormat.Items.Add(Resources.Day);
                HiddenDateSummaryFormat.Items.Add(Resources.Month);
                HiddenDateSummaryFormat.Items.Add(Resources.Year);
            }

            // Nothing else in this class changes this index. Unless outside code changes the
            // hidden combo, the OK handler therefore reads 0 and stores "d".
            HiddenDateSummaryFormat.SelectedIndex = 0;
            // Called after the list is rebuilt, so the threshold label, frames and mode buttons
            // follow the new algorithm at once.
            AdjustAlertOptions();
        }

        /// <summary>
        /// Reloads the threshold value, baseline days and start date from the stored settings, so
        /// anything typed into those boxes is lost when the method or mode changes. With no radio
        /// button checked the mode counts as Retrospective. With no algorithm selected, or one not
        /// listed below, the labels come out empty and the value 0.
        /// </summary>
        private void AdjustAlertOptions()
        {
            // These defaults stay in force when no algorithm is selected or the index is not
            // listed in the switch. The threshold box then shows "0" and the three labels are
            // blank.
            var analysisType = ClusterAnalysisType.Retrospective;
            string sThresholdModifier1 = string.Empty;
            string sThresholdVariableName = string.Empty;
            string sThresholdUnits = string.Empty;
            decimal nValue = 0;

            // For the CUSUM and moving-average methods this flag hides the date and
            // alert-parameter frames and disables the mode buttons.
            bool bClusterMethodSupportsStartEndDates = cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimePermutation || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimePoisson || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimeUniform || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpaceTimeMultinomial || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.TemporalPoisson || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.TemporalUniform || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.TemporalMultinomial || cboClusterAlgorithm.SelectedIndex == (int)ClusterAnalysisMethod.SpatialMultinomial;
            RetrospectiveRadioButton.Enabled = bClusterMethodSupportsStartEndDates;
            ProspectiveRadioButton.Enabled = bClusterMethodSupportsStartEndDates;
            SimulatedProspectiveRadioButton.Enabled = bClusterMethodSupportsStartEndDates;
            fraClusterAlertParameters.Visible = bClusterMethodSupportsStartEndDates;
            fraDateSelection.Visible = bClusterMethodSupportsStartEndDates;

            // The space-time, temporal and spatial methods share one branch and choose their
            // threshold by mode. CUSUM and the moving averages have fixed thresholds and leave the
            // date and baseline controls as they are, since their frames are hidden anyway.
            switch (cboClusterAlgorithm.SelectedIndex)
            {
                case (int)ClusterAnalysisMethod.SpaceTimePermutation:
                case (int)ClusterAnalysisMethod.TemporalPoisson:
                case (int)ClusterAnalysisMethod.SpaceTimePoisson:
                case (int)ClusterAnalysisMethod.TemporalUniform:
                case (int)ClusterAnalysisMethod.SpaceTimeUniform:
                case (int)ClusterAnalysisMethod.TemporalMultinomial:
                case (int)ClusterAnalysisMethod.SpaceTimeMultinomial:
                case (int)ClusterAnalysisMethod.SpatialMultinomial:
                    
                    // Reads the mode from the radio buttons, not from the stored settings, so
                    // relabelling follows the user's current choice before OK is pressed.
                    if (RetrospectiveRadioButton.Checked)
                    {
                        analysisType = ClusterAnalysisType.Retrospective;
                    }
                    else if (ProspectiveRadioButton.Checked)
                    {
                        analysisType = ClusterAnalysisType.Prospective;
                    }
                    else if (SimulatedProspectiveRadioButton.Checked)
                    {
                        analysisType = ClusterAnalysisType.SimulatedProspective;
                    }

                    if (analysisType == ClusterAnalysisType.Retrospective)
                    {
                        sThresholdVariableName = "p-value";
                        // Convert.ToDecimal keeps at most seven significant digits of the stored
                        // float. For example, a stored 0.01 shows as "0.01" rather than a long
                        // binary tail.
                        nValue = Convert.ToDecimal(_clusterDetectionSettings.ThresholdPvalue);
                        sThresholdModifier1 = "<=";
                        sThresholdUnits = string.Empty;
                    }
                    else
                    {
                        sThresholdVariableName = "Recurrence interval";
                        // Prospective and simulated prospective share this one stored interval, so
                        // switching between them shows the same value.
                        nValue = Convert.ToDecimal(_clusterDetectionSettings.ThresholdRecurrenceInterval);
                        sThresholdModifier1 = ">=";
                        sThresholdUnits = Resources.Days;
                    }

                    if (analysisType == ClusterAnalysisType.SimulatedProspective)
                    {
                        lblStartDate.Text = Resources.SimulationStartDate;
                        lblEndDate.Text = Resources.SimulationEndDate;
                    }
                    else
                    {
                        lblStartDate.Text = Resources.StartDate;
                        lblEndDate.Text = Resources.EndDate;
                    }
                    // Baseline days apply only to the prospective modes. The box is blanked and
                    // disabled for Retrospective, and the OK handler then keeps the stored value.
                    txtNumberOfBaselineDays.Enabled = analysisType != ClusterAnalysisType.Retrospective;
                    // Interaction.IIf evaluates both branches before it chooses, so
                    // NumberOfBaselineDays is read in every mode. Conversions.ToString then turns
                    // the chosen object into the box text.
                    txtNumberOfBaselineDays.Text = Conversions.ToString(Interaction.IIf(analysisType == ClusterAnalysisType.Retrospective, "", _clusterDetectionSettings.NumberOfBaselineDays));
                    lblNumberOfBaselineDays.Enabled = analysisType != ClusterAnalysisType.Retrospective;
                    // Prospective mode disables the start-date controls and blanks the text. A
                    // blank start date fails Information.IsDate on OK, so the stored StartDate
                    // keeps its previous value.
                    FirstIsolateFoundRadioButton.Enabled = analysisType != ClusterAnalysisType.Prospective;
                    UserDefinedStartDateRadioButton.Enabled = analysisType != ClusterAnalysisType.Prospective;
                    // Also requires the user-defined option to be checked, the same rule
                    // EnableStartDate applies.
                    txtStartDate.Enabled = analysisType != ClusterAnalysisType.Prospective && UserDefinedStartDateRadioButton.Checked;
                    // This writes the date in Conversions.ToString form, not the d-MMM-yyyy form.
                    // During Load the later assignment in LoadInitialSettings wins, but a later
                    // mode change shows the Conversions form until the box loses focus.
                    txtStartDate.Text = Conversions.ToString(Interaction.IIf(analysisType == ClusterAnalysisType.Prospective, "", _clusterDetectionSettings.StartDate));
                    lblStartDate.Enabled = analysisType != ClusterAnalysisType.Prospective;
                    break;

                case (int)ClusterAnalysisMethod.CusumMild:
                case (int)ClusterAnalysisMethod.CusumMedium:
                case (int)ClusterAnalysisMethod.CusumUltra:
                    sThresholdVariableName = "Test statistic";
                    // Reloads the stored CUSUM statistic, so a value typed for another method is
                    // dropped when switching to CUSUM.
                    nValue = Convert.ToDecimal(_clusterDetectionSettings.ThresholdTestStatistic);
                    sThresholdModifier1 = ">=";
                    sThresholdUnits = string.Empty;
                    break;

                case (int)ClusterAnalysisMethod.MovingAverage:
                case (int)ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    sThresholdVariableName = "Test statistic";
                    // The moving-average methods keep their threshold in
                    // ThresholdStandardDeviations, separate from the CUSUM test statistic,
                    // although both are labelled "Test statistic".
                    nValue = Convert.ToDecimal(_clusterDetectionSettings.ThresholdStandardDeviations);
                    sThresholdModifier1 = ">=";
                    sThresholdUnits = Resources.StandardDeviationsAboveTheMean;
                    break;
            }

            // The names set above are English literals handed to DynamicTranslator.DataField here,
            // unlike the units, which come from Resources.
            ThresholdVariableNameLabel.Text = DynamicTranslator.DataField(sThresholdVariableName);
            lblThresholdModifier.Text = sThresholdModifier1;
            lblThresholdUnits.Text = sThresholdUnits;
            // decimal.ToString follows the current culture. This matches the Decimal.TryParse in
            // the OK handler, so the value shown survives the round trip unchanged.
            txtThresholdValue.Text = nValue.ToString();
        }
        /// <summary>
        /// The item order set in InitializeForm fixes the meaning of each index: 0 none, 1 latitude
        /// + longitude, 2 code groups. The text box is overwritten only when a stored file name
        /// exists. Otherwise it keeps whatever it held.
        /// </summary>
        private void cboLocationInformation_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            int locationIndex;
            var settings = _clusterDetectionSettings;
            // The index is captured once and then used to enable the file controls after the
            // switch.
            locationIndex = cboLocationInformation.SelectedIndex;

            switch (cboLocationInformation.SelectedIndex)
            {
                case 1:
                    if (!string.IsNullOrEmpty(settings.GeoFileLatitudeLongitudeFileName))
                    {
                        // Path and name are joined with no separator, so the stored path has to
                        // end with one.
                        txtGeoFile.Text = settings.GeoFileLatitudeLongitudeFilePath + settings.GeoFileLatitudeLongitudeFileName;
                    }
                    break;

                case 2:
                    if (!string.IsNullOrEmpty(settings.GeoFileMetaLocationsFileName))
                    {
                        // Like the latitude and longitude case, the code groups path and name are
                        // joined directly, and the box is left alone when no name is stored.
                        txtGeoFile.Text = settings.GeoFileMetaLocationsFilePath + settings.GeoFileMetaLocationsFileName;
                    }
                    break;
            }

            // Any index except 0 enables the file controls, including -1 when nothing is selected.
            cmdBrowse.Enabled = locationIndex != 0;
            txtGeoFile.Enabled = locationIndex != 0;
            lblLocationFile.Enabled = locationIndex != 0;
        }

        #endregion "Page Selection Events"

        #region "Form Initialization and Translation"

        /// <summary>
        /// Reads every control, replaces invalid or out-of-range input with fallback values, and
        /// writes the results into _clusterDetectionSettings. No input stops the dialog from
        /// closing, so bad text never blocks OK.
        /// </summary>
        private void Ok_Button_Click(System.Object s, System.EventArgs e)
        {
            // The combo index is cast directly to the enum. This holds only while
            // Globals.s_clusterDetectionAlgorithms lists the algorithms in ClusterAnalysisMethod
            // order.
            _clusterDetectionSettings.AnalysisMethod = (ClusterAnalysisMethod)this.cboClusterAlgorithm.SelectedIndex;

            // settings aliases the field, so every assignment through it lands in
            // _clusterDetectionSettings.
            ref var settings = ref _clusterDetectionSettings;

            // With no mode button checked, AnalysisType keeps its previous value.
            if (RetrospectiveRadioButton.Checked)
            {
                settings.AnalysisType = ClusterAnalysisType.Retrospective;
            }
            else if (ProspectiveRadioButton.Checked)
            {
                settings.AnalysisType = ClusterAnalysisType.Prospective;
            }
            else if (SimulatedProspectiveRadioButton.Checked)
            {
                settings.AnalysisType = ClusterAnalysisType.SimulatedProspective;
            }

            // SpatialMultinomial, CUSUM and the moving averages are not in this list and take the
            // second mapping. Both mappings turn index 0 into "d".
            if (_clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || _clusterDetectionSettings.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
            {
                // The index is compared as text. An index of -1, when nothing is selected, matches
                // no case and leaves AnalysisTimeUnit unchanged.
                var value = HiddenDateSummaryFormat.SelectedIndex.ToString();
                switch (value)
                {
                case var @case when @case == 0.ToString():
                    settings.AnalysisTimeUnit = "d";
                    break;

                case var case1 when case1 == 1.ToString():
                    settings.AnalysisTimeUnit = "m";
                    break;

                case var case2 when case2 == 2.ToString():
                    settings.AnalysisTimeUnit = "yyyy";
                    break;
                }
            }
            else
            {
                // In this mapping index 1 means weeks and index 4 years, unlike the first mapping,
                // where 1 is months and 2 is years.
                var value = HiddenDateSummaryFormat.SelectedIndex.ToString();

                switch (value)
                {
                case var @case when @case == 0.ToString():
                    settings.AnalysisTimeUnit = "d";
                    break;

                case var case1 when case1 == 1.ToString():
                    settings.AnalysisTimeUnit = "w";
                    break;

                case var case2 when case2 == 2.ToString():
                    settings.AnalysisTimeUnit = "m";
                    break;

                case var case3 when case3 == 3.ToString():
                    settings.AnalysisTimeUnit = "q";
                    break;

                case var case4 when case4 == 4.ToString():
                    settings.AnalysisTimeUnit = "yyyy";
                    break;
                }
            }
            // Only the threshold that belongs to the current method and mode is written. The other
            // thresholds keep their stored values.
            decimal nValue;
            // Starts at 0, which is what TryParse also leaves in nValue when parsing fails.
            nValue=default;

            switch (settings.AnalysisMethod)
            {
                case ClusterAnalysisMethod.SpaceTimePermutation:
                case ClusterAnalysisMethod.SpaceTimePoisson:
                case ClusterAnalysisMethod.TemporalPoisson:
                case ClusterAnalysisMethod.SpaceTimeUniform:
                case ClusterAnalysisMethod.TemporalUniform:
                case ClusterAnalysisMethod.SpatialMultinomial:
                case ClusterAnalysisMethod.TemporalMultinomial:
                case ClusterAnalysisMethod.SpaceTimeMultinomial:
                    // Decimal.TryParse follows the current culture's decimal separator. Text that
                    // does not parse becomes 0.01 before the mode-specific checks run.
                    if (!Decimal.TryParse(txtThresholdValue.Text, out nValue))
                    {
                        nValue = 0.01m;
                    }

                    // A mode that is none of these three writes no threshold. The method still
                    // counts as handled, so the date and location steps below still run.
                    switch (settings.AnalysisType)
                    {
                        case ClusterAnalysisType.Retrospective:
                            // A p-value must lie in [0, 1]. For example, "0.05" is kept, while "5"
                            // or "-1" becomes 0.01.
                            if (nValue < 0 || nValue > 1)
                            {
                                settings.ThresholdPvalue = 0.01f;
                            }
                            else
                            {
                                // The decimal is narrowed to float, so a value such as 0.05 is
                                // kept only to float precision.
                                settings.ThresholdPvalue = (float)nValue;
                            }
                            break;
                        case ClusterAnalysisType.Prospective:
                        case ClusterAnalysisType.SimulatedProspective:
                            // A recurrence interval of zero or less becomes 365 days.
                            if (nValue <= 0)
                            {
                                nValue = 365;
                            }
                            // A parsed interval is kept as typed. For example, "100" is saved as
                            // 100 days and "-5" as 365.
                            settings.ThresholdRecurrenceInterval = (double)nValue;
                            break;
                    }
                    break;

                case ClusterAnalysisMethod.CusumMild:
                case ClusterAnalysisMethod.CusumMedium:
                case ClusterAnalysisMethod.CusumUltra:
                    // A failed parse leaves nValue at 0, which the check below turns into the
                    // default of 3.
                    Decimal.TryParse(txtThresholdValue.Text, out nValue);
                    // For example, "2.5" is saved as 2.5, while "0", "-1" or "abc" all become 3.
                    if (nValue <= 0)
                    {
                        nValue = 3;
                    }
                    settings.ThresholdTestStatistic = (float)nValue;
                    break;

                case ClusterAnalysisMethod.MovingAverage:
                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                    Decimal.TryParse(txtThresholdValue.Text, out nValue);
                    // The same rule as CUSUM, but it writes the standard-deviation threshold, so
                    // each family keeps its own stored value.
                    if (nValue <= 0)
                    {
                        nValue = 3;
                    }
                    settings.ThresholdStandardDeviations = (float)nValue;
                    break;
            }

            // Date types are 0 for first/last isolate found and 1 for user-defined, the same
            // coding LoadInitialSettings reads.
            if (FirstIsolateFoundRadioButton.Checked)
            {
                settings.StartDateType = 0;
            }
            else
            {
                settings.StartDateType = 1;
            }

            // The typed date is stored even when first isolate found is chosen. Text that is not a
            // date leaves the previous StartDate in place.
            if (Information.IsDate(txtStartDate.Text)) settings.StartDate = Conversions.ToDate(txtStartDate.Text);

            // The test is reversed compared with the start date, but the coding is the same:
            // user-defined gives 1 and last isolate found gives 0.
            if (UserDefinedEndDateRadioButton.Checked)
            {
                settings.EndDateType = 1;
            }
            else
            {
                settings.EndDateType = 0;
            }
            // Conversions.ToDate parses with the current culture. The d-MMM-yyyy text written at
            // load or on leaving the box is meant to be accepted here.
            if (Information.IsDate(txtEndDate.Text)) settings.EndDate = Conversions.ToDate(txtEndDate.Text);

            // The box is disabled and blank for Retrospective, which keeps the stored value.
            // Conversion.Val reads only the leading number, so "30 days" gives 30 and "" or "abc"
            // gives 0, which becomes 365. Math.Round rounds halves to even, so "6.5" gives 6 and
            // "7.5" gives 8.
            if (txtNumberOfBaselineDays.Enabled)
            {
                settings.NumberOfBaselineDays = (int)Math.Round(Conversion.Val(txtNumberOfBaselineDays.Text));
                if (settings.NumberOfBaselineDays <= 0)
                {
                    settings.NumberOfBaselineDays = 365;
                }
            }
            // Read in every mode, even when the parameter frame is hidden for CUSUM or moving
            // averages. For example, "10" gives 10 and "" gives 0, which then becomes 7.
            settings.MaxClusterLength = (int)Math.Round(Conversion.Val(txtMaximumClusterLength.Text));
            if (settings.MaxClusterLength <= 0)
            {
                // A cluster length of zero or less, including blank text, becomes 7 days.
                settings.MaxClusterLength = 7;
            }
            // There is no fallback here. The box is a drop-down list whose selection is set at
            // load, so Val normally yields 999, 9999 or 99999.
            settings.NumMonteCarloSimulations = (int)Math.Round(Conversion.Val(cboNumMonteCarloSimulations.Text));
            // The combo index is taken as the file type, so 0 means none, 1 latitude and
            // longitude, and 2 code groups. An index of -1 matches neither case in the switch
            // below.
            settings.GeoFileType = cboLocationInformation.SelectedIndex;

            var geoFilePath = txtGeoFile.Text;
            string fileName = string.Empty;
            string filePath = string.Empty;

            // Fills fileName and filePath from the text in the box, given the current application
            // data path. Both stay empty when nothing is extracted.
            ExtractFileNamePath(geoFilePath, ref fileName, ref filePath, Globals.s_applicationDataPathCurrent);

            // An empty extracted path turns the location file off, whatever the combo shows.
            if (string.IsNullOrEmpty(filePath))
            {
                settings.GeoFileType = 0;
            }

            switch (settings.GeoFileType)
            {
                case 1:
                    settings.GeoFileLatitudeLongitudeFilePath = fileName;
                    settings.GeoFileLatitudeLongitudeFileName = filePath;
                    break;
                case 2:
                    // Choosing code groups also sets GeoFileNeighborsType to 0 and
                    // GeoFileMetaLocationsType to 1 each time OK is pressed.
                    settings.GeoFileNeighborsType = 0;
                    settings.GeoFileMetaLocationsFilePath = string.Empty;
                    settings.GeoFileMetaLocationsFileName = string.Empty;
                    settings.GeoFileMetaLocationsType = 1;
                    settings.GeoFileMetaLocationsFilePath = fileName;
                    settings.GeoFileMetaLocationsFileName = filePath;
                    break;
            }

            // DialogResult is set before Close so a modal caller sees OK.
            DialogResult = System.Windows.Forms.DialogResult.OK;
            Close();
        }

        private void Cancel_Button_Click(System.Object s, System.EventArgs e)
        {
            // DialogResult is left unset. A modal form closed this way reports Cancel, and the
            // settings keep their values apart from the load-time default dates.
            Close();
        }

        /// <summary>
        /// Opens the file dialog on the current file when there is one, otherwise in the
        /// application macro folder. The finally block puts the cursor back to the arrow even if
        /// the dialog throws.
        /// </summary>
        private void cmdBrowse_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                Cursor = Cursors.WaitCursor;

                using (var Dialog = new OpenFileDialog())
                {
                    // The text-file entry comes first, so it is the filter the dialog starts on.
                    Dialog.Filter = string.Format("{0}(*.txt)|*.txt|{1}(*.*)|*.*", Resources.TextFiles, Resources.AllFiles);
                    if (!string.IsNullOrEmpty(txtGeoFile.Text))
                    {
                        // Setting the full path as FileName opens the dialog in that file's folder
                        // with the name already filled in.
                        Dialog.FileName = txtGeoFile.Text;
                    }
                    else
                    {
                        Dialog.InitialDirectory = Globals.s_applicationMacroPathCurrent;
                    }
                    if (Dialog.ShowDialog() == DialogResult.OK)
                    {
                        // Only an OK from the dialog changes the box. Cancelling it keeps the
                        // previous text, and nothing is saved into the settings until OK is
                        // pressed on this form.
                        txtGeoFile.Text = Dialog.FileName;
                    }
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Item order here is part of the contract. Algorithm index equals the
        /// ClusterAnalysisMethod value, the Monte Carlo positions 0, 1 and 2 are what
        /// LoadInitialSettings selects, and location index equals GeoFileType.
        /// </summary>
        private void InitializeForm()
        {
            // Copies each algorithm name in array order, so any reordering of
            // Globals.s_clusterDetectionAlgorithms changes which method each index means.
            for (int n = 0, loopTo = Globals.s_clusterDetectionAlgorithms.Length - 1; n <= loopTo; n++)
            {
                cboClusterAlgorithm.Items.Add(Globals.s_clusterDetectionAlgorithms[n]);
            }
            // The counts are stored as text. The OK handler reads them back with Conversion.Val,
            // and LoadInitialSettings relies on these three positions.
            this.cboNumMonteCarloSimulations.Items.Add(999.ToString());
            this.cboNumMonteCarloSimulations.Items.Add(9999.ToString());
            this.cboNumMonteCarloSimulations.Items.Add(99999.ToString());

            var CBLocation = this.cboLocationInformation;
            // An index change here fires the location handler, but nothing is selected until Load,
            // so the handler does not run during construction.
            CBLocation.Items.Add(Resources.None);
            CBLocation.Items.Add(string.Format("{0} + {1}", Resources.Latitude, Resources.Longitude));
            CBLocation.Items.Add(Resources.CodeGroups);
        }

        /// <summary>
        /// The algorithm is selected first, which runs AdjustAlertOptions through
        /// SelectedIndexChanged. Checking the mode button afterwards runs it again with the stored
        /// mode, so the threshold labels match both.
        /// </summary>
        private void LoadInitialSettings(System.Object eventSender, System.EventArgs eventArgs)
        {
            // A stored method outside the combo's range makes SelectedIndex throw
            // ArgumentOutOfRangeException.
            cboClusterAlgorithm.SelectedIndex = (int)_clusterDetectionSettings.AnalysisMethod;
            // An AnalysisType other than these three leaves every mode button unchecked.
            // AdjustAlertOptions then treats it as Retrospective, and OK keeps the stored type.
            switch (_clusterDetectionSettings.AnalysisType)
            {
                case ClusterAnalysisType.Retrospective:
                    RetrospectiveRadioButton.Checked = true;
                    break;
                case ClusterAnalysisType.Prospective:
                    ProspectiveRadioButton.Checked = true;
                    break;
                case ClusterAnalysisType.SimulatedProspective:
                    SimulatedProspectiveRadioButton.Checked = true;
                    break;
            }

            // DateTime.MinValue counts as unset. The defaults of 1 January and 31 December of the
            // current year are written into the settings themselves, not just into the text boxes.
            if (_clusterDetectionSettings.StartDate == DateTime.MinValue)
            {
                _clusterDetectionSettings.StartDate = DateAndTime.DateSerial(DateTime.Now.Year, 1, 1);
            }

            if (_clusterDetectionSettings.EndDate == DateTime.MinValue)
            {
                _clusterDetectionSettings.EndDate = DateAndTime.DateSerial(DateTime.Now.Year, 12, 31);
            }

            // Any StartDateType other than 0 is treated as user-defined. Checking a button fires
            // EnableStartDate, which enables or disables the text box.
            if (_clusterDetectionSettings.StartDateType == 0)
            {
                FirstIsolateFoundRadioButton.Checked = true;
            }
            else
            {
                UserDefinedStartDateRadioButton.Checked = true;
            }
            // Written after the mode buttons are set, so this d-MMM-yyyy text replaces what
            // AdjustAlertOptions put in the box. In Prospective mode the box therefore shows the
            // date even though it is disabled.
            txtStartDate.Text = _clusterDetectionSettings.StartDate.ToInvarientString("d-MMM-yyyy");
            txtNumberOfBaselineDays.Text = _clusterDetectionSettings.NumberOfBaselineDays.ToString();

            // As with the start date, 0 selects last isolate found and any other value selects
            // user-defined, which fires EnableEndDate.
            if (_clusterDetectionSettings.EndDateType == 0)
            {
                LastIsolateFoundRadioButton.Checked = true;
            }
            else
            {
                UserDefinedEndDateRadioButton.Checked = true;
            }
            txtEndDate.Text = _clusterDetectionSettings.EndDate.ToInvarientString("d-MMM-yyyy");
            txtMaximumClusterLength.Text = _clusterDetectionSettings.MaxClusterLength.ToString();
            txtNumberOfBaselineDays.Text = _clusterDetectionSettings.NumberOfBaselineDays.ToString();
            // Any count other than the three listed shows 9999, and that value is saved on OK. For
            // example, a stored 500 comes back as 9999.
            if (_clusterDetectionSettings.NumMonteCarloSimulations == 999)
            {
                // Setting SelectedIndex updates Text to the matching item, which is what the OK
                // handler parses.
                cboNumMonteCarloSimulations.SelectedIndex = 0;
            }
            else if (_clusterDetectionSettings.NumMonteCarloSimulations == 9999)
            {
                cboNumMonteCarloSimulations.SelectedIndex = 1;
            }
            else if (_clusterDetectionSettings.NumMonteCarloSimulations == 99999)
            {
                cboNumMonteCarloSimulations.SelectedIndex = 2;
            }
            else
            {
                cboNumMonteCarloSimulations.SelectedIndex = 1;
            }

            // Builds the label naming the fields that define each group, joined with " + ". Any
            // study type not listed throws NotImplementedException, so the form fails to load.
            switch (_analysisStudyType)
            {
                case AnalysisStudyTypes.RatesPerSiteType:
                case AnalysisStudyTypes.ResistanceMarkersPerSiteType:
                case AnalysisStudyTypes.IsolateListing: case AnalysisStudyTypes.IsolateListingSummary: case AnalysisStudyTypes.LineListingAndSummary:
                    // The first field is always included here, and index 0 counts as a valid field
                    // for it. The second and third are added only when greater than 0.
                    string matchedData = DynamicTranslator.DataField(Globals.s_labDataFields[RowVar1Index].Description);
                    if (RowVar2Index > 0)
                    {
                        matchedData += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar2Index].Description)}";
                    }
                    if (RowVar3Index > 0)
                    {
                        matchedData += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar3Index].Description)}";
                    }

                    lblLocationField.Text = matchedData;
                    break;
                case AnalysisStudyTypes.ResistanceProfiles:
                    // Resistance profiles always start with the translated resistance profile
                    // label, and RowVar1Index is not used.
                    string matchedPrefix = Resources.ResistanceProfile;
                    if (RowVar2Index > 0)
                    {
                        matchedPrefix += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar2Index].Description)}";
                    }
                    if (RowVar3Index > 0)
                    {
                        matchedPrefix += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar3Index].Description)}";
                    }

                    lblLocationField.Text = matchedPrefix;
                    break;
                case AnalysisStudyTypes.ClusterAlerts:
                    string data;
                    // Only ClusterAlerts treats a first index of -1 as the resistance profile.
                    // Other study types index the array with RowVar1Index directly.
                    if (RowVar1Index == -1)
                    {
                        data = Resources.ResistanceProfile;
                    }
                    else
                    {
                        data = DynamicTranslator.DataField(Globals.s_labDataFields[RowVar1Index].Description);
                    }

                    // Multinomial methods show only the first field. The test uses the method
                    // stored at load, not the current combo selection.
                    if (_clusterDetectionSettings.AnalysisMethod != ClusterAnalysisMethod.SpatialMultinomial && _clusterDetectionSettings.AnalysisMethod != ClusterAnalysisMethod.TemporalMultinomial && _clusterDetectionSettings.AnalysisMethod != ClusterAnalysisMethod.SpaceTimeMultinomial)
                    {
                        if (RowVar2Index > 0) data += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar2Index].Description)}";
                        if (RowVar3Index > 0) data += $" + {DynamicTranslator.DataField(Globals.s_labDataFields[RowVar3Index].Description)}";
                    }
                    lblLocationField.Text = data;
                    break;
                default:
                    throw new NotImplementedException(_analysisStudyType.ToString());
            }

            // The text is cleared before the index is set, so the SelectedIndexChanged handler
            // fills it only from a stored file name. An index outside 0 to 2 throws.
            txtGeoFile.Text = string.Empty;
            // Setting the index fires cboLocationInformation_SelectedIndexChanged, which fills the
            // file box and enables the file controls.
            cboLocationInformation.SelectedIndex = _clusterDetectionSettings.GeoFileType;
        }
        /// <summary>
        /// Shared by all three mode buttons.
        /// </summary>
        private void optAnalysisType_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            // CheckedChanged fires on both the button being cleared and the one being checked.
            // Acting only on the checked one runs AdjustAlertOptions once per switch.
            if (Conversions.ToBoolean(((dynamic)eventSender).Checked))
            {
                AdjustAlertOptions();
            }
        }
        #endregion "Form Initialization and Translation"

        #region "Startup and Validation Events"
        /// <summary>
        /// Runs when either date box loses focus. Valid text is rewritten as day, abbreviated month
        /// and four-digit year. Invalid text is kept and only a message is shown, and focus is not
        /// held, so OK then skips that date.
        /// </summary>
        private void FormatDateTextBoxes(System.Object s, System.EventArgs e)
        {
            // The cast assumes the sender is a TextBox. Only txtStartDate and txtEndDate are wired
            // to this handler.
            var txtDate = (TextBox)s;

            // DateTime.TryParse uses the current culture. Blank text also fails, so clearing a box
            // and tabbing away shows the message.
            if (DateTime.TryParse(txtDate.Text, out DateTime dateValue))
            {
                // The text is rewritten as the day without a leading zero, a three-letter month
                // and the year. OK then parses it with Conversions.ToDate.
                txtDate.Text = dateValue.ToInvarientString("d-MMM-yyyy");
            }
            else
            {
                Interaction.MsgBox(Resources.YouHaveNotEnteredAValidDate, MsgBoxStyle.Exclamation, TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SoftwareTitle);
            }
        }

        /// <summary>
        /// Each Enter handler passes its own box to modMiscellaneous.HighLightTextBox when the box
        /// gains focus.
        /// </summary>
        private void txtMaximumClusterLength_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            modMiscellaneous.HighLightTextBox(txtMaximumClusterLength);
        }

        /// <summary>
        /// Wired to both start-date buttons, so the box follows whichever one is checked.
        /// </summary>
        private void EnableStartDate(System.Object s, System.EventArgs e)
        {
            txtStartDate.Enabled = UserDefinedStartDateRadioButton.Checked;
        }

        private void txtThresholdValue_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            modMiscellaneous.HighLightTextBox(txtThresholdValue);
        }

        /// <summary>
        /// Wired to both end-date buttons. AdjustAlertOptions never changes the end-date controls,
        /// so this is the only rule that enables txtEndDate.
        /// </summary>
        private void EnableEndDate(System.Object s, System.EventArgs e)
        {
            txtEndDate.Enabled = UserDefinedEndDateRadioButton.Checked;
        }

        private void txtEndDate_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            modMiscellaneous.HighLightTextBox(txtEndDate);
        }

        private void txtNumberOfBaselineDays_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            modMiscellaneous.HighLightTextBox(txtNumberOfBaselineDays);
        }

        private void txtStartDate_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            modMiscellaneous.HighLightTextBox(txtStartDate);
        }

        #endregion "Startup and Validation Events"
    }
}
