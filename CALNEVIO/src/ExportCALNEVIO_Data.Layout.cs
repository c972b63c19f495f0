/*
 * Creates, nests and positions the export form's controls and wires their event handlers, with
 * layout suspended until every control has been added.
 */
#pragma warning disable IDE1006

using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
  internal partial class ExportCALNEVIO_Data : FormTemplate
  {
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
      ToolTip1 = new System.Windows.Forms.ToolTip(components);
      StopAnalysisButton = new System.Windows.Forms.Button();
      MainOpitonsGroupBox = new System.Windows.Forms.GroupBox();
      GARRARIX_Panel = new System.Windows.Forms.Panel();
      GARRARIX_IncludeCDiffCheckbox = new System.Windows.Forms.CheckBox();
      GARRARIX_EndDateLabel = new System.Windows.Forms.Label();
      GARRARIX_EndDatePicker = new System.Windows.Forms.DateTimePicker();
      GARRARIX_StartDateLabel = new System.Windows.Forms.Label();
      GARRARIX_StartDatePicker = new System.Windows.Forms.DateTimePicker();
      GARRARIX_DeliveryNumberLabel = new System.Windows.Forms.Label();
      GARRARIX_DeliveryNumber_Picker = new System.Windows.Forms.NumericUpDown();
      GARRARIX_IncludeBacteremiaCheckbox = new System.Windows.Forms.CheckBox();
      GARRARIX_LaboratoryNameLabel = new System.Windows.Forms.Label();
      GARRARIX_LaboratoryNameTextbox = new System.Windows.Forms.TextBox();
      GARRARIX_LaboratoryID_Label = new System.Windows.Forms.Label();
      GARRARIX_LaboratoryID_Textbox = new System.Windows.Forms.TextBox();
      GARRARIX_PlannedDeliveryDateLabel = new System.Windows.Forms.Label();
      GARRARIX_PlannedDeliveryDatePicker = new System.Windows.Forms.DateTimePicker();
      EARSNetBreakpointsLabel = new System.Windows.Forms.Label();
      EARSNetDataYearComboBox = new System.Windows.Forms.ComboBox();
      INFECT_AMR_Panel = new System.Windows.Forms.Panel();
      INFECT_AMR_RegionLabel = new System.Windows.Forms.Label();
      INFECT_AMR_RegionComboBox = new System.Windows.Forms.ComboBox();
      AMRIS_OptionsPanel = new System.Windows.Forms.Panel();
      AMRIS_BreakpointsPanel = new System.Windows.Forms.Panel();
      AMRIS_ECOFFsRadioButton = new System.Windows.Forms.RadioButton();
      AMRIS_ClinicalBreakpointsRadioButton = new System.Windows.Forms.RadioButton();
      AMRIS_ExportTypePanel = new System.Windows.Forms.Panel();
      AMRIS_HumanRadioButton = new System.Windows.Forms.RadioButton();
      AMRIS_AnimalRadioButton = new System.Windows.Forms.RadioButton();
      AMRIS_EnvironmentalRadioButton = new System.Windows.Forms.RadioButton();
      AMRIS_BreakpointsLabel = new System.Windows.Forms.Label();
      AMRIS_ExportTypeLabel = new System.Windows.Forms.Label();
      AMRIS_LaboratoryNameTextBox = new System.Windows.Forms.TextBox();
      AMRIS_LaboratoryNameLabel = new System.Windows.Forms.Label();
      EV_Panel = new System.Windows.Forms.Panel();
      EV_PartnerComboBox = new System.Windows.Forms.ComboBox();
      EV_PartnerLabel = new System.Windows.Forms.Label();
      EV_DataYearComboBox = new System.Windows.Forms.ComboBox();
      EV_DataYearLabel = new System.Windows.Forms.Label();
      WelveTecs_DataYearPanel = new System.Windows.Forms.Panel();
      WelveTecs_DataYearSelection = new System.Windows.Forms.ComboBox();
      WelveTecs_DataYearLabel = new System.Windows.Forms.Label();
      PrilaLia_Panel = new System.Windows.Forms.Panel();
      PrilaLia_SuppressInvalidDataCheckbox = new System.Windows.Forms.CheckBox();
      PrilaLia_GenerateFeedbackReportCheckbox = new System.Windows.Forms.CheckBox();
      PrilaLia_BreakpointTypeLabel = new System.Windows.Forms.Label();
      PrilaLia_UseECOFFsRadioButton = new System.Windows.Forms.RadioButton();
      PrilaLia_UseClinicalBreakpointsRadioButton = new System.Windows.Forms.RadioButton();
      PrilaLia_ApplySurvProgFilterCheckbox = new System.Windows.Forms.CheckBox();
      PrilaLia_ApplyDataRepFilterCheckbox = new System.Windows.Forms.CheckBox();
      PrilaLia_ApplyDataYearFilterCheckbox = new System.Windows.Forms.CheckBox();
      PrilaLia_DataRepresentativenessLabel = new System.Windows.Forms.Label();
      PrilaLia_DataRepresentativenessDropDown = new System.Windows.Forms.ComboBox();
      PrilaLia_DataYearLabel = new System.Windows.Forms.Label();
      PrilaLia_DataYear = new System.Windows.Forms.ComboBox();
      PrilaLia_SurveillanceProgramLabel = new System.Windows.Forms.Label();
      PrilaLia_SurveillanceProgramDropDown = new System.Windows.Forms.ComboBox();
      EGASP_Panel = new System.Windows.Forms.Panel();
      EGASP_InstructionsLabel = new System.Windows.Forms.Label();
      ExportOptionsPanel = new System.Windows.Forms.Panel();
      ExportOptions_OnePerPatientButton = new System.Windows.Forms.Button();
      ExportOptions_EnforceCodeListsCheckbox = new System.Windows.Forms.CheckBox();
      ExportOptions_IsolatesButton = new System.Windows.Forms.Button();
      ExportOptions_MeasurementsAndInterpretationsGroupBox = new System.Windows.Forms.GroupBox();
      ExportOptions_TestResultsRadioButton = new System.Windows.Forms.RadioButton();
      ExportOptions_TestInterpretationsRadioButton = new System.Windows.Forms.RadioButton();
      ExportOptions_OrganismsButton = new System.Windows.Forms.Button();
      ExportOptions_HorizontalVerticalGroupBox = new System.Windows.Forms.GroupBox();
      ExportOptions_HorizontalAntimicrobialsRadioButton = new System.Windows.Forms.RadioButton();
      ExportOptions_VerticalAntimicrobialsRadioButton = new System.Windows.Forms.RadioButton();
      OutputFileTypeComboBox = new System.Windows.Forms.ComboBox();
      ExportDatesPanel = new System.Windows.Forms.Panel();
      ExportDates_ReportPeriodEndDatePicker = new System.Windows.Forms.DateTimePicker();
      ExportDates_ReportPeriodStartDatePicker = new System.Windows.Forms.DateTimePicker();
      ExportDates_ReportPeriodEndDateLabel = new System.Windows.Forms.Label();
      ExportDates_ReportPeriodStartDateLabel = new System.Windows.Forms.Label();
      ConfigureEncryptionSettingsButton = new System.Windows.Forms.Button();
      GlassOptionsPanel = new System.Windows.Forms.Panel();
      GLASS_ExportToDHIS2Checkbox = new System.Windows.Forms.CheckBox();
      GLASS_UseDateFilterCheckbox = new System.Windows.Forms.CheckBox();
      GLASS_DataSetLabel = new System.Windows.Forms.Label();
      GLASSDataSet = new System.Windows.Forms.ComboBox();
      RISPanel = new System.Windows.Forms.Panel();
      RIS_Pharyngeal = new System.Windows.Forms.CheckBox();
      RIS_LowerRespiratoryTract = new System.Windows.Forms.CheckBox();
      RIS_CSF = new System.Windows.Forms.CheckBox();
      RIS_Anorectal = new System.Windows.Forms.CheckBox();
      RISFileNameTextBox = new System.Windows.Forms.TextBox();
      RIS_Urine = new System.Windows.Forms.CheckBox();
      RIS_Stool = new System.Windows.Forms.CheckBox();
      RIS_Urogenital = new System.Windows.Forms.CheckBox();
      BrowseRISFile = new System.Windows.Forms.Button();
      RIS_Blood = new System.Windows.Forms.CheckBox();
      SamplesPanel = new System.Windows.Forms.Panel();
      SamplePharyngeal = new System.Windows.Forms.CheckBox();
      SampleLowerResp = new System.Windows.Forms.CheckBox();
      SampleCSF = new System.Windows.Forms.CheckBox();
      SampleAnorectal = new System.Windows.Forms.CheckBox();
      BrowseSamplesFile = new System.Windows.Forms.Button();
      SampleStool = new System.Windows.Forms.CheckBox();
      SamplesFileNameTextBox = new System.Windows.Forms.TextBox();
      SampleBlood = new System.Windows.Forms.CheckBox();
      SampleUrine = new System.Windows.Forms.CheckBox();
      SampleUrogenital = new System.Windows.Forms.CheckBox();
      EnableSampleStatisticsCheckbox = new System.Windows.Forms.CheckBox();
      EnableRISCheckbox = new System.Windows.Forms.CheckBox();
      GLASS_DataYearLabel = new System.Windows.Forms.Label();
      DataYear = new System.Windows.Forms.ComboBox();
      DalmeRix_Panel = new System.Windows.Forms.Panel();
      DalmeRixFacilityCodeOverrideTextBox = new System.Windows.Forms.TextBox();
      DalmeRixFacilityCodeOverrideLabel = new System.Windows.Forms.Label();
      HashDalmeRixSpecimenNumber = new System.Windows.Forms.CheckBox();
      UseDalmeRixDateRangeCheckbox = new System.Windows.Forms.CheckBox();
      HashDalmeRixPatientID = new System.Windows.Forms.CheckBox();
      DalmeRix_DatePanel = new System.Windows.Forms.Panel();
      DalmeRix_YearLabel = new System.Windows.Forms.Label();
      DalmeRix_Month = new System.Windows.Forms.ComboBox();
      DalmeRix_MonthLabel = new System.Windows.Forms.Label();
      DalmeRix_Year = new System.Windows.Forms.ComboBox();
      EARSNetDataSourceTextBox = new System.Windows.Forms.TextBox();
      EncryptPatientInformationCheckbox = new System.Windows.Forms.CheckBox();
      CombineFileFormatComboBox = new System.Windows.Forms.ComboBox();
      BrowseFilesButton = new System.Windows.Forms.Button();
      OutputFile1TextBox = new System.Windows.Forms.TextBox();
      EARSNetDataSourceLabel = new System.Windows.Forms.Label();
      SaveAsTypeLabel = new System.Windows.Forms.Label();
      NewDataFileLabel = new System.Windows.Forms.Label();
      DataFilesGroupBox = new System.Windows.Forms.GroupBox();
      lstInputFiles = new System.Windows.Forms.ListBox();
      SelectFilesButton = new System.Windows.Forms.Button();
      Cancel_Button = new System.Windows.Forms.Button();
      MergeDataFilesButton = new System.Windows.Forms.Button();
      IndicateFormatLabel = new System.Windows.Forms.Label();
      SelectDataFileLabel = new System.Windows.Forms.Label();
      SummaryProgressMessageLabel = new System.Windows.Forms.Label();
      NumberOfRecordsLabel = new System.Windows.Forms.Label();

      MainOpitonsGroupBox.SuspendLayout();
      GARRARIX_Panel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)GARRARIX_DeliveryNumber_Picker).BeginInit();
      INFECT_AMR_Panel.SuspendLayout();
      AMRIS_OptionsPanel.SuspendLayout();
      AMRIS_BreakpointsPanel.SuspendLayout();
      AMRIS_ExportTypePanel.SuspendLayout();
      EV_Panel.SuspendLayout();
      WelveTecs_DataYearPanel.SuspendLayout();
      PrilaLia_Panel.SuspendLayout();
      EGASP_Panel.SuspendLayout();
      ExportOptionsPanel.SuspendLayout();
      ExportOptions_MeasurementsAndInterpretationsGroupBox.SuspendLayout();
      ExportOptions_HorizontalVerticalGroupBox.SuspendLayout();
      ExportDatesPanel.SuspendLayout();
      GlassOptionsPanel.SuspendLayout();
      RISPanel.SuspendLayout();
      SamplesPanel.SuspendLayout();
      DalmeRix_Panel.SuspendLayout();
      DalmeRix_DatePanel.SuspendLayout();
      DataFilesGroupBox.SuspendLayout();
      SuspendLayout();
      // 
      // StopAnalysisButton
      // 
      this.StopAnalysisButton.BackColor = SystemColors.Control;
      this.StopAnalysisButton.Cursor = Cursors.Default;
      this.StopAnalysisButton.Font = this.Font;
      this.StopAnalysisButton.ForeColor = SystemColors.ControlText;
      this.StopAnalysisButton.Location = new System.Drawing.Point(439, 14);
      this.StopAnalysisButton.Name = "StopAnalysisButton";
      this.StopAnalysisButton.RightToLeft = RightToLeft.No;
      this.StopAnalysisButton.Size = new System.Drawing.Size(113, 23);
      this.StopAnalysisButton.TabIndex = 18;
      this.StopAnalysisButton.Text = "&Cancel";
      this.StopAnalysisButton.UseVisualStyleBackColor = true;
      this.StopAnalysisButton.Visible = false;
      this.StopAnalysisButton.Click += this.StopAnalysisButton_Click;
      // 
      // MainOpitonsGroupBox
      // 
      MainOpitonsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      MainOpitonsGroupBox.BackColor = SystemColors.Control;
      MainOpitonsGroupBox.Controls.Add(GARRARIX_Panel);
      MainOpitonsGroupBox.Controls.Add(EARSNetBreakpointsLabel);
      MainOpitonsGroupBox.Controls.Add(EARSNetDataYearComboBox);
      MainOpitonsGroupBox.Controls.Add(INFECT_AMR_Panel);
      MainOpitonsGroupBox.Controls.Add(AMRIS_OptionsPanel);
      MainOpitonsGroupBox.Controls.Add(EV_Panel);
      MainOpitonsGroupBox.Controls.Add(WelveTecs_DataYearPanel);
      MainOpitonsGroupBox.Controls.Add(PrilaLia_Panel);
      MainOpitonsGroupBox.Controls.Add(EGASP_Panel);
      MainOpitonsGroupBox.Controls.Add(ExportOptionsPanel);
      MainOpitonsGroupBox.Controls.Add(OutputFileTypeComboBox);
      MainOpitonsGroupBox.Controls.Add(ExportDatesPanel);
      MainOpitonsGroupBox.Controls.Add(ConfigureEncryptionSettingsButton);
      MainOpitonsGroupBox.Controls.Add(GlassOptionsPanel);
      MainOpitonsGroupBox.Controls.Add(DalmeRix_Panel);
      MainOpitonsGroupBox.Controls.Add(EARSNetDataSourceTextBox);
      MainOpitonsGroupBox.Controls.Add(EncryptPatientInformationCheckbox);
      MainOpitonsGroupBox.Controls.Add(CombineFileFormatComboBox);
      MainOpitonsGroupBox.Controls.Add(BrowseFilesButton);
      MainOpitonsGroupBox.Controls.Add(OutputFile1TextBox);
      MainOpitonsGroupBox.Controls.Add(EARSNetDataSourceLabel);
      MainOpitonsGroupBox.Controls.Add(SaveAsTypeLabel);
      MainOpitonsGroupBox.Controls.Add(NewDataFileLabel);
      MainOpitonsGroupBox.Font = this.Font;
      MainOpitonsGroupBox.ForeColor = SystemColors.ControlText;
      MainOpitonsGroupBox.Location = new System.Drawing.Point(272, 48);
      MainOpitonsGroupBox.Name = "MainOpitonsGroupBox";
      MainOpitonsGroupBox.Padding = new Padding(0);
      MainOpitonsGroupBox.RightToLeft = RightToLeft.No;
      MainOpitonsGroupBox.Size = new System.Drawing.Size(715, 359);
      MainOpitonsGroupBox.TabIndex = 5;
      MainOpitonsGroupBox.TabStop = false;
      // 
      // GARRARIX_Panel
      // 
      GARRARIX_Panel.Controls.Add(GARRARIX_IncludeCDiffCheckbox);
      GARRARIX_Panel.Controls.Add(GARRARIX_EndDateLabel);
      GARRARIX_Panel.Controls.Add(GARRARIX_EndDatePicker);
      GARRARIX_Panel.Controls.Add(GARRARIX_StartDateLabel);
      GARRARIX_Panel.Controls.Add(GARRARIX_StartDatePicker);
      GARRARIX_Panel.Controls.Add(GARRARIX_DeliveryNumberLabel);
      GARRARIX_Panel.Controls.Add(GARRARIX_DeliveryNumber_Picker);
      GARRARIX_Panel.Controls.Add(GARRARIX_IncludeBacteremiaCheckbox);
      GARRARIX_Panel.Controls.Add(GARRARIX_LaboratoryNameLabel);
      GARRARIX_Panel.Controls.Add(GARRARIX_LaboratoryNameTextbox);
      GARRARIX_Panel.Controls.Add(GARRARIX_LaboratoryID_Label);
      GARRARIX_Panel.Controls.Add(GARRARIX_LaboratoryID_Textbox);
      GARRARIX_Panel.Controls.Add(GARRARIX_PlannedDeliveryDateLabel);
      GARRARIX_Panel.Controls.Add(GARRARIX_PlannedDeliveryDatePicker);
      GARRARIX_Panel.Location = new System.Drawing.Point(851, 724);
      GARRARIX_Panel.Name = "GARRARIX_Panel";
      GARRARIX_Panel.Size = new System.Drawing.Size(414, 213);
      GARRARIX_Panel.TabIndex = 31;
      // 
      // GARRARIX_IncludeCDiffCheckbox
      // 
      GARRARIX_IncludeCDiffCheckbox.AutoSize = true;
      GARRARIX_IncludeCDiffCheckbox.Location = new System.Drawing.Point(159, 104);
      GARRARIX_IncludeCDiffCheckbox.Name = "GARRARIX_IncludeCDiffCheckbox";
      GARRARIX_IncludeCDiffCheckbox.Size = new System.Drawing.Size(182, 17);
      GARRARIX_IncludeCDiffCheckbox.TabIndex = 5;
      GARRARIX_IncludeCDiffCheckbox.Text = "Include all C. difficile sample data";
      GARRARIX_IncludeCDiffCheckbox.UseVisualStyleBackColor = true;
      // 
      // GARRARIX_EndDateLabel
      // 
      GARRARIX_EndDateLabel.AutoSize = true;
      GARRARIX_EndDateLabel.Location = new System.Drawing.Point(3, 185);
      GARRARIX_EndDateLabel.Name = "GARRARIX_EndDateLabel";
      GARRARIX_EndDateLabel.Size = new System.Drawing.Size(50, 13);
      GARRARIX_EndDateLabel.TabIndex = 17;
      GARRARIX_EndDateLabel.Text = "End date";
      // 
      // GARRARIX_EndDatePicker
      // 
      GARRARIX_EndDatePicker.Format = DateTimePickerFormat.Short;
      GARRARIX_EndDatePicker.Location = new System.Drawing.Point(159, 179);
      GARRARIX_EndDatePicker.Name = "GARRARIX_EndDatePicker";
      GARRARIX_EndDatePicker.Size = new System.Drawing.Size(102, 20);
      GARRARIX_EndDatePicker.TabIndex = 8;
      // 
      // GARRARIX_StartDateLabel
      // 
      GARRARIX_StartDateLabel.AutoSize = true;
      GARRARIX_StartDateLabel.Location = new System.Drawing.Point(3, 159);
      GARRARIX_StartDateLabel.Name = "GARRARIX_StartDateLabel";
      GARRARIX_StartDateLabel.Size = new System.Drawing.Size(53, 13);
      GARRARIX_StartDateLabel.TabIndex = 15;
      GARRARIX_StartDateLabel.Text = "Start date";
      // 
      // GARRARIX_StartDatePicker
      // 
      GARRARIX_StartDatePicker.Format = DateTimePickerFormat.Short;
      GARRARIX_StartDatePicker.Location = new System.Drawing.Point(159, 153);
      GARRARIX_StartDatePicker.Name = "GARRARIX_StartDatePicker";
      GARRARIX_StartDatePicker.Size = new System.Drawing.Size(102, 20);
      GARRARIX_StartDatePicker.TabIndex = 7;
      // 
      // GARRARIX_DeliveryNumberLabel
      // 
      GARRARIX_DeliveryNumberLabel.AutoSize = true;
      GARRARIX_DeliveryNumberLabel.Location = new System.Drawing.Point(3, 129);
      GARRARIX_DeliveryNumberLabel.Name = "GARRARIX_DeliveryNumberLabel";
      GARRARIX_DeliveryNumberLabel.Size = new System.Drawing.Size(83, 13);
      GARRARIX_DeliveryNumberLabel.TabIndex = 13;
      GARRARIX_DeliveryNumberLabel.Text = "Delivery number";
      // 
      // GARRARIX_DeliveryNumber_Picker
      // 
      GARRARIX_DeliveryNumber_Picker.Location = new System.Drawing.Point(159, 127);
      GARRARIX_DeliveryNumber_Picker.Maximum = new decimal(new int[] { int.MaxValue, 0, 0, 0 });
      GARRARIX_DeliveryNumber_Picker.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
      GARRARIX_DeliveryNumber_Picker.Name = "GARRARIX_DeliveryNumber_Picker";
      GARRARIX_DeliveryNumber_Picker.Size = new System.Drawing.Size(57, 20);
      GARRARIX_DeliveryNumber_Picker.TabIndex = 6;
      GARRARIX_DeliveryNumber_Picker.Value = new decimal(new int[] { 1, 0, 0, 0 });
      // 
      // GARRARIX_IncludeBacteremiaCheckbox
      // 
      GARRARIX_IncludeBacteremiaCheckbox.AutoSize = true;
      GARRARIX_IncludeBacteremiaCheckbox.Location = new System.Drawing.Point(159, 81);
      GARRARIX_IncludeBacteremiaCheckbox.Name = "GARRARIX_IncludeBacteremiaCheckbox";
      GARRARIX_IncludeBacteremiaCheckbox.Size = new System.Drawing.Size(189, 17);
      GARRARIX_IncludeBacteremiaCheckbox.TabIndex = 4;
      GARRARIX_IncludeBacteremiaCheckbox.Text = "Include all bacteremia sample data";
      GARRARIX_IncludeBacteremiaCheckbox.UseVisualStyleBackColor = true;
      // 
      // GARRARIX_LaboratoryNameLabel
      // 
      GARRARIX_LaboratoryNameLabel.AutoSize = true;
      GARRARIX_LaboratoryNameLabel.Location = new System.Drawing.Point(3, 58);
      GARRARIX_LaboratoryNameLabel.Name = "GARRARIX_LaboratoryNameLabel";
      GARRARIX_LaboratoryNameLabel.Size = new System.Drawing.Size(86, 13);
      GARRARIX_LaboratoryNameLabel.TabIndex = 10;
      GARRARIX_LaboratoryNameLabel.Text = "Laboratory name";
      // 
      // GARRARIX_LaboratoryNameTextbox
      // 
      GARRARIX_LaboratoryNameTextbox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      GARRARIX_LaboratoryNameTextbox.Location = new System.Drawing.Point(159, 55);
      GARRARIX_LaboratoryNameTextbox.Name = "GARRARIX_LaboratoryNameTextbox";
      GARRARIX_LaboratoryNameTextbox.Size = new System.Drawing.Size(252, 20);
      GARRARIX_LaboratoryNameTextbox.TabIndex = 2;
      // 
      // GARRARIX_LaboratoryID_Label
      // 
      GARRARIX_LaboratoryID_Label.AutoSize = true;
      GARRARIX_LaboratoryID_Label.Location = new System.Drawing.Point(3, 32);
      GARRARIX_LaboratoryID_Label.Name = "GARRARIX_LaboratoryID_Label";
      GARRARIX_LaboratoryID_Label.Size = new System.Drawing.Size(71, 13);
      GARRARIX_LaboratoryID_Label.TabIndex = 8;
      GARRARIX_LaboratoryID_Label.Text = "Laboratory ID";
      // 
      // GARRARIX_LaboratoryID_Textbox
      // 
      GARRARIX_LaboratoryID_Textbox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      GARRARIX_LaboratoryID_Textbox.Location = new System.Drawing.Point(159, 29);
      GARRARIX_LaboratoryID_Textbox.Name = "GARRARIX_LaboratoryID_Textbox";
      GARRARIX_LaboratoryID_Textbox.Size = new System.Drawing.Size(252, 20);
      GARRARIX_LaboratoryID_Textbox.TabIndex = 1;
      // 
      // GARRARIX_PlannedDeliveryDateLabel
      // 
      GARRARIX_PlannedDeliveryDateLabel.AutoSize = true;
      GARRARIX_PlannedDeliveryDateLabel.Location = new System.Drawing.Point(3, 9);
      GARRARIX_PlannedDeliveryDateLabel.Name = "GARRARIX_PlannedDeliveryDateLabel";
      GARRARIX_PlannedDeliveryDateLabel.Size = new System.Drawing.Size(109, 13);
      GARRARIX_PlannedDeliveryDateLabel.TabIndex = 6;
      GARRARIX_PlannedDeliveryDateLabel.Text = "Planned delivery date";
      // 
      // GARRARIX_PlannedDeliveryDatePicker
      // 
      GARRARIX_PlannedDeliveryDatePicker.Format = DateTimePickerFormat.Short;
      GARRARIX_PlannedDeliveryDatePicker.Location = new System.Drawing.Point(159, 3);
      GARRARIX_PlannedDeliveryDatePicker.Name = "GARRARIX_PlannedDeliveryDatePicker";
      GARRARIX_PlannedDeliveryDatePicker.Size = new System.Drawing.Size(102, 20);
      GARRARIX_PlannedDeliveryDatePicker.TabIndex = 0;
      // 
      // EARSNetBreakpointsLabel
      // 
      EARSNetBreakpointsLabel.AutoSize = true;
      EARSNetBreakpointsLabel.Location = new System.Drawing.Point(5, 177);
      EARSNetBreakpointsLabel.Name = "EARSNetBreakpointsLabel";
      EARSNetBreakpointsLabel.Size = new System.Drawing.Size(63, 13);
      EARSNetBreakpointsLabel.TabIndex = 30;
      EARSNetBreakpointsLabel.Text = "Breakpoints";
      // 
      // EARSNetDataYearComboBox
      // 
      EARSNetDataYearComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      EARSNetDataYearComboBox.FormattingEnabled = true;
      EARSNetDataYearComboBox.Location = new System.Drawing.Point(287, 174);
      EARSNetDataYearComboBox.Name = "EARSNetDataYearComboBox";
      EARSNetDataYearComboBox.Size = new System.Drawing.Size(103, 21);
      EARSNetDataYearComboBox.TabIndex = 29;
      // 
      // INFECT_AMR_Panel
      // 
      INFECT_AMR_Panel.Controls.Add(INFECT_AMR_RegionLabel);
      INFECT_AMR_Panel.Controls.Add(INFECT_AMR_RegionComboBox);
      INFECT_AMR_Panel.Location = new System.Drawing.Point(851, 657);
      INFECT_AMR_Panel.Name = "INFECT_AMR_Panel";
      INFECT_AMR_Panel.Size = new System.Drawing.Size(368, 61);
      INFECT_AMR_Panel.TabIndex = 28;
      // 
      // INFECT_AMR_RegionLabel
      // 
      INFECT_AMR_RegionLabel.AutoSize = true;
      INFECT_AMR_RegionLabel.Location = new System.Drawing.Point(3, 10);
      INFECT_AMR_RegionLabel.Name = "INFECT_AMR_RegionLabel";
      INFECT_AMR_RegionLabel.Size = new System.Drawing.Size(41, 13);
      INFECT_AMR_RegionLabel.TabIndex = 1;
      INFECT_AMR_RegionLabel.Text = "Region";
      // 
      // INFECT_AMR_RegionComboBox
      // 
      INFECT_AMR_RegionComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      INFECT_AMR_RegionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      INFECT_AMR_RegionComboBox.FormattingEnabled = true;
      INFECT_AMR_RegionComboBox.Location = new System.Drawing.Point(126, 7);
      INFECT_AMR_RegionComboBox.Name = "INFECT_AMR_RegionComboBox";
      INFECT_AMR_RegionComboBox.Size = new System.Drawing.Size(239, 21);
      INFECT_AMR_RegionComboBox.TabIndex = 0;
      // 
      // AMRIS_OptionsPanel
      // 
      AMRIS_OptionsPanel.Controls.Add(AMRIS_BreakpointsPanel);
      AMRIS_OptionsPanel.Controls.Add(AMRIS_ExportTypePanel);
      AMRIS_OptionsPanel.Controls.Add(AMRIS_BreakpointsLabel);
      AMRIS_OptionsPanel.Controls.Add(AMRIS_ExportTypeLabel);
      AMRIS_OptionsPanel.Controls.Add(AMRIS_LaboratoryNameTextBox);
      AMRIS_OptionsPanel.Controls.Add(AMRIS_LaboratoryNameLabel);
      AMRIS_OptionsPanel.Location = new System.Drawing.Point(715, 195);
      AMRIS_OptionsPanel.Name = "AMRIS_OptionsPanel";
      AMRIS_OptionsPanel.Size = new System.Drawing.Size(397, 173);
      AMRIS_OptionsPanel.TabIndex = 27;
      // 
      // AMRIS_BreakpointsPanel
      // 
      AMRIS_BreakpointsPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      AMRIS_BreakpointsPanel.Controls.Add(AMRIS_ECOFFsRadioButton);
      AMRIS_BreakpointsPanel.Controls.Add(AMRIS_ClinicalBreakpointsRadioButton);
      AMRIS_BreakpointsPanel.Location = new System.Drawing.Point(121, 113);
      AMRIS_BreakpointsPanel.Name = "AMRIS_BreakpointsPanel";
      AMRIS_BreakpointsPanel.Size = new System.Drawing.Size(273, 48);
      AMRIS_BreakpointsPanel.TabIndex = 2;
      // 
      // AMRIS_ECOFFsRadioButton
      // 
      AMRIS_ECOFFsRadioButton.AutoSize = true;
      AMRIS_ECOFFsRadioButton.Location = new System.Drawing.Point(3, 26);
      AMRIS_ECOFFsRadioButton.Name = "AMRIS_ECOFFsRadioButton";
      AMRIS_ECOFFsRadioButton.Size = new System.Drawing.Size(162, 17);
      AMRIS_ECOFFsRadioButton.TabIndex = 1;
      AMRIS_ECOFFsRadioButton.TabStop = true;
      AMRIS_ECOFFsRadioButton.Text = "Epidemiological cutoff values";
      AMRIS_ECOFFsRadioButton.UseVisualStyleBackColor = true;
      // 
      // AMRIS_ClinicalBreakpointsRadioButton
      // 
      AMRIS_ClinicalBreakpointsRadioButton.AutoSize = true;
      AMRIS_ClinicalBreakpointsRadioButton.Checked = true;
      AMRIS_ClinicalBreakpointsRadioButton.Location = new System.Drawing.Point(3, 3);
      AMRIS_ClinicalBreakpointsRadioButton.Name = "AMRIS_ClinicalBreakpointsRadioButton";
      AMRIS_ClinicalBreakpointsRadioButton.Size = new System.Drawing.Size(116, 17);
      AMRIS_ClinicalBreakpointsRadioButton.TabIndex = 0;
      AMRIS_ClinicalBreakpointsRadioButton.TabStop = true;
      AMRIS_ClinicalBreakpointsRadioButton.Text = "Clinical breakpoints";
      AMRIS_ClinicalBreakpointsRadioButton.UseVisualStyleBackColor = true;
      // 
      // AMRIS_ExportTypePanel
      // 
      AMRIS_ExportTypePanel.Controls.Add(AMRIS_HumanRadioButton);
      AMRIS_ExportTypePanel.Controls.Add(AMRIS_AnimalRadioButton);
      AMRIS_ExportTypePanel.Controls.Add(AMRIS_EnvironmentalRadioButton);
      AMRIS_ExportTypePanel.Location = new System.Drawing.Point(121, 3);
      AMRIS_ExportTypePanel.Name = "AMRIS_ExportTypePanel";
      AMRIS_ExportTypePanel.Size = new System.Drawing.Size(137, 78);
      AMRIS_ExportTypePanel.TabIndex = 0;
      // 
      // AMRIS_HumanRadioButton
      // 
      AMRIS_HumanRadioButton.AutoSize = true;
      AMRIS_HumanRadioButton.Checked = true;
      AMRIS_HumanRadioButton.Location = new System.Drawing.Point(3, 3);
      AMRIS_HumanRadioButton.Name = "AMRIS_HumanRadioButton";
      AMRIS_HumanRadioButton.Size = new System.Drawing.Size(59, 17);
      AMRIS_HumanRadioButton.TabIndex = 0;
      AMRIS_HumanRadioButton.TabStop = true;
      AMRIS_HumanRadioButton.Text = "Human";
      AMRIS_HumanRadioButton.UseVisualStyleBackColor = true;
      // 
      // AMRIS_AnimalRadioButton
      // 
      AMRIS_AnimalRadioButton.AutoSize = true;
      AMRIS_AnimalRadioButton.Location = new System.Drawing.Point(3, 26);
      AMRIS_AnimalRadioButton.Name = "AMRIS_AnimalRadioButton";
      AMRIS_AnimalRadioButton.Size = new System.Drawing.Size(56, 17);
      AMRIS_AnimalRadioButton.TabIndex = 1;
      AMRIS_AnimalRadioButton.TabStop = true;
      AMRIS_AnimalRadioButton.Text = "Animal";
      AMRIS_AnimalRadioButton.UseVisualStyleBackColor = true;
      // 
      // AMRIS_EnvironmentalRadioButton
      // 
      AMRIS_EnvironmentalRadioButton.AutoSize = true;
      AMRIS_EnvironmentalRadioButton.Location = new System.Drawing.Point(3, 49);
      AMRIS_EnvironmentalRadioButton.Name = "AMRIS_EnvironmentalRadioButton";
      AMRIS_EnvironmentalRadioButton.Size = new System.Drawing.Size(92, 17);
      AMRIS_EnvironmentalRadioButton.TabIndex = 2;
      AMRIS_EnvironmentalRadioButton.TabStop = true;
      AMRIS_EnvironmentalRadioButton.Text = "Environmental";
      AMRIS_EnvironmentalRadioButton.UseVisualStyleBackColor = true;
      // 
      // AMRIS_BreakpointsLabel
      // 
      AMRIS_BreakpointsLabel.AutoSize = true;
      AMRIS_BreakpointsLabel.Location = new System.Drawing.Point(3, 116);
      AMRIS_BreakpointsLabel.Name = "AMRIS_BreakpointsLabel";
      AMRIS_BreakpointsLabel.Size = new System.Drawing.Size(63, 13);
      AMRIS_BreakpointsLabel.TabIndex = 6;
      AMRIS_BreakpointsLabel.Text = "Breakpoints";
      // 
      // AMRIS_ExportTypeLabel
      // 
      AMRIS_ExportTypeLabel.AutoSize = true;
      AMRIS_ExportTypeLabel.Location = new System.Drawing.Point(3, 8);
      AMRIS_ExportTypeLabel.Name = "AMRIS_ExportTypeLabel";
      AMRIS_ExportTypeLabel.Size = new System.Drawing.Size(73, 13);
      AMRIS_ExportTypeLabel.TabIndex = 2;
      AMRIS_ExportTypeLabel.Text = "Exported data";
      // 
      // AMRIS_LaboratoryNameTextBox
      // 
      AMRIS_LaboratoryNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      AMRIS_LaboratoryNameTextBox.Location = new System.Drawing.Point(124, 87);
      AMRIS_LaboratoryNameTextBox.Name = "AMRIS_LaboratoryNameTextBox";
      AMRIS_LaboratoryNameTextBox.Size = new System.Drawing.Size(270, 20);
      AMRIS_LaboratoryNameTextBox.TabIndex = 1;
      // 
      // AMRIS_LaboratoryNameLabel
      // 
      AMRIS_LaboratoryNameLabel.AutoSize = true;
      AMRIS_LaboratoryNameLabel.Location = new System.Drawing.Point(3, 90);
      AMRIS_LaboratoryNameLabel.Name = "AMRIS_LaboratoryNameLabel";
      AMRIS_LaboratoryNameLabel.Size = new System.Drawing.Size(86, 13);
      AMRIS_LaboratoryNameLabel.TabIndex = 0;
      AMRIS_LaboratoryNameLabel.Text = "Laboratory name";
      // 
      // EV_Panel
      // 
      EV_Panel.Controls.Add(EV_PartnerComboBox);
      EV_Panel.Controls.Add(EV_PartnerLabel);
      EV_Panel.Controls.Add(EV_DataYearComboBox);
      EV_Panel.Controls.Add(EV_DataYearLabel);
      EV_Panel.Location = new System.Drawing.Point(715, 374);
      EV_Panel.Name = "EV_Panel";
      EV_Panel.Size = new System.Drawing.Size(305, 57);
      EV_Panel.TabIndex = 26;
      // 
      // EV_PartnerComboBox
      // 
      EV_PartnerComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      EV_PartnerComboBox.FormattingEnabled = true;
      EV_PartnerComboBox.Location = new System.Drawing.Point(118, 29);
      EV_PartnerComboBox.Name = "EV_PartnerComboBox";
      EV_PartnerComboBox.Size = new System.Drawing.Size(178, 21);
      EV_PartnerComboBox.TabIndex = 3;
      // 
      // EV_PartnerLabel
      // 
      EV_PartnerLabel.AutoSize = true;
      EV_PartnerLabel.Location = new System.Drawing.Point(3, 32);
      EV_PartnerLabel.Margin = new Padding(2, 0, 2, 0);
      EV_PartnerLabel.Name = "EV_PartnerLabel";
      EV_PartnerLabel.Size = new System.Drawing.Size(41, 13);
      EV_PartnerLabel.TabIndex = 2;
      EV_PartnerLabel.Text = "Partner";
      // 
      // EV_DataYearComboBox
      // 
      EV_DataYearComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      EV_DataYearComboBox.FormattingEnabled = true;
      EV_DataYearComboBox.Location = new System.Drawing.Point(118, 3);
      EV_DataYearComboBox.Name = "EV_DataYearComboBox";
      EV_DataYearComboBox.Size = new System.Drawing.Size(72, 21);
      EV_DataYearComboBox.TabIndex = 1;
      // 
      // EV_DataYearLabel
      // 
      EV_DataYearLabel.AutoSize = true;
      EV_DataYearLabel.Location = new System.Drawing.Point(3, 6);
      EV_DataYearLabel.Name = "EV_DataYearLabel";
      EV_DataYearLabel.Size = new System.Drawing.Size(75, 13);
      EV_DataYearLabel.TabIndex = 0;
      EV_DataYearLabel.Text = "Year of testing";
      // 
      // WelveTecs_DataYearPanel
      // 
      WelveTecs_DataYearPanel.Controls.Add(WelveTecs_DataYearSelection);
      WelveTecs_DataYearPanel.Controls.Add(WelveTecs_DataYearLabel);
      WelveTecs_DataYearPanel.Location = new System.Drawing.Point(715, 437);
      WelveTecs_DataYearPanel.Name = "WelveTecs_DataYearPanel";
      WelveTecs_DataYearPanel.Size = new System.Drawing.Size(193, 31);
      WelveTecs_DataYearPanel.TabIndex = 25;
      // 
      // WelveTecs_DataYearSelection
      // 
      WelveTecs_DataYearSelection.DropDownStyle = ComboBoxStyle.DropDownList;
      WelveTecs_DataYearSelection.FormattingEnabled = true;
      WelveTecs_DataYearSelection.Location = new System.Drawing.Point(118, 3);
      WelveTecs_DataYearSelection.Name = "WelveTecs_DataYearSelection";
      WelveTecs_DataYearSelection.Size = new System.Drawing.Size(72, 21);
      WelveTecs_DataYearSelection.TabIndex = 1;
      // 
      // WelveTecs_DataYearLabel
      // 
      WelveTecs_DataYearLabel.AutoSize = true;
      WelveTecs_DataYearLabel.Location = new System.Drawing.Point(3, 6);
      WelveTecs_DataYearLabel.Name = "WelveTecs_DataYearLabel";
      WelveTecs_DataYearLabel.Size = new System.Drawing.Size(56, 13);
      WelveTecs_DataYearLabel.TabIndex = 0;
      WelveTecs_DataYearLabel.Text = "Data year:";
      // 
      // PrilaLia_Panel
      // 
      PrilaLia_Panel.Controls.Add(PrilaLia_SuppressInvalidDataCheckbox);
      PrilaLia_Panel.Controls.Add(PrilaLia_GenerateFeedbackReportCheckbox);
      PrilaLia_Panel.Controls.Add(PrilaLia_BreakpointTypeLabel);
      PrilaLia_Panel.Controls.Add(PrilaLia_UseECOFFsRadioButton);
      PrilaLia_Panel.Controls.Add(PrilaLia_UseClinicalBreakpointsRadioButton);
      PrilaLia_Panel.Controls.Add(PrilaLia_ApplySurvProgFilterCheckbox);
      PrilaLia_Panel.Controls.Add(PrilaLia_ApplyDataRepFilterCheckbox);
      PrilaLia_Panel.Controls.Add(PrilaLia_ApplyDataYearFilterCheckbox);
      PrilaLia_Panel.Controls.Add(PrilaLia_DataRepresentativenessLabel);
      PrilaLia_Panel.Controls.Add(PrilaLia_DataRepresentativenessDropDown);
      PrilaLia_Panel.Controls.Add(PrilaLia_DataYearLabel);
      PrilaLia_Panel.Controls.Add(PrilaLia_DataYear);
      PrilaLia_Panel.Controls.Add(PrilaLia_SurveillanceProgramLabel);
      PrilaLia_Panel.Controls.Add(PrilaLia_SurveillanceProgramDropDown);
      PrilaLia_Panel.Location = new System.Drawing.Point(513, 491);
      PrilaLia_Panel.Name = "PrilaLia_Panel";
      PrilaLia_Panel.Size = new System.Drawing.Size(706, 160);
      PrilaLia_Panel.TabIndex = 24;
      PrilaLia_Panel.Visible = false;
      // 
      // PrilaLia_SuppressInvalidDataCheckbox
      // 
      PrilaLia_SuppressInvalidDataCheckbox.AutoSize = true;
      PrilaLia_SuppressInvalidDataCheckbox.Location = new System.Drawing.Point(6, 137);
      PrilaLia_SuppressInvalidDataCheckbox.Name = "PrilaLia_SuppressInvalidDataCheckbox";
      PrilaLia_SuppressInvalidDataCheckbox.Size = new System.Drawing.Size(127, 17);
      PrilaLia_SuppressInvalidDataCheckbox.TabIndex = 21;
      PrilaLia_SuppressInvalidDataCheckbox.Text = "Suppress invalid data";
      PrilaLia_SuppressInvalidDataCheckbox.UseVisualStyleBackColor = true;
      // 
      // PrilaLia_GenerateFeedbackReportCheckbox
      // 
      PrilaLia_GenerateFeedbackReportCheckbox.AutoSize = true;
      PrilaLia_GenerateFeedbackReportCheckbox.Checked = true;
      PrilaLia_GenerateFeedbackReportCheckbox.CheckState = CheckState.Checked;
      PrilaLia_GenerateFeedbackReportCheckbox.Location = new System.Drawing.Point(6, 114);
      PrilaLia_GenerateFeedbackReportCheckbox.Name = "PrilaLia_GenerateFeedbackReportCheckbox";
      PrilaLia_GenerateFeedbackReportCheckbox.Size = new System.Drawing.Size(193, 17);
      PrilaLia_GenerateFeedbackReportCheckbox.TabIndex = 20;
      PrilaLia_GenerateFeedbackReportCheckbox.Text = "Generate the data feedback report.";
      PrilaLia_GenerateFeedbackReportCheckbox.UseVisualStyleBackColor = true;
      PrilaLia_GenerateFeedbackReportCheckbox.CheckedChanged += PrilaLia_GenerateFeedbackReportCheckbox_CheckedChanged;
      // 
      // PrilaLia_BreakpointTypeLabel
      // 
      PrilaLia_BreakpointTypeLabel.AutoSize = true;
      PrilaLia_BreakpointTypeLabel.Location = new System.Drawing.Point(3, 83);
      PrilaLia_BreakpointTypeLabel.Margin = new Padding(2, 0, 2, 0);
      PrilaLia_BreakpointTypeLabel.Name = "PrilaLia_BreakpointTypeLabel";
      PrilaLia_BreakpointTypeLabel.Size = new System.Drawing.Size(63, 13);
      PrilaLia_BreakpointTypeLabel.TabIndex = 19;
      PrilaLia_BreakpointTypeLabel.Text = "Breakpoints";
      // 
      // PrilaLia_UseECOFFsRadioButton
      // 
      PrilaLia_UseECOFFsRadioButton.AutoSize = true;
      PrilaLia_UseECOFFsRadioButton.Location = new System.Drawing.Point(219, 100);
      PrilaLia_UseECOFFsRadioButton.Margin = new Padding(2);
      PrilaLia_UseECOFFsRadioButton.Name = "PrilaLia_UseECOFFsRadioButton";
      PrilaLia_UseECOFFsRadioButton.Size = new System.Drawing.Size(162, 17);
      PrilaLia_UseECOFFsRadioButton.TabIndex = 10;
      PrilaLia_UseECOFFsRadioButton.TabStop = true;
      PrilaLia_UseECOFFsRadioButton.Text = "Epidemiological cutoff values";
      PrilaLia_UseECOFFsRadioButton.UseVisualStyleBackColor = true;
      // 
      // PrilaLia_UseClinicalBreakpointsRadioButton
      // 
      PrilaLia_UseClinicalBreakpointsRadioButton.AutoSize = true;
      PrilaLia_UseClinicalBreakpointsRadioButton.Checked = true;
      PrilaLia_UseClinicalBreakpointsRadioButton.Location = new System.Drawing.Point(219, 81);
      PrilaLia_UseClinicalBreakpointsRadioButton.Margin = new Padding(2);
      PrilaLia_UseClinicalBreakpointsRadioButton.Name = "PrilaLia_UseClinicalBreakpointsRadioButton";
      PrilaLia_UseClinicalBreakpointsRadioButton.Size = new System.Drawing.Size(116, 17);
      PrilaLia_UseClinicalBreakpointsRadioButton.TabIndex = 9;
      PrilaLia_UseClinicalBreakpointsRadioButton.TabStop = true;
      PrilaLia_UseClinicalBreakpointsRadioButton.Text = "Clinical breakpoints";
      PrilaLia_UseClinicalBreakpointsRadioButton.UseVisualStyleBackColor = true;
      PrilaLia_UseClinicalBreakpointsRadioButton.CheckedChanged += PrilaLia_OptionChanged;
      // 
      // PrilaLia_ApplySurvProgFilterCheckbox
      // 
      PrilaLia_ApplySurvProgFilterCheckbox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      PrilaLia_ApplySurvProgFilterCheckbox.Checked = true;
      PrilaLia_ApplySurvProgFilterCheckbox.CheckState = CheckState.Checked;
      PrilaLia_ApplySurvProgFilterCheckbox.Location = new System.Drawing.Point(503, 59);
      PrilaLia_ApplySurvProgFilterCheckbox.Name = "PrilaLia_ApplySurvProgFilterCheckbox";
      PrilaLia_ApplySurvProgFilterCheckbox.Size = new System.Drawing.Size(200, 17);
      PrilaLia_ApplySurvProgFilterCheckbox.TabIndex = 8;
      PrilaLia_ApplySurvProgFilterCheckbox.Text = "Include in isolate restrictions";
      PrilaLia_ApplySurvProgFilterCheckbox.UseVisualStyleBackColor = true;
      // 
      // PrilaLia_ApplyDataRepFilterCheckbox
      // 
      PrilaLia_ApplyDataRepFilterCheckbox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      PrilaLia_ApplyDataRepFilterCheckbox.Checked = true;
      PrilaLia_ApplyDataRepFilterCheckbox.CheckState = CheckState.Checked;
      PrilaLia_ApplyDataRepFilterCheckbox.Location = new System.Drawing.Point(503, 32);
      PrilaLia_ApplyDataRepFilterCheckbox.Name = "PrilaLia_ApplyDataRepFilterCheckbox";
      PrilaLia_ApplyDataRepFilterCheckbox.Size = new System.Drawing.Size(200, 17);
      PrilaLia_ApplyDataRepFilterCheckbox.TabIndex = 7;
      PrilaLia_ApplyDataRepFilterCheckbox.Text = "Include in isolate restrictions";
      PrilaLia_ApplyDataRepFilterCheckbox.UseVisualStyleBackColor = true;
      // 
      // PrilaLia_ApplyDataYearFilterCheckbox
      // 
      PrilaLia_ApplyDataYearFilterCheckbox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      PrilaLia_ApplyDataYearFilterCheckbox.Checked = true;
      PrilaLia_ApplyDataYearFilterCheckbox.CheckState = CheckState.Checked;
      PrilaLia_ApplyDataYearFilterCheckbox.Location = new System.Drawing.Point(503, 5);
      PrilaLia_ApplyDataYearFilterCheckbox.Name = "PrilaLia_ApplyDataYearFilterCheckbox";
      PrilaLia_ApplyDataYearFilterCheckbox.Size = new System.Drawing.Size(200, 17);
      PrilaLia_ApplyDataYearFilterCheckbox.TabIndex = 6;
      PrilaLia_ApplyDataYearFilterCheckbox.Text = "Include in isolate restrictions";
      PrilaLia_ApplyDataYearFilterCheckbox.UseVisualStyleBackColor = true;
      // 
      // PrilaLia_DataRepresentativenessLabel
      // 
      PrilaLia_DataRepresentativenessLabel.AutoSize = true;
      PrilaLia_DataRepresentativenessLabel.Location = new System.Drawing.Point(3, 33);
      PrilaLia_DataRepresentativenessLabel.Name = "PrilaLia_DataRepresentativenessLabel";
      PrilaLia_DataRepresentativenessLabel.Size = new System.Drawing.Size(122, 13);
      PrilaLia_DataRepresentativenessLabel.TabIndex = 5;
      PrilaLia_DataRepresentativenessLabel.Text = "Data representativeness";
      // 
      // PrilaLia_DataRepresentativenessDropDown
      // 
      PrilaLia_DataRepresentativenessDropDown.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      PrilaLia_DataRepresentativenessDropDown.DropDownStyle = ComboBoxStyle.DropDownList;
      PrilaLia_DataRepresentativenessDropDown.FormattingEnabled = true;
      PrilaLia_DataRepresentativenessDropDown.Location = new System.Drawing.Point(219, 30);
      PrilaLia_DataRepresentativenessDropDown.Name = "PrilaLia_DataRepresentativenessDropDown";
      PrilaLia_DataRepresentativenessDropDown.Size = new System.Drawing.Size(278, 21);
      PrilaLia_DataRepresentativenessDropDown.TabIndex = 4;
      PrilaLia_DataRepresentativenessDropDown.SelectedValueChanged += PrilaLia_OptionChanged;
      // 
      // PrilaLia_DataYearLabel
      // 
      PrilaLia_DataYearLabel.AutoSize = true;
      PrilaLia_DataYearLabel.Location = new System.Drawing.Point(3, 6);
      PrilaLia_DataYearLabel.Name = "PrilaLia_DataYearLabel";
      PrilaLia_DataYearLabel.Size = new System.Drawing.Size(53, 13);
      PrilaLia_DataYearLabel.TabIndex = 3;
      PrilaLia_DataYearLabel.Text = "Data year";
      // 
      // PrilaLia_DataYear
      // 
      PrilaLia_DataYear.DropDownStyle = ComboBoxStyle.DropDownList;
      PrilaLia_DataYear.FormattingEnabled = true;
      PrilaLia_DataYear.Location = new System.Drawing.Point(219, 3);
      PrilaLia_DataYear.Name = "PrilaLia_DataYear";
      PrilaLia_DataYear.Size = new System.Drawing.Size(94, 21);
      PrilaLia_DataYear.TabIndex = 2;
      PrilaLia_DataYear.SelectedIndexChanged += PrilaLia_OptionChanged;
      // 
      // PrilaLia_SurveillanceProgramLabel
      // 
      PrilaLia_SurveillanceProgramLabel.AutoSize = true;
      PrilaLia_SurveillanceProgramLabel.Location = new System.Drawing.Point(3, 60);
      PrilaLia_SurveillanceProgramLabel.Name = "PrilaLia_SurveillanceProgramLabel";
      PrilaLia_SurveillanceProgramLabel.Size = new System.Drawing.Size(106, 13);
      PrilaLia_SurveillanceProgramLabel.TabIndex = 1;
      PrilaLia_SurveillanceProgramLabel.Text = "Surveillance program";
      // 
      // PrilaLia_SurveillanceProgramDropDown
      // 
      PrilaLia_SurveillanceProgramDropDown.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      PrilaLia_SurveillanceProgramDropDown.DropDownStyle = ComboBoxStyle.DropDownList;
      PrilaLia_SurveillanceProgramDropDown.FormattingEnabled = true;
      PrilaLia_SurveillanceProgramDropDown.Location = new System.Drawing.Point(219, 57);
      PrilaLia_SurveillanceProgramDropDown.Name = "PrilaLia_SurveillanceProgramDropDown";
      PrilaLia_SurveillanceProgramDropDown.Size = new System.Drawing.Size(278, 21);
      PrilaLia_SurveillanceProgramDropDown.TabIndex = 0;
      PrilaLia_SurveillanceProgramDropDown.SelectedValueChanged += PrilaLia_OptionChanged;
      // 
      // EGASP_Panel
      // 
      EGASP_Panel.Controls.Add(EGASP_InstructionsLabel);
      EGASP_Panel.Location = new System.Drawing.Point(322, 724);
      EGASP_Panel.Name = "EGASP_Panel";
      EGASP_Panel.Size = new System.Drawing.Size(523, 107);
      EGASP_Panel.TabIndex = 23;
      EGASP_Panel.Visible = false;
      // 
      // EGASP_InstructionsLabel
      // 
      EGASP_InstructionsLabel.Location = new System.Drawing.Point(3, 6);
      EGASP_InstructionsLabel.Name = "EGASP_InstructionsLabel";
      EGASP_InstructionsLabel.Size = new System.Drawing.Size(517, 92);
      EGASP_InstructionsLabel.TabIndex = 0;
      EGASP_InstructionsLabel.Text = "[EGASP instructions]";
      // 
      // ExportOptionsPanel
      // 
      ExportOptionsPanel.Controls.Add(ExportOptions_OnePerPatientButton);
      ExportOptionsPanel.Controls.Add(ExportOptions_EnforceCodeListsCheckbox);
      ExportOptionsPanel.Controls.Add(ExportOptions_IsolatesButton);
      ExportOptionsPanel.Controls.Add(ExportOptions_MeasurementsAndInterpretationsGroupBox);
      ExportOptionsPanel.Controls.Add(ExportOptions_OrganismsButton);
      ExportOptionsPanel.Controls.Add(ExportOptions_HorizontalVerticalGroupBox);
      ExportOptionsPanel.Location = new System.Drawing.Point(3, 499);
      ExportOptionsPanel.Name = "ExportOptionsPanel";
      ExportOptionsPanel.Size = new System.Drawing.Size(504, 126);
      ExportOptionsPanel.TabIndex = 22;
      // 
      // ExportOptions_OnePerPatientButton
      // 
      ExportOptions_OnePerPatientButton.Location = new System.Drawing.Point(283, 97);
      ExportOptions_OnePerPatientButton.Name = "ExportOptions_OnePerPatientButton";
      ExportOptions_OnePerPatientButton.Size = new System.Drawing.Size(211, 23);
      ExportOptions_OnePerPatientButton.TabIndex = 5;
      ExportOptions_OnePerPatientButton.Text = "One per patient";
      ExportOptions_OnePerPatientButton.UseVisualStyleBackColor = true;
      ExportOptions_OnePerPatientButton.Click += ExportOptions_OnePerPatientButton_Click;
      // 
      // ExportOptions_EnforceCodeListsCheckbox
      // 
      ExportOptions_EnforceCodeListsCheckbox.AutoSize = true;
      ExportOptions_EnforceCodeListsCheckbox.Checked = true;
      ExportOptions_EnforceCodeListsCheckbox.CheckState = CheckState.Checked;
      ExportOptions_EnforceCodeListsCheckbox.Location = new System.Drawing.Point(3, 3);
      ExportOptions_EnforceCodeListsCheckbox.Name = "ExportOptions_EnforceCodeListsCheckbox";
      ExportOptions_EnforceCodeListsCheckbox.Size = new System.Drawing.Size(179, 17);
      ExportOptions_EnforceCodeListsCheckbox.TabIndex = 0;
      ExportOptions_EnforceCodeListsCheckbox.Text = "Only use valid CALNEVIO codes.";
      ExportOptions_EnforceCodeListsCheckbox.UseVisualStyleBackColor = true;
      // 
      // ExportOptions_IsolatesButton
      // 
      ExportOptions_IsolatesButton.Location = new System.Drawing.Point(155, 97);
      ExportOptions_IsolatesButton.Name = "ExportOptions_IsolatesButton";
      ExportOptions_IsolatesButton.Size = new System.Drawing.Size(121, 23);
      ExportOptions_IsolatesButton.TabIndex = 4;
      ExportOptions_IsolatesButton.Text = "&Isolates";
      ExportOptions_IsolatesButton.UseVisualStyleBackColor = true;
      ExportOptions_IsolatesButton.Click += ExportOptions_IsolatesButton_Click;
      // 
      // ExportOptions_MeasurementsAndInterpretationsGroupBox
      // 
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Controls.Add(ExportOptions_TestResultsRadioButton);
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Controls.Add(ExportOptions_TestInterpretationsRadioButton);
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Location = new System.Drawing.Point(247, 26);
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Name = "ExportOptions_MeasurementsAndInterpretationsGroupBox";
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Size = new System.Drawing.Size(247, 64);
      ExportOptions_MeasurementsAndInterpretationsGroupBox.TabIndex = 2;
      ExportOptions_MeasurementsAndInterpretationsGroupBox.TabStop = false;
      ExportOptions_MeasurementsAndInterpretationsGroupBox.Text = "Measurements and interpretations";
      // 
      // ExportOptions_TestResultsRadioButton
      // 
      ExportOptions_TestResultsRadioButton.AutoSize = true;
      ExportOptions_TestResultsRadioButton.Checked = true;
      ExportOptions_TestResultsRadioButton.Location = new System.Drawing.Point(6, 19);
      ExportOptions_TestResultsRadioButton.Name = "ExportOptions_TestResultsRadioButton";
      ExportOptions_TestResultsRadioButton.Size = new System.Drawing.Size(79, 17);
      ExportOptions_TestResultsRadioButton.TabIndex = 1;
      ExportOptions_TestResultsRadioButton.TabStop = true;
      ExportOptions_TestResultsRadioButton.Text = "Test results";
      ExportOptions_TestResultsRadioButton.UseVisualStyleBackColor = true;
      // 
      // ExportOptions_TestInterpretationsRadioButton
      // 
      ExportOptions_TestInterpretationsRadioButton.AutoSize = true;
      ExportOptions_TestInterpretationsRadioButton.Location = new System.Drawing.Point(6, 42);
      ExportOptions_TestInterpretationsRadioButton.Name = "ExportOptions_TestInterpretationsRadioButton";
      ExportOptions_TestInterpretationsRadioButton.Size = new System.Drawing.Size(115, 17);
      ExportOptions_TestInterpretationsRadioButton.TabIndex = 2;
      ExportOptions_TestInterpretationsRadioButton.TabStop = true;
      ExportOptions_TestInterpretationsRadioButton.Text = "Test interpretations";
      ExportOptions_TestInterpretationsRadioButton.UseVisualStyleBackColor = true;
      // 
      // ExportOptions_OrganismsButton
      // 
      ExportOptions_OrganismsButton.Location = new System.Drawing.Point(5, 97);
      ExportOptions_OrganismsButton.Name = "ExportOptions_OrganismsButton";
      ExportOptions_OrganismsButton.Size = new System.Drawing.Size(145, 23);
      ExportOptions_OrganismsButton.TabIndex = 3;
      ExportOptions_OrganismsButton.Text = "&Organisms";
      ExportOptions_OrganismsButton.UseVisualStyleBackColor = true;
      ExportOptions_OrganismsButton.Click += ExportOptions_OrganismsButton_Click;
      // 
      // ExportOptions_HorizontalVerticalGroupBox
      // 
      ExportOptions_HorizontalVerticalGroupBox.Controls.Add(ExportOptions_HorizontalAntimicrobialsRadioButton);
      ExportOptions_HorizontalVerticalGroupBox.Controls.Add(ExportOptions_VerticalAntimicrobialsRadioButton);
      ExportOptions_HorizontalVerticalGroupBox.Location = new System.Drawing.Point(3, 26);
      ExportOptions_HorizontalVerticalGroupBox.Name = "ExportOptions_HorizontalVerticalGroupBox";
      ExportOptions_HorizontalVerticalGroupBox.Size = new System.Drawing.Size(238, 64);
      ExportOptions_HorizontalVerticalGroupBox.TabIndex = 1;
      ExportOptions_HorizontalVerticalGroupBox.TabStop = false;
      ExportOptions_HorizontalVerticalGroupBox.Text = "Antimicrobial test results";
      // 
      // ExportOptions_HorizontalAntimicrobialsRadioButton
      // 
      ExportOptions_HorizontalAntimicrobialsRadioButton.AutoSize = true;
      ExportOptions_HorizontalAntimicrobialsRadioButton.Checked = true;
      ExportOptions_HorizontalAntimicrobialsRadioButton.Location = new System.Drawing.Point(6, 19);
      ExportOptions_HorizontalAntimicrobialsRadioButton.Name = "ExportOptions_HorizontalAntimicrobialsRadioButton";
      ExportOptions_HorizontalAntimicrobialsRadioButton.Size = new System.Drawing.Size(72, 17);
      ExportOptions_HorizontalAntimicrobialsRadioButton.TabIndex = 0;
      ExportOptions_HorizontalAntimicrobialsRadioButton.TabStop = true;
      ExportOptions_HorizontalAntimicrobialsRadioButton.Text = "Horizontal";
      ExportOptions_HorizontalAntimicrobialsRadioButton.UseVisualStyleBackColor = true;
      // 
      // ExportOptions_VerticalAntimicrobialsRadioButton
      // 
      ExportOptions_VerticalAntimicrobialsRadioButton.AutoSize = true;
      ExportOptions_VerticalAntimicrobialsRadioButton.Location = new System.Drawing.Point(6, 42);
      ExportOptions_VerticalAntimicrobialsRadioButton.Name = "ExportOptions_VerticalAntimicrobialsRadioButton";
      ExportOptions_VerticalAntimicrobialsRadioButton.Size = new System.Drawing.Size(60, 17);
      ExportOptions_VerticalAntimicrobialsRadioButton.TabIndex = 1;
      ExportOptions_VerticalAntimicrobialsRadioButton.Text = "Vertical";
      ExportOptions_VerticalAntimicrobialsRadioButton.UseVisualStyleBackColor = true;
      // 
      // OutputFileTypeComboBox
      // 
      OutputFileTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      OutputFileTypeComboBox.FormattingEnabled = true;
      OutputFileTypeComboBox.Location = new System.Drawing.Point(596, 121);
      OutputFileTypeComboBox.Name = "OutputFileTypeComboBox";
      OutputFileTypeComboBox.Size = new System.Drawing.Size(113, 21);
      OutputFileTypeComboBox.TabIndex = 21;
      // 
      // ExportDatesPanel
      // 
      ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodEndDatePicker);
      ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodStartDatePicker);
      ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodEndDateLabel);
      ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodStartDateLabel);
      ExportDatesPanel.Location = new System.Drawing.Point(322, 657);
      ExportDatesPanel.Name = "ExportDatesPanel";
      ExportDatesPanel.Size = new System.Drawing.Size(523, 61);
      ExportDatesPanel.TabIndex = 19;
      // 
      // ExportDates_ReportPeriodEndDatePicker
      // 
      ExportDates_ReportPeriodEndDatePicker.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      ExportDates_ReportPeriodEndDatePicker.Format = DateTimePickerFormat.Short;
      ExportDates_ReportPeriodEndDatePicker.Location = new System.Drawing.Point(285, 31);
      ExportDates_ReportPeriodEndDatePicker.Name = "ExportDates_ReportPeriodEndDatePicker";
      ExportDates_ReportPeriodEndDatePicker.Size = new System.Drawing.Size(104, 20);
      ExportDates_ReportPeriodEndDatePicker.TabIndex = 3;
      // 
      // ExportDates_ReportPeriodStartDatePicker
      // 
      ExportDates_ReportPeriodStartDatePicker.Format = DateTimePickerFormat.Short;
      ExportDates_ReportPeriodStartDatePicker.Location = new System.Drawing.Point(3, 31);
      ExportDates_ReportPeriodStartDatePicker.Name = "ExportDates_ReportPeriodStartDatePicker";
      ExportDates_ReportPeriodStartDatePicker.Size = new System.Drawing.Size(104, 20);
      ExportDates_ReportPeriodStartDatePicker.TabIndex = 2;
      // 
      // ExportDates_ReportPeriodEndDateLabel
      // 
      ExportDates_ReportPeriodEndDateLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      ExportDates_ReportPeriodEndDateLabel.Location = new System.Drawing.Point(282, 5);
      ExportDates_ReportPeriodEndDateLabel.Name = "ExportDates_ReportPeriodEndDateLabel";
      ExportDates_ReportPeriodEndDateLabel.Size = new System.Drawing.Size(232, 23);
      ExportDates_ReportPeriodEndDateLabel.TabIndex = 1;
      ExportDates_ReportPeriodEndDateLabel.Text = "Reporting period end date";
      // 
      // ExportDates_ReportPeriodStartDateLabel
      // 
      ExportDates_ReportPeriodStartDateLabel.Location = new System.Drawing.Point(3, 5);
      ExportDates_ReportPeriodStartDateLabel.Name = "ExportDates_ReportPeriodStartDateLabel";
      ExportDates_ReportPeriodStartDateLabel.Size = new System.Drawing.Size(261, 23);
      ExportDates_ReportPeriodStartDateLabel.TabIndex = 0;
      ExportDates_ReportPeriodStartDateLabel.Text = "Reporting period start date";
      // 
      // ConfigureEncryptionSettingsButton
      // 
      ConfigureEncryptionSettingsButton.Enabled = false;
      ConfigureEncryptionSettingsButton.Location = new System.Drawing.Point(437, 118);
      ConfigureEncryptionSettingsButton.Name = "ConfigureEncryptionSettingsButton";
      ConfigureEncryptionSettingsButton.Size = new System.Drawing.Size(153, 23);
      ConfigureEncryptionSettingsButton.TabIndex = 18;
      ConfigureEncryptionSettingsButton.Text = "Configuration";
      ConfigureEncryptionSettingsButton.UseVisualStyleBackColor = true;
      ConfigureEncryptionSettingsButton.Click += ConfigureEncryptionSettingsButton_Click;
      // 
      // GlassOptionsPanel
      // 
      GlassOptionsPanel.Controls.Add(GLASS_ExportToDHIS2Checkbox);
      GlassOptionsPanel.Controls.Add(GLASS_UseDateFilterCheckbox);
      GlassOptionsPanel.Controls.Add(GLASS_DataSetLabel);
      GlassOptionsPanel.Controls.Add(GLASSDataSet);
      GlassOptionsPanel.Controls.Add(RISPanel);
      GlassOptionsPanel.Controls.Add(SamplesPanel);
      GlassOptionsPanel.Controls.Add(EnableSampleStatisticsCheckbox);
      GlassOptionsPanel.Controls.Add(EnableRISCheckbox);
      GlassOptionsPanel.Controls.Add(GLASS_DataYearLabel);
      GlassOptionsPanel.Controls.Add(DataYear);
      GlassOptionsPanel.Location = new System.Drawing.Point(3, 195);
      GlassOptionsPanel.Name = "GlassOptionsPanel";
      GlassOptionsPanel.Size = new System.Drawing.Size(706, 290);
      GlassOptionsPanel.TabIndex = 17;
      GlassOptionsPanel.Visible = false;
      // 
      // GLASS_ExportToDHIS2Checkbox
      // 
      GLASS_ExportToDHIS2Checkbox.AutoSize = true;
      GLASS_ExportToDHIS2Checkbox.Location = new System.Drawing.Point(284, 56);
      GLASS_ExportToDHIS2Checkbox.Name = "GLASS_ExportToDHIS2Checkbox";
      GLASS_ExportToDHIS2Checkbox.Size = new System.Drawing.Size(103, 17);
      GLASS_ExportToDHIS2Checkbox.TabIndex = 26;
      GLASS_ExportToDHIS2Checkbox.Text = "Export to DHIS2";
      GLASS_ExportToDHIS2Checkbox.UseVisualStyleBackColor = true;
      GLASS_ExportToDHIS2Checkbox.CheckedChanged += GLASS_ExportToDHIS2Checkbox_CheckedChanged;
      // 
      // GLASS_UseDateFilterCheckbox
      // 
      GLASS_UseDateFilterCheckbox.AutoSize = true;
      GLASS_UseDateFilterCheckbox.Checked = true;
      GLASS_UseDateFilterCheckbox.CheckState = CheckState.Checked;
      GLASS_UseDateFilterCheckbox.Location = new System.Drawing.Point(7, 56);
      GLASS_UseDateFilterCheckbox.Name = "GLASS_UseDateFilterCheckbox";
      GLASS_UseDateFilterCheckbox.Size = new System.Drawing.Size(100, 17);
      GLASS_UseDateFilterCheckbox.TabIndex = 25;
      GLASS_UseDateFilterCheckbox.Text = "Use a date filter";
      GLASS_UseDateFilterCheckbox.UseVisualStyleBackColor = true;
      // 
      // GLASS_DataSetLabel
      // 
      GLASS_DataSetLabel.AutoSize = true;
      GLASS_DataSetLabel.Location = new System.Drawing.Point(4, 33);
      GLASS_DataSetLabel.Name = "GLASS_DataSetLabel";
      GLASS_DataSetLabel.Size = new System.Drawing.Size(50, 13);
      GLASS_DataSetLabel.TabIndex = 24;
      GLASS_DataSetLabel.Text = "Data set:";
      // 
      // GLASSDataSet
      // 
      GLASSDataSet.DropDownStyle = ComboBoxStyle.DropDownList;
      GLASSDataSet.FormattingEnabled = true;
      GLASSDataSet.Location = new System.Drawing.Point(126, 32);
      GLASSDataSet.Name = "GLASSDataSet";
      GLASSDataSet.Size = new System.Drawing.Size(151, 21);
      GLASSDataSet.TabIndex = 23;
      GLASSDataSet.SelectedValueChanged += GlassOptionChanged;
      // 
      // RISPanel
      // 
      RISPanel.Controls.Add(RIS_Pharyngeal);
      RISPanel.Controls.Add(RIS_LowerRespiratoryTract);
      RISPanel.Controls.Add(RIS_CSF);
      RISPanel.Controls.Add(RIS_Anorectal);
      RISPanel.Controls.Add(RISFileNameTextBox);
      RISPanel.Controls.Add(RIS_Urine);
      RISPanel.Controls.Add(RIS_Stool);
      RISPanel.Controls.Add(RIS_Urogenital);
      RISPanel.Controls.Add(BrowseRISFile);
      RISPanel.Controls.Add(RIS_Blood);
      RISPanel.Location = new System.Drawing.Point(3, 103);
      RISPanel.Name = "RISPanel";
      RISPanel.Size = new System.Drawing.Size(694, 79);
      RISPanel.TabIndex = 22;
      // 
      // RIS_Pharyngeal
      // 
      RIS_Pharyngeal.AutoSize = true;
      RIS_Pharyngeal.Checked = true;
      RIS_Pharyngeal.CheckState = CheckState.Checked;
      RIS_Pharyngeal.Location = new System.Drawing.Point(4, 53);
      RIS_Pharyngeal.Name = "RIS_Pharyngeal";
      RIS_Pharyngeal.Size = new System.Drawing.Size(79, 17);
      RIS_Pharyngeal.TabIndex = 21;
      RIS_Pharyngeal.Text = "Pharyngeal";
      RIS_Pharyngeal.UseVisualStyleBackColor = true;
      // 
      // RIS_LowerRespiratoryTract
      // 
      RIS_LowerRespiratoryTract.AutoSize = true;
      RIS_LowerRespiratoryTract.Checked = true;
      RIS_LowerRespiratoryTract.CheckState = CheckState.Checked;
      RIS_LowerRespiratoryTract.Location = new System.Drawing.Point(459, 31);
      RIS_LowerRespiratoryTract.Name = "RIS_LowerRespiratoryTract";
      RIS_LowerRespiratoryTract.Size = new System.Drawing.Size(130, 17);
      RIS_LowerRespiratoryTract.TabIndex = 20;
      RIS_LowerRespiratoryTract.Text = "Lower respiratory tract";
      RIS_LowerRespiratoryTract.UseVisualStyleBackColor = true;
      // 
      // RIS_CSF
      // 
      RIS_CSF.AutoSize = true;
      RIS_CSF.Checked = true;
      RIS_CSF.CheckState = CheckState.Checked;
      RIS_CSF.Location = new System.Drawing.Point(252, 31);
      RIS_CSF.Name = "RIS_CSF";
      RIS_CSF.Size = new System.Drawing.Size(112, 17);
      RIS_CSF.TabIndex = 19;
      RIS_CSF.Text = "Cerebrospinal fluid";
      RIS_CSF.UseVisualStyleBackColor = true;
      // 
      // RIS_Anorectal
      // 
      RIS_Anorectal.AutoSize = true;
      RIS_Anorectal.Checked = true;
      RIS_Anorectal.CheckState = CheckState.Checked;
      RIS_Anorectal.Location = new System.Drawing.Point(4, 31);
      RIS_Anorectal.Name = "RIS_Anorectal";
      RIS_Anorectal.Size = new System.Drawing.Size(71, 17);
      RIS_Anorectal.TabIndex = 17;
      RIS_Anorectal.Text = "Anorectal";
      RIS_Anorectal.UseVisualStyleBackColor = true;
      // 
      // RISFileNameTextBox
      // 
      RISFileNameTextBox.Location = new System.Drawing.Point(5, 5);
      RISFileNameTextBox.Name = "RISFileNameTextBox";
      RISFileNameTextBox.Size = new System.Drawing.Size(567, 20);
      RISFileNameTextBox.TabIndex = 15;
      // 
      // RIS_Urine
      // 
      RIS_Urine.AutoSize = true;
      RIS_Urine.Checked = true;
      RIS_Urine.CheckState = CheckState.Checked;
      RIS_Urine.Location = new System.Drawing.Point(252, 53);
      RIS_Urine.Name = "RIS_Urine";
      RIS_Urine.Size = new System.Drawing.Size(51, 17);
      RIS_Urine.TabIndex = 23;
      RIS_Urine.Text = "Urine";
      RIS_Urine.UseVisualStyleBackColor = true;
      // 
      // RIS_Stool
      // 
      RIS_Stool.AutoSize = true;
      RIS_Stool.Checked = true;
      RIS_Stool.CheckState = CheckState.Checked;
      RIS_Stool.Location = new System.Drawing.Point(119, 53);
      RIS_Stool.Name = "RIS_Stool";
      RIS_Stool.Size = new System.Drawing.Size(50, 17);
      RIS_Stool.TabIndex = 22;
      RIS_Stool.Text = "Stool";
      RIS_Stool.UseVisualStyleBackColor = true;
      // 
      // RIS_Urogenital
      // 
      RIS_Urogenital.AutoSize = true;
      RIS_Urogenital.Checked = true;
      RIS_Urogenital.CheckState = CheckState.Checked;
      RIS_Urogenital.Location = new System.Drawing.Point(459, 53);
      RIS_Urogenital.Name = "RIS_Urogenital";
      RIS_Urogenital.Size = new System.Drawing.Size(74, 17);
      RIS_Urogenital.TabIndex = 24;
      RIS_Urogenital.Text = "Urogenital";
      RIS_Urogenital.UseVisualStyleBackColor = true;
      // 
      // BrowseRISFile
      // 
      BrowseRISFile.BackColor = SystemColors.Control;
      BrowseRISFile.Cursor = Cursors.Default;
      BrowseRISFile.Font = this.Font;
      BrowseRISFile.ForeColor = SystemColors.ControlText;
      BrowseRISFile.Location = new System.Drawing.Point(578, 3);
      BrowseRISFile.Name = "BrowseRISFile";
      BrowseRISFile.RightToLeft = RightToLeft.No;
      BrowseRISFile.Size = new System.Drawing.Size(113, 23);
      BrowseRISFile.TabIndex = 16;
      BrowseRISFile.Text = "&Browse";
      BrowseRISFile.UseVisualStyleBackColor = true;
      BrowseRISFile.Click += BrowseForRisFile;
      // 
      // RIS_Blood
      // 
      RIS_Blood.AutoSize = true;
      RIS_Blood.Checked = true;
      RIS_Blood.CheckState = CheckState.Checked;
      RIS_Blood.Location = new System.Drawing.Point(119, 31);
      RIS_Blood.Name = "RIS_Blood";
      RIS_Blood.Size = new System.Drawing.Size(53, 17);
      RIS_Blood.TabIndex = 18;
      RIS_Blood.Text = "Blood";
      RIS_Blood.UseVisualStyleBackColor = true;
      // 
      // SamplesPanel
      // 
      SamplesPanel.Controls.Add(SamplePharyngeal);
      SamplesPanel.Controls.Add(SampleLowerResp);
      SamplesPanel.Controls.Add(SampleCSF);
      SamplesPanel.Controls.Add(SampleAnorectal);
      SamplesPanel.Controls.Add(BrowseSamplesFile);
      SamplesPanel.Controls.Add(SampleStool);
      SamplesPanel.Controls.Add(SamplesFileNameTextBox);
      SamplesPanel.Controls.Add(SampleBlood);
      SamplesPanel.Controls.Add(SampleUrine);
      SamplesPanel.Controls.Add(SampleUrogenital);
      SamplesPanel.Location = new System.Drawing.Point(3, 209);
      SamplesPanel.Name = "SamplesPanel";
      SamplesPanel.Size = new System.Drawing.Size(694, 75);
      SamplesPanel.TabIndex = 21;
      // 
      // SamplePharyngeal
      // 
      SamplePharyngeal.AutoSize = true;
      SamplePharyngeal.Checked = true;
      SamplePharyngeal.CheckState = CheckState.Checked;
      SamplePharyngeal.Location = new System.Drawing.Point(4, 52);
      SamplePharyngeal.Name = "SamplePharyngeal";
      SamplePharyngeal.Size = new System.Drawing.Size(79, 17);
      SamplePharyngeal.TabIndex = 25;
      SamplePharyngeal.Text = "Pharyngeal";
      SamplePharyngeal.UseVisualStyleBackColor = true;
      // 
      // SampleLowerResp
      // 
      SampleLowerResp.AutoSize = true;
      SampleLowerResp.Checked = true;
      SampleLowerResp.CheckState = CheckState.Checked;
      SampleLowerResp.Location = new System.Drawing.Point(459, 29);
      SampleLowerResp.Name = "SampleLowerResp";
      SampleLowerResp.Size = new System.Drawing.Size(130, 17);
      SampleLowerResp.TabIndex = 24;
      SampleLowerResp.Text = "Lower respiratory tract";
      SampleLowerResp.UseVisualStyleBackColor = true;
      // 
      // SampleCSF
      // 
      SampleCSF.AutoSize = true;
      SampleCSF.Checked = true;
      SampleCSF.CheckState = CheckState.Checked;
      SampleCSF.Location = new System.Drawing.Point(252, 29);
      SampleCSF.Name = "SampleCSF";
      SampleCSF.Size = new System.Drawing.Size(112, 17);
      SampleCSF.TabIndex = 23;
      SampleCSF.Text = "Cerebrospinal fluid";
      SampleCSF.UseVisualStyleBackColor = true;
      // 
      // SampleAnorectal
      // 
      SampleAnorectal.AutoSize = true;
      SampleAnorectal.Checked = true;
      SampleAnorectal.CheckState = CheckState.Checked;
      SampleAnorectal.Location = new System.Drawing.Point(4, 29);
      SampleAnorectal.Name = "SampleAnorectal";
      SampleAnorectal.Size = new System.Drawing.Size(71, 17);
      SampleAnorectal.TabIndex = 21;
      SampleAnorectal.Text = "Anorectal";
      SampleAnorectal.UseVisualStyleBackColor = true;
      // 
      // BrowseSamplesFile
      // 
      BrowseSamplesFile.BackColor = SystemColors.Control;
      BrowseSamplesFile.Cursor = Cursors.Default;
      BrowseSamplesFile.Font = this.Font;
      BrowseSamplesFile.ForeColor = SystemColors.ControlText;
      BrowseSamplesFile.Location = new System.Drawing.Point(578, 1);
      BrowseSamplesFile.Name = "BrowseSamplesFile";
      BrowseSamplesFile.RightToLeft = RightToLeft.No;
      BrowseSamplesFile.Size = new System.Drawing.Size(113, 23);
      BrowseSamplesFile.TabIndex = 20;
      BrowseSamplesFile.Text = "&Browse";
      BrowseSamplesFile.UseVisualStyleBackColor = true;
      BrowseSamplesFile.Click += BrowseForSamplesFile;
      // 
      // SampleStool
      // 
      SampleStool.AutoSize = true;
      SampleStool.Checked = true;
      SampleStool.CheckState = CheckState.Checked;
      SampleStool.Location = new System.Drawing.Point(119, 52);
      SampleStool.Name = "SampleStool";
      SampleStool.Size = new System.Drawing.Size(50, 17);
      SampleStool.TabIndex = 26;
      SampleStool.Text = "Stool";
      SampleStool.UseVisualStyleBackColor = true;
      // 
      // SamplesFileNameTextBox
      // 
      SamplesFileNameTextBox.Location = new System.Drawing.Point(5, 3);
      SamplesFileNameTextBox.Name = "SamplesFileNameTextBox";
      SamplesFileNameTextBox.Size = new System.Drawing.Size(567, 20);
      SamplesFileNameTextBox.TabIndex = 19;
      // 
      // SampleBlood
      // 
      SampleBlood.AutoSize = true;
      SampleBlood.Checked = true;
      SampleBlood.CheckState = CheckState.Checked;
      SampleBlood.Location = new System.Drawing.Point(119, 29);
      SampleBlood.Name = "SampleBlood";
      SampleBlood.Size = new System.Drawing.Size(53, 17);
      SampleBlood.TabIndex = 22;
      SampleBlood.Text = "Blood";
      SampleBlood.UseVisualStyleBackColor = true;
      // 
      // SampleUrine
      // 
      SampleUrine.AutoSize = true;
      SampleUrine.Checked = true;
      SampleUrine.CheckState = CheckState.Checked;
      SampleUrine.Location = new System.Drawing.Point(252, 52);
      SampleUrine.Name = "SampleUrine";
      SampleUrine.Size = new System.Drawing.Size(51, 17);
      SampleUrine.TabIndex = 27;
      SampleUrine.Text = "Urine";
      SampleUrine.UseVisualStyleBackColor = true;
      // 
      // SampleUrogenital
      // 
      SampleUrogenital.AutoSize = true;
      SampleUrogenital.Checked = true;
      SampleUrogenital.CheckState = CheckState.Checked;
      SampleUrogenital.Location = new System.Drawing.Point(459, 52);
      SampleUrogenital.Name = "SampleUrogenital";
      SampleUrogenital.Size = new System.Drawing.Size(74, 17);
      SampleUrogenital.TabIndex = 28;
      SampleUrogenital.Text = "Urogenital";
      SampleUrogenital.UseVisualStyleBackColor = true;
      // 
      // EnableSampleStatisticsCheckbox
      // 
      EnableSampleStatisticsCheckbox.AutoSize = true;
      EnableSampleStatisticsCheckbox.Checked = true;
      EnableSampleStatisticsCheckbox.CheckState = CheckState.Checked;
      EnableSampleStatisticsCheckbox.Location = new System.Drawing.Point(5, 187);
      EnableSampleStatisticsCheckbox.Name = "EnableSampleStatisticsCheckbox";
      EnableSampleStatisticsCheckbox.Size = new System.Drawing.Size(104, 17);
      EnableSampleStatisticsCheckbox.TabIndex = 18;
      EnableSampleStatisticsCheckbox.Text = "Sample statistics";
      EnableSampleStatisticsCheckbox.UseVisualStyleBackColor = true;
      EnableSampleStatisticsCheckbox.CheckedChanged += ToggleSamplesPanel;
      // 
      // EnableRISCheckbox
      // 
      EnableRISCheckbox.AutoSize = true;
      EnableRISCheckbox.Checked = true;
      EnableRISCheckbox.CheckState = CheckState.Checked;
      EnableRISCheckbox.Location = new System.Drawing.Point(7, 79);
      EnableRISCheckbox.Name = "EnableRISCheckbox";
      EnableRISCheckbox.Size = new System.Drawing.Size(87, 17);
      EnableRISCheckbox.TabIndex = 17;
      EnableRISCheckbox.Text = "RIS statistics";
      EnableRISCheckbox.UseVisualStyleBackColor = true;
      EnableRISCheckbox.CheckedChanged += ToggleRISPanel;
      // 
      // GLASS_DataYearLabel
      // 
      GLASS_DataYearLabel.AutoSize = true;
      GLASS_DataYearLabel.Location = new System.Drawing.Point(4, 7);
      GLASS_DataYearLabel.Name = "GLASS_DataYearLabel";
      GLASS_DataYearLabel.Size = new System.Drawing.Size(56, 13);
      GLASS_DataYearLabel.TabIndex = 5;
      GLASS_DataYearLabel.Text = "Data year:";
      // 
      // DataYear
      // 
      DataYear.AutoCompleteMode = AutoCompleteMode.Suggest;
      DataYear.AutoCompleteSource = AutoCompleteSource.ListItems;
      DataYear.DropDownStyle = ComboBoxStyle.DropDownList;
      DataYear.FormattingEnabled = true;
      DataYear.Location = new System.Drawing.Point(126, 5);
      DataYear.Name = "DataYear";
      DataYear.Size = new System.Drawing.Size(151, 21);
      DataYear.TabIndex = 4;
      DataYear.SelectedValueChanged += GlassOptionChanged;
      // 
      // DalmeRix_Panel
      // 
      DalmeRix_Panel.Controls.Add(DalmeRixFacilityCodeOverrideTextBox);
      DalmeRix_Panel.Controls.Add(DalmeRixFacilityCodeOverrideLabel);
      DalmeRix_Panel.Controls.Add(HashDalmeRixSpecimenNumber);
      DalmeRix_Panel.Controls.Add(UseDalmeRixDateRangeCheckbox);
      DalmeRix_Panel.Controls.Add(HashDalmeRixPatientID);
      DalmeRix_Panel.Controls.Add(DalmeRix_DatePanel);
      DalmeRix_Panel.Location = new System.Drawing.Point(3, 631);
      DalmeRix_Panel.Name = "DalmeRix_Panel";
      DalmeRix_Panel.Size = new System.Drawing.Size(313, 156);
      DalmeRix_Panel.TabIndex = 17;
      DalmeRix_Panel.Visible = false;
      // 
      // DalmeRixFacilityCodeOverrideTextBox
      // 
      DalmeRixFacilityCodeOverrideTextBox.Location = new System.Drawing.Point(169, 49);
      DalmeRixFacilityCodeOverrideTextBox.MaxLength = 5;
      DalmeRixFacilityCodeOverrideTextBox.Name = "DalmeRixFacilityCodeOverrideTextBox";
      DalmeRixFacilityCodeOverrideTextBox.Size = new System.Drawing.Size(106, 20);
      DalmeRixFacilityCodeOverrideTextBox.TabIndex = 3;
      // 
      // DalmeRixFacilityCodeOverrideLabel
      // 
      DalmeRixFacilityCodeOverrideLabel.AutoSize = true;
      DalmeRixFacilityCodeOverrideLabel.Location = new System.Drawing.Point(3, 52);
      DalmeRixFacilityCodeOverrideLabel.Name = "DalmeRixFacilityCodeOverrideLabel";
      DalmeRixFacilityCodeOverrideLabel.Size = new System.Drawing.Size(107, 13);
      DalmeRixFacilityCodeOverrideLabel.TabIndex = 9;
      DalmeRixFacilityCodeOverrideLabel.Text = "Facility code override";
      // 
      // HashDalmeRixSpecimenNumber
      // 
      HashDalmeRixSpecimenNumber.AutoSize = true;
      HashDalmeRixSpecimenNumber.Checked = true;
      HashDalmeRixSpecimenNumber.CheckState = CheckState.Checked;
      HashDalmeRixSpecimenNumber.Location = new System.Drawing.Point(3, 26);
      HashDalmeRixSpecimenNumber.Name = "HashDalmeRixSpecimenNumber";
      HashDalmeRixSpecimenNumber.Size = new System.Drawing.Size(148, 17);
      HashDalmeRixSpecimenNumber.TabIndex = 2;
      HashDalmeRixSpecimenNumber.Text = "Encrypt specimen number";
      HashDalmeRixSpecimenNumber.UseVisualStyleBackColor = true;
      // 
      // UseDalmeRixDateRangeCheckbox
      // 
      UseDalmeRixDateRangeCheckbox.AutoSize = true;
      UseDalmeRixDateRangeCheckbox.Location = new System.Drawing.Point(3, 73);
      UseDalmeRixDateRangeCheckbox.Name = "UseDalmeRixDateRangeCheckbox";
      UseDalmeRixDateRangeCheckbox.Size = new System.Drawing.Size(100, 17);
      UseDalmeRixDateRangeCheckbox.TabIndex = 4;
      UseDalmeRixDateRangeCheckbox.Text = "Use a date filter";
      UseDalmeRixDateRangeCheckbox.UseVisualStyleBackColor = true;
      UseDalmeRixDateRangeCheckbox.CheckedChanged += UseDalmeRixDateRangeCheckbox_CheckedChanged;
      // 
      // HashDalmeRixPatientID
      // 
      HashDalmeRixPatientID.BackColor = SystemColors.Control;
      HashDalmeRixPatientID.Checked = true;
      HashDalmeRixPatientID.CheckState = CheckState.Checked;
      HashDalmeRixPatientID.Cursor = Cursors.Default;
      HashDalmeRixPatientID.Font = this.Font;
      HashDalmeRixPatientID.ForeColor = SystemColors.ControlText;
      HashDalmeRixPatientID.Location = new System.Drawing.Point(3, 4);
      HashDalmeRixPatientID.Name = "HashDalmeRixPatientID";
      HashDalmeRixPatientID.RightToLeft = RightToLeft.No;
      HashDalmeRixPatientID.Size = new System.Drawing.Size(189, 16);
      HashDalmeRixPatientID.TabIndex = 1;
      HashDalmeRixPatientID.Text = "Encrypt identification number";
      HashDalmeRixPatientID.UseVisualStyleBackColor = true;
      // 
      // DalmeRix_DatePanel
      // 
      DalmeRix_DatePanel.Controls.Add(DalmeRix_YearLabel);
      DalmeRix_DatePanel.Controls.Add(DalmeRix_Month);
      DalmeRix_DatePanel.Controls.Add(DalmeRix_MonthLabel);
      DalmeRix_DatePanel.Controls.Add(DalmeRix_Year);
      DalmeRix_DatePanel.Enabled = false;
      DalmeRix_DatePanel.Location = new System.Drawing.Point(3, 96);
      DalmeRix_DatePanel.Name = "DalmeRix_DatePanel";
      DalmeRix_DatePanel.Size = new System.Drawing.Size(307, 56);
      DalmeRix_DatePanel.TabIndex = 5;
      // 
      // DalmeRix_YearLabel
      // 
      DalmeRix_YearLabel.AutoSize = true;
      DalmeRix_YearLabel.Location = new System.Drawing.Point(3, 33);
      DalmeRix_YearLabel.Name = "DalmeRix_YearLabel";
      DalmeRix_YearLabel.Size = new System.Drawing.Size(29, 13);
      DalmeRix_YearLabel.TabIndex = 3;
      DalmeRix_YearLabel.Text = "Year";
      // 
      // DalmeRix_Month
      // 
      DalmeRix_Month.AutoCompleteMode = AutoCompleteMode.Suggest;
      DalmeRix_Month.AutoCompleteSource = AutoCompleteSource.ListItems;
      DalmeRix_Month.DropDownStyle = ComboBoxStyle.DropDownList;
      DalmeRix_Month.FormattingEnabled = true;
      DalmeRix_Month.Location = new System.Drawing.Point(96, 3);
      DalmeRix_Month.Name = "DalmeRix_Month";
      DalmeRix_Month.Size = new System.Drawing.Size(176, 21);
      DalmeRix_Month.TabIndex = 0;
      // 
      // DalmeRix_MonthLabel
      // 
      DalmeRix_MonthLabel.AutoSize = true;
      DalmeRix_MonthLabel.Location = new System.Drawing.Point(3, 6);
      DalmeRix_MonthLabel.Name = "DalmeRix_MonthLabel";
      DalmeRix_MonthLabel.Size = new System.Drawing.Size(37, 13);
      DalmeRix_MonthLabel.TabIndex = 1;
      DalmeRix_MonthLabel.Text = "Month";
      // 
      // DalmeRix_Year
      // 
      DalmeRix_Year.AutoCompleteMode = AutoCompleteMode.Suggest;
      DalmeRix_Year.AutoCompleteSource = AutoCompleteSource.ListItems;
      DalmeRix_Year.DropDownStyle = ComboBoxStyle.DropDownList;
      DalmeRix_Year.FormattingEnabled = true;
      DalmeRix_Year.Location = new System.Drawing.Point(96, 30);
      DalmeRix_Year.Name = "DalmeRix_Year";
      DalmeRix_Year.Size = new System.Drawing.Size(176, 21);
      DalmeRix_Year.TabIndex = 1;
      // 
      // EARSNetDataSourceTextBox
      // 
      EARSNetDataSourceTextBox.AcceptsReturn = true;
      EARSNetDataSourceTextBox.BackColor = SystemColors.Window;
      EARSNetDataSourceTextBox.Cursor = Cursors.IBeam;
      EARSNetDataSourceTextBox.Font = this.Font;
      EARSNetDataSourceTextBox.ForeColor = SystemColors.WindowText;
      EARSNetDataSourceTextBox.Location = new System.Drawing.Point(287, 148);
      EARSNetDataSourceTextBox.MaxLength = 0;
      EARSNetDataSourceTextBox.Name = "EARSNetDataSourceTextBox";
      EARSNetDataSourceTextBox.RightToLeft = RightToLeft.No;
      EARSNetDataSourceTextBox.Size = new System.Drawing.Size(153, 20);
      EARSNetDataSourceTextBox.TabIndex = 12;
      EARSNetDataSourceTextBox.Text = "EARSNetDataSourceTextBox";
      EARSNetDataSourceTextBox.Visible = false;
      // 
      // EncryptPatientInformationCheckbox
      // 
      EncryptPatientInformationCheckbox.BackColor = SystemColors.Control;
      EncryptPatientInformationCheckbox.Cursor = Cursors.Default;
      EncryptPatientInformationCheckbox.Font = this.Font;
      EncryptPatientInformationCheckbox.ForeColor = SystemColors.ControlText;
      EncryptPatientInformationCheckbox.Location = new System.Drawing.Point(8, 118);
      EncryptPatientInformationCheckbox.Name = "EncryptPatientInformationCheckbox";
      EncryptPatientInformationCheckbox.RightToLeft = RightToLeft.No;
      EncryptPatientInformationCheckbox.Size = new System.Drawing.Size(273, 25);
      EncryptPatientInformationCheckbox.TabIndex = 13;
      EncryptPatientInformationCheckbox.Text = "&Encrypt patient information";
      EncryptPatientInformationCheckbox.UseVisualStyleBackColor = true;
      EncryptPatientInformationCheckbox.CheckedChanged += EncryptPatientInformationCheckbox_CheckedChanged;
      // 
      // CombineFileFormatComboBox
      // 
      CombineFileFormatComboBox.AutoCompleteMode = AutoCompleteMode.Suggest;
      CombineFileFormatComboBox.AutoCompleteSource = AutoCompleteSource.ListItems;
      CombineFileFormatComboBox.BackColor = SystemColors.Window;
      CombineFileFormatComboBox.Cursor = Cursors.Default;
      CombineFileFormatComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
      CombineFileFormatComboBox.Font = this.Font;
      CombineFileFormatComboBox.ForeColor = SystemColors.WindowText;
      CombineFileFormatComboBox.Location = new System.Drawing.Point(129, 14);
      CombineFileFormatComboBox.Name = "CombineFileFormatComboBox";
      CombineFileFormatComboBox.RightToLeft = RightToLeft.No;
      CombineFileFormatComboBox.Size = new System.Drawing.Size(397, 21);
      CombineFileFormatComboBox.TabIndex = 10;
      CombineFileFormatComboBox.SelectedIndexChanged += CombineFileFormatComboBox_SelectedIndexChanged;
      // 
      // BrowseFilesButton
      // 
      BrowseFilesButton.BackColor = SystemColors.Control;
      BrowseFilesButton.Cursor = Cursors.Default;
      BrowseFilesButton.Font = this.Font;
      BrowseFilesButton.ForeColor = SystemColors.ControlText;
      BrowseFilesButton.Location = new System.Drawing.Point(596, 91);
      BrowseFilesButton.Name = "BrowseFilesButton";
      BrowseFilesButton.RightToLeft = RightToLeft.No;
      BrowseFilesButton.Size = new System.Drawing.Size(113, 23);
      BrowseFilesButton.TabIndex = 8;
      BrowseFilesButton.Text = "&Browse";
      BrowseFilesButton.UseVisualStyleBackColor = true;
      BrowseFilesButton.Click += BrowseFilesButton_Click;
      // 
      // OutputFile1TextBox
      // 
      OutputFile1TextBox.AcceptsReturn = true;
      OutputFile1TextBox.BackColor = SystemColors.Window;
      OutputFile1TextBox.Cursor = Cursors.IBeam;
      OutputFile1TextBox.Font = this.Font;
      OutputFile1TextBox.ForeColor = SystemColors.WindowText;
      OutputFile1TextBox.Location = new System.Drawing.Point(8, 92);
      OutputFile1TextBox.MaxLength = 0;
      OutputFile1TextBox.Name = "OutputFile1TextBox";
      OutputFile1TextBox.RightToLeft = RightToLeft.No;
      OutputFile1TextBox.Size = new System.Drawing.Size(582, 20);
      OutputFile1TextBox.TabIndex = 7;
      OutputFile1TextBox.Text = "txtOutputFile";
      // 
      // EARSNetDataSourceLabel
      // 
      EARSNetDataSourceLabel.BackColor = SystemColors.Control;
      EARSNetDataSourceLabel.Cursor = Cursors.Default;
      EARSNetDataSourceLabel.Font = this.Font;
      EARSNetDataSourceLabel.ForeColor = SystemColors.ControlText;
      EARSNetDataSourceLabel.Location = new System.Drawing.Point(5, 151);
      EARSNetDataSourceLabel.Name = "EARSNetDataSourceLabel";
      EARSNetDataSourceLabel.RightToLeft = RightToLeft.No;
      EARSNetDataSourceLabel.Size = new System.Drawing.Size(276, 16);
      EARSNetDataSourceLabel.TabIndex = 11;
      EARSNetDataSourceLabel.Text = "EARS-Net/CAESAR DataSource";
      EARSNetDataSourceLabel.Visible = false;
      // 
      // SaveAsTypeLabel
      // 
      SaveAsTypeLabel.BackColor = SystemColors.Control;
      SaveAsTypeLabel.Cursor = Cursors.Default;
      SaveAsTypeLabel.Font = this.Font;
      SaveAsTypeLabel.ForeColor = SystemColors.ControlText;
      SaveAsTypeLabel.Location = new System.Drawing.Point(7, 18);
      SaveAsTypeLabel.Name = "SaveAsTypeLabel";
      SaveAsTypeLabel.RightToLeft = RightToLeft.No;
      SaveAsTypeLabel.Size = new System.Drawing.Size(121, 20);
      SaveAsTypeLabel.TabIndex = 9;
      SaveAsTypeLabel.Text = "Save as &type:";
      // 
      // NewDataFileLabel
      // 
      NewDataFileLabel.BackColor = SystemColors.Control;
      NewDataFileLabel.Cursor = Cursors.Default;
      NewDataFileLabel.Font = this.Font;
      NewDataFileLabel.ForeColor = SystemColors.ControlText;
      NewDataFileLabel.Location = new System.Drawing.Point(12, 74);
      NewDataFileLabel.Name = "NewDataFileLabel";
      NewDataFileLabel.RightToLeft = RightToLeft.No;
      NewDataFileLabel.Size = new System.Drawing.Size(153, 16);
      NewDataFileLabel.TabIndex = 6;
      NewDataFileLabel.Text = "&New data file";
      // 
      // DataFilesGroupBox
      // 
      DataFilesGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
      DataFilesGroupBox.BackColor = SystemColors.Control;
      DataFilesGroupBox.Controls.Add(lstInputFiles);
      DataFilesGroupBox.Controls.Add(SelectFilesButton);
      DataFilesGroupBox.Font = this.Font;
      DataFilesGroupBox.ForeColor = SystemColors.ControlText;
      DataFilesGroupBox.Location = new System.Drawing.Point(8, 48);
      DataFilesGroupBox.Name = "DataFilesGroupBox";
      DataFilesGroupBox.Padding = new Padding(0);
      DataFilesGroupBox.RightToLeft = RightToLeft.No;
      DataFilesGroupBox.Size = new System.Drawing.Size(257, 359);
      DataFilesGroupBox.TabIndex = 2;
      DataFilesGroupBox.TabStop = false;
      // 
      // lstInputFiles
      // 
      lstInputFiles.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      lstInputFiles.BackColor = SystemColors.Window;
      lstInputFiles.BorderStyle = BorderStyle.FixedSingle;
      lstInputFiles.Cursor = Cursors.Default;
      lstInputFiles.Font = this.Font;
      lstInputFiles.ForeColor = SystemColors.WindowText;
      lstInputFiles.Location = new System.Drawing.Point(3, 38);
      lstInputFiles.Name = "lstInputFiles";
      lstInputFiles.RightToLeft = RightToLeft.No;
      lstInputFiles.SelectionMode = SelectionMode.None;
      lstInputFiles.Size = new System.Drawing.Size(251, 301);
      lstInputFiles.TabIndex = 4;
      // 
      // SelectFilesButton
      // 
      SelectFilesButton.BackColor = SystemColors.Control;
      SelectFilesButton.Cursor = Cursors.Default;
      SelectFilesButton.Font = this.Font;
      SelectFilesButton.ForeColor = SystemColors.ControlText;
      SelectFilesButton.Location = new System.Drawing.Point(3, 13);
      SelectFilesButton.Name = "SelectFilesButton";
      SelectFilesButton.RightToLeft = RightToLeft.No;
      SelectFilesButton.Size = new System.Drawing.Size(251, 23);
      SelectFilesButton.TabIndex = 3;
      SelectFilesButton.Text = "&Select data files";
      SelectFilesButton.UseVisualStyleBackColor = true;
      SelectFilesButton.Click += SelectFilesButton_Click;
      // 
      // Cancel_Button
      // 
      Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
      Cancel_Button.BackColor = SystemColors.Control;
      Cancel_Button.Cursor = Cursors.Default;
      Cancel_Button.DialogResult = DialogResult.Cancel;
      Cancel_Button.Font = this.Font;
      Cancel_Button.ForeColor = SystemColors.ControlText;
      Cancel_Button.Location = new System.Drawing.Point(874, 412);
      Cancel_Button.Name = "Cancel_Button";
      Cancel_Button.RightToLeft = RightToLeft.No;
      Cancel_Button.Size = new System.Drawing.Size(113, 23);
      Cancel_Button.TabIndex = 17;
      Cancel_Button.Text = "E&xit";
      Cancel_Button.UseVisualStyleBackColor = true;
      Cancel_Button.Click += Cancel_Button_Click;
      // 
      // MergeDataFilesButton
      // 
      MergeDataFilesButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
      MergeDataFilesButton.BackColor = SystemColors.Control;
      MergeDataFilesButton.Cursor = Cursors.Default;
      MergeDataFilesButton.Enabled = false;
      MergeDataFilesButton.Font = this.Font;
      MergeDataFilesButton.ForeColor = SystemColors.ControlText;
      MergeDataFilesButton.Location = new System.Drawing.Point(754, 412);
      MergeDataFilesButton.Name = "MergeDataFilesButton";
      MergeDataFilesButton.RightToLeft = RightToLeft.No;
      MergeDataFilesButton.Size = new System.Drawing.Size(113, 23);
      MergeDataFilesButton.TabIndex = 16;
      MergeDataFilesButton.Text = "C&ombine";
      MergeDataFilesButton.UseVisualStyleBackColor = true;
      MergeDataFilesButton.Click += MergeDataFilesButton_Click;
      // 
      // IndicateFormatLabel
      // 
      IndicateFormatLabel.BackColor = SystemColors.Control;
      IndicateFormatLabel.Cursor = Cursors.Default;
      IndicateFormatLabel.Font = this.Font;
      IndicateFormatLabel.ForeColor = SystemColors.ControlText;
      IndicateFormatLabel.Location = new System.Drawing.Point(16, 30);
      IndicateFormatLabel.Name = "IndicateFormatLabel";
      IndicateFormatLabel.RightToLeft = RightToLeft.No;
      IndicateFormatLabel.Size = new System.Drawing.Size(409, 16);
      IndicateFormatLabel.TabIndex = 1;
      IndicateFormatLabel.Text = "Indicate the format for the new data file.";
      // 
      // SelectDataFileLabel
      // 
      SelectDataFileLabel.BackColor = SystemColors.Control;
      SelectDataFileLabel.Cursor = Cursors.Default;
      SelectDataFileLabel.Font = this.Font;
      SelectDataFileLabel.ForeColor = SystemColors.ControlText;
      SelectDataFileLabel.Location = new System.Drawing.Point(15, 7);
      SelectDataFileLabel.Name = "SelectDataFileLabel";
      SelectDataFileLabel.RightToLeft = RightToLeft.No;
      SelectDataFileLabel.Size = new System.Drawing.Size(421, 16);
      SelectDataFileLabel.TabIndex = 0;
      SelectDataFileLabel.Text = "Select the CALNEVIO data files to combine.";
      // 
      // SummaryProgressMessageLabel
      // 
      SummaryProgressMessageLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      SummaryProgressMessageLabel.BackColor = SystemColors.Control;
      SummaryProgressMessageLabel.Cursor = Cursors.Default;
      SummaryProgressMessageLabel.Font = this.Font;
      SummaryProgressMessageLabel.ForeColor = SystemColors.ControlText;
      SummaryProgressMessageLabel.Location = new System.Drawing.Point(13, 407);
      SummaryProgressMessageLabel.Name = "SummaryProgressMessageLabel";
      SummaryProgressMessageLabel.RightToLeft = RightToLeft.No;
      SummaryProgressMessageLabel.Size = new System.Drawing.Size(724, 16);
      SummaryProgressMessageLabel.TabIndex = 14;
      SummaryProgressMessageLabel.Text = "Data file";
      // 
      // NumberOfRecordsLabel
      // 
      NumberOfRecordsLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      NumberOfRecordsLabel.BackColor = SystemColors.Control;
      NumberOfRecordsLabel.Cursor = Cursors.Default;
      NumberOfRecordsLabel.Font = this.Font;
      NumberOfRecordsLabel.ForeColor = SystemColors.ControlText;
      NumberOfRecordsLabel.Location = new System.Drawing.Point(13, 426);
      NumberOfRecordsLabel.Name = "NumberOfRecordsLabel";
      NumberOfRecordsLabel.RightToLeft = RightToLeft.No;
      NumberOfRecordsLabel.Size = new System.Drawing.Size(724, 16);
      NumberOfRecordsLabel.TabIndex = 15;
      NumberOfRecordsLabel.Text = "Number of records";
      // 
      // ExportCALNEVIO_Data
      // 
      AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
      AutoScaleMode = AutoScaleMode.Font;
      BackColor = SystemColors.Control;
      CancelButton = Cancel_Button;
      ClientSize = new System.Drawing.Size(999, 454);
      Controls.Add(StopAnalysisButton);
      Controls.Add(MainOpitonsGroupBox);
      Controls.Add(DataFilesGroupBox);
      Controls.Add(Cancel_Button);
      Controls.Add(MergeDataFilesButton);
      Controls.Add(IndicateFormatLabel);
      Controls.Add(SelectDataFileLabel);
      Controls.Add(SummaryProgressMessageLabel);
      Controls.Add(NumberOfRecordsLabel);
      Cursor = Cursors.Default;
      Font = this.Font;
      FormBorderStyle = FormBorderStyle.Sizable;
      Location = new System.Drawing.Point(89, 116);
      MaximizeBox = false;
      MinimizeBox = false;
      MinimumSize = new System.Drawing.Size(1015, 493);
      Name = "ExportCALNEVIO_Data";
      ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterScreen;
      Text = "Combine or export data files";
      Closing += CancelThreadOnFormClose;
      Load += CombineExportOrEncryptFilesForm_Load;

      MainOpitonsGroupBox.ResumeLayout(false);
      MainOpitonsGroupBox.PerformLayout();
      GARRARIX_Panel.ResumeLayout(false);
      GARRARIX_Panel.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)GARRARIX_DeliveryNumber_Picker).EndInit();
      INFECT_AMR_Panel.ResumeLayout(false);
      INFECT_AMR_Panel.PerformLayout();
      AMRIS_OptionsPanel.ResumeLayout(false);
      AMRIS_OptionsPanel.PerformLayout();
      AMRIS_BreakpointsPanel.ResumeLayout(false);
      AMRIS_BreakpointsPanel.PerformLayout();
      AMRIS_ExportTypePanel.ResumeLayout(false);
      AMRIS_ExportTypePanel.PerformLayout();
      EV_Panel.ResumeLayout(false);
      EV_Panel.PerformLayout();
      WelveTecs_DataYearPanel.ResumeLayout(false);
      WelveTecs_DataYearPanel.PerformLayout();
      PrilaLia_Panel.ResumeLayout(false);
      PrilaLia_Panel.PerformLayout();
      EGASP_Panel.ResumeLayout(false);
      ExportOptionsPanel.ResumeLayout(false);
      ExportOptionsPanel.PerformLayout();
      ExportOptions_MeasurementsAndInterpretationsGroupBox.ResumeLayout(false);
      ExportOptions_MeasurementsAndInterpretationsGroupBox.PerformLayout();
      ExportOptions_HorizontalVerticalGroupBox.ResumeLayout(false);
      ExportOptions_HorizontalVerticalGroupBox.PerformLayout();
      ExportDatesPanel.ResumeLayout(false);
      GlassOptionsPanel.ResumeLayout(false);
      GlassOptionsPanel.PerformLayout();
      RISPanel.ResumeLayout(false);
      RISPanel.PerformLayout();
      SamplesPanel.ResumeLayout(false);
      SamplesPanel.PerformLayout();
      DalmeRix_Panel.ResumeLayout(false);
      DalmeRix_Panel.PerformLayout();
      DalmeRix_DatePanel.ResumeLayout(false);
      DalmeRix_DatePanel.PerformLayout();
      DataFilesGroupBox.ResumeLayout(false);
      ResumeLayout(false);

    }
  }
}
