Namespace CALNEVIO
Partial Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        StopAnalysisButton = New System.Windows.Forms.Button()
        MainOpitonsGroupBox = New System.Windows.Forms.GroupBox()
        WelveTecs_DataYearPanel = New System.Windows.Forms.Panel()
        WelveTecs_DataYearSelection = New System.Windows.Forms.ComboBox()
        WelveTecs_DataYearLabel = New System.Windows.Forms.Label()
        PrilaLia_Panel = New System.Windows.Forms.Panel()
        PrilaLia_ApplySurvProgFilterCheckbox = New System.Windows.Forms.CheckBox()
        PrilaLia_ApplyDataRepFilterCheckbox = New System.Windows.Forms.CheckBox()
        PrilaLia_ApplyDataYearFilterCheckbox = New System.Windows.Forms.CheckBox()
        PrilaLia_DataRepresentativenessLabel = New System.Windows.Forms.Label()
        PrilaLia_DataRepresentativenessDropDown = New System.Windows.Forms.ComboBox()
        PrilaLia_DataYearLabel = New System.Windows.Forms.Label()
        PrilaLia_DataYear = New System.Windows.Forms.ComboBox()
        PrilaLia_SurveillanceProgramLabel = New System.Windows.Forms.Label()
        PrilaLia_SurveillanceProgramDropDown = New System.Windows.Forms.ComboBox()
        EGASP_Panel = New System.Windows.Forms.Panel()
        EGASP_InstructionsLabel = New System.Windows.Forms.Label()
        ExportOptionsPanel = New System.Windows.Forms.Panel()
        ExportOptions_IsolatesButton = New System.Windows.Forms.Button()
        ExportOptions_MeasurementsAndInterpretationsGroupBox = New System.Windows.Forms.GroupBox()
        ExportOptions_TestResultsRadioButton = New System.Windows.Forms.RadioButton()
        ExportOptions_TestInterpretationsRadioButton = New System.Windows.Forms.RadioButton()
        ExportOptions_OrganismsButton = New System.Windows.Forms.Button()
        ExportOptions_HorizontalVerticalGroupBox = New System.Windows.Forms.GroupBox()
        ExportOptions_HorizontalAntimicrobialsRadioButton = New System.Windows.Forms.RadioButton()
        ExportOptions_VerticalAntimicrobialsRadioButton = New System.Windows.Forms.RadioButton()
        OutputFileTypeComboBox = New System.Windows.Forms.ComboBox()
        ExportDatesPanel = New System.Windows.Forms.Panel()
        ExportDates_ReportPeriodEndDatePicker = New System.Windows.Forms.DateTimePicker()
        ExportDates_ReportPeriodStartDatePicker = New System.Windows.Forms.DateTimePicker()
        ExportDates_ReportPeriodEndDateLabel = New System.Windows.Forms.Label()
        ExportDates_ReportPeriodStartDateLabel = New System.Windows.Forms.Label()
        ConfigureEncryptionSettingsButton = New System.Windows.Forms.Button()
        GlassOptionsPanel = New System.Windows.Forms.Panel()
        GLASS_ExportToDHIS2Checkbox = New System.Windows.Forms.CheckBox()
        GLASS_UseDateFilterCheckbox = New System.Windows.Forms.CheckBox()
        GLASS_DataSetLabel = New System.Windows.Forms.Label()
        GLASSDataSet = New System.Windows.Forms.ComboBox()
        RISPanel = New System.Windows.Forms.Panel()
        RIS_Pharyngeal = New System.Windows.Forms.CheckBox()
        RIS_LowerRespiratoryTract = New System.Windows.Forms.CheckBox()
        RIS_CSF = New System.Windows.Forms.CheckBox()
        RIS_Anorectal = New System.Windows.Forms.CheckBox()
        RISFileNameTextBox = New System.Windows.Forms.TextBox()
        RIS_Urine = New System.Windows.Forms.CheckBox()
        RIS_Stool = New System.Windows.Forms.CheckBox()
        RIS_Urogenital = New System.Windows.Forms.CheckBox()
        BrowseRISFile = New System.Windows.Forms.Button()
        RIS_Blood = New System.Windows.Forms.CheckBox()
        SamplesPanel = New System.Windows.Forms.Panel()
        SamplePharyngeal = New System.Windows.Forms.CheckBox()
        SampleLowerResp = New System.Windows.Forms.CheckBox()
        SampleCSF = New System.Windows.Forms.CheckBox()
        SampleAnorectal = New System.Windows.Forms.CheckBox()
        BrowseSamplesFile = New System.Windows.Forms.Button()
        SampleStool = New System.Windows.Forms.CheckBox()
        SamplesFileNameTextBox = New System.Windows.Forms.TextBox()
        SampleBlood = New System.Windows.Forms.CheckBox()
        SampleUrine = New System.Windows.Forms.CheckBox()
        SampleUrogenital = New System.Windows.Forms.CheckBox()
        EnableSampleStatisticsCheckbox = New System.Windows.Forms.CheckBox()
        EnableRISCheckbox = New System.Windows.Forms.CheckBox()
        GLASS_DataYearLabel = New System.Windows.Forms.Label()
        DataYear = New System.Windows.Forms.ComboBox()
        DalmeRix_Panel = New System.Windows.Forms.Panel()
        DalmeRixFacilityCodeOverrideTextBox = New System.Windows.Forms.TextBox()
        DalmeRixFacilityCodeOverrideLabel = New System.Windows.Forms.Label()
        HashDalmeRixSpecimenNumber = New System.Windows.Forms.CheckBox()
        UseDalmeRixDateRangeCheckbox = New System.Windows.Forms.CheckBox()
        HashDalmeRixPatientID = New System.Windows.Forms.CheckBox()
        DalmeRix_DatePanel = New System.Windows.Forms.Panel()
        DalmeRix_YearLabel = New System.Windows.Forms.Label()
        DalmeRix_Month = New System.Windows.Forms.ComboBox()
        DalmeRix_MonthLabel = New System.Windows.Forms.Label()
        DalmeRix_Year = New System.Windows.Forms.ComboBox()
        EARSNetDataSourceTextBox = New System.Windows.Forms.TextBox()
        EncryptPatientInformationCheckbox = New System.Windows.Forms.CheckBox()
        CombineFileFormatComboBox = New System.Windows.Forms.ComboBox()
        BrowseFilesButton = New System.Windows.Forms.Button()
        OutputFile1TextBox = New System.Windows.Forms.TextBox()
        EARSNetDataSourceLabel = New System.Windows.Forms.Label()
        SaveAsTypeLabel = New System.Windows.Forms.Label()
        NewDataFileLabel = New System.Windows.Forms.Label()
        DataFilesGroupBox = New System.Windows.Forms.GroupBox()
        lstInputFiles = New System.Windows.Forms.ListBox()
        SelectFilesButton = New System.Windows.Forms.Button()
        Cancel_Button = New System.Windows.Forms.Button()
        MergeDataFilesButton = New System.Windows.Forms.Button()
        IndicateFormatLabel = New System.Windows.Forms.Label()
        SelectDataFileLabel = New System.Windows.Forms.Label()
        SummaryProgressMessageLabel = New System.Windows.Forms.Label()
        NumberOfRecordsLabel = New System.Windows.Forms.Label()
        MainOpitonsGroupBox.SuspendLayout()
        WelveTecs_DataYearPanel.SuspendLayout()
        PrilaLia_Panel.SuspendLayout()
        EGASP_Panel.SuspendLayout()
        ExportOptionsPanel.SuspendLayout()
        ExportOptions_MeasurementsAndInterpretationsGroupBox.SuspendLayout()
        ExportOptions_HorizontalVerticalGroupBox.SuspendLayout()
        ExportDatesPanel.SuspendLayout()
        GlassOptionsPanel.SuspendLayout()
        RISPanel.SuspendLayout()
        SamplesPanel.SuspendLayout()
        DalmeRix_Panel.SuspendLayout()
        DalmeRix_DatePanel.SuspendLayout()
        DataFilesGroupBox.SuspendLayout()
        SuspendLayout()
        '
        'StopAnalysisButton
        '
        StopAnalysisButton.BackColor = System.Drawing.SystemColors.Control
        StopAnalysisButton.Cursor = System.Windows.Forms.Cursors.Default
        StopAnalysisButton.Font = Font
        StopAnalysisButton.ForeColor = System.Drawing.SystemColors.ControlText
        StopAnalysisButton.Location = New System.Drawing.Point(439, 15)
        StopAnalysisButton.Name = "StopAnalysisButton"
        StopAnalysisButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        StopAnalysisButton.Size = New System.Drawing.Size(113, 23)
        StopAnalysisButton.TabIndex = 18
        StopAnalysisButton.Text = "&Cancel"
        StopAnalysisButton.UseVisualStyleBackColor = True
        StopAnalysisButton.Visible = False
        '
        'MainOpitonsGroupBox
        '
        MainOpitonsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        MainOpitonsGroupBox.BackColor = System.Drawing.SystemColors.Control
        MainOpitonsGroupBox.Controls.Add(WelveTecs_DataYearPanel)
        MainOpitonsGroupBox.Controls.Add(PrilaLia_Panel)
        MainOpitonsGroupBox.Controls.Add(EGASP_Panel)
        MainOpitonsGroupBox.Controls.Add(ExportOptionsPanel)
        MainOpitonsGroupBox.Controls.Add(OutputFileTypeComboBox)
        MainOpitonsGroupBox.Controls.Add(ExportDatesPanel)
        MainOpitonsGroupBox.Controls.Add(ConfigureEncryptionSettingsButton)
        MainOpitonsGroupBox.Controls.Add(GlassOptionsPanel)
        MainOpitonsGroupBox.Controls.Add(DalmeRix_Panel)
        MainOpitonsGroupBox.Controls.Add(EARSNetDataSourceTextBox)
        MainOpitonsGroupBox.Controls.Add(EncryptPatientInformationCheckbox)
        MainOpitonsGroupBox.Controls.Add(CombineFileFormatComboBox)
        MainOpitonsGroupBox.Controls.Add(BrowseFilesButton)
        MainOpitonsGroupBox.Controls.Add(OutputFile1TextBox)
        MainOpitonsGroupBox.Controls.Add(EARSNetDataSourceLabel)
        MainOpitonsGroupBox.Controls.Add(SaveAsTypeLabel)
        MainOpitonsGroupBox.Controls.Add(NewDataFileLabel)
        MainOpitonsGroupBox.Font = Font
        MainOpitonsGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
        MainOpitonsGroupBox.Location = New System.Drawing.Point(272, 48)
        MainOpitonsGroupBox.Name = "MainOpitonsGroupBox"
        MainOpitonsGroupBox.Padding = New System.Windows.Forms.Padding(0)
        MainOpitonsGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        MainOpitonsGroupBox.Size = New System.Drawing.Size(718, 387)
        MainOpitonsGroupBox.TabIndex = 5
        MainOpitonsGroupBox.TabStop = False
        '
        'WelveTecs_DataYearPanel
        '
        WelveTecs_DataYearPanel.Controls.Add(WelveTecs_DataYearSelection)
        WelveTecs_DataYearPanel.Controls.Add(WelveTecs_DataYearLabel)
        WelveTecs_DataYearPanel.Location = New System.Drawing.Point(3, 831)
        WelveTecs_DataYearPanel.Name = "WelveTecs_DataYearPanel"
        WelveTecs_DataYearPanel.Size = New System.Drawing.Size(193, 31)
        WelveTecs_DataYearPanel.TabIndex = 25
        '
        'WelveTecs_DataYearSelection
        '
        WelveTecs_DataYearSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        WelveTecs_DataYearSelection.FormattingEnabled = True
        WelveTecs_DataYearSelection.Location = New System.Drawing.Point(118, 3)
        WelveTecs_DataYearSelection.Name = "WelveTecs_DataYearSelection"
        WelveTecs_DataYearSelection.Size = New System.Drawing.Size(72, 21)
        WelveTecs_DataYearSelection.TabIndex = 1
        '
        'WelveTecs_DataYearLabel
        '
        WelveTecs_DataYearLabel.AutoSize = True
        WelveTecs_DataYearLabel.Location = New System.Drawing.Point(3, 6)
        WelveTecs_DataYearLabel.Name = "WelveTecs_DataYearLabel"
        WelveTecs_DataYearLabel.Size = New System.Drawing.Size(56, 13)
        WelveTecs_DataYearLabel.TabIndex = 0
        WelveTecs_DataYearLabel.Text = "Data year:"
        '
        'PrilaLia_Panel
        '
        PrilaLia_Panel.Controls.Add(PrilaLia_ApplySurvProgFilterCheckbox)
        PrilaLia_Panel.Controls.Add(PrilaLia_ApplyDataRepFilterCheckbox)
        PrilaLia_Panel.Controls.Add(PrilaLia_ApplyDataYearFilterCheckbox)
        PrilaLia_Panel.Controls.Add(PrilaLia_DataRepresentativenessLabel)
        PrilaLia_Panel.Controls.Add(PrilaLia_DataRepresentativenessDropDown)
        PrilaLia_Panel.Controls.Add(PrilaLia_DataYearLabel)
        PrilaLia_Panel.Controls.Add(PrilaLia_DataYear)
        PrilaLia_Panel.Controls.Add(PrilaLia_SurveillanceProgramLabel)
        PrilaLia_Panel.Controls.Add(PrilaLia_SurveillanceProgramDropDown)
        PrilaLia_Panel.Location = New System.Drawing.Point(3, 739)
        PrilaLia_Panel.Name = "PrilaLia_Panel"
        PrilaLia_Panel.Size = New System.Drawing.Size(706, 86)
        PrilaLia_Panel.TabIndex = 24
        PrilaLia_Panel.Visible = False
        '
        'PrilaLia_ApplySurvProgFilterCheckbox
        '
        PrilaLia_ApplySurvProgFilterCheckbox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PrilaLia_ApplySurvProgFilterCheckbox.Checked = True
        PrilaLia_ApplySurvProgFilterCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        PrilaLia_ApplySurvProgFilterCheckbox.Location = New System.Drawing.Point(503, 59)
        PrilaLia_ApplySurvProgFilterCheckbox.Name = "PrilaLia_ApplySurvProgFilterCheckbox"
        PrilaLia_ApplySurvProgFilterCheckbox.Size = New System.Drawing.Size(200, 17)
        PrilaLia_ApplySurvProgFilterCheckbox.TabIndex = 8
        PrilaLia_ApplySurvProgFilterCheckbox.Text = "Include in isolate restrictions"
        PrilaLia_ApplySurvProgFilterCheckbox.UseVisualStyleBackColor = True
        '
        'PrilaLia_ApplyDataRepFilterCheckbox
        '
        PrilaLia_ApplyDataRepFilterCheckbox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PrilaLia_ApplyDataRepFilterCheckbox.Checked = True
        PrilaLia_ApplyDataRepFilterCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        PrilaLia_ApplyDataRepFilterCheckbox.Location = New System.Drawing.Point(503, 32)
        PrilaLia_ApplyDataRepFilterCheckbox.Name = "PrilaLia_ApplyDataRepFilterCheckbox"
        PrilaLia_ApplyDataRepFilterCheckbox.Size = New System.Drawing.Size(200, 17)
        PrilaLia_ApplyDataRepFilterCheckbox.TabIndex = 7
        PrilaLia_ApplyDataRepFilterCheckbox.Text = "Include in isolate restrictions"
        PrilaLia_ApplyDataRepFilterCheckbox.UseVisualStyleBackColor = True
        '
        'PrilaLia_ApplyDataYearFilterCheckbox
        '
        PrilaLia_ApplyDataYearFilterCheckbox.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PrilaLia_ApplyDataYearFilterCheckbox.Checked = True
        PrilaLia_ApplyDataYearFilterCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        PrilaLia_ApplyDataYearFilterCheckbox.Location = New System.Drawing.Point(503, 5)
        PrilaLia_ApplyDataYearFilterCheckbox.Name = "PrilaLia_ApplyDataYearFilterCheckbox"
        PrilaLia_ApplyDataYearFilterCheckbox.Size = New System.Drawing.Size(200, 17)
        PrilaLia_ApplyDataYearFilterCheckbox.TabIndex = 6
        PrilaLia_ApplyDataYearFilterCheckbox.Text = "Include in isolate restrictions"
        PrilaLia_ApplyDataYearFilterCheckbox.UseVisualStyleBackColor = True
        '
        'PrilaLia_DataRepresentativenessLabel
        '
        PrilaLia_DataRepresentativenessLabel.AutoSize = True
        PrilaLia_DataRepresentativenessLabel.Location = New System.Drawing.Point(3, 33)
        PrilaLia_DataRepresentativenessLabel.Name = "PrilaLia_DataRepresentativenessLabel"
        PrilaLia_DataRepresentativenessLabel.Size = New System.Drawing.Size(122, 13)
        PrilaLia_DataRepresentativenessLabel.TabIndex = 5
        PrilaLia_DataRepresentativenessLabel.Text = "Data representativeness"
        '
        'PrilaLia_DataRepresentativenessDropDown
        '
        PrilaLia_DataRepresentativenessDropDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PrilaLia_DataRepresentativenessDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        PrilaLia_DataRepresentativenessDropDown.FormattingEnabled = True
        PrilaLia_DataRepresentativenessDropDown.Location = New System.Drawing.Point(219, 30)
        PrilaLia_DataRepresentativenessDropDown.Name = "PrilaLia_DataRepresentativenessDropDown"
        PrilaLia_DataRepresentativenessDropDown.Size = New System.Drawing.Size(278, 21)
        PrilaLia_DataRepresentativenessDropDown.TabIndex = 4
        '
        'PrilaLia_DataYearLabel
        '
        PrilaLia_DataYearLabel.AutoSize = True
        PrilaLia_DataYearLabel.Location = New System.Drawing.Point(3, 6)
        PrilaLia_DataYearLabel.Name = "PrilaLia_DataYearLabel"
        PrilaLia_DataYearLabel.Size = New System.Drawing.Size(114, 13)
        PrilaLia_DataYearLabel.TabIndex = 3
        PrilaLia_DataYearLabel.Text = "Sample collection date"
        '
        'PrilaLia_DataYear
        '
        PrilaLia_DataYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        PrilaLia_DataYear.FormattingEnabled = True
        PrilaLia_DataYear.Location = New System.Drawing.Point(219, 3)
        PrilaLia_DataYear.Name = "PrilaLia_DataYear"
        PrilaLia_DataYear.Size = New System.Drawing.Size(94, 21)
        PrilaLia_DataYear.TabIndex = 2
        '
        'PrilaLia_SurveillanceProgramLabel
        '
        PrilaLia_SurveillanceProgramLabel.AutoSize = True
        PrilaLia_SurveillanceProgramLabel.Location = New System.Drawing.Point(3, 60)
        PrilaLia_SurveillanceProgramLabel.Name = "PrilaLia_SurveillanceProgramLabel"
        PrilaLia_SurveillanceProgramLabel.Size = New System.Drawing.Size(106, 13)
        PrilaLia_SurveillanceProgramLabel.TabIndex = 1
        PrilaLia_SurveillanceProgramLabel.Text = "Surveillance program"
        '
        'PrilaLia_SurveillanceProgramDropDown
        '
        PrilaLia_SurveillanceProgramDropDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        PrilaLia_SurveillanceProgramDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        PrilaLia_SurveillanceProgramDropDown.FormattingEnabled = True
        PrilaLia_SurveillanceProgramDropDown.Location = New System.Drawing.Point(219, 57)
        PrilaLia_SurveillanceProgramDropDown.Name = "PrilaLia_SurveillanceProgramDropDown"
        PrilaLia_SurveillanceProgramDropDown.Size = New System.Drawing.Size(278, 21)
        PrilaLia_SurveillanceProgramDropDown.TabIndex = 0
        '
        'EGASP_Panel
        '
        EGASP_Panel.Controls.Add(EGASP_InstructionsLabel)
        EGASP_Panel.Location = New System.Drawing.Point(322, 624)
        EGASP_Panel.Name = "EGASP_Panel"
        EGASP_Panel.Size = New System.Drawing.Size(523, 107)
        EGASP_Panel.TabIndex = 23
        EGASP_Panel.Visible = False
        '
        'EGASP_InstructionsLabel
        '
        EGASP_InstructionsLabel.Location = New System.Drawing.Point(3, 6)
        EGASP_InstructionsLabel.Name = "EGASP_InstructionsLabel"
        EGASP_InstructionsLabel.Size = New System.Drawing.Size(517, 92)
        EGASP_InstructionsLabel.TabIndex = 0
        '
        'ExportOptionsPanel
        '
        ExportOptionsPanel.Controls.Add(ExportOptions_IsolatesButton)
        ExportOptionsPanel.Controls.Add(ExportOptions_MeasurementsAndInterpretationsGroupBox)
        ExportOptionsPanel.Controls.Add(ExportOptions_OrganismsButton)
        ExportOptionsPanel.Controls.Add(ExportOptions_HorizontalVerticalGroupBox)
        ExportOptionsPanel.Location = New System.Drawing.Point(3, 478)
        ExportOptionsPanel.Name = "ExportOptionsPanel"
        ExportOptionsPanel.Size = New System.Drawing.Size(706, 73)
        ExportOptionsPanel.TabIndex = 22
        '
        'ExportOptions_IsolatesButton
        '
        ExportOptions_IsolatesButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        ExportOptions_IsolatesButton.Location = New System.Drawing.Point(3, 44)
        ExportOptions_IsolatesButton.Name = "ExportOptions_IsolatesButton"
        ExportOptions_IsolatesButton.Size = New System.Drawing.Size(203, 23)
        ExportOptions_IsolatesButton.TabIndex = 1
        ExportOptions_IsolatesButton.Text = "&Isolates"
        ExportOptions_IsolatesButton.UseVisualStyleBackColor = True
        '
        'ExportOptions_MeasurementsAndInterpretationsGroupBox
        '
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Controls.Add(ExportOptions_TestResultsRadioButton)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Controls.Add(ExportOptions_TestInterpretationsRadioButton)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Location = New System.Drawing.Point(456, 3)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Name = "ExportOptions_MeasurementsAndInterpretationsGroupBox"
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Size = New System.Drawing.Size(247, 64)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.TabIndex = 3
        ExportOptions_MeasurementsAndInterpretationsGroupBox.TabStop = False
        ExportOptions_MeasurementsAndInterpretationsGroupBox.Text = "Measurements and interpretations"
        '
        'ExportOptions_TestResultsRadioButton
        '
        ExportOptions_TestResultsRadioButton.AutoSize = True
        ExportOptions_TestResultsRadioButton.Checked = True
        ExportOptions_TestResultsRadioButton.Location = New System.Drawing.Point(6, 19)
        ExportOptions_TestResultsRadioButton.Name = "ExportOptions_TestResultsRadioButton"
        ExportOptions_TestResultsRadioButton.Size = New System.Drawing.Size(79, 17)
        ExportOptions_TestResultsRadioButton.TabIndex = 1
        ExportOptions_TestResultsRadioButton.TabStop = True
        ExportOptions_TestResultsRadioButton.Text = "Test results"
        ExportOptions_TestResultsRadioButton.UseVisualStyleBackColor = True
        '
        'ExportOptions_TestInterpretationsRadioButton
        '
        ExportOptions_TestInterpretationsRadioButton.AutoSize = True
        ExportOptions_TestInterpretationsRadioButton.Location = New System.Drawing.Point(6, 42)
        ExportOptions_TestInterpretationsRadioButton.Name = "ExportOptions_TestInterpretationsRadioButton"
        ExportOptions_TestInterpretationsRadioButton.Size = New System.Drawing.Size(115, 17)
        ExportOptions_TestInterpretationsRadioButton.TabIndex = 2
        ExportOptions_TestInterpretationsRadioButton.TabStop = True
        ExportOptions_TestInterpretationsRadioButton.Text = "Test interpretations"
        ExportOptions_TestInterpretationsRadioButton.UseVisualStyleBackColor = True
        '
        'ExportOptions_OrganismsButton
        '
        ExportOptions_OrganismsButton.Location = New System.Drawing.Point(3, 15)
        ExportOptions_OrganismsButton.Name = "ExportOptions_OrganismsButton"
        ExportOptions_OrganismsButton.Size = New System.Drawing.Size(203, 23)
        ExportOptions_OrganismsButton.TabIndex = 0
        ExportOptions_OrganismsButton.Text = "&Organisms"
        ExportOptions_OrganismsButton.UseVisualStyleBackColor = True
        '
        'ExportOptions_HorizontalVerticalGroupBox
        '
        ExportOptions_HorizontalVerticalGroupBox.Controls.Add(ExportOptions_HorizontalAntimicrobialsRadioButton)
        ExportOptions_HorizontalVerticalGroupBox.Controls.Add(ExportOptions_VerticalAntimicrobialsRadioButton)
        ExportOptions_HorizontalVerticalGroupBox.Location = New System.Drawing.Point(212, 3)
        ExportOptions_HorizontalVerticalGroupBox.Name = "ExportOptions_HorizontalVerticalGroupBox"
        ExportOptions_HorizontalVerticalGroupBox.Size = New System.Drawing.Size(238, 64)
        ExportOptions_HorizontalVerticalGroupBox.TabIndex = 2
        ExportOptions_HorizontalVerticalGroupBox.TabStop = False
        ExportOptions_HorizontalVerticalGroupBox.Text = "Antimicrobial test results"
        '
        'ExportOptions_HorizontalAntimicrobialsRadioButton
        '
        ExportOptions_HorizontalAntimicrobialsRadioButton.AutoSize = True
        ExportOptions_HorizontalAntimicrobialsRadioButton.Checked = True
        ExportOptions_HorizontalAntimicrobialsRadioButton.Location = New System.Drawing.Point(6, 19)
        ExportOptions_HorizontalAntimicrobialsRadioButton.Name = "ExportOptions_HorizontalAntimicrobialsRadioButton"
        ExportOptions_HorizontalAntimicrobialsRadioButton.Size = New System.Drawing.Size(72, 17)
        ExportOptions_HorizontalAntimicrobialsRadioButton.TabIndex = 0
        ExportOptions_HorizontalAntimicrobialsRadioButton.TabStop = True
        ExportOptions_HorizontalAntimicrobialsRadioButton.Text = "Horizontal"
        ExportOptions_HorizontalAntimicrobialsRadioButton.UseVisualStyleBackColor = True
        '
        'ExportOptions_VerticalAntimicrobialsRadioButton
        '
        ExportOptions_VerticalAntimicrobialsRadioButton.AutoSize = True
        ExportOptions_VerticalAntimicrobialsRadioButton.Location = New System.Drawing.Point(6, 42)
        ExportOptions_VerticalAntimicrobialsRadioButton.Name = "ExportOptions_VerticalAntimicrobialsRadioButton"
        ExportOptions_VerticalAntimicrobialsRadioButton.Size = New System.Drawing.Size(60, 17)
        ExportOptions_VerticalAntimicrobialsRadioButton.TabIndex = 1
        ExportOptions_VerticalAntimicrobialsRadioButton.Text = "Vertical"
        ExportOptions_VerticalAntimicrobialsRadioButton.UseVisualStyleBackColor = True
        '
        'OutputFileTypeComboBox
        '
        OutputFileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        OutputFileTypeComboBox.FormattingEnabled = True
        OutputFileTypeComboBox.Location = New System.Drawing.Point(596, 121)
        OutputFileTypeComboBox.Name = "OutputFileTypeComboBox"
        OutputFileTypeComboBox.Size = New System.Drawing.Size(113, 21)
        OutputFileTypeComboBox.TabIndex = 21
        '
        'ExportDatesPanel
        '
        ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodEndDatePicker)
        ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodStartDatePicker)
        ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodEndDateLabel)
        ExportDatesPanel.Controls.Add(ExportDates_ReportPeriodStartDateLabel)
        ExportDatesPanel.Location = New System.Drawing.Point(322, 557)
        ExportDatesPanel.Name = "ExportDatesPanel"
        ExportDatesPanel.Size = New System.Drawing.Size(523, 61)
        ExportDatesPanel.TabIndex = 19
        '
        'ExportDates_ReportPeriodEndDatePicker
        '
        ExportDates_ReportPeriodEndDatePicker.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        ExportDates_ReportPeriodEndDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        ExportDates_ReportPeriodEndDatePicker.Location = New System.Drawing.Point(285, 31)
        ExportDates_ReportPeriodEndDatePicker.Name = "ExportDates_ReportPeriodEndDatePicker"
        ExportDates_ReportPeriodEndDatePicker.Size = New System.Drawing.Size(104, 20)
        ExportDates_ReportPeriodEndDatePicker.TabIndex = 3
        '
        'ExportDates_ReportPeriodStartDatePicker
        '
        ExportDates_ReportPeriodStartDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        ExportDates_ReportPeriodStartDatePicker.Location = New System.Drawing.Point(3, 31)
        ExportDates_ReportPeriodStartDatePicker.Name = "ExportDates_ReportPeriodStartDatePicker"
        ExportDates_ReportPeriodStartDatePicker.Size = New System.Drawing.Size(104, 20)
        ExportDates_ReportPeriodStartDatePicker.TabIndex = 2
        '
        'ExportDates_ReportPeriodEndDateLabel
        '
        ExportDates_ReportPeriodEndDateLabel.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        ExportDates_ReportPeriodEndDateLabel.Location = New System.Drawing.Point(282, 5)
        ExportDates_ReportPeriodEndDateLabel.Name = "ExportDates_ReportPeriodEndDateLabel"
        ExportDates_ReportPeriodEndDateLabel.Size = New System.Drawing.Size(232, 23)
        ExportDates_ReportPeriodEndDateLabel.TabIndex = 1
        ExportDates_ReportPeriodEndDateLabel.Text = "Reporting period end date"
        '
        'ExportDates_ReportPeriodStartDateLabel
        '
        ExportDates_ReportPeriodStartDateLabel.Location = New System.Drawing.Point(3, 5)
        ExportDates_ReportPeriodStartDateLabel.Name = "ExportDates_ReportPeriodStartDateLabel"
        ExportDates_ReportPeriodStartDateLabel.Size = New System.Drawing.Size(261, 23)
        ExportDates_ReportPeriodStartDateLabel.TabIndex = 0
        ExportDates_ReportPeriodStartDateLabel.Text = "Reporting period start date"
        '
        'ConfigureEncryptionSettingsButton
        '
        ConfigureEncryptionSettingsButton.Enabled = False
        ConfigureEncryptionSettingsButton.Location = New System.Drawing.Point(437, 119)
        ConfigureEncryptionSettingsButton.Name = "ConfigureEncryptionSettingsButton"
        ConfigureEncryptionSettingsButton.Size = New System.Drawing.Size(153, 23)
        ConfigureEncryptionSettingsButton.TabIndex = 18
        ConfigureEncryptionSettingsButton.Text = "Configuration"
        ConfigureEncryptionSettingsButton.UseVisualStyleBackColor = True
        '
        'GlassOptionsPanel
        '
        GlassOptionsPanel.Controls.Add(GLASS_ExportToDHIS2Checkbox)
        GlassOptionsPanel.Controls.Add(GLASS_UseDateFilterCheckbox)
        GlassOptionsPanel.Controls.Add(GLASS_DataSetLabel)
        GlassOptionsPanel.Controls.Add(GLASSDataSet)
        GlassOptionsPanel.Controls.Add(RISPanel)
        GlassOptionsPanel.Controls.Add(SamplesPanel)
        GlassOptionsPanel.Controls.Add(EnableSampleStatisticsCheckbox)
        GlassOptionsPanel.Controls.Add(EnableRISCheckbox)
        GlassOptionsPanel.Controls.Add(GLASS_DataYearLabel)
        GlassOptionsPanel.Controls.Add(DataYear)
        GlassOptionsPanel.Location = New System.Drawing.Point(3, 174)
        GlassOptionsPanel.Name = "GlassOptionsPanel"
        GlassOptionsPanel.Size = New System.Drawing.Size(706, 290)
        GlassOptionsPanel.TabIndex = 17
        GlassOptionsPanel.Visible = False
        '
        'GLASS_ExportToDHIS2Checkbox
        '
        GLASS_ExportToDHIS2Checkbox.AutoSize = True
        GLASS_ExportToDHIS2Checkbox.Location = New System.Drawing.Point(284, 56)
        GLASS_ExportToDHIS2Checkbox.Name = "GLASS_ExportToDHIS2Checkbox"
        GLASS_ExportToDHIS2Checkbox.Size = New System.Drawing.Size(103, 17)
        GLASS_ExportToDHIS2Checkbox.TabIndex = 26
        GLASS_ExportToDHIS2Checkbox.Text = "Export to DHIS2"
        GLASS_ExportToDHIS2Checkbox.UseVisualStyleBackColor = True
        '
        'GLASS_UseDateFilterCheckbox
        '
        GLASS_UseDateFilterCheckbox.AutoSize = True
        GLASS_UseDateFilterCheckbox.Checked = True
        GLASS_UseDateFilterCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        GLASS_UseDateFilterCheckbox.Location = New System.Drawing.Point(7, 56)
        GLASS_UseDateFilterCheckbox.Name = "GLASS_UseDateFilterCheckbox"
        GLASS_UseDateFilterCheckbox.Size = New System.Drawing.Size(100, 17)
        GLASS_UseDateFilterCheckbox.TabIndex = 25
        GLASS_UseDateFilterCheckbox.Text = "Use a date filter"
        GLASS_UseDateFilterCheckbox.UseVisualStyleBackColor = True
        '
        'GLASS_DataSetLabel
        '
        GLASS_DataSetLabel.AutoSize = True
        GLASS_DataSetLabel.Location = New System.Drawing.Point(4, 33)
        GLASS_DataSetLabel.Name = "GLASS_DataSetLabel"
        GLASS_DataSetLabel.Size = New System.Drawing.Size(50, 13)
        GLASS_DataSetLabel.TabIndex = 24
        GLASS_DataSetLabel.Text = "Data set:"
        '
        'GLASSDataSet
        '
        GLASSDataSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        GLASSDataSet.FormattingEnabled = True
        GLASSDataSet.Location = New System.Drawing.Point(126, 32)
        GLASSDataSet.Name = "GLASSDataSet"
        GLASSDataSet.Size = New System.Drawing.Size(151, 21)
        GLASSDataSet.TabIndex = 23
        '
        'RISPanel
        '
        RISPanel.Controls.Add(RIS_Pharyngeal)
        RISPanel.Controls.Add(RIS_LowerRespiratoryTract)
        RISPanel.Controls.Add(RIS_CSF)
        RISPanel.Controls.Add(RIS_Anorectal)
        RISPanel.Controls.Add(RISFileNameTextBox)
        RISPanel.Controls.Add(RIS_Urine)
        RISPanel.Controls.Add(RIS_Stool)
        RISPanel.Controls.Add(RIS_Urogenital)
        RISPanel.Controls.Add(BrowseRISFile)
        RISPanel.Controls.Add(RIS_Blood)
        RISPanel.Location = New System.Drawing.Point(3, 102)
        RISPanel.Name = "RISPanel"
        RISPanel.Size = New System.Drawing.Size(694, 79)
        RISPanel.TabIndex = 22
        '
        'RIS_Pharyngeal
        '
        RIS_Pharyngeal.AutoSize = True
        RIS_Pharyngeal.Checked = True
        RIS_Pharyngeal.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Pharyngeal.Location = New System.Drawing.Point(4, 54)
        RIS_Pharyngeal.Name = "RIS_Pharyngeal"
        RIS_Pharyngeal.Size = New System.Drawing.Size(79, 17)
        RIS_Pharyngeal.TabIndex = 21
        RIS_Pharyngeal.Text = "Pharyngeal"
        RIS_Pharyngeal.UseVisualStyleBackColor = True
        '
        'RIS_LowerRespiratoryTract
        '
        RIS_LowerRespiratoryTract.AutoSize = True
        RIS_LowerRespiratoryTract.Checked = True
        RIS_LowerRespiratoryTract.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_LowerRespiratoryTract.Location = New System.Drawing.Point(459, 31)
        RIS_LowerRespiratoryTract.Name = "RIS_LowerRespiratoryTract"
        RIS_LowerRespiratoryTract.Size = New System.Drawing.Size(130, 17)
        RIS_LowerRespiratoryTract.TabIndex = 20
        RIS_LowerRespiratoryTract.Text = "Lower respiratory tract"
        RIS_LowerRespiratoryTract.UseVisualStyleBackColor = True
        '
        'RIS_CSF
        '
        RIS_CSF.AutoSize = True
        RIS_CSF.Checked = True
        RIS_CSF.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_CSF.Location = New System.Drawing.Point(252, 31)
        RIS_CSF.Name = "RIS_CSF"
        RIS_CSF.Size = New System.Drawing.Size(112, 17)
        RIS_CSF.TabIndex = 19
        RIS_CSF.Text = "Cerebrospinal fluid"
        RIS_CSF.UseVisualStyleBackColor = True
        '
        'RIS_Anorectal
        '
        RIS_Anorectal.AutoSize = True
        RIS_Anorectal.Checked = True
        RIS_Anorectal.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Anorectal.Location = New System.Drawing.Point(4, 31)
        RIS_Anorectal.Name = "RIS_Anorectal"
        RIS_Anorectal.Size = New System.Drawing.Size(71, 17)
        RIS_Anorectal.TabIndex = 17
        RIS_Anorectal.Text = "Anorectal"
        RIS_Anorectal.UseVisualStyleBackColor = True
        '
        'RISFileNameTextBox
        '
        RISFileNameTextBox.Location = New System.Drawing.Point(5, 5)
        RISFileNameTextBox.Name = "RISFileNameTextBox"
        RISFileNameTextBox.Size = New System.Drawing.Size(567, 20)
        RISFileNameTextBox.TabIndex = 15
        '
        'RIS_Urine
        '
        RIS_Urine.AutoSize = True
        RIS_Urine.Checked = True
        RIS_Urine.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Urine.Location = New System.Drawing.Point(252, 54)
        RIS_Urine.Name = "RIS_Urine"
        RIS_Urine.Size = New System.Drawing.Size(51, 17)
        RIS_Urine.TabIndex = 23
        RIS_Urine.Text = "Urine"
        RIS_Urine.UseVisualStyleBackColor = True
        '
        'RIS_Stool
        '
        RIS_Stool.AutoSize = True
        RIS_Stool.Checked = True
        RIS_Stool.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Stool.Location = New System.Drawing.Point(119, 54)
        RIS_Stool.Name = "RIS_Stool"
        RIS_Stool.Size = New System.Drawing.Size(50, 17)
        RIS_Stool.TabIndex = 22
        RIS_Stool.Text = "Stool"
        RIS_Stool.UseVisualStyleBackColor = True
        '
        'RIS_Urogenital
        '
        RIS_Urogenital.AutoSize = True
        RIS_Urogenital.Checked = True
        RIS_Urogenital.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Urogenital.Location = New System.Drawing.Point(459, 54)
        RIS_Urogenital.Name = "RIS_Urogenital"
        RIS_Urogenital.Size = New System.Drawing.Size(74, 17)
        RIS_Urogenital.TabIndex = 24
        RIS_Urogenital.Text = "Urogenital"
        RIS_Urogenital.UseVisualStyleBackColor = True
        '
        'BrowseRISFile
        '
        BrowseRISFile.BackColor = System.Drawing.SystemColors.Control
        BrowseRISFile.Cursor = System.Windows.Forms.Cursors.Default
        BrowseRISFile.Font = Font
        BrowseRISFile.ForeColor = System.Drawing.SystemColors.ControlText
        BrowseRISFile.Location = New System.Drawing.Point(578, 3)
        BrowseRISFile.Name = "BrowseRISFile"
        BrowseRISFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        BrowseRISFile.Size = New System.Drawing.Size(113, 23)
        BrowseRISFile.TabIndex = 16
        BrowseRISFile.Text = "&Browse"
        BrowseRISFile.UseVisualStyleBackColor = True
        '
        'RIS_Blood
        '
        RIS_Blood.AutoSize = True
        RIS_Blood.Checked = True
        RIS_Blood.CheckState = System.Windows.Forms.CheckState.Checked
        RIS_Blood.Location = New System.Drawing.Point(119, 31)
        RIS_Blood.Name = "RIS_Blood"
        RIS_Blood.Size = New System.Drawing.Size(53, 17)
        RIS_Blood.TabIndex = 18
        RIS_Blood.Text = "Blood"
        RIS_Blood.UseVisualStyleBackColor = True
        '
        'SamplesPanel
        '
        SamplesPanel.Controls.Add(SamplePharyngeal)
        SamplesPanel.Controls.Add(SampleLowerResp)
        SamplesPanel.Controls.Add(SampleCSF)
        SamplesPanel.Controls.Add(SampleAnorectal)
        SamplesPanel.Controls.Add(BrowseSamplesFile)
        SamplesPanel.Controls.Add(SampleStool)
        SamplesPanel.Controls.Add(SamplesFileNameTextBox)
        SamplesPanel.Controls.Add(SampleBlood)
        SamplesPanel.Controls.Add(SampleUrine)
        SamplesPanel.Controls.Add(SampleUrogenital)
        SamplesPanel.Location = New System.Drawing.Point(3, 210)
        SamplesPanel.Name = "SamplesPanel"
        SamplesPanel.Size = New System.Drawing.Size(694, 75)
        SamplesPanel.TabIndex = 21
        '
        'SamplePharyngeal
        '
        SamplePharyngeal.AutoSize = True
        SamplePharyngeal.Checked = True
        SamplePharyngeal.CheckState = System.Windows.Forms.CheckState.Checked
        SamplePharyngeal.Location = New System.Drawing.Point(4, 52)
        SamplePharyngeal.Name = "SamplePharyngeal"
        SamplePharyngeal.Size = New System.Drawing.Size(79, 17)
        SamplePharyngeal.TabIndex = 25
        SamplePharyngeal.Text = "Pharyngeal"
        SamplePharyngeal.UseVisualStyleBackColor = True
        '
        'SampleLowerResp
        '
        SampleLowerResp.AutoSize = True
        SampleLowerResp.Checked = True
        SampleLowerResp.CheckState = System.Windows.Forms.CheckState.Checked
        SampleLowerResp.Location = New System.Drawing.Point(459, 29)
        SampleLowerResp.Name = "SampleLowerResp"
        SampleLowerResp.Size = New System.Drawing.Size(130, 17)
        SampleLowerResp.TabIndex = 24
        SampleLowerResp.Text = "Lower respiratory tract"
        SampleLowerResp.UseVisualStyleBackColor = True
        '
        'SampleCSF
        '
        SampleCSF.AutoSize = True
        SampleCSF.Checked = True
        SampleCSF.CheckState = System.Windows.Forms.CheckState.Checked
        SampleCSF.Location = New System.Drawing.Point(252, 29)
        SampleCSF.Name = "SampleCSF"
        SampleCSF.Size = New System.Drawing.Size(112, 17)
        SampleCSF.TabIndex = 23
        SampleCSF.Text = "Cerebrospinal fluid"
        SampleCSF.UseVisualStyleBackColor = True
        '
        'SampleAnorectal
        '
        SampleAnorectal.AutoSize = True
        SampleAnorectal.Checked = True
        SampleAnorectal.CheckState = System.Windows.Forms.CheckState.Checked
        SampleAnorectal.Location = New System.Drawing.Point(4, 29)
        SampleAnorectal.Name = "SampleAnorectal"
        SampleAnorectal.Size = New System.Drawing.Size(71, 17)
        SampleAnorectal.TabIndex = 21
        SampleAnorectal.Text = "Anorectal"
        SampleAnorectal.UseVisualStyleBackColor = True
        '
        'BrowseSamplesFile
        '
        BrowseSamplesFile.BackColor = System.Drawing.SystemColors.Control
        BrowseSamplesFile.Cursor = System.Windows.Forms.Cursors.Default
        BrowseSamplesFile.Font = Font
        BrowseSamplesFile.ForeColor = System.Drawing.SystemColors.ControlText
        BrowseSamplesFile.Location = New System.Drawing.Point(578, 1)
        BrowseSamplesFile.Name = "BrowseSamplesFile"
        BrowseSamplesFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        BrowseSamplesFile.Size = New System.Drawing.Size(113, 23)
        BrowseSamplesFile.TabIndex = 20
        BrowseSamplesFile.Text = "&Browse"
        BrowseSamplesFile.UseVisualStyleBackColor = True
        '
        'SampleStool
        '
        SampleStool.AutoSize = True
        SampleStool.Checked = True
        SampleStool.CheckState = System.Windows.Forms.CheckState.Checked
        SampleStool.Location = New System.Drawing.Point(119, 52)
        SampleStool.Name = "SampleStool"
        SampleStool.Size = New System.Drawing.Size(50, 17)
        SampleStool.TabIndex = 26
        SampleStool.Text = "Stool"
        SampleStool.UseVisualStyleBackColor = True
        '
        'SamplesFileNameTextBox
        '
        SamplesFileNameTextBox.Location = New System.Drawing.Point(5, 3)
        SamplesFileNameTextBox.Name = "SamplesFileNameTextBox"
        SamplesFileNameTextBox.Size = New System.Drawing.Size(567, 20)
        SamplesFileNameTextBox.TabIndex = 19
        '
        'SampleBlood
        '
        SampleBlood.AutoSize = True
        SampleBlood.Checked = True
        SampleBlood.CheckState = System.Windows.Forms.CheckState.Checked
        SampleBlood.Location = New System.Drawing.Point(119, 29)
        SampleBlood.Name = "SampleBlood"
        SampleBlood.Size = New System.Drawing.Size(53, 17)
        SampleBlood.TabIndex = 22
        SampleBlood.Text = "Blood"
        SampleBlood.UseVisualStyleBackColor = True
        '
        'SampleUrine
        '
        SampleUrine.AutoSize = True
        SampleUrine.Checked = True
        SampleUrine.CheckState = System.Windows.Forms.CheckState.Checked
        SampleUrine.Location = New System.Drawing.Point(252, 52)
        SampleUrine.Name = "SampleUrine"
        SampleUrine.Size = New System.Drawing.Size(51, 17)
        SampleUrine.TabIndex = 27
        SampleUrine.Text = "Urine"
        SampleUrine.UseVisualStyleBackColor = True
        '
        'SampleUrogenital
        '
        SampleUrogenital.AutoSize = True
        SampleUrogenital.Checked = True
        SampleUrogenital.CheckState = System.Windows.Forms.CheckState.Checked
        SampleUrogenital.Location = New System.Drawing.Point(459, 52)
        SampleUrogenital.Name = "SampleUrogenital"
        SampleUrogenital.Size = New System.Drawing.Size(74, 17)
        SampleUrogenital.TabIndex = 28
        SampleUrogenital.Text = "Urogenital"
        SampleUrogenital.UseVisualStyleBackColor = True
        '
        'EnableSampleStatisticsCheckbox
        '
        EnableSampleStatisticsCheckbox.AutoSize = True
        EnableSampleStatisticsCheckbox.Checked = True
        EnableSampleStatisticsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        EnableSampleStatisticsCheckbox.Location = New System.Drawing.Point(5, 187)
        EnableSampleStatisticsCheckbox.Name = "EnableSampleStatisticsCheckbox"
        EnableSampleStatisticsCheckbox.Size = New System.Drawing.Size(104, 17)
        EnableSampleStatisticsCheckbox.TabIndex = 18
        EnableSampleStatisticsCheckbox.Text = "Sample statistics"
        EnableSampleStatisticsCheckbox.UseVisualStyleBackColor = True
        '
        'EnableRISCheckbox
        '
        EnableRISCheckbox.AutoSize = True
        EnableRISCheckbox.Checked = True
        EnableRISCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        EnableRISCheckbox.Location = New System.Drawing.Point(7, 79)
        EnableRISCheckbox.Name = "EnableRISCheckbox"
        EnableRISCheckbox.Size = New System.Drawing.Size(87, 17)
        EnableRISCheckbox.TabIndex = 17
        EnableRISCheckbox.Text = "RIS statistics"
        EnableRISCheckbox.UseVisualStyleBackColor = True
        '
        'GLASS_DataYearLabel
        '
        GLASS_DataYearLabel.AutoSize = True
        GLASS_DataYearLabel.Location = New System.Drawing.Point(4, 7)
        GLASS_DataYearLabel.Name = "GLASS_DataYearLabel"
        GLASS_DataYearLabel.Size = New System.Drawing.Size(56, 13)
        GLASS_DataYearLabel.TabIndex = 5
        GLASS_DataYearLabel.Text = "Data year:"
        '
        'DataYear
        '
        DataYear.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        DataYear.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        DataYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        DataYear.FormattingEnabled = True
        DataYear.Location = New System.Drawing.Point(126, 5)
        DataYear.Name = "DataYear"
        DataYear.Size = New System.Drawing.Size(151, 21)
        DataYear.TabIndex = 4
        '
        'DalmeRix_Panel
        '
        DalmeRix_Panel.Controls.Add(DalmeRixFacilityCodeOverrideTextBox)
        DalmeRix_Panel.Controls.Add(DalmeRixFacilityCodeOverrideLabel)
        DalmeRix_Panel.Controls.Add(HashDalmeRixSpecimenNumber)
        DalmeRix_Panel.Controls.Add(UseDalmeRixDateRangeCheckbox)
        DalmeRix_Panel.Controls.Add(HashDalmeRixPatientID)
        DalmeRix_Panel.Controls.Add(DalmeRix_DatePanel)
        DalmeRix_Panel.Location = New System.Drawing.Point(3, 557)
        DalmeRix_Panel.Name = "DalmeRix_Panel"
        DalmeRix_Panel.Size = New System.Drawing.Size(313, 156)
        DalmeRix_Panel.TabIndex = 17
        DalmeRix_Panel.Visible = False
        '
        'DalmeRixFacilityCodeOverrideTextBox
        '
        DalmeRixFacilityCodeOverrideTextBox.Location = New System.Drawing.Point(169, 49)
        DalmeRixFacilityCodeOverrideTextBox.MaxLength = 5
        DalmeRixFacilityCodeOverrideTextBox.Name = "DalmeRixFacilityCodeOverrideTextBox"
        DalmeRixFacilityCodeOverrideTextBox.Size = New System.Drawing.Size(106, 20)
        DalmeRixFacilityCodeOverrideTextBox.TabIndex = 3
        '
        'DalmeRixFacilityCodeOverrideLabel
        '
        DalmeRixFacilityCodeOverrideLabel.AutoSize = True
        DalmeRixFacilityCodeOverrideLabel.Location = New System.Drawing.Point(3, 52)
        DalmeRixFacilityCodeOverrideLabel.Name = "DalmeRixFacilityCodeOverrideLabel"
        DalmeRixFacilityCodeOverrideLabel.Size = New System.Drawing.Size(107, 13)
        DalmeRixFacilityCodeOverrideLabel.TabIndex = 9
        DalmeRixFacilityCodeOverrideLabel.Text = "Facility code override"
        '
        'HashDalmeRixSpecimenNumber
        '
        HashDalmeRixSpecimenNumber.AutoSize = True
        HashDalmeRixSpecimenNumber.Checked = True
        HashDalmeRixSpecimenNumber.CheckState = System.Windows.Forms.CheckState.Checked
        HashDalmeRixSpecimenNumber.Location = New System.Drawing.Point(3, 26)
        HashDalmeRixSpecimenNumber.Name = "HashDalmeRixSpecimenNumber"
        HashDalmeRixSpecimenNumber.Size = New System.Drawing.Size(148, 17)
        HashDalmeRixSpecimenNumber.TabIndex = 2
        HashDalmeRixSpecimenNumber.Text = "Encrypt specimen number"
        HashDalmeRixSpecimenNumber.UseVisualStyleBackColor = True
        '
        'UseDalmeRixDateRangeCheckbox
        '
        UseDalmeRixDateRangeCheckbox.AutoSize = True
        UseDalmeRixDateRangeCheckbox.Location = New System.Drawing.Point(3, 73)
        UseDalmeRixDateRangeCheckbox.Name = "UseDalmeRixDateRangeCheckbox"
        UseDalmeRixDateRangeCheckbox.Size = New System.Drawing.Size(100, 17)
        UseDalmeRixDateRangeCheckbox.TabIndex = 4
        UseDalmeRixDateRangeCheckbox.Text = "Use a date filter"
        UseDalmeRixDateRangeCheckbox.UseVisualStyleBackColor = True
        '
        'HashDalmeRixPatientID
        '
        HashDalmeRixPatientID.BackColor = System.Drawing.SystemColors.Control
        HashDalmeRixPatientID.Checked = True
        HashDalmeRixPatientID.CheckState = System.Windows.Forms.CheckState.Checked
        HashDalmeRixPatientID.Cursor = System.Windows.Forms.Cursors.Default
        HashDalmeRixPatientID.Font = Font
        HashDalmeRixPatientID.ForeColor = System.Drawing.SystemColors.ControlText
        HashDalmeRixPatientID.Location = New System.Drawing.Point(3, 4)
        HashDalmeRixPatientID.Name = "HashDalmeRixPatientID"
        HashDalmeRixPatientID.RightToLeft = System.Windows.Forms.RightToLeft.No
        HashDalmeRixPatientID.Size = New System.Drawing.Size(189, 16)
        HashDalmeRixPatientID.TabIndex = 1
        HashDalmeRixPatientID.Text = "Encrypt identification number"
        HashDalmeRixPatientID.UseVisualStyleBackColor = True
        '
        'DalmeRix_DatePanel
        '
        DalmeRix_DatePanel.Controls.Add(DalmeRix_YearLabel)
        DalmeRix_DatePanel.Controls.Add(DalmeRix_Month)
        DalmeRix_DatePanel.Controls.Add(DalmeRix_MonthLabel)
        DalmeRix_DatePanel.Controls.Add(DalmeRix_Year)
        DalmeRix_DatePanel.Enabled = False
        DalmeRix_DatePanel.Location = New System.Drawing.Point(3, 96)
        DalmeRix_DatePanel.Name = "DalmeRix_DatePanel"
        DalmeRix_DatePanel.Size = New System.Drawing.Size(307, 56)
        DalmeRix_DatePanel.TabIndex = 5
        '
        'DalmeRix_YearLabel
        '
        DalmeRix_YearLabel.AutoSize = True
        DalmeRix_YearLabel.Location = New System.Drawing.Point(3, 33)
        DalmeRix_YearLabel.Name = "DalmeRix_YearLabel"
        DalmeRix_YearLabel.Size = New System.Drawing.Size(29, 13)
        DalmeRix_YearLabel.TabIndex = 3
        DalmeRix_YearLabel.Text = "Year"
        '
        'DalmeRix_Month
        '
        DalmeRix_Month.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        DalmeRix_Month.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        DalmeRix_Month.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        DalmeRix_Month.FormattingEnabled = True
        DalmeRix_Month.Location = New System.Drawing.Point(96, 3)
        DalmeRix_Month.Name = "DalmeRix_Month"
        DalmeRix_Month.Size = New System.Drawing.Size(176, 21)
        DalmeRix_Month.TabIndex = 0
        '
        'DalmeRix_MonthLabel
        '
        DalmeRix_MonthLabel.AutoSize = True
        DalmeRix_MonthLabel.Location = New System.Drawing.Point(3, 6)
        DalmeRix_MonthLabel.Name = "DalmeRix_MonthLabel"
        DalmeRix_MonthLabel.Size = New System.Drawing.Size(37, 13)
        DalmeRix_MonthLabel.TabIndex = 1
        DalmeRix_MonthLabel.Text = "Month"
        '
        'DalmeRix_Year
        '
        DalmeRix_Year.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        DalmeRix_Year.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        DalmeRix_Year.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        DalmeRix_Year.FormattingEnabled = True
        DalmeRix_Year.Location = New System.Drawing.Point(96, 30)
        DalmeRix_Year.Name = "DalmeRix_Year"
        DalmeRix_Year.Size = New System.Drawing.Size(176, 21)
        DalmeRix_Year.TabIndex = 1
        '
        'EARSNetDataSourceTextBox
        '
        EARSNetDataSourceTextBox.AcceptsReturn = True
        EARSNetDataSourceTextBox.BackColor = System.Drawing.SystemColors.Window
        EARSNetDataSourceTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        EARSNetDataSourceTextBox.Font = Font
        EARSNetDataSourceTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        EARSNetDataSourceTextBox.Location = New System.Drawing.Point(287, 148)
        EARSNetDataSourceTextBox.MaxLength = 0
        EARSNetDataSourceTextBox.Name = "EARSNetDataSourceTextBox"
        EARSNetDataSourceTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        EARSNetDataSourceTextBox.Size = New System.Drawing.Size(153, 20)
        EARSNetDataSourceTextBox.TabIndex = 12
        EARSNetDataSourceTextBox.Text = "txtTESSyDataSource"
        EARSNetDataSourceTextBox.Visible = False
        '
        'EncryptPatientInformationCheckbox
        '
        EncryptPatientInformationCheckbox.BackColor = System.Drawing.SystemColors.Control
        EncryptPatientInformationCheckbox.Cursor = System.Windows.Forms.Cursors.Default
        EncryptPatientInformationCheckbox.Font = Font
        EncryptPatientInformationCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
        EncryptPatientInformationCheckbox.Location = New System.Drawing.Point(8, 119)
        EncryptPatientInformationCheckbox.Name = "EncryptPatientInformationCheckbox"
        EncryptPatientInformationCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        EncryptPatientInformationCheckbox.Size = New System.Drawing.Size(273, 25)
        EncryptPatientInformationCheckbox.TabIndex = 13
        EncryptPatientInformationCheckbox.Text = "&Encrypt patient information"
        EncryptPatientInformationCheckbox.UseVisualStyleBackColor = True
        '
        'CombineFileFormatComboBox
        '
        CombineFileFormatComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        CombineFileFormatComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        CombineFileFormatComboBox.BackColor = System.Drawing.SystemColors.Window
        CombineFileFormatComboBox.Cursor = System.Windows.Forms.Cursors.Default
        CombineFileFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        CombineFileFormatComboBox.Font = Font
        CombineFileFormatComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        CombineFileFormatComboBox.Location = New System.Drawing.Point(129, 15)
        CombineFileFormatComboBox.Name = "CombineFileFormatComboBox"
        CombineFileFormatComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        CombineFileFormatComboBox.Size = New System.Drawing.Size(397, 21)
        CombineFileFormatComboBox.TabIndex = 10
        '
        'BrowseFilesButton
        '
        BrowseFilesButton.BackColor = System.Drawing.SystemColors.Control
        BrowseFilesButton.Cursor = System.Windows.Forms.Cursors.Default
        BrowseFilesButton.Font = Font
        BrowseFilesButton.ForeColor = System.Drawing.SystemColors.ControlText
        BrowseFilesButton.Location = New System.Drawing.Point(596, 91)
        BrowseFilesButton.Name = "BrowseFilesButton"
        BrowseFilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        BrowseFilesButton.Size = New System.Drawing.Size(113, 23)
        BrowseFilesButton.TabIndex = 8
        BrowseFilesButton.Text = "&Browse"
        BrowseFilesButton.UseVisualStyleBackColor = True
        '
        'OutputFile1TextBox
        '
        OutputFile1TextBox.AcceptsReturn = True
        OutputFile1TextBox.BackColor = System.Drawing.SystemColors.Window
        OutputFile1TextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        OutputFile1TextBox.Font = Font
        OutputFile1TextBox.ForeColor = System.Drawing.SystemColors.WindowText
        OutputFile1TextBox.Location = New System.Drawing.Point(8, 93)
        OutputFile1TextBox.MaxLength = 0
        OutputFile1TextBox.Name = "OutputFile1TextBox"
        OutputFile1TextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        OutputFile1TextBox.Size = New System.Drawing.Size(582, 20)
        OutputFile1TextBox.TabIndex = 7
        OutputFile1TextBox.Text = "txtOutputFile"
        '
        'EARSNetDataSourceLabel
        '
        EARSNetDataSourceLabel.BackColor = System.Drawing.SystemColors.Control
        EARSNetDataSourceLabel.Cursor = System.Windows.Forms.Cursors.Default
        EARSNetDataSourceLabel.Font = Font
        EARSNetDataSourceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        EARSNetDataSourceLabel.Location = New System.Drawing.Point(5, 151)
        EARSNetDataSourceLabel.Name = "EARSNetDataSourceLabel"
        EARSNetDataSourceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        EARSNetDataSourceLabel.Size = New System.Drawing.Size(276, 16)
        EARSNetDataSourceLabel.TabIndex = 11
        EARSNetDataSourceLabel.Text = "TESSy DataSource"
        EARSNetDataSourceLabel.Visible = False
        '
        'SaveAsTypeLabel
        '
        SaveAsTypeLabel.BackColor = System.Drawing.SystemColors.Control
        SaveAsTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        SaveAsTypeLabel.Font = Font
        SaveAsTypeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        SaveAsTypeLabel.Location = New System.Drawing.Point(7, 18)
        SaveAsTypeLabel.Name = "SaveAsTypeLabel"
        SaveAsTypeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        SaveAsTypeLabel.Size = New System.Drawing.Size(121, 20)
        SaveAsTypeLabel.TabIndex = 9
        SaveAsTypeLabel.Text = "Save as &type:"
        '
        'NewDataFileLabel
        '
        NewDataFileLabel.BackColor = System.Drawing.SystemColors.Control
        NewDataFileLabel.Cursor = System.Windows.Forms.Cursors.Default
        NewDataFileLabel.Font = Font
        NewDataFileLabel.ForeColor = System.Drawing.SystemColors.ControlText
        NewDataFileLabel.Location = New System.Drawing.Point(12, 74)
        NewDataFileLabel.Name = "NewDataFileLabel"
        NewDataFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        NewDataFileLabel.Size = New System.Drawing.Size(153, 16)
        NewDataFileLabel.TabIndex = 6
        NewDataFileLabel.Text = "&New data file"
        '
        'DataFilesGroupBox
        '
        DataFilesGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        DataFilesGroupBox.BackColor = System.Drawing.SystemColors.Control
        DataFilesGroupBox.Controls.Add(lstInputFiles)
        DataFilesGroupBox.Controls.Add(SelectFilesButton)
        DataFilesGroupBox.Font = Font
        DataFilesGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
        DataFilesGroupBox.Location = New System.Drawing.Point(8, 48)
        DataFilesGroupBox.Name = "DataFilesGroupBox"
        DataFilesGroupBox.Padding = New System.Windows.Forms.Padding(0)
        DataFilesGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataFilesGroupBox.Size = New System.Drawing.Size(257, 387)
        DataFilesGroupBox.TabIndex = 2
        DataFilesGroupBox.TabStop = False
        '
        'lstInputFiles
        '
        lstInputFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        lstInputFiles.BackColor = System.Drawing.SystemColors.Window
        lstInputFiles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        lstInputFiles.Cursor = System.Windows.Forms.Cursors.Default
        lstInputFiles.Font = Font
        lstInputFiles.ForeColor = System.Drawing.SystemColors.WindowText
        lstInputFiles.Location = New System.Drawing.Point(3, 44)
        lstInputFiles.Name = "lstInputFiles"
        lstInputFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        lstInputFiles.SelectionMode = System.Windows.Forms.SelectionMode.None
        lstInputFiles.Size = New System.Drawing.Size(251, 314)
        lstInputFiles.TabIndex = 4
        '
        'SelectFilesButton
        '
        SelectFilesButton.BackColor = System.Drawing.SystemColors.Control
        SelectFilesButton.Cursor = System.Windows.Forms.Cursors.Default
        SelectFilesButton.Font = Font
        SelectFilesButton.ForeColor = System.Drawing.SystemColors.ControlText
        SelectFilesButton.Location = New System.Drawing.Point(3, 13)
        SelectFilesButton.Name = "SelectFilesButton"
        SelectFilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        SelectFilesButton.Size = New System.Drawing.Size(251, 23)
        SelectFilesButton.TabIndex = 3
        SelectFilesButton.Text = "&Select data files"
        SelectFilesButton.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Cancel_Button.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Cancel_Button.BackColor = System.Drawing.SystemColors.Control
        Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Cancel_Button.Font = Font
        Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Cancel_Button.Location = New System.Drawing.Point(876, 440)
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Cancel_Button.Size = New System.Drawing.Size(113, 23)
        Cancel_Button.TabIndex = 17
        Cancel_Button.Text = "E&xit"
        Cancel_Button.UseVisualStyleBackColor = True
        '
        'MergeDataFilesButton
        '
        MergeDataFilesButton.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        MergeDataFilesButton.BackColor = System.Drawing.SystemColors.Control
        MergeDataFilesButton.Cursor = System.Windows.Forms.Cursors.Default
        MergeDataFilesButton.Enabled = False
        MergeDataFilesButton.Font = Font
        MergeDataFilesButton.ForeColor = System.Drawing.SystemColors.ControlText
        MergeDataFilesButton.Location = New System.Drawing.Point(756, 440)
        MergeDataFilesButton.Name = "MergeDataFilesButton"
        MergeDataFilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        MergeDataFilesButton.Size = New System.Drawing.Size(113, 23)
        MergeDataFilesButton.TabIndex = 16
        MergeDataFilesButton.Text = "C&ombine"
        MergeDataFilesButton.UseVisualStyleBackColor = True
        '
        'IndicateFormatLabel
        '
        IndicateFormatLabel.BackColor = System.Drawing.SystemColors.Control
        IndicateFormatLabel.Cursor = System.Windows.Forms.Cursors.Default
        IndicateFormatLabel.Font = Font
        IndicateFormatLabel.ForeColor = System.Drawing.SystemColors.ControlText
        IndicateFormatLabel.Location = New System.Drawing.Point(16, 30)
        IndicateFormatLabel.Name = "IndicateFormatLabel"
        IndicateFormatLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        IndicateFormatLabel.Size = New System.Drawing.Size(409, 16)
        IndicateFormatLabel.TabIndex = 1
        IndicateFormatLabel.Text = "Indicate the format for the new data file."
        '
        'SelectDataFileLabel
        '
        SelectDataFileLabel.BackColor = System.Drawing.SystemColors.Control
        SelectDataFileLabel.Cursor = System.Windows.Forms.Cursors.Default
        SelectDataFileLabel.Font = Font
        SelectDataFileLabel.ForeColor = System.Drawing.SystemColors.ControlText
        SelectDataFileLabel.Location = New System.Drawing.Point(15, 7)
        SelectDataFileLabel.Name = "SelectDataFileLabel"
        SelectDataFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        SelectDataFileLabel.Size = New System.Drawing.Size(421, 16)
        SelectDataFileLabel.TabIndex = 0
        SelectDataFileLabel.Text = "Select the CALNEVIO data files to combine."
        '
        'SummaryProgressMessageLabel
        '
        SummaryProgressMessageLabel.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        SummaryProgressMessageLabel.BackColor = System.Drawing.SystemColors.Control
        SummaryProgressMessageLabel.Cursor = System.Windows.Forms.Cursors.Default
        SummaryProgressMessageLabel.Font = Font
        SummaryProgressMessageLabel.ForeColor = System.Drawing.SystemColors.ControlText
        SummaryProgressMessageLabel.Location = New System.Drawing.Point(13, 435)
        SummaryProgressMessageLabel.Name = "SummaryProgressMessageLabel"
        SummaryProgressMessageLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        SummaryProgressMessageLabel.Size = New System.Drawing.Size(724, 16)
        SummaryProgressMessageLabel.TabIndex = 14
        SummaryProgressMessageLabel.Text = "Data file"
        '
        'NumberOfRecordsLabel
        '
        NumberOfRecordsLabel.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        NumberOfRecordsLabel.BackColor = System.Drawing.SystemColors.Control
        NumberOfRecordsLabel.Cursor = System.Windows.Forms.Cursors.Default
        NumberOfRecordsLabel.Font = Font
        NumberOfRecordsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        NumberOfRecordsLabel.Location = New System.Drawing.Point(13, 454)
        NumberOfRecordsLabel.Name = "NumberOfRecordsLabel"
        NumberOfRecordsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        NumberOfRecordsLabel.Size = New System.Drawing.Size(724, 16)
        NumberOfRecordsLabel.TabIndex = 15
        NumberOfRecordsLabel.Text = "Number of records"
        '
        'CombineExportOrEncryptFilesForm
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        BackColor = System.Drawing.SystemColors.Control
        CancelButton = Cancel_Button
        ClientSize = New System.Drawing.Size(1000, 479)
        Controls.Add(StopAnalysisButton)
        Controls.Add(MainOpitonsGroupBox)
        Controls.Add(DataFilesGroupBox)
        Controls.Add(Cancel_Button)
        Controls.Add(MergeDataFilesButton)
        Controls.Add(IndicateFormatLabel)
        Controls.Add(SelectDataFileLabel)
        Controls.Add(SummaryProgressMessageLabel)
        Controls.Add(NumberOfRecordsLabel)
        Cursor = System.Windows.Forms.Cursors.Default
        Font = Font
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Location = New System.Drawing.Point(89, 116)
        MaximizeBox = False
        MinimizeBox = False
        Name = MODULE_NAME
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Text = "Combine or export data files"
        MainOpitonsGroupBox.ResumeLayout(False)
        MainOpitonsGroupBox.PerformLayout()
        WelveTecs_DataYearPanel.ResumeLayout(False)
        WelveTecs_DataYearPanel.PerformLayout()
        PrilaLia_Panel.ResumeLayout(False)
        PrilaLia_Panel.PerformLayout()
        EGASP_Panel.ResumeLayout(False)
        ExportOptionsPanel.ResumeLayout(False)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.ResumeLayout(False)
        ExportOptions_MeasurementsAndInterpretationsGroupBox.PerformLayout()
        ExportOptions_HorizontalVerticalGroupBox.ResumeLayout(False)
        ExportOptions_HorizontalVerticalGroupBox.PerformLayout()
        ExportDatesPanel.ResumeLayout(False)
        GlassOptionsPanel.ResumeLayout(False)
        GlassOptionsPanel.PerformLayout()
        RISPanel.ResumeLayout(False)
        RISPanel.PerformLayout()
        SamplesPanel.ResumeLayout(False)
        SamplesPanel.PerformLayout()
        DalmeRix_Panel.ResumeLayout(False)
        DalmeRix_Panel.PerformLayout()
        DalmeRix_DatePanel.ResumeLayout(False)
        DalmeRix_DatePanel.PerformLayout()
        DataFilesGroupBox.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
