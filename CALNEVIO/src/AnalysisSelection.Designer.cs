namespace CALNEVIO;

public partial class AnalysisSelection : TorroTec.FormTemplate
{
    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        components = new System.ComponentModel.Container();
        TabContainer = new System.Windows.Forms.TabControl();
        IsolateListingAndSummaryTab = new System.Windows.Forms.TabPage();
        IsolateListing_Options = new System.Windows.Forms.GroupBox();
        IsolateListing_O_SummaryGroupBox = new System.Windows.Forms.GroupBox();
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_O_SummaryNumberOfPatientsRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_O_ClusterAlertsOptionsButton = new System.Windows.Forms.Button();
        IsolateListing_O_SelectedClusterAlgorithmLabel = new System.Windows.Forms.Label();
        IsolateListing_O_IncludeClusterAlertsCheckbox = new System.Windows.Forms.CheckBox();
        IsolateListing_O_ListingGroupBox = new System.Windows.Forms.GroupBox();
        IsolateListing_O_TestInterpretationsRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_O_TestResultsRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_O_IsolateAlertsOptionsButton = new System.Windows.Forms.Button();
        IsolateListing_O_IncludeIsolateAlertsCheckbox = new System.Windows.Forms.CheckBox();
        IsolateListing_RF = new System.Windows.Forms.GroupBox();
        IsolateListing_RF_SummaryPanel = new System.Windows.Forms.Panel();
        IsolateListing_RF_Row3Date = new System.Windows.Forms.ComboBox();
        IsolateListingSummary_RF_Row3 = new System.Windows.Forms.ComboBox();
        IsolateListing_RF_Row2Date = new System.Windows.Forms.ComboBox();
        IsolateListingColumnsVariable = new System.Windows.Forms.ComboBox();
        IsolateListing_RF_Row1Date = new System.Windows.Forms.ComboBox();
        IsolateListingSummary_RF_Row2 = new System.Windows.Forms.ComboBox();
        IsolateListing_ColumnsLabel = new System.Windows.Forms.Label();
        IsolateListingColumnsTimeInterval = new System.Windows.Forms.ComboBox();
        IsolateListingSummary_RF_Row1 = new System.Windows.Forms.ComboBox();
        IsolateListing_Row3Label = new System.Windows.Forms.Label();
        IsolateListingSummaryLabel = new System.Windows.Forms.Label();
        IsolateListingRowsLabel = new System.Windows.Forms.Label();
        IsolateListing_Row2Label = new System.Windows.Forms.Label();
        IsolateListing_Row1Label = new System.Windows.Forms.Label();
        IsolateListing_RF_BothRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_RF_ListingRadioButton = new System.Windows.Forms.RadioButton();
        IsolateListing_RF_TablesAndGraphsPanel = new System.Windows.Forms.Panel();
        IsolateListing_RF_GraphsCheckbox = new System.Windows.Forms.CheckBox();
        IsolateListing_RF_TablesCheckbox = new System.Windows.Forms.CheckBox();
        IsolateListing_RF_SummaryRadioButton = new System.Windows.Forms.RadioButton();
        RisTab = new System.Windows.Forms.TabPage();
        RisOptionsGroupBox = new System.Windows.Forms.GroupBox();
        Ris_Min_MinimumNumberOfIsolatesGroupBox = new System.Windows.Forms.GroupBox();
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox = new System.Windows.Forms.CheckBox();
        Ris_Min_MinimumPercentageOfIsolatesNumericUpDown = new System.Windows.Forms.NumericUpDown();
        Ris_Min_EnableMinimumNumberOfIsolatesCheckbox = new System.Windows.Forms.CheckBox();
        Ris_Min_MinimumNumberOfIsolatesNumericUpDown = new System.Windows.Forms.NumericUpDown();
        Ris_O_HistogramsGroupBox = new System.Windows.Forms.GroupBox();
        Ris_O_MIC_PanelsComboBox = new System.Windows.Forms.ComboBox();
        Ris_O_MIC_PanelsCheckbox = new System.Windows.Forms.CheckBox();
        Ris_O_DisplayHistogramLegendCheckbox = new System.Windows.Forms.CheckBox();
        _Ris_O_QualityControlStrainComboBox = new System.Windows.Forms.ComboBox();
        _Ris_O_BreakpointsRadioButton = new System.Windows.Forms.RadioButton();
        _Ris_O_QualityControlRadioButton = new System.Windows.Forms.RadioButton();
        Ris_O_MeasurementRangeGroupBox = new System.Windows.Forms.GroupBox();
        Ris_O_ugLabel = new System.Windows.Forms.Label();
        Ris_O_MM_Label = new System.Windows.Forms.Label();
        Ris_O_DiskDiffusionLabel = new System.Windows.Forms.Label();
        Ris_O_MicAndEtestLabel = new System.Windows.Forms.Label();
        Ris_O_HighMicValueComboBox = new System.Windows.Forms.ComboBox();
        Ris_O_LowDiskValueComboBox = new System.Windows.Forms.ComboBox();
        Ris_O_LowMicValueComboBox = new System.Windows.Forms.ComboBox();
        Ris_O_UpperHyphen = new System.Windows.Forms.Label();
        Ris_O_HighDiskValueComboBox = new System.Windows.Forms.ComboBox();
        Ris_O_LowerHyphen = new System.Windows.Forms.Label();
        Ris_O_PercentageOrNumberOfIsolatesGroupBox = new System.Windows.Forms.GroupBox();
        Ris_O_NumberOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        Ris_O_PercentageOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        Ris_AntibioticsGroupBox = new System.Windows.Forms.GroupBox();
        Ris_Abx_BrowseAbxButton = new System.Windows.Forms.Button();
        Ris_Abx_SelectAntibioticsRadioButton = new System.Windows.Forms.RadioButton();
        Ris_Abx_AllAntibioticsRadioButton = new System.Windows.Forms.RadioButton();
        Ris_RF = new System.Windows.Forms.GroupBox();
        Ris_RF_RisAndSummaryFlowPanel = new System.Windows.Forms.FlowLayoutPanel();
        Ris_RF_RisAndTestMeasurementsPanel = new System.Windows.Forms.Panel();
        Ris_RF_RisRow4TimeInterval = new System.Windows.Forms.ComboBox();
        Ris_RF_Row1DropDown = new System.Windows.Forms.ComboBox();
        Ris_RF_RowsLabel = new System.Windows.Forms.Label();
        Ris_RF_SummaryLabel = new System.Windows.Forms.Label();
        Ris_RF_RisRow3TimeInterval = new System.Windows.Forms.ComboBox();
        Ris_RF_Row3 = new System.Windows.Forms.ComboBox();
        Ris_RF_RisRow2TimeInterval = new System.Windows.Forms.ComboBox();
        Ris_RF_Row2Label = new System.Windows.Forms.Label();
        Ris_RF_Row1Label = new System.Windows.Forms.Label();
        Ris_RF_RisRow4 = new System.Windows.Forms.ComboBox();
        Ris_RF_RisRow2 = new System.Windows.Forms.ComboBox();
        Ris_RF_Row3Label = new System.Windows.Forms.Label();
        Ris_RF_Row4Label = new System.Windows.Forms.Label();
        Ris_RF_SummaryPanel = new System.Windows.Forms.Panel();
        Ris_RF_SummaryColumnsChecklist = new System.Windows.Forms.CheckedListBox();
        Ris_RF_SummarySummaryLabel = new System.Windows.Forms.Label();
        Ris_RF_SummaryVar1DropDown = new System.Windows.Forms.ComboBox();
        Ris_RF_SummaryRow2 = new System.Windows.Forms.ComboBox();
        Ris_RF_SummaryColumnsLabel = new System.Windows.Forms.Label();
        Label4 = new System.Windows.Forms.Label();
        Label2 = new System.Windows.Forms.Label();
        Ris_RF_SummaryRow2TimeInterval = new System.Windows.Forms.ComboBox();
        Label5 = new System.Windows.Forms.Label();
        Ris_RF_SummaryRow3TimeInterval = new System.Windows.Forms.ComboBox();
        Ris_RF_SummaryRowsLabel = new System.Windows.Forms.Label();
        Ris_RF_SummaryRow3 = new System.Windows.Forms.ComboBox();
        Ris_RF_SummaryTablesAndGraphsPanel = new System.Windows.Forms.Panel();
        Ris_RF_SummaryGraphsCheckbox = new System.Windows.Forms.CheckBox();
        Ris_RF_SummaryTablesCheckbox = new System.Windows.Forms.CheckBox();
        Ris_RF_SummaryRadioButton = new System.Windows.Forms.RadioButton();
        Ris_RF_RisTablesAndGraphsPanel = new System.Windows.Forms.Panel();
        Ris_RF_RisGraphsCheckbox = new System.Windows.Forms.CheckBox();
        Ris_RF_RisTablesCheckbox = new System.Windows.Forms.CheckBox();
        Ris_RF_RisAndTestMeasurementsRadioButton = new System.Windows.Forms.RadioButton();
        ScatterplotTab = new System.Windows.Forms.TabPage();
        Scatterplot_O_GroupBox = new System.Windows.Forms.GroupBox();
        Scatterplot_O_IncludeRegressionLineCheckbox = new System.Windows.Forms.CheckBox();
        Scatterplot_O_NumberOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        Scatterplot_O_PercentageOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        Scatterplot_AntibioticsGroupBox = new System.Windows.Forms.GroupBox();
        Scatterplot_Abx_YAxisLabel = new System.Windows.Forms.Label();
        Scatterplot_Abx_XAxisLabel = new System.Windows.Forms.Label();
        Scatterplot_Abx_YAxisDrug = new System.Windows.Forms.ComboBox();
        Scatterplot_Abx_XAxisDrug = new System.Windows.Forms.ComboBox();
        Scatterplot_ReportFormatGroupBox = new System.Windows.Forms.GroupBox();
        Scatterplot_RF_TestInterpretationsRadioButton = new System.Windows.Forms.RadioButton();
        Scatterplot_RF_TestMeasurementsRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfilesTab = new System.Windows.Forms.TabPage();
        ResistanceProfiles_OptionsGroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_ListingGroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_Listing_TestInterpretationsRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_Listing_TestResultsRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_IG_IntermediateGroupingGroupBox = new System.Windows.Forms.GroupBox();
        _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton = new System.Windows.Forms.RadioButton();
        _ResistanceProfiles_IG_GroupWithResistantRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_SummaryGroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_Summary_NumberOfIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_Summary_NumberOfPatientsRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_Summary_SelectedAlgorithmLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox = new System.Windows.Forms.CheckBox();
        ResistanceProfiles_Summary_ClusterAlertsOptionsButton = new System.Windows.Forms.Button();
        ResistanceProfiles_AntibioticsGroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_Abx_EditProfilesButton = new System.Windows.Forms.Button();
        ResistanceProfiles_Abx_ResistanceProfileLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_Abx_ResistanceProfile = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_ProfileRestrictions_GroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown = new System.Windows.Forms.NumericUpDown();
        ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_ReportFormatGroupBox = new System.Windows.Forms.GroupBox();
        ResistanceProfiles_RF_BothRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_RF_TablesAndGraphsPanel = new System.Windows.Forms.Panel();
        ResistanceProfiles_RF_GraphsCheckbox = new System.Windows.Forms.CheckBox();
        ResistanceProfiles_RF_TablesCheckbox = new System.Windows.Forms.CheckBox();
        ResistanceProfiles_RF_SummaryRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_RF_ListingRadioButton = new System.Windows.Forms.RadioButton();
        ResistanceProfiles_RF_RowsAndColumnsPanel = new System.Windows.Forms.Panel();
        ResistanceProfiles_RF_Row3TimeInterval = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_Row2TimeInterval = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_ColumnsLabel = new System.Windows.Forms.Label();
        Label3 = new System.Windows.Forms.Label();
        Label6 = new System.Windows.Forms.Label();
        Label7 = new System.Windows.Forms.Label();
        ResistanceProfiles_RF_RowsLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_RF_SummaryLabel = new System.Windows.Forms.Label();
        ResistanceProfiles_RF_Row1 = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_ColumnsTimeInterval = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_Row2 = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_Columns = new System.Windows.Forms.ComboBox();
        ResistanceProfiles_RF_Row3 = new System.Windows.Forms.ComboBox();
        BacTrack_IsolateAlertsTab = new System.Windows.Forms.TabPage();
        BacTrack_AlertsGroupBox = new System.Windows.Forms.GroupBox();
        BacTrack_Alerts_ListingOptionsButton = new System.Windows.Forms.Button();
        BacTrack_Alerts_ListingLabel = new System.Windows.Forms.Label();
        BacTrack_ReportFormatGroupBox = new System.Windows.Forms.GroupBox();
        BacTrack_RF_ListingAndSummaryPanel = new System.Windows.Forms.Panel();
        BacTrack_RF_SummaryCheckbox = new System.Windows.Forms.CheckBox();
        BacTrack_RF_ListingCheckbox = new System.Windows.Forms.CheckBox();
        BacTrack_RF_IsolateAlertsRadioButton = new System.Windows.Forms.RadioButton();
        BacTrack_RF_CreateDictionaryRadioButton = new System.Windows.Forms.RadioButton();
        ClusterAlertsTab = new System.Windows.Forms.TabPage();
        ClusterAlerts_OptionsGroupBox = new System.Windows.Forms.GroupBox();
        ClusterAlerts_ResistanceProfilesOptionsGroupBox = new System.Windows.Forms.GroupBox();
        ClusterAlerts_EditResistanceProfilesButton = new System.Windows.Forms.Button();
        ClusterAlerts_ResistanceProfilesComboBox = new System.Windows.Forms.ComboBox();
        Cluster_ClusterAlertsGroupBox = new System.Windows.Forms.GroupBox();
        SaTScanInfoLink = new System.Windows.Forms.LinkLabel();
        Cluster_O_SelectedAlgorithmLabel = new System.Windows.Forms.Label();
        Cluster_O_OptionsButton = new System.Windows.Forms.Button();
        ClusterAlerts_ListingGroupBox = new System.Windows.Forms.GroupBox();
        ClusterAlerts_Listing_TestInterpretationsRadioButton = new System.Windows.Forms.RadioButton();
        ClusterAlerts_Listing_TestResultsRadioButton = new System.Windows.Forms.RadioButton();
        Cluster_ReportFormatGroupBox = new System.Windows.Forms.GroupBox();
        Cluster_RF_RowsAndColumnsPanel = new System.Windows.Forms.Panel();
        Cluster_RF_ColumnsLabel = new System.Windows.Forms.Label();
        Label8 = new System.Windows.Forms.Label();
        Label9 = new System.Windows.Forms.Label();
        Label10 = new System.Windows.Forms.Label();
        Cluster_RF_RowsLabel = new System.Windows.Forms.Label();
        Cluster_RF_SummaryLabel = new System.Windows.Forms.Label();
        Cluster_RF_Row1 = new System.Windows.Forms.ComboBox();
        Cluster_RF_ColumnsTimeInterval = new System.Windows.Forms.ComboBox();
        Cluster_RF_Row2 = new System.Windows.Forms.ComboBox();
        Cluster_RF_Columns = new System.Windows.Forms.ComboBox();
        Cluster_RF_Row3 = new System.Windows.Forms.ComboBox();
        Cluster_RF_IsolateListingCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_SummaryPanel = new System.Windows.Forms.Panel();
        Cluster_RF_Summary_GraphsCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_Summary_TablesCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_SignalSummaryCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_DailyPanel = new System.Windows.Forms.Panel();
        Cluster_RF_Daily_GraphsCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_Daily_TablesCheckbox = new System.Windows.Forms.CheckBox();
        Cluster_RF_DailySignalsCheckbox = new System.Windows.Forms.CheckBox();
        OkButton = new System.Windows.Forms.Button();
        ExpertRulesButton = new System.Windows.Forms.Button();
        UseDynamicBreakpointsCheckbox = new System.Windows.Forms.CheckBox();
        ConfigureDynamicBreakpointsButton = new System.Windows.Forms.Button();
        GeneralInstructionsToolTip = new System.Windows.Forms.ToolTip(components);
        TabContainer.SuspendLayout();
        IsolateListingAndSummaryTab.SuspendLayout();
        IsolateListing_Options.SuspendLayout();
        IsolateListing_O_SummaryGroupBox.SuspendLayout();
        IsolateListing_O_ListingGroupBox.SuspendLayout();
        IsolateListing_RF.SuspendLayout();
        IsolateListing_RF_SummaryPanel.SuspendLayout();
        IsolateListing_RF_TablesAndGraphsPanel.SuspendLayout();
        RisTab.SuspendLayout();
        RisOptionsGroupBox.SuspendLayout();
        Ris_Min_MinimumNumberOfIsolatesGroupBox.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)Ris_Min_MinimumPercentageOfIsolatesNumericUpDown).BeginInit();
        ((System.ComponentModel.ISupportInitialize)Ris_Min_MinimumNumberOfIsolatesNumericUpDown).BeginInit();
        Ris_O_HistogramsGroupBox.SuspendLayout();
        Ris_O_MeasurementRangeGroupBox.SuspendLayout();
        Ris_O_PercentageOrNumberOfIsolatesGroupBox.SuspendLayout();
        Ris_AntibioticsGroupBox.SuspendLayout();
        Ris_RF.SuspendLayout();
        Ris_RF_RisAndSummaryFlowPanel.SuspendLayout();
        Ris_RF_RisAndTestMeasurementsPanel.SuspendLayout();
        Ris_RF_SummaryPanel.SuspendLayout();
        Ris_RF_SummaryTablesAndGraphsPanel.SuspendLayout();
        Ris_RF_RisTablesAndGraphsPanel.SuspendLayout();
        ScatterplotTab.SuspendLayout();
        Scatterplot_O_GroupBox.SuspendLayout();
        Scatterplot_AntibioticsGroupBox.SuspendLayout();
        Scatterplot_ReportFormatGroupBox.SuspendLayout();
        ResistanceProfilesTab.SuspendLayout();
        ResistanceProfiles_OptionsGroupBox.SuspendLayout();
        ResistanceProfiles_ListingGroupBox.SuspendLayout();
        ResistanceProfiles_IG_IntermediateGroupingGroupBox.SuspendLayout();
        ResistanceProfiles_SummaryGroupBox.SuspendLayout();
        ResistanceProfiles_AntibioticsGroupBox.SuspendLayout();
        ResistanceProfiles_ProfileRestrictions_GroupBox.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown).BeginInit();
        ResistanceProfiles_ReportFormatGroupBox.SuspendLayout();
        ResistanceProfiles_RF_TablesAndGraphsPanel.SuspendLayout();
        ResistanceProfiles_RF_RowsAndColumnsPanel.SuspendLayout();
        BacTrack_IsolateAlertsTab.SuspendLayout();
        BacTrack_AlertsGroupBox.SuspendLayout();
        BacTrack_ReportFormatGroupBox.SuspendLayout();
        BacTrack_RF_ListingAndSummaryPanel.SuspendLayout();
        ClusterAlertsTab.SuspendLayout();
        ClusterAlerts_OptionsGroupBox.SuspendLayout();
        ClusterAlerts_ResistanceProfilesOptionsGroupBox.SuspendLayout();
        Cluster_ClusterAlertsGroupBox.SuspendLayout();
        ClusterAlerts_ListingGroupBox.SuspendLayout();
        Cluster_ReportFormatGroupBox.SuspendLayout();
        Cluster_RF_RowsAndColumnsPanel.SuspendLayout();
        Cluster_RF_SummaryPanel.SuspendLayout();
        Cluster_RF_DailyPanel.SuspendLayout();
        SuspendLayout();
        // 
        // TabContainer
        // 
        TabContainer.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        TabContainer.Appearance = System.Windows.Forms.TabAppearance.Buttons;
        TabContainer.Controls.Add(IsolateListingAndSummaryTab);
        TabContainer.Controls.Add(RisTab);
        TabContainer.Controls.Add(ScatterplotTab);
        TabContainer.Controls.Add(ResistanceProfilesTab);
        TabContainer.Controls.Add(BacTrack_IsolateAlertsTab);
        TabContainer.Controls.Add(ClusterAlertsTab);
        TabContainer.Location = new System.Drawing.Point(18, 18);
        TabContainer.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        TabContainer.Name = "TabContainer";
        TabContainer.SelectedIndex = 0;
        TabContainer.Size = new System.Drawing.Size(1334, 718);
        TabContainer.TabIndex = 0;
        TabContainer.Selected += new System.Windows.Forms.TabControlEventHandler(ChangeTitleBarOnTabSelection);
        // 
        // IsolateListingAndSummaryTab
        // 
        IsolateListingAndSummaryTab.BackColor = System.Drawing.SystemColors.Control;
        IsolateListingAndSummaryTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        IsolateListingAndSummaryTab.Controls.Add(IsolateListing_Options);
        IsolateListingAndSummaryTab.Controls.Add(IsolateListing_RF);
        IsolateListingAndSummaryTab.Location = new System.Drawing.Point(4, 32);
        IsolateListingAndSummaryTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingAndSummaryTab.Name = "IsolateListingAndSummaryTab";
        IsolateListingAndSummaryTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingAndSummaryTab.Size = new System.Drawing.Size(1326, 682);
        IsolateListingAndSummaryTab.TabIndex = 0;
        IsolateListingAndSummaryTab.Text = "Isolate listing and summary";
        // 
        // IsolateListing_Options
        // 
        IsolateListing_Options.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_Options.Controls.Add(IsolateListing_O_SummaryGroupBox);
        IsolateListing_Options.Controls.Add(IsolateListing_O_ListingGroupBox);
        IsolateListing_Options.Location = new System.Drawing.Point(9, 278);
        IsolateListing_Options.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_Options.Name = "IsolateListing_Options";
        IsolateListing_Options.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_Options.Size = new System.Drawing.Size(1300, 282);
        IsolateListing_Options.TabIndex = 2;
        IsolateListing_Options.TabStop = false;
        IsolateListing_Options.Text = "Options";
        // 
        // IsolateListing_O_SummaryGroupBox
        // 
        IsolateListing_O_SummaryGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_O_SummaryGroupBox.Controls.Add(IsolateListing_O_SummaryNumberOfIsolatesRadioButton);
        IsolateListing_O_SummaryGroupBox.Controls.Add(IsolateListing_O_SummaryNumberOfPatientsRadioButton);
        IsolateListing_O_SummaryGroupBox.Controls.Add(IsolateListing_O_ClusterAlertsOptionsButton);
        IsolateListing_O_SummaryGroupBox.Controls.Add(IsolateListing_O_SelectedClusterAlgorithmLabel);
        IsolateListing_O_SummaryGroupBox.Controls.Add(IsolateListing_O_IncludeClusterAlertsCheckbox);
        IsolateListing_O_SummaryGroupBox.Location = new System.Drawing.Point(888, 29);
        IsolateListing_O_SummaryGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_SummaryGroupBox.Name = "IsolateListing_O_SummaryGroupBox";
        IsolateListing_O_SummaryGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_SummaryGroupBox.Size = new System.Drawing.Size(404, 242);
        IsolateListing_O_SummaryGroupBox.TabIndex = 22;
        IsolateListing_O_SummaryGroupBox.TabStop = false;
        IsolateListing_O_SummaryGroupBox.Text = "Summary";
        // 
        // IsolateListing_O_SummaryNumberOfIsolatesRadioButton
        // 
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.AutoSize = true;
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 65);
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Name = "IsolateListing_O_SummaryNumberOfIsolatesRadioButton";
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Size = new System.Drawing.Size(159, 24);
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.TabIndex = 19;
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.TabStop = true;
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Text = "Number of isolates";
        IsolateListing_O_SummaryNumberOfIsolatesRadioButton.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_O_SummaryNumberOfPatientsRadioButton
        // 
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.AutoSize = true;
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Checked = true;
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Location = new System.Drawing.Point(9, 29);
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Name = "IsolateListing_O_SummaryNumberOfPatientsRadioButton";
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Size = new System.Drawing.Size(162, 24);
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.TabIndex = 18;
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.TabStop = true;
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.Text = "Number of patients";
        IsolateListing_O_SummaryNumberOfPatientsRadioButton.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_O_ClusterAlertsOptionsButton
        // 
        IsolateListing_O_ClusterAlertsOptionsButton.Location = new System.Drawing.Point(36, 174);
        IsolateListing_O_ClusterAlertsOptionsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_ClusterAlertsOptionsButton.Name = "IsolateListing_O_ClusterAlertsOptionsButton";
        IsolateListing_O_ClusterAlertsOptionsButton.Size = new System.Drawing.Size(198, 35);
        IsolateListing_O_ClusterAlertsOptionsButton.TabIndex = 17;
        IsolateListing_O_ClusterAlertsOptionsButton.Text = "Options";
        IsolateListing_O_ClusterAlertsOptionsButton.UseVisualStyleBackColor = true;
        IsolateListing_O_ClusterAlertsOptionsButton.Click += new System.EventHandler(IsolateListing_O_ClusterAlertsOptionsButton_Click);
        // 
        // IsolateListing_O_SelectedClusterAlgorithmLabel
        // 
        IsolateListing_O_SelectedClusterAlgorithmLabel.AutoSize = true;
        IsolateListing_O_SelectedClusterAlgorithmLabel.Location = new System.Drawing.Point(9, 214);
        IsolateListing_O_SelectedClusterAlgorithmLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListing_O_SelectedClusterAlgorithmLabel.Name = "IsolateListing_O_SelectedClusterAlgorithmLabel";
        IsolateListing_O_SelectedClusterAlgorithmLabel.Size = new System.Drawing.Size(193, 20);
        IsolateListing_O_SelectedClusterAlgorithmLabel.TabIndex = 6;
        IsolateListing_O_SelectedClusterAlgorithmLabel.Text = "[Selected algorithm name]";
        // 
        // IsolateListing_O_IncludeClusterAlertsCheckbox
        // 
        IsolateListing_O_IncludeClusterAlertsCheckbox.AutoSize = true;
        IsolateListing_O_IncludeClusterAlertsCheckbox.Checked = true;
        IsolateListing_O_IncludeClusterAlertsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
        IsolateListing_O_IncludeClusterAlertsCheckbox.Location = new System.Drawing.Point(9, 138);
        IsolateListing_O_IncludeClusterAlertsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_IncludeClusterAlertsCheckbox.Name = "IsolateListing_O_IncludeClusterAlertsCheckbox";
        IsolateListing_O_IncludeClusterAlertsCheckbox.Size = new System.Drawing.Size(174, 24);
        IsolateListing_O_IncludeClusterAlertsCheckbox.TabIndex = 16;
        IsolateListing_O_IncludeClusterAlertsCheckbox.Text = "Include cluster alerts";
        IsolateListing_O_IncludeClusterAlertsCheckbox.UseVisualStyleBackColor = true;
        IsolateListing_O_IncludeClusterAlertsCheckbox.CheckedChanged += new System.EventHandler(IsolateListing_O_IncludeClusterAlertsCheckbox_CheckedChanged);
        // 
        // IsolateListing_O_ListingGroupBox
        // 
        IsolateListing_O_ListingGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
        IsolateListing_O_ListingGroupBox.Controls.Add(IsolateListing_O_TestInterpretationsRadioButton);
        IsolateListing_O_ListingGroupBox.Controls.Add(IsolateListing_O_TestResultsRadioButton);
        IsolateListing_O_ListingGroupBox.Controls.Add(IsolateListing_O_IsolateAlertsOptionsButton);
        IsolateListing_O_ListingGroupBox.Controls.Add(IsolateListing_O_IncludeIsolateAlertsCheckbox);
        IsolateListing_O_ListingGroupBox.Location = new System.Drawing.Point(9, 29);
        IsolateListing_O_ListingGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_ListingGroupBox.Name = "IsolateListing_O_ListingGroupBox";
        IsolateListing_O_ListingGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_ListingGroupBox.Size = new System.Drawing.Size(404, 242);
        IsolateListing_O_ListingGroupBox.TabIndex = 21;
        IsolateListing_O_ListingGroupBox.TabStop = false;
        IsolateListing_O_ListingGroupBox.Text = "Listing";
        // 
        // IsolateListing_O_TestInterpretationsRadioButton
        // 
        IsolateListing_O_TestInterpretationsRadioButton.AutoSize = true;
        IsolateListing_O_TestInterpretationsRadioButton.Location = new System.Drawing.Point(9, 65);
        IsolateListing_O_TestInterpretationsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_TestInterpretationsRadioButton.Name = "IsolateListing_O_TestInterpretationsRadioButton";
        IsolateListing_O_TestInterpretationsRadioButton.Size = new System.Drawing.Size(164, 24);
        IsolateListing_O_TestInterpretationsRadioButton.TabIndex = 19;
        IsolateListing_O_TestInterpretationsRadioButton.Text = "Test interpretations";
        IsolateListing_O_TestInterpretationsRadioButton.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_O_TestResultsRadioButton
        // 
        IsolateListing_O_TestResultsRadioButton.AutoSize = true;
        IsolateListing_O_TestResultsRadioButton.Location = new System.Drawing.Point(9, 29);
        IsolateListing_O_TestResultsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_TestResultsRadioButton.Name = "IsolateListing_O_TestResultsRadioButton";
        IsolateListing_O_TestResultsRadioButton.Size = new System.Drawing.Size(109, 24);
        IsolateListing_O_TestResultsRadioButton.TabIndex = 18;
        IsolateListing_O_TestResultsRadioButton.Text = "Test results";
        IsolateListing_O_TestResultsRadioButton.UseVisualStyleBackColor = true;
        IsolateListing_O_TestResultsRadioButton.CheckedChanged += new System.EventHandler(SyncTestResultsOrInterpretationsSelection);
        // 
        // IsolateListing_O_IsolateAlertsOptionsButton
        // 
        IsolateListing_O_IsolateAlertsOptionsButton.Location = new System.Drawing.Point(36, 174);
        IsolateListing_O_IsolateAlertsOptionsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_IsolateAlertsOptionsButton.Name = "IsolateListing_O_IsolateAlertsOptionsButton";
        IsolateListing_O_IsolateAlertsOptionsButton.Size = new System.Drawing.Size(198, 35);
        IsolateListing_O_IsolateAlertsOptionsButton.TabIndex = 15;
        IsolateListing_O_IsolateAlertsOptionsButton.Text = "Options";
        IsolateListing_O_IsolateAlertsOptionsButton.UseVisualStyleBackColor = true;
        IsolateListing_O_IsolateAlertsOptionsButton.Click += new System.EventHandler(DisplayIsolateAlertsForm);
        // 
        // IsolateListing_O_IncludeIsolateAlertsCheckbox
        // 
        IsolateListing_O_IncludeIsolateAlertsCheckbox.AutoSize = true;
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Checked = true;
        IsolateListing_O_IncludeIsolateAlertsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Location = new System.Drawing.Point(9, 138);
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Name = "IsolateListing_O_IncludeIsolateAlertsCheckbox";
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Size = new System.Drawing.Size(230, 24);
        IsolateListing_O_IncludeIsolateAlertsCheckbox.TabIndex = 14;
        IsolateListing_O_IncludeIsolateAlertsCheckbox.Text = "Include microbiological alerts";
        IsolateListing_O_IncludeIsolateAlertsCheckbox.UseVisualStyleBackColor = true;
        IsolateListing_O_IncludeIsolateAlertsCheckbox.CheckedChanged += new System.EventHandler(IsolateListing_O_IncludeIsolateAlertsCheckbox_CheckedChanged);
        // 
        // IsolateListing_RF
        // 
        IsolateListing_RF.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_RF.Controls.Add(IsolateListing_RF_SummaryPanel);
        IsolateListing_RF.Controls.Add(IsolateListing_RF_BothRadioButton);
        IsolateListing_RF.Controls.Add(IsolateListing_RF_ListingRadioButton);
        IsolateListing_RF.Controls.Add(IsolateListing_RF_TablesAndGraphsPanel);
        IsolateListing_RF.Controls.Add(IsolateListing_RF_SummaryRadioButton);
        IsolateListing_RF.Location = new System.Drawing.Point(9, 9);
        IsolateListing_RF.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF.Name = "IsolateListing_RF";
        IsolateListing_RF.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF.Size = new System.Drawing.Size(1300, 258);
        IsolateListing_RF.TabIndex = 1;
        IsolateListing_RF.TabStop = false;
        IsolateListing_RF.Text = "Report format";
        // 
        // IsolateListing_RF_SummaryPanel
        // 
        IsolateListing_RF_SummaryPanel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_RF_Row3Date);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingSummary_RF_Row3);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_RF_Row2Date);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingColumnsVariable);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_RF_Row1Date);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingSummary_RF_Row2);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_ColumnsLabel);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingColumnsTimeInterval);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingSummary_RF_Row1);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_Row3Label);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingSummaryLabel);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListingRowsLabel);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_Row2Label);
        IsolateListing_RF_SummaryPanel.Controls.Add(IsolateListing_Row1Label);
        IsolateListing_RF_SummaryPanel.Location = new System.Drawing.Point(660, 22);
        IsolateListing_RF_SummaryPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_SummaryPanel.Name = "IsolateListing_RF_SummaryPanel";
        IsolateListing_RF_SummaryPanel.Size = new System.Drawing.Size(632, 228);
        IsolateListing_RF_SummaryPanel.TabIndex = 14;
        // 
        // IsolateListing_RF_Row3Date
        // 
        IsolateListing_RF_Row3Date.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_RF_Row3Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListing_RF_Row3Date.FormattingEnabled = true;
        IsolateListing_RF_Row3Date.Location = new System.Drawing.Point(465, 118);
        IsolateListing_RF_Row3Date.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_Row3Date.Name = "IsolateListing_RF_Row3Date";
        IsolateListing_RF_Row3Date.Size = new System.Drawing.Size(160, 28);
        IsolateListing_RF_Row3Date.TabIndex = 11;
        // 
        // IsolateListingSummary_RF_Row3
        // 
        IsolateListingSummary_RF_Row3.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingSummary_RF_Row3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListingSummary_RF_Row3.FormattingEnabled = true;
        IsolateListingSummary_RF_Row3.Location = new System.Drawing.Point(124, 118);
        IsolateListingSummary_RF_Row3.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingSummary_RF_Row3.Name = "IsolateListingSummary_RF_Row3";
        IsolateListingSummary_RF_Row3.Size = new System.Drawing.Size(330, 28);
        IsolateListingSummary_RF_Row3.TabIndex = 10;
        IsolateListingSummary_RF_Row3.Tag = "IsolateListing_RF_Row3Date";
        IsolateListingSummary_RF_Row3.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
        // 
        // IsolateListing_RF_Row2Date
        // 
        IsolateListing_RF_Row2Date.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_RF_Row2Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListing_RF_Row2Date.FormattingEnabled = true;
        IsolateListing_RF_Row2Date.Location = new System.Drawing.Point(465, 78);
        IsolateListing_RF_Row2Date.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_Row2Date.Name = "IsolateListing_RF_Row2Date";
        IsolateListing_RF_Row2Date.Size = new System.Drawing.Size(160, 28);
        IsolateListing_RF_Row2Date.TabIndex = 9;
        // 
        // IsolateListingColumnsVariable
        // 
        IsolateListingColumnsVariable.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingColumnsVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListingColumnsVariable.FormattingEnabled = true;
        IsolateListingColumnsVariable.Location = new System.Drawing.Point(124, 182);
        IsolateListingColumnsVariable.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingColumnsVariable.Name = "IsolateListingColumnsVariable";
        IsolateListingColumnsVariable.Size = new System.Drawing.Size(330, 28);
        IsolateListingColumnsVariable.TabIndex = 12;
        IsolateListingColumnsVariable.Tag = "IsolateListingColumnsTimeInterval";
        IsolateListingColumnsVariable.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
        // 
        // IsolateListing_RF_Row1Date
        // 
        IsolateListing_RF_Row1Date.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_RF_Row1Date.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListing_RF_Row1Date.FormattingEnabled = true;
        IsolateListing_RF_Row1Date.Location = new System.Drawing.Point(465, 35);
        IsolateListing_RF_Row1Date.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_Row1Date.Name = "IsolateListing_RF_Row1Date";
        IsolateListing_RF_Row1Date.Size = new System.Drawing.Size(160, 28);
        IsolateListing_RF_Row1Date.TabIndex = 7;
        // 
        // IsolateListingSummary_RF_Row2
        // 
        IsolateListingSummary_RF_Row2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingSummary_RF_Row2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListingSummary_RF_Row2.FormattingEnabled = true;
        IsolateListingSummary_RF_Row2.Location = new System.Drawing.Point(124, 78);
        IsolateListingSummary_RF_Row2.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingSummary_RF_Row2.Name = "IsolateListingSummary_RF_Row2";
        IsolateListingSummary_RF_Row2.Size = new System.Drawing.Size(330, 28);
        IsolateListingSummary_RF_Row2.TabIndex = 8;
        IsolateListingSummary_RF_Row2.Tag = "IsolateListing_RF_Row2Date";
        IsolateListingSummary_RF_Row2.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
        // 
        // IsolateListing_ColumnsLabel
        // 
        IsolateListing_ColumnsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_ColumnsLabel.AutoSize = true;
        IsolateListing_ColumnsLabel.Location = new System.Drawing.Point(12, 188);
        IsolateListing_ColumnsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListing_ColumnsLabel.Name = "IsolateListing_ColumnsLabel";
        IsolateListing_ColumnsLabel.Size = new System.Drawing.Size(71, 20);
        IsolateListing_ColumnsLabel.TabIndex = 10;
        IsolateListing_ColumnsLabel.Text = "Columns";
        // 
        // IsolateListingColumnsTimeInterval
        // 
        IsolateListingColumnsTimeInterval.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingColumnsTimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListingColumnsTimeInterval.FormattingEnabled = true;
        IsolateListingColumnsTimeInterval.Location = new System.Drawing.Point(465, 182);
        IsolateListingColumnsTimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingColumnsTimeInterval.Name = "IsolateListingColumnsTimeInterval";
        IsolateListingColumnsTimeInterval.Size = new System.Drawing.Size(160, 28);
        IsolateListingColumnsTimeInterval.TabIndex = 13;
        // 
        // IsolateListingSummary_RF_Row1
        // 
        IsolateListingSummary_RF_Row1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingSummary_RF_Row1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        IsolateListingSummary_RF_Row1.FormattingEnabled = true;
        IsolateListingSummary_RF_Row1.Location = new System.Drawing.Point(124, 35);
        IsolateListingSummary_RF_Row1.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListingSummary_RF_Row1.Name = "IsolateListingSummary_RF_Row1";
        IsolateListingSummary_RF_Row1.Size = new System.Drawing.Size(330, 28);
        IsolateListingSummary_RF_Row1.TabIndex = 6;
        IsolateListingSummary_RF_Row1.Tag = "IsolateListing_RF_Row1Date";
        IsolateListingSummary_RF_Row1.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
        // 
        // IsolateListing_Row3Label
        // 
        IsolateListing_Row3Label.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_Row3Label.AutoSize = true;
        IsolateListing_Row3Label.Location = new System.Drawing.Point(96, 122);
        IsolateListing_Row3Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListing_Row3Label.Name = "IsolateListing_Row3Label";
        IsolateListing_Row3Label.Size = new System.Drawing.Size(18, 20);
        IsolateListing_Row3Label.TabIndex = 9;
        IsolateListing_Row3Label.Text = "3";
        // 
        // IsolateListingSummaryLabel
        // 
        IsolateListingSummaryLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingSummaryLabel.AutoSize = true;
        IsolateListingSummaryLabel.Location = new System.Drawing.Point(134, 6);
        IsolateListingSummaryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListingSummaryLabel.Name = "IsolateListingSummaryLabel";
        IsolateListingSummaryLabel.Size = new System.Drawing.Size(76, 20);
        IsolateListingSummaryLabel.TabIndex = 5;
        IsolateListingSummaryLabel.Text = "Summary";
        // 
        // IsolateListingRowsLabel
        // 
        IsolateListingRowsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListingRowsLabel.AutoSize = true;
        IsolateListingRowsLabel.Location = new System.Drawing.Point(12, 38);
        IsolateListingRowsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListingRowsLabel.Name = "IsolateListingRowsLabel";
        IsolateListingRowsLabel.Size = new System.Drawing.Size(49, 20);
        IsolateListingRowsLabel.TabIndex = 6;
        IsolateListingRowsLabel.Text = "Rows";
        // 
        // IsolateListing_Row2Label
        // 
        IsolateListing_Row2Label.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_Row2Label.AutoSize = true;
        IsolateListing_Row2Label.Location = new System.Drawing.Point(96, 82);
        IsolateListing_Row2Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListing_Row2Label.Name = "IsolateListing_Row2Label";
        IsolateListing_Row2Label.Size = new System.Drawing.Size(18, 20);
        IsolateListing_Row2Label.TabIndex = 8;
        IsolateListing_Row2Label.Text = "2";
        // 
        // IsolateListing_Row1Label
        // 
        IsolateListing_Row1Label.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
        IsolateListing_Row1Label.AutoSize = true;
        IsolateListing_Row1Label.Location = new System.Drawing.Point(96, 40);
        IsolateListing_Row1Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
        IsolateListing_Row1Label.Name = "IsolateListing_Row1Label";
        IsolateListing_Row1Label.Size = new System.Drawing.Size(18, 20);
        IsolateListing_Row1Label.TabIndex = 7;
        IsolateListing_Row1Label.Text = "1";
        // 
        // IsolateListing_RF_BothRadioButton
        // 
        IsolateListing_RF_BothRadioButton.AutoSize = true;
        IsolateListing_RF_BothRadioButton.Location = new System.Drawing.Point(10, 185);
        IsolateListing_RF_BothRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_BothRadioButton.Name = "IsolateListing_RF_BothRadioButton";
        IsolateListing_RF_BothRadioButton.Size = new System.Drawing.Size(78, 24);
        IsolateListing_RF_BothRadioButton.TabIndex = 3;
        IsolateListing_RF_BothRadioButton.TabStop = true;
        IsolateListing_RF_BothRadioButton.Text = "3. Both";
        IsolateListing_RF_BothRadioButton.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_RF_ListingRadioButton
        // 
        IsolateListing_RF_ListingRadioButton.AutoSize = true;
        IsolateListing_RF_ListingRadioButton.Location = new System.Drawing.Point(9, 29);
        IsolateListing_RF_ListingRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_ListingRadioButton.Name = "IsolateListing_RF_ListingRadioButton";
        IsolateListing_RF_ListingRadioButton.Size = new System.Drawing.Size(90, 24);
        IsolateListing_RF_ListingRadioButton.TabIndex = 1;
        IsolateListing_RF_ListingRadioButton.TabStop = true;
        IsolateListing_RF_ListingRadioButton.Text = "1. Listing";
        IsolateListing_RF_ListingRadioButton.UseVisualStyleBackColor = true;
        IsolateListing_RF_ListingRadioButton.CheckedChanged += new System.EventHandler(IsolateListing_RF_ListingRadioButton_CheckedChanged);
        // 
        // IsolateListing_RF_TablesAndGraphsPanel
        // 
        IsolateListing_RF_TablesAndGraphsPanel.Controls.Add(IsolateListing_RF_GraphsCheckbox);
        IsolateListing_RF_TablesAndGraphsPanel.Controls.Add(IsolateListing_RF_TablesCheckbox);
        IsolateListing_RF_TablesAndGraphsPanel.Location = new System.Drawing.Point(40, 102);
        IsolateListing_RF_TablesAndGraphsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_TablesAndGraphsPanel.Name = "IsolateListing_RF_TablesAndGraphsPanel";
        IsolateListing_RF_TablesAndGraphsPanel.Size = new System.Drawing.Size(285, 72);
        IsolateListing_RF_TablesAndGraphsPanel.TabIndex = 4;
        // 
        // IsolateListing_RF_GraphsCheckbox
        // 
        IsolateListing_RF_GraphsCheckbox.AutoSize = true;
        IsolateListing_RF_GraphsCheckbox.Checked = true;
        IsolateListing_RF_GraphsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
        IsolateListing_RF_GraphsCheckbox.Location = new System.Drawing.Point(4, 40);
        IsolateListing_RF_GraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_GraphsCheckbox.Name = "IsolateListing_RF_GraphsCheckbox";
        IsolateListing_RF_GraphsCheckbox.Size = new System.Drawing.Size(81, 24);
        IsolateListing_RF_GraphsCheckbox.TabIndex = 5;
        IsolateListing_RF_GraphsCheckbox.Text = "Graphs";
        IsolateListing_RF_GraphsCheckbox.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_RF_TablesCheckbox
        // 
        IsolateListing_RF_TablesCheckbox.AutoSize = true;
        IsolateListing_RF_TablesCheckbox.Checked = true;
        IsolateListing_RF_TablesCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
        IsolateListing_RF_TablesCheckbox.Location = new System.Drawing.Point(4, 5);
        IsolateListing_RF_TablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_TablesCheckbox.Name = "IsolateListing_RF_TablesCheckbox";
        IsolateListing_RF_TablesCheckbox.Size = new System.Drawing.Size(75, 24);
        IsolateListing_RF_TablesCheckbox.TabIndex = 4;
        IsolateListing_RF_TablesCheckbox.Text = "Tables";
        IsolateListing_RF_TablesCheckbox.UseVisualStyleBackColor = true;
        // 
        // IsolateListing_RF_SummaryRadioButton
        // 
        IsolateListing_RF_SummaryRadioButton.AutoSize = true;
        IsolateListing_RF_SummaryRadioButton.Location = new System.Drawing.Point(9, 65);
        IsolateListing_RF_SummaryRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        IsolateListing_RF_SummaryRadioButton.Name = "IsolateListing_RF_SummaryRadioButton";
        IsolateListing_RF_SummaryRadioButton.Size = new System.Drawing.Size(111, 24);
        IsolateListing_RF_SummaryRadioButton.TabIndex = 2;
        IsolateListing_RF_SummaryRadioButton.TabStop = true;
        IsolateListing_RF_SummaryRadioButton.Text = "2. Summary";
        IsolateListing_RF_SummaryRadioButton.UseVisualStyleBackColor = true;
        // 
        // RisTab
        // 
        RisTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
        RisTab.Controls.Add(RisOptionsGroupBox);
        RisTab.Controls.Add(Ris_AntibioticsGroupBox);
        RisTab.Controls.Add(Ris_RF);
        RisTab.Location = new System.Drawing.Point(4, 32);
        RisTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        RisTab.Name = "RisTab";
        RisTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        RisTab.Size = new System.Drawing.Size(1326, 682);
        RisTab.TabIndex = 1;
        RisTab.Text = "%RIS and test measurements";
        RisTab.UseVisualStyleBackColor = true;
        // 
        // RisOptionsGroupBox
        // 
        RisOptionsGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        RisOptionsGroupBox.Controls.Add(Ris_Min_MinimumNumberOfIsolatesGroupBox);
        RisOptionsGroupBox.Controls.Add(Ris_O_HistogramsGroupBox);
        RisOptionsGroupBox.Controls.Add(Ris_O_MeasurementRangeGroupBox);
        RisOptionsGroupBox.Controls.Add(Ris_O_PercentageOrNumberOfIsolatesGroupBox);
        RisOptionsGroupBox.Location = new System.Drawing.Point(9, 405);
        RisOptionsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        RisOptionsGroupBox.Name = "RisOptionsGroupBox";
        RisOptionsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        RisOptionsGroupBox.Size = new System.Drawing.Size(1300, 257);
        RisOptionsGroupBox.TabIndex = 19;
        RisOptionsGroupBox.TabStop = false;
        RisOptionsGroupBox.Text = "Options";
        // 
        // Ris_Min_MinimumNumberOfIsolatesGroupBox
        // 
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Controls.Add(Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Controls.Add(Ris_Min_MinimumPercentageOfIsolatesNumericUpDown);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Controls.Add(Ris_Min_EnableMinimumNumberOfIsolatesCheckbox);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Controls.Add(Ris_Min_MinimumNumberOfIsolatesNumericUpDown);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Location = new System.Drawing.Point(9, 142);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Name = "Ris_Min_MinimumNumberOfIsolatesGroupBox";
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Size = new System.Drawing.Size(393, 102);
        Ris_Min_MinimumNumberOfIsolatesGroupBox.TabIndex = 3;
        Ris_Min_MinimumNumberOfIsolatesGroupBox.TabStop = false;
        Ris_Min_MinimumNumberOfIsolatesGroupBox.Text = "Minimum number of isolates";
        // 
        // Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox
        // 
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.AutoSize = true;
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Location = new System.Drawing.Point(9, 63);
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Name = "Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox";
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Size = new System.Drawing.Size(252, 24);
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.TabIndex = 3;
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Text = "Minimum percentage of isolates";
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.UseVisualStyleBackColor = true;
        Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.CheckedChanged += new System.EventHandler(Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox_CheckedChanged);
        // 
        // Ris_Min_MinimumPercentageOfIsolatesNumericUpDown
        // 
        Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Enabled = false;
        InitializeComponentPart2();
        InitializeComponentPart3();
        InitializeComponentPart4();
    }
}
