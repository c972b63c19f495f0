using CALNEVIO.Properties;
namespace CALNEVIO
{
    partial class SystemConfiguration
    {
        internal System.Windows.Forms.TabControl MainTabContainer;
        internal System.Windows.Forms.Button CancelChangesButton;
        internal System.Windows.Forms.Button SaveChangesButton;
        internal System.Windows.Forms.TabPage FileLocationsTab;
        internal System.Windows.Forms.Button BrowseData;
        internal System.Windows.Forms.TextBox DataPathTextBox;
        internal System.Windows.Forms.Label DataLabel;
        internal System.Windows.Forms.Button BrowseOutput;
        internal System.Windows.Forms.TextBox OutputPathTextBox;
        internal System.Windows.Forms.Label OutputLabel;
        internal System.Windows.Forms.Button BrowseMacros;
        internal System.Windows.Forms.TextBox MacrosPathTextBox;
        internal System.Windows.Forms.Label MacrosLabel;
        internal System.Windows.Forms.TextBox CodesPathTextBox;
        internal System.Windows.Forms.Button BrowseCodes;
        internal System.Windows.Forms.Label CodesLabel;
        internal System.Windows.Forms.Button BrowseLanguages;
        internal System.Windows.Forms.TextBox LanguagesPathTextBox;
        internal System.Windows.Forms.Label LanguagesLabel;
        internal System.Windows.Forms.Button BrowseDocumentation;
        internal System.Windows.Forms.TextBox DocumentationPathTextBox;
        internal System.Windows.Forms.Label DocumentationLabel;
        internal System.Windows.Forms.TabPage FontTab;
        internal System.Windows.Forms.Label ScreenFontLabel;
        internal System.Windows.Forms.Button ScreenFontButton;
        internal System.Windows.Forms.Button AnalysisReportFontButton;
        internal System.Windows.Forms.Label AnalysisReportFontLabel;
        internal System.Windows.Forms.Button ClinicalReportsFontButton;
        internal System.Windows.Forms.Label ClinicalReportFontLabel;
        internal System.Windows.Forms.TabPage ClusterAlertsTab;
        internal System.Windows.Forms.Panel ClusterAlertsPanel;
        internal System.Windows.Forms.Label ClusterAlertsLoggingCleanupLabel;
        internal System.Windows.Forms.RadioButton ClusterAlertsDeleteLog;
        internal System.Windows.Forms.RadioButton ClusterAlertsLeaveLog;
        internal System.Windows.Forms.FlowLayoutPanel ClusterAlertsFlowPanel;
        internal System.Windows.Forms.Panel Panel1;
        internal System.Windows.Forms.Label ClusterAlertsAllow64BitSaTScanLabel;
        internal System.Windows.Forms.RadioButton ClusterAlertsAutomatic64Bit;
        internal System.Windows.Forms.RadioButton ClusterAlertsForce32BitSaTScan;
        internal System.Windows.Forms.Panel ClusterAlertsSaTScanDebugPanel;
        internal System.Windows.Forms.CheckBox ClusterAlertsSaTScanDebuggingCheckbox;
        internal System.Windows.Forms.Panel ClusterAlertsReplicate56Panel;
        internal System.Windows.Forms.CheckBox ClusterAlertsReplicate56MetaCheckbox;
        internal System.Windows.Forms.Panel ClusterAlertsStartDatePanel;
        internal System.Windows.Forms.CheckBox ClusterAlertsUseFirstIsolateCheckbox;
        internal System.Windows.Forms.Label ClusterAlertsProspectiveSimProLabel;
        internal System.Windows.Forms.Panel ClusterAlerts56BaselinePanel;
        internal System.Windows.Forms.CheckBox ClusterAlertsReplicate56BaselineCheckbox;
        internal System.Windows.Forms.Panel ClusterAlertsKeepSaTScanTempFilesPanel;
        internal System.Windows.Forms.CheckBox ClusterAlertsKeepSaTScanTempFilesCheckbox;
        internal System.Windows.Forms.TabPage CaliperTab;
        internal System.Windows.Forms.CheckBox CaliperTabCaliperUsedCheckbox;
        internal System.Windows.Forms.Panel CaliperTabCaliperPanel;
        internal System.Windows.Forms.Label CaliperTabCommPortLabel;
        internal System.Windows.Forms.Label CaliperTabBaudRateLabel;
        internal System.Windows.Forms.ComboBox CaliperTabParityComboBox;
        internal System.Windows.Forms.Label CaliperTabParityLabel;
        internal System.Windows.Forms.Label CaliperTabDataBitsLabel;
        internal System.Windows.Forms.Label CaliperTabStopBitsLabel;
        internal System.Windows.Forms.ComboBox CaliperTabStopBitsComboBox;
        internal System.Windows.Forms.TextBox CaliperTabIgnoredCharacters;
        internal System.Windows.Forms.Label CaliperTabIgnoredCharactersLabel;
        internal System.Windows.Forms.Button CaliperTabTestCaliperSettingsButton;
        internal System.Windows.Forms.NumericUpDown CaliperTabComPortNumber;
        internal System.Windows.Forms.NumericUpDown CaliperTabDataBits;
        internal System.Windows.Forms.NumericUpDown CaliperTabBaudRate;
        internal System.Windows.Forms.Button FileLocations_ResetPreferencesButton;
        internal System.Windows.Forms.Button Fonts_ResetPreferencesButton;
        internal System.Windows.Forms.Label FileLocations_ExePathLabel;
        internal System.Windows.Forms.Label FileLocations_ExeDescriptionLabel;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.MainTabContainer = new System.Windows.Forms.TabControl();
            this.FileLocationsTab = new System.Windows.Forms.TabPage();
            this.FileLocations_ExeDescriptionLabel = new System.Windows.Forms.Label();
            this.FileLocations_ExePathLabel = new System.Windows.Forms.Label();
            this.FileLocations_ResetPreferencesButton = new System.Windows.Forms.Button();
            this.FileLocations_ResetPreferencesButton.Click += new System.EventHandler(this.FileLocations_ResetPreferencesButton_Click);
            this.DocumentationLabel = new System.Windows.Forms.Label();
            this.BrowseDocumentation = new System.Windows.Forms.Button();
            this.BrowseDocumentation.Click += new System.EventHandler(this.BrowseDocumentation_Click);
            this.DocumentationPathTextBox = new System.Windows.Forms.TextBox();
            this.LanguagesLabel = new System.Windows.Forms.Label();
            this.BrowseLanguages = new System.Windows.Forms.Button();
            this.BrowseLanguages.Click += new System.EventHandler(this.BrowseLanguages_Click);
            this.LanguagesPathTextBox = new System.Windows.Forms.TextBox();
            this.CodesLabel = new System.Windows.Forms.Label();
            this.BrowseCodes = new System.Windows.Forms.Button();
            this.BrowseCodes.Click += new System.EventHandler(this.BrowseCodes_Click);
            this.CodesPathTextBox = new System.Windows.Forms.TextBox();
            this.MacrosLabel = new System.Windows.Forms.Label();
            this.BrowseMacros = new System.Windows.Forms.Button();
            this.BrowseMacros.Click += new System.EventHandler(this.BrowseMacros_Click);
            this.MacrosPathTextBox = new System.Windows.Forms.TextBox();
            this.OutputLabel = new System.Windows.Forms.Label();
            this.BrowseOutput = new System.Windows.Forms.Button();
            this.BrowseOutput.Click += new System.EventHandler(this.BrowseOutput_Click);
            this.OutputPathTextBox = new System.Windows.Forms.TextBox();
            this.DataLabel = new System.Windows.Forms.Label();
            this.DataPathTextBox = new System.Windows.Forms.TextBox();
            this.BrowseData = new System.Windows.Forms.Button();
            this.BrowseData.Click += new System.EventHandler(this.BrowseData_Click);
            this.FontTab = new System.Windows.Forms.TabPage();
            this.Fonts_ResetPreferencesButton = new System.Windows.Forms.Button();
            this.Fonts_ResetPreferencesButton.Click += new System.EventHandler(this.Fonts_ResetPreferencesButton_Click);
            this.ClinicalReportFontLabel = new System.Windows.Forms.Label();
            this.ClinicalReportsFontButton = new System.Windows.Forms.Button();
            this.ClinicalReportsFontButton.Click += new System.EventHandler(this.ClinicalReportsFontButton_Click);
            this.AnalysisReportFontLabel = new System.Windows.Forms.Label();
            this.AnalysisReportFontButton = new System.Windows.Forms.Button();
            this.AnalysisReportFontButton.Click += new System.EventHandler(this.AnalysisReportFontButton_Click);
            this.ScreenFontLabel = new System.Windows.Forms.Label();
            this.ScreenFontButton = new System.Windows.Forms.Button();
            this.ScreenFontButton.Click += new System.EventHandler(this.ScreenFontButton_Click);
            this.ClusterAlertsTab = new System.Windows.Forms.TabPage();
            this.ClusterAlertsFlowPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.ClusterAlertsPanel = new System.Windows.Forms.Panel();
            this.ClusterAlertsLoggingCleanupLabel = new System.Windows.Forms.Label();
            this.ClusterAlertsDeleteLog = new System.Windows.Forms.RadioButton();
            this.ClusterAlertsLeaveLog = new System.Windows.Forms.RadioButton();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.ClusterAlertsForce32BitSaTScan = new System.Windows.Forms.RadioButton();
            this.ClusterAlertsAutomatic64Bit = new System.Windows.Forms.RadioButton();
            this.ClusterAlertsAllow64BitSaTScanLabel = new System.Windows.Forms.Label();
            this.ClusterAlertsSaTScanDebugPanel = new System.Windows.Forms.Panel();
            this.ClusterAlertsSaTScanDebuggingCheckbox = new System.Windows.Forms.CheckBox();
            this.ClusterAlertsReplicate56Panel = new System.Windows.Forms.Panel();
            this.ClusterAlertsReplicate56MetaCheckbox = new System.Windows.Forms.CheckBox();
            this.ClusterAlertsStartDatePanel = new System.Windows.Forms.Panel();
            this.ClusterAlertsProspectiveSimProLabel = new System.Windows.Forms.Label();
            this.ClusterAlertsUseFirstIsolateCheckbox = new System.Windows.Forms.CheckBox();
            this.ClusterAlerts56BaselinePanel = new System.Windows.Forms.Panel();
            this.ClusterAlertsReplicate56BaselineCheckbox = new System.Windows.Forms.CheckBox();
            this.ClusterAlertsKeepSaTScanTempFilesPanel = new System.Windows.Forms.Panel();
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox = new System.Windows.Forms.CheckBox();
            this.CaliperTab = new System.Windows.Forms.TabPage();
            this.CaliperTabCaliperPanel = new System.Windows.Forms.Panel();
            this.CaliperTabDataBits = new System.Windows.Forms.NumericUpDown();
            this.CaliperTabBaudRate = new System.Windows.Forms.NumericUpDown();
            this.CaliperTabComPortNumber = new System.Windows.Forms.NumericUpDown();
            this.CaliperTabTestCaliperSettingsButton = new System.Windows.Forms.Button();
            this.CaliperTabTestCaliperSettingsButton.Click += new System.EventHandler(this.CaliperTabTestCaliperSettingsButton_Click);
            this.CaliperTabIgnoredCharactersLabel = new System.Windows.Forms.Label();
            this.CaliperTabIgnoredCharacters = new System.Windows.Forms.TextBox();
            this.CaliperTabStopBitsLabel = new System.Windows.Forms.Label();
            this.CaliperTabStopBitsComboBox = new System.Windows.Forms.ComboBox();
            this.CaliperTabDataBitsLabel = new System.Windows.Forms.Label();
            this.CaliperTabParityLabel = new System.Windows.Forms.Label();
            this.CaliperTabParityComboBox = new System.Windows.Forms.ComboBox();
            this.CaliperTabBaudRateLabel = new System.Windows.Forms.Label();
            this.CaliperTabCommPortLabel = new System.Windows.Forms.Label();
            this.CaliperTabCaliperUsedCheckbox = new System.Windows.Forms.CheckBox();
            this.CaliperTabCaliperUsedCheckbox.CheckedChanged += new System.EventHandler(this.CaliperTabCaliperUsedCheckbox_CheckedChanged);
            this.CancelChangesButton = new System.Windows.Forms.Button();
            this.CancelChangesButton.Click += new System.EventHandler(this.CancelChanges);
            this.SaveChangesButton = new System.Windows.Forms.Button();
            this.SaveChangesButton.Click += new System.EventHandler(this.SaveSettings);
            this.MainTabContainer.SuspendLayout();
            this.FileLocationsTab.SuspendLayout();
            this.FontTab.SuspendLayout();
            this.ClusterAlertsTab.SuspendLayout();
            this.ClusterAlertsFlowPanel.SuspendLayout();
            this.ClusterAlertsPanel.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.ClusterAlertsSaTScanDebugPanel.SuspendLayout();
            this.ClusterAlertsReplicate56Panel.SuspendLayout();
            this.ClusterAlertsStartDatePanel.SuspendLayout();
            this.ClusterAlerts56BaselinePanel.SuspendLayout();
            this.ClusterAlertsKeepSaTScanTempFilesPanel.SuspendLayout();
            this.CaliperTab.SuspendLayout();
            this.CaliperTabCaliperPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabDataBits)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabBaudRate)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabComPortNumber)).BeginInit();
            base.SuspendLayout();
            // 
            // MainTabContainer
            // 
            this.MainTabContainer.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom ) 
            | System.Windows.Forms.AnchorStyles.Left ) 
            | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.MainTabContainer.Controls.Add(this.FileLocationsTab);
            this.MainTabContainer.Controls.Add(this.FontTab);
            this.MainTabContainer.Controls.Add(this.ClusterAlertsTab);
            this.MainTabContainer.Controls.Add(this.CaliperTab);
            this.MainTabContainer.Location = new System.Drawing.Point(13, 12);
            this.MainTabContainer.Name = "MainTabContainer";
            this.MainTabContainer.SelectedIndex = 0;
            this.MainTabContainer.Size = new System.Drawing.Size(697, 405);
            this.MainTabContainer.TabIndex = 0;
            // 
            // FileLocationsTab
            // 
            this.FileLocationsTab.Controls.Add(this.FileLocations_ExeDescriptionLabel);
            this.FileLocationsTab.Controls.Add(this.FileLocations_ExePathLabel);
            this.FileLocationsTab.Controls.Add(this.FileLocations_ResetPreferencesButton);
            this.FileLocationsTab.Controls.Add(this.DocumentationLabel);
            this.FileLocationsTab.Controls.Add(this.BrowseDocumentation);
            this.FileLocationsTab.Controls.Add(this.DocumentationPathTextBox);
            this.FileLocationsTab.Controls.Add(this.LanguagesLabel);
            this.FileLocationsTab.Controls.Add(this.BrowseLanguages);
            this.FileLocationsTab.Controls.Add(this.LanguagesPathTextBox);
            this.FileLocationsTab.Controls.Add(this.CodesLabel);
            this.FileLocationsTab.Controls.Add(this.BrowseCodes);
            this.FileLocationsTab.Controls.Add(this.CodesPathTextBox);
            this.FileLocationsTab.Controls.Add(this.MacrosLabel);
            this.FileLocationsTab.Controls.Add(this.BrowseMacros);
            this.FileLocationsTab.Controls.Add(this.MacrosPathTextBox);
            this.FileLocationsTab.Controls.Add(this.OutputLabel);
            this.FileLocationsTab.Controls.Add(this.BrowseOutput);
            this.FileLocationsTab.Controls.Add(this.OutputPathTextBox);
            this.FileLocationsTab.Controls.Add(this.DataLabel);
            this.FileLocationsTab.Controls.Add(this.DataPathTextBox);
            this.FileLocationsTab.Controls.Add(this.BrowseData);
            this.FileLocationsTab.Location = new System.Drawing.Point(4, 22);
            this.FileLocationsTab.Name = "FileLocationsTab";
            this.FileLocationsTab.Padding = new System.Windows.Forms.Padding(3);
            this.FileLocationsTab.Size = new System.Drawing.Size(689, 379);
            this.FileLocationsTab.TabIndex = 1;
            this.FileLocationsTab.Text = "File locations";
            this.FileLocationsTab.UseVisualStyleBackColor = true;
            // 
            // FileLocations_ExeDescriptionLabel
            // 
            this.FileLocations_ExeDescriptionLabel.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left ) ) );
            this.FileLocations_ExeDescriptionLabel.AutoSize = true;
            this.FileLocations_ExeDescriptionLabel.Location = new System.Drawing.Point(261, 323);
            this.FileLocations_ExeDescriptionLabel.Name = "FileLocations_ExeDescriptionLabel";
            this.FileLocations_ExeDescriptionLabel.Size = new System.Drawing.Size(56, 13);
            this.FileLocations_ExeDescriptionLabel.TabIndex = 21;
            this.FileLocations_ExeDescriptionLabel.Text = "CALNEVIO";
            // 
            // FileLocations_ExePathLabel
            // 
            this.FileLocations_ExePathLabel.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left ) ) );
            this.FileLocations_ExePathLabel.AutoSize = true;
            this.FileLocations_ExePathLabel.Location = new System.Drawing.Point(261, 336);
            this.FileLocations_ExePathLabel.Name = "FileLocations_ExePathLabel";
            this.FileLocations_ExePathLabel.Size = new System.Drawing.Size(145, 13);
            this.FileLocations_ExePathLabel.TabIndex = 20;
            this.FileLocations_ExePathLabel.Text = "C:\\CALNEVIO\\CALNEVIO.exe";
            // 
            // FileLocations_ResetPreferencesButton
            // 
            this.FileLocations_ResetPreferencesButton.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left ) ) );
            this.FileLocations_ResetPreferencesButton.Location = new System.Drawing.Point(6, 331);
            this.FileLocations_ResetPreferencesButton.Name = "FileLocations_ResetPreferencesButton";
            this.FileLocations_ResetPreferencesButton.Size = new System.Drawing.Size(204, 23);
            this.FileLocations_ResetPreferencesButton.TabIndex = 19;
            this.FileLocations_ResetPreferencesButton.Text = "Reset preferences";
            this.FileLocations_ResetPreferencesButton.UseVisualStyleBackColor = true;
            // 
            // DocumentationLabel
            // 
            this.DocumentationLabel.AutoSize = true;
            this.DocumentationLabel.Location = new System.Drawing.Point(6, 157);
            this.DocumentationLabel.Name = "DocumentationLabel";
            this.DocumentationLabel.Size = new System.Drawing.Size(79, 13);
            this.DocumentationLabel.TabIndex = 18;
            this.DocumentationLabel.Text = "Documentation";
            // 
            // BrowseDocumentation
            // 
            this.BrowseDocumentation.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseDocumentation.Location = new System.Drawing.Point(572, 153);
            this.BrowseDocumentation.Name = "BrowseDocumentation";
            this.BrowseDocumentation.Size = new System.Drawing.Size(111, 21);
            this.BrowseDocumentation.TabIndex = 17;
            this.BrowseDocumentation.Text = "Browse";
            this.BrowseDocumentation.UseVisualStyleBackColor = true;
            // 
            // DocumentationPathTextBox
            // 
            this.DocumentationPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.DocumentationPathTextBox.Location = new System.Drawing.Point(159, 154);
            this.DocumentationPathTextBox.Name = "DocumentationPathTextBox";
            this.DocumentationPathTextBox.ReadOnly = true;
            this.DocumentationPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.DocumentationPathTextBox.TabIndex = 16;
            // 
            // LanguagesLabel
            // 
            this.LanguagesLabel.AutoSize = true;
            this.LanguagesLabel.Location = new System.Drawing.Point(6, 132);
            this.LanguagesLabel.Name = "LanguagesLabel";
            this.LanguagesLabel.Size = new System.Drawing.Size(60, 13);
            this.LanguagesLabel.TabIndex = 15;
            this.LanguagesLabel.Text = "Languages";
            // 
            // BrowseLanguages
            // 
            this.BrowseLanguages.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseLanguages.Location = new System.Drawing.Point(572, 128);
            this.BrowseLanguages.Name = "BrowseLanguages";
            this.BrowseLanguages.Size = new System.Drawing.Size(111, 21);
            this.BrowseLanguages.TabIndex = 14;
            this.BrowseLanguages.Text = "Browse";
            this.BrowseLanguages.UseVisualStyleBackColor = true;
            // 
            // LanguagesPathTextBox
            // 
            this.LanguagesPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.LanguagesPathTextBox.Location = new System.Drawing.Point(159, 129);
            this.LanguagesPathTextBox.Name = "LanguagesPathTextBox";
            this.LanguagesPathTextBox.ReadOnly = true;
            this.LanguagesPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.LanguagesPathTextBox.TabIndex = 13;
            // 
            // CodesLabel
            // 
            this.CodesLabel.AutoSize = true;
            this.CodesLabel.Location = new System.Drawing.Point(6, 107);
            this.CodesLabel.Name = "CodesLabel";
            this.CodesLabel.Size = new System.Drawing.Size(37, 13);
            this.CodesLabel.TabIndex = 12;
            this.CodesLabel.Text = "Codes";
            // 
            // BrowseCodes
            // 
            this.BrowseCodes.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseCodes.Location = new System.Drawing.Point(572, 103);
            this.BrowseCodes.Name = "BrowseCodes";
            this.BrowseCodes.Size = new System.Drawing.Size(111, 21);
            this.BrowseCodes.TabIndex = 11;
            this.BrowseCodes.Text = "Browse";
            this.BrowseCodes.UseVisualStyleBackColor = true;
            // 
            // CodesPathTextBox
            // 
            this.CodesPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.CodesPathTextBox.Location = new System.Drawing.Point(159, 104);
            this.CodesPathTextBox.Name = "CodesPathTextBox";
            this.CodesPathTextBox.ReadOnly = true;
            this.CodesPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.CodesPathTextBox.TabIndex = 10;
            // 
            // MacrosLabel
            // 
            this.MacrosLabel.AutoSize = true;
            this.MacrosLabel.Location = new System.Drawing.Point(6, 59);
            this.MacrosLabel.Name = "MacrosLabel";
            this.MacrosLabel.Size = new System.Drawing.Size(42, 13);
            this.MacrosLabel.TabIndex = 9;
            this.MacrosLabel.Text = "Macros";
            // 
            // BrowseMacros
            // 
            this.BrowseMacros.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseMacros.Location = new System.Drawing.Point(572, 56);
            this.BrowseMacros.Name = "BrowseMacros";
            this.BrowseMacros.Size = new System.Drawing.Size(111, 21);
            this.BrowseMacros.TabIndex = 8;
            this.BrowseMacros.Text = "Browse";
            this.BrowseMacros.UseVisualStyleBackColor = true;
            // 
            // MacrosPathTextBox
            // 
            this.MacrosPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.MacrosPathTextBox.Location = new System.Drawing.Point(159, 57);
            this.MacrosPathTextBox.Name = "MacrosPathTextBox";
            this.MacrosPathTextBox.ReadOnly = true;
            this.MacrosPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.MacrosPathTextBox.TabIndex = 7;
            // 
            // OutputLabel
            // 
            this.OutputLabel.AutoSize = true;
            this.OutputLabel.Location = new System.Drawing.Point(6, 34);
            this.OutputLabel.Name = "OutputLabel";
            this.OutputLabel.Size = new System.Drawing.Size(60, 13);
            this.OutputLabel.TabIndex = 6;
            this.OutputLabel.Text = "Output files";
            // 
            // BrowseOutput
            // 
            this.BrowseOutput.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseOutput.Location = new System.Drawing.Point(572, 31);
            this.BrowseOutput.Name = "BrowseOutput";
            this.BrowseOutput.Size = new System.Drawing.Size(111, 21);
            this.BrowseOutput.TabIndex = 5;
            this.BrowseOutput.Text = "Browse";
            this.BrowseOutput.UseVisualStyleBackColor = true;
            // 
            // OutputPathTextBox
            // 
            this.OutputPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.OutputPathTextBox.Location = new System.Drawing.Point(159, 32);
            this.OutputPathTextBox.Name = "OutputPathTextBox";
            this.OutputPathTextBox.ReadOnly = true;
            this.OutputPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.OutputPathTextBox.TabIndex = 4;
            // 
            // DataLabel
            // 
            this.DataLabel.AutoSize = true;
            this.DataLabel.Location = new System.Drawing.Point(6, 9);
            this.DataLabel.Name = "DataLabel";
            this.DataLabel.Size = new System.Drawing.Size(30, 13);
            this.DataLabel.TabIndex = 3;
            this.DataLabel.Text = "Data";
            // 
            // DataPathTextBox
            // 
            this.DataPathTextBox.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.DataPathTextBox.Location = new System.Drawing.Point(159, 6);
            this.DataPathTextBox.Name = "DataPathTextBox";
            this.DataPathTextBox.ReadOnly = true;
            this.DataPathTextBox.Size = new System.Drawing.Size(407, 20);
            this.DataPathTextBox.TabIndex = 1;
            // 
            // BrowseData
            // 
            this.BrowseData.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.BrowseData.Location = new System.Drawing.Point(572, 6);
            this.BrowseData.Name = "BrowseData";
            this.BrowseData.Size = new System.Drawing.Size(111, 21);
            this.BrowseData.TabIndex = 2;
            this.BrowseData.Text = "Browse";
            this.BrowseData.UseVisualStyleBackColor = true;
            // 
            // FontTab
            // 
            this.FontTab.Controls.Add(this.Fonts_ResetPreferencesButton);
            this.FontTab.Controls.Add(this.ClinicalReportFontLabel);
            this.FontTab.Controls.Add(this.ClinicalReportsFontButton);
            this.FontTab.Controls.Add(this.AnalysisReportFontLabel);
            this.FontTab.Controls.Add(this.AnalysisReportFontButton);
            this.FontTab.Controls.Add(this.ScreenFontLabel);
            this.FontTab.Controls.Add(this.ScreenFontButton);
            this.FontTab.Location = new System.Drawing.Point(4, 22);
            this.FontTab.Name = "FontTab";
            this.FontTab.Padding = new System.Windows.Forms.Padding(3);
            this.FontTab.Size = new System.Drawing.Size(689, 379);
            this.FontTab.TabIndex = 2;
            this.FontTab.Text = "Font";
            this.FontTab.UseVisualStyleBackColor = true;
            // 
            // Fonts_ResetPreferencesButton
            // 
            this.Fonts_ResetPreferencesButton.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left ) ) );
            this.Fonts_ResetPreferencesButton.Location = new System.Drawing.Point(6, 331);
            this.Fonts_ResetPreferencesButton.Name = "Fonts_ResetPreferencesButton";
            this.Fonts_ResetPreferencesButton.Size = new System.Drawing.Size(204, 23);
            this.Fonts_ResetPreferencesButton.TabIndex = 20;
            this.Fonts_ResetPreferencesButton.Text = "Reset preferences";
            this.Fonts_ResetPreferencesButton.UseVisualStyleBackColor = true;
            // 
            // ClinicalReportFontLabel
            // 
            this.ClinicalReportFontLabel.AutoSize = true;
            this.ClinicalReportFontLabel.Location = new System.Drawing.Point(6, 86);
            this.ClinicalReportFontLabel.Name = "ClinicalReportFontLabel";
            this.ClinicalReportFontLabel.Size = new System.Drawing.Size(75, 13);
            this.ClinicalReportFontLabel.TabIndex = 5;
            this.ClinicalReportFontLabel.Text = "Clinical reports";
            // 
            // ClinicalReportsFontButton
            // 
            this.ClinicalReportsFontButton.Location = new System.Drawing.Point(251, 78);
            this.ClinicalReportsFontButton.Name = "ClinicalReportsFontButton";
            this.ClinicalReportsFontButton.Size = new System.Drawing.Size(287, 31);
            this.ClinicalReportsFontButton.TabIndex = 4;
            this.ClinicalReportsFontButton.Text = "Clinical report font";
            this.ClinicalReportsFontButton.UseVisualStyleBackColor = true;
            // 
            // AnalysisReportFontLabel
            // 
            this.AnalysisReportFontLabel.AutoSize = true;
            this.AnalysisReportFontLabel.Location = new System.Drawing.Point(6, 50);
            this.AnalysisReportFontLabel.Name = "AnalysisReportFontLabel";
            this.AnalysisReportFontLabel.Size = new System.Drawing.Size(80, 13);
            this.AnalysisReportFontLabel.TabIndex = 3;
            this.AnalysisReportFontLabel.Text = "Analysis reports";
            // 
            // AnalysisReportFontButton
            // 
            this.AnalysisReportFontButton.Location = new System.Drawing.Point(251, 42);
            this.AnalysisReportFontButton.Name = "AnalysisReportFontButton";
            this.AnalysisReportFontButton.Size = new System.Drawing.Size(287, 31);
            this.AnalysisReportFontButton.TabIndex = 2;
            this.AnalysisReportFontButton.Text = "Analysis report font";
            this.AnalysisReportFontButton.UseVisualStyleBackColor = true;
            // 
            // ScreenFontLabel
            // 
            this.ScreenFontLabel.AutoSize = true;
            this.ScreenFontLabel.Location = new System.Drawing.Point(6, 14);
            this.ScreenFontLabel.Name = "ScreenFontLabel";
            this.ScreenFontLabel.Size = new System.Drawing.Size(41, 13);
            this.ScreenFontLabel.TabIndex = 1;
            this.ScreenFontLabel.Text = "Screen";
            // 
            // ScreenFontButton
            // 
            this.ScreenFontButton.Location = new System.Drawing.Point(251, 6);
            this.ScreenFontButton.Name = "ScreenFontButton";
            this.ScreenFontButton.Size = new System.Drawing.Size(287, 31);
            this.ScreenFontButton.TabIndex = 0;
            this.ScreenFontButton.Text = "Screen font";
            this.ScreenFontButton.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsTab
            // 
            this.ClusterAlertsTab.Controls.Add(this.ClusterAlertsFlowPanel);
            this.ClusterAlertsTab.Location = new System.Drawing.Point(4, 22);
            this.ClusterAlertsTab.Name = "ClusterAlertsTab";
            this.ClusterAlertsTab.Padding = new System.Windows.Forms.Padding(3);
            this.ClusterAlertsTab.Size = new System.Drawing.Size(689, 379);
            this.ClusterAlertsTab.TabIndex = 3;
            this.ClusterAlertsTab.Text = "Cluster alerts";
            this.ClusterAlertsTab.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsFlowPanel
            // 
            this.ClusterAlertsFlowPanel.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
             | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.ClusterAlertsFlowPanel.AutoScroll = true;
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlertsPanel);
            this.ClusterAlertsFlowPanel.Controls.Add(this.Panel1);
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlertsSaTScanDebugPanel);
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlertsReplicate56Panel);
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlertsStartDatePanel);
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlerts56BaselinePanel);
            this.ClusterAlertsFlowPanel.Controls.Add(this.ClusterAlertsKeepSaTScanTempFilesPanel);
            this.ClusterAlertsFlowPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.ClusterAlertsFlowPanel.Location = new System.Drawing.Point(6, 6);
            this.ClusterAlertsFlowPanel.Name = "ClusterAlertsFlowPanel";
            this.ClusterAlertsFlowPanel.Size = new System.Drawing.Size(677, 333);
            this.ClusterAlertsFlowPanel.TabIndex = 4;
            // 
            // ClusterAlertsPanel
            // 
            this.ClusterAlertsPanel.AutoSize = true;
            this.ClusterAlertsPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlertsPanel.Controls.Add(this.ClusterAlertsLoggingCleanupLabel);
            this.ClusterAlertsPanel.Controls.Add(this.ClusterAlertsDeleteLog);
            this.ClusterAlertsPanel.Controls.Add(this.ClusterAlertsLeaveLog);
            this.ClusterAlertsPanel.Location = new System.Drawing.Point(3, 3);
            this.ClusterAlertsPanel.Name = "ClusterAlertsPanel";
            this.ClusterAlertsPanel.Size = new System.Drawing.Size(169, 66);
            this.ClusterAlertsPanel.TabIndex = 3;
            // 
            // ClusterAlertsLoggingCleanupLabel
            // 
            this.ClusterAlertsLoggingCleanupLabel.AutoSize = true;
            this.ClusterAlertsLoggingCleanupLabel.Location = new System.Drawing.Point(5, 5);
            this.ClusterAlertsLoggingCleanupLabel.Name = "ClusterAlertsLoggingCleanupLabel";
            this.ClusterAlertsLoggingCleanupLabel.Size = new System.Drawing.Size(41, 13);
            this.ClusterAlertsLoggingCleanupLabel.TabIndex = 2;
            this.ClusterAlertsLoggingCleanupLabel.Text = "Log file";
            // 
            // ClusterAlertsDeleteLog
            // 
            this.ClusterAlertsDeleteLog.AutoSize = true;
            this.ClusterAlertsDeleteLog.Location = new System.Drawing.Point(3, 20);
            this.ClusterAlertsDeleteLog.Name = "ClusterAlertsDeleteLog";
            this.ClusterAlertsDeleteLog.Size = new System.Drawing.Size(161, 17);
            this.ClusterAlertsDeleteLog.TabIndex = 0;
            this.ClusterAlertsDeleteLog.Text = "Cleanup log file automatically";
            this.ClusterAlertsDeleteLog.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsLeaveLog
            // 
            this.ClusterAlertsLeaveLog.AutoSize = true;
            this.ClusterAlertsLeaveLog.Location = new System.Drawing.Point(3, 44);
            this.ClusterAlertsLeaveLog.Name = "ClusterAlertsLeaveLog";
            this.ClusterAlertsLeaveLog.Size = new System.Drawing.Size(151, 17);
            this.ClusterAlertsLeaveLog.TabIndex = 1;
            this.ClusterAlertsLeaveLog.Text = "Keep log file for debugging";
            this.ClusterAlertsLeaveLog.UseVisualStyleBackColor = true;
            // 
            // Panel1
            // 
            this.Panel1.AutoSize = true;
            this.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel1.Controls.Add(this.ClusterAlertsForce32BitSaTScan);
            this.Panel1.Controls.Add(this.ClusterAlertsAutomatic64Bit);
            this.Panel1.Controls.Add(this.ClusterAlertsAllow64BitSaTScanLabel);
            this.Panel1.Location = new System.Drawing.Point(3, 75);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(166, 66);
            this.Panel1.TabIndex = 4;
            // 
            // ClusterAlertsForce32BitSaTScan
            // 
            this.ClusterAlertsForce32BitSaTScan.AutoSize = true;
            this.ClusterAlertsForce32BitSaTScan.Location = new System.Drawing.Point(6, 44);
            this.ClusterAlertsForce32BitSaTScan.Name = "ClusterAlertsForce32BitSaTScan";
            this.ClusterAlertsForce32BitSaTScan.Size = new System.Drawing.Size(155, 17);
            this.ClusterAlertsForce32BitSaTScan.TabIndex = 2;
            this.ClusterAlertsForce32BitSaTScan.TabStop = true;
            this.ClusterAlertsForce32BitSaTScan.Text = "Always use 32-bit SaTScan";
            this.ClusterAlertsForce32BitSaTScan.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsAutomatic64Bit
            // 
            this.ClusterAlertsAutomatic64Bit.AutoSize = true;
            this.ClusterAlertsAutomatic64Bit.Location = new System.Drawing.Point(6, 22);
            this.ClusterAlertsAutomatic64Bit.Name = "ClusterAlertsAutomatic64Bit";
            this.ClusterAlertsAutomatic64Bit.Size = new System.Drawing.Size(72, 17);
            this.ClusterAlertsAutomatic64Bit.TabIndex = 1;
            this.ClusterAlertsAutomatic64Bit.TabStop = true;
            this.ClusterAlertsAutomatic64Bit.Text = "Automatic";
            this.ClusterAlertsAutomatic64Bit.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsAllow64BitSaTScanLabel
            // 
            this.ClusterAlertsAllow64BitSaTScanLabel.AutoSize = true;
            this.ClusterAlertsAllow64BitSaTScanLabel.Location = new System.Drawing.Point(3, 5);
            this.ClusterAlertsAllow64BitSaTScanLabel.Name = "ClusterAlertsAllow64BitSaTScanLabel";
            this.ClusterAlertsAllow64BitSaTScanLabel.Size = new System.Drawing.Size(109, 13);
            this.ClusterAlertsAllow64BitSaTScanLabel.TabIndex = 0;
            this.ClusterAlertsAllow64BitSaTScanLabel.Text = "Allow 64-bit SaTScan";
            // 
            // ClusterAlertsSaTScanDebugPanel
            // 
            this.ClusterAlertsSaTScanDebugPanel.AutoSize = true;
            this.ClusterAlertsSaTScanDebugPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlertsSaTScanDebugPanel.Controls.Add(this.ClusterAlertsSaTScanDebuggingCheckbox);
            this.ClusterAlertsSaTScanDebugPanel.Location = new System.Drawing.Point(3, 147);
            this.ClusterAlertsSaTScanDebugPanel.Name = "ClusterAlertsSaTScanDebugPanel";
            this.ClusterAlertsSaTScanDebugPanel.Size = new System.Drawing.Size(138, 25);
            this.ClusterAlertsSaTScanDebugPanel.TabIndex = 6;
            // 
            // ClusterAlertsSaTScanDebuggingCheckbox
            // 
            this.ClusterAlertsSaTScanDebuggingCheckbox.AutoSize = true;
            this.ClusterAlertsSaTScanDebuggingCheckbox.Location = new System.Drawing.Point(3, 3);
            this.ClusterAlertsSaTScanDebuggingCheckbox.Name = "ClusterAlertsSaTScanDebuggingCheckbox";
            this.ClusterAlertsSaTScanDebuggingCheckbox.Size = new System.Drawing.Size(130, 17);
            this.ClusterAlertsSaTScanDebuggingCheckbox.TabIndex = 0;
            this.ClusterAlertsSaTScanDebuggingCheckbox.Text = "Verbose SaTScan log";
            this.ClusterAlertsSaTScanDebuggingCheckbox.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsReplicate56Panel
            // 
            this.ClusterAlertsReplicate56Panel.AutoSize = true;
            this.ClusterAlertsReplicate56Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlertsReplicate56Panel.Controls.Add(this.ClusterAlertsReplicate56MetaCheckbox);
            this.ClusterAlertsReplicate56Panel.Location = new System.Drawing.Point(3, 178);
            this.ClusterAlertsReplicate56Panel.Name = "ClusterAlertsReplicate56Panel";
            this.ClusterAlertsReplicate56Panel.Size = new System.Drawing.Size(185, 25);
            this.ClusterAlertsReplicate56Panel.TabIndex = 8;
            // 
            // ClusterAlertsReplicate56MetaCheckbox
            // 
            this.ClusterAlertsReplicate56MetaCheckbox.AutoSize = true;
            this.ClusterAlertsReplicate56MetaCheckbox.Location = new System.Drawing.Point(4, 3);
            this.ClusterAlertsReplicate56MetaCheckbox.Name = "ClusterAlertsReplicate56MetaCheckbox";
            this.ClusterAlertsReplicate56MetaCheckbox.Size = new System.Drawing.Size(176, 17);
            this.ClusterAlertsReplicate56MetaCheckbox.TabIndex = 7;
            this.ClusterAlertsReplicate56MetaCheckbox.Text = "Replicate 5.6 Meta-file behavior";
            this.ClusterAlertsReplicate56MetaCheckbox.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsStartDatePanel
            // 
            this.ClusterAlertsStartDatePanel.AutoSize = true;
            this.ClusterAlertsStartDatePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlertsStartDatePanel.Controls.Add(this.ClusterAlertsProspectiveSimProLabel);
            this.ClusterAlertsStartDatePanel.Controls.Add(this.ClusterAlertsUseFirstIsolateCheckbox);
            this.ClusterAlertsStartDatePanel.Location = new System.Drawing.Point(3, 209);
            this.ClusterAlertsStartDatePanel.Name = "ClusterAlertsStartDatePanel";
            this.ClusterAlertsStartDatePanel.Size = new System.Drawing.Size(221, 42);
            this.ClusterAlertsStartDatePanel.TabIndex = 9;
            // 
            // ClusterAlertsProspectiveSimProLabel
            // 
            this.ClusterAlertsProspectiveSimProLabel.AutoSize = true;
            this.ClusterAlertsProspectiveSimProLabel.Location = new System.Drawing.Point(3, 5);
            this.ClusterAlertsProspectiveSimProLabel.Name = "ClusterAlertsProspectiveSimProLabel";
            this.ClusterAlertsProspectiveSimProLabel.Size = new System.Drawing.Size(192, 13);
            this.ClusterAlertsProspectiveSimProLabel.TabIndex = 1;
            this.ClusterAlertsProspectiveSimProLabel.Text = "Prospective and Simulated Prospective";
            // 
            // ClusterAlertsUseFirstIsolateCheckbox
            // 
            this.ClusterAlertsUseFirstIsolateCheckbox.AutoSize = true;
            this.ClusterAlertsUseFirstIsolateCheckbox.Location = new System.Drawing.Point(3, 20);
            this.ClusterAlertsUseFirstIsolateCheckbox.Name = "ClusterAlertsUseFirstIsolateCheckbox";
            this.ClusterAlertsUseFirstIsolateCheckbox.Size = new System.Drawing.Size(213, 17);
            this.ClusterAlertsUseFirstIsolateCheckbox.TabIndex = 0;
            this.ClusterAlertsUseFirstIsolateCheckbox.Text = "Use first isolate in data file for start date.";
            this.ClusterAlertsUseFirstIsolateCheckbox.UseVisualStyleBackColor = true;
            // 
            // ClusterAlerts56BaselinePanel
            // 
            this.ClusterAlerts56BaselinePanel.AutoSize = true;
            this.ClusterAlerts56BaselinePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlerts56BaselinePanel.Controls.Add(this.ClusterAlertsReplicate56BaselineCheckbox);
            this.ClusterAlerts56BaselinePanel.Location = new System.Drawing.Point(3, 257);
            this.ClusterAlerts56BaselinePanel.Name = "ClusterAlerts56BaselinePanel";
            this.ClusterAlerts56BaselinePanel.Size = new System.Drawing.Size(209, 25);
            this.ClusterAlerts56BaselinePanel.TabIndex = 10;
            // 
            // ClusterAlertsReplicate56BaselineCheckbox
            // 
            this.ClusterAlertsReplicate56BaselineCheckbox.AutoSize = true;
            this.ClusterAlertsReplicate56BaselineCheckbox.Location = new System.Drawing.Point(3, 3);
            this.ClusterAlertsReplicate56BaselineCheckbox.Name = "ClusterAlertsReplicate56BaselineCheckbox";
            this.ClusterAlertsReplicate56BaselineCheckbox.Size = new System.Drawing.Size(201, 17);
            this.ClusterAlertsReplicate56BaselineCheckbox.TabIndex = 0;
            this.ClusterAlertsReplicate56BaselineCheckbox.Text = "Replicate 5.6 Baseline-days behavior";
            this.ClusterAlertsReplicate56BaselineCheckbox.UseVisualStyleBackColor = true;
            // 
            // ClusterAlertsKeepSaTScanTempFilesPanel
            // 
            this.ClusterAlertsKeepSaTScanTempFilesPanel.AutoSize = true;
            this.ClusterAlertsKeepSaTScanTempFilesPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ClusterAlertsKeepSaTScanTempFilesPanel.Controls.Add(this.ClusterAlertsKeepSaTScanTempFilesCheckbox);
            this.ClusterAlertsKeepSaTScanTempFilesPanel.Location = new System.Drawing.Point(3, 288);
            this.ClusterAlertsKeepSaTScanTempFilesPanel.Name = "ClusterAlertsKeepSaTScanTempFilesPanel";
            this.ClusterAlertsKeepSaTScanTempFilesPanel.Size = new System.Drawing.Size(222, 25);
            this.ClusterAlertsKeepSaTScanTempFilesPanel.TabIndex = 11;
            // 
            // ClusterAlertsKeepSaTScanTempFilesCheckbox
            // 
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.AutoSize = true;
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.Location = new System.Drawing.Point(3, 3);
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.Name = "ClusterAlertsKeepSaTScanTempFilesCheckbox";
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.Size = new System.Drawing.Size(214, 17);
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.TabIndex = 0;
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.Text = "Keep SaTScan temp files for debugging";
            this.ClusterAlertsKeepSaTScanTempFilesCheckbox.UseVisualStyleBackColor = true;
            // 
            // CaliperTab
            // 
            this.CaliperTab.Controls.Add(this.CaliperTabCaliperPanel);
            this.CaliperTab.Controls.Add(this.CaliperTabCaliperUsedCheckbox);
            this.CaliperTab.Location = new System.Drawing.Point(4, 22);
            this.CaliperTab.Name = "CaliperTab";
            this.CaliperTab.Size = new System.Drawing.Size(689, 379);
            this.CaliperTab.TabIndex = 4;
            this.CaliperTab.Text = "Caliper";
            this.CaliperTab.UseVisualStyleBackColor = true;
            // 
            // CaliperTabCaliperPanel
            // 
            this.CaliperTabCaliperPanel.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
             | System.Windows.Forms.AnchorStyles.Left )
             | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.CaliperTabCaliperPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabDataBits);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabBaudRate);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabComPortNumber);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabTestCaliperSettingsButton);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabIgnoredCharactersLabel);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabIgnoredCharacters);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabStopBitsLabel);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabStopBitsComboBox);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabDataBitsLabel);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabParityLabel);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabParityComboBox);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabBaudRateLabel);
            this.CaliperTabCaliperPanel.Controls.Add(this.CaliperTabCommPortLabel);
            this.CaliperTabCaliperPanel.Location = new System.Drawing.Point(3, 35);
            this.CaliperTabCaliperPanel.Name = "CaliperTabCaliperPanel";
            this.CaliperTabCaliperPanel.Size = new System.Drawing.Size(683, 307);
            this.CaliperTabCaliperPanel.TabIndex = 1;
            // 
            // CaliperTabDataBits
            // 
            this.CaliperTabDataBits.Location = new System.Drawing.Point(149, 93);
            this.CaliperTabDataBits.Maximum = new decimal(new int[] {8,
            0,
            0,
            0});
            this.CaliperTabDataBits.Minimum = new decimal(new int[] {5,
            0,
            0,
            0});
            this.CaliperTabDataBits.Name = "CaliperTabDataBits";
            this.CaliperTabDataBits.Size = new System.Drawing.Size(83, 20);
            this.CaliperTabDataBits.TabIndex = 15;
            this.CaliperTabDataBits.Value = new decimal(new int[] {7,
            0,
            0,
            0});
            // 
            // CaliperTabBaudRate
            // 
            this.CaliperTabBaudRate.Location = new System.Drawing.Point(149, 40);
            this.CaliperTabBaudRate.Maximum = new decimal(new int[] {115200,
            0,
            0,
            0});
            this.CaliperTabBaudRate.Minimum = new decimal(new int[] {110,
            0,
            0,
            0});
            this.CaliperTabBaudRate.Name = "CaliperTabBaudRate";
            this.CaliperTabBaudRate.Size = new System.Drawing.Size(83, 20);
            this.CaliperTabBaudRate.TabIndex = 14;
            this.CaliperTabBaudRate.Value = new decimal(new int[] {4800,
            0,
            0,
            0});
            // 
            // CaliperTabComPortNumber
            // 
            this.CaliperTabComPortNumber.Location = new System.Drawing.Point(149, 14);
            this.CaliperTabComPortNumber.Maximum = new decimal(new int[] {256,
            0,
            0,
            0});
            this.CaliperTabComPortNumber.Minimum = new decimal(new int[] {1,
            0,
            0,
            0});
            this.CaliperTabComPortNumber.Name = "CaliperTabComPortNumber";
            this.CaliperTabComPortNumber.Size = new System.Drawing.Size(83, 20);
            this.CaliperTabComPortNumber.TabIndex = 13;
            this.CaliperTabComPortNumber.Value = new decimal(new int[] {3,
            0,
            0,
            0});
            // 
            // CaliperTabTestCaliperSettingsButton
            // 
            this.CaliperTabTestCaliperSettingsButton.Location = new System.Drawing.Point(466, 3);
            this.CaliperTabTestCaliperSettingsButton.Name = "CaliperTabTestCaliperSettingsButton";
            this.CaliperTabTestCaliperSettingsButton.Size = new System.Drawing.Size(212, 23);
            this.CaliperTabTestCaliperSettingsButton.TabIndex = 12;
            this.CaliperTabTestCaliperSettingsButton.Text = "Test caliper settings";
            this.CaliperTabTestCaliperSettingsButton.UseVisualStyleBackColor = true;
            // 
            // CaliperTabIgnoredCharactersLabel
            // 
            this.CaliperTabIgnoredCharactersLabel.AutoSize = true;
            this.CaliperTabIgnoredCharactersLabel.Location = new System.Drawing.Point(5, 150);
            this.CaliperTabIgnoredCharactersLabel.Name = "CaliperTabIgnoredCharactersLabel";
            this.CaliperTabIgnoredCharactersLabel.Size = new System.Drawing.Size(96, 13);
            this.CaliperTabIgnoredCharactersLabel.TabIndex = 11;
            this.CaliperTabIgnoredCharactersLabel.Text = "Ignored characters";
            // 
            // CaliperTabIgnoredCharacters
            // 
            this.CaliperTabIgnoredCharacters.Location = new System.Drawing.Point(149, 147);
            this.CaliperTabIgnoredCharacters.Name = "CaliperTabIgnoredCharacters";
            this.CaliperTabIgnoredCharacters.Size = new System.Drawing.Size(83, 20);
            this.CaliperTabIgnoredCharacters.TabIndex = 10;
            this.CaliperTabIgnoredCharacters.Text = "-+";
            // 
            // CaliperTabStopBitsLabel
            // 
            this.CaliperTabStopBitsLabel.AutoSize = true;
            this.CaliperTabStopBitsLabel.Location = new System.Drawing.Point(5, 122);
            this.CaliperTabStopBitsLabel.Name = "CaliperTabStopBitsLabel";
            this.CaliperTabStopBitsLabel.Size = new System.Drawing.Size(48, 13);
            this.CaliperTabStopBitsLabel.TabIndex = 9;
            this.CaliperTabStopBitsLabel.Text = "Stop bits";
            // 
            // CaliperTabStopBitsComboBox
            // 
            this.CaliperTabStopBitsComboBox.FormattingEnabled = true;
            this.CaliperTabStopBitsComboBox.Items.AddRange(new object[] {
            "None",
            "1",
            "2",
            "1.5"});
            this.CaliperTabStopBitsComboBox.Location = new System.Drawing.Point(149, 119);
            this.CaliperTabStopBitsComboBox.Name = "CaliperTabStopBitsComboBox";
            this.CaliperTabStopBitsComboBox.Size = new System.Drawing.Size(83, 21);
            this.CaliperTabStopBitsComboBox.TabIndex = 8;
            // 
            // CaliperTabDataBitsLabel
            // 
            this.CaliperTabDataBitsLabel.AutoSize = true;
            this.CaliperTabDataBitsLabel.Location = new System.Drawing.Point(5, 95);
            this.CaliperTabDataBitsLabel.Name = "CaliperTabDataBitsLabel";
            this.CaliperTabDataBitsLabel.Size = new System.Drawing.Size(49, 13);
            this.CaliperTabDataBitsLabel.TabIndex = 7;
            this.CaliperTabDataBitsLabel.Text = "Data bits";
            // 
            // CaliperTabParityLabel
            // 
            this.CaliperTabParityLabel.AutoSize = true;
            this.CaliperTabParityLabel.Location = new System.Drawing.Point(5, 68);
            this.CaliperTabParityLabel.Name = "CaliperTabParityLabel";
            this.CaliperTabParityLabel.Size = new System.Drawing.Size(33, 13);
            this.CaliperTabParityLabel.TabIndex = 5;
            this.CaliperTabParityLabel.Text = "Parity";
            // 
            // CaliperTabParityComboBox
            // 
            this.CaliperTabParityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.CaliperTabParityComboBox.FormattingEnabled = true;
            this.CaliperTabParityComboBox.Items.AddRange(new object[] {
            "None",
            "Odd",
            "Even",
            "Mark",
            "Space"});
            this.CaliperTabParityComboBox.Location = new System.Drawing.Point(149, 65);
            this.CaliperTabParityComboBox.Name = "CaliperTabParityComboBox";
            this.CaliperTabParityComboBox.Size = new System.Drawing.Size(83, 21);
            this.CaliperTabParityComboBox.TabIndex = 4;
            // 
            // CaliperTabBaudRateLabel
            // 
            this.CaliperTabBaudRateLabel.AutoSize = true;
            this.CaliperTabBaudRateLabel.Location = new System.Drawing.Point(5, 42);
            this.CaliperTabBaudRateLabel.Name = "CaliperTabBaudRateLabel";
            this.CaliperTabBaudRateLabel.Size = new System.Drawing.Size(53, 13);
            this.CaliperTabBaudRateLabel.TabIndex = 3;
            this.CaliperTabBaudRateLabel.Text = "Baud rate";
            // 
            // CaliperTabCommPortLabel
            // 
            this.CaliperTabCommPortLabel.AutoSize = true;
            this.CaliperTabCommPortLabel.Location = new System.Drawing.Point(5, 16);
            this.CaliperTabCommPortLabel.Name = "CaliperTabCommPortLabel";
            this.CaliperTabCommPortLabel.Size = new System.Drawing.Size(90, 13);
            this.CaliperTabCommPortLabel.TabIndex = 2;
            this.CaliperTabCommPortLabel.Text = "COM port number";
            // 
            // CaliperTabCaliperUsedCheckbox
            // 
            this.CaliperTabCaliperUsedCheckbox.AutoSize = true;
            this.CaliperTabCaliperUsedCheckbox.Checked = true;
            this.CaliperTabCaliperUsedCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.CaliperTabCaliperUsedCheckbox.Location = new System.Drawing.Point(12, 12);
            this.CaliperTabCaliperUsedCheckbox.Name = "CaliperTabCaliperUsedCheckbox";
            this.CaliperTabCaliperUsedCheckbox.Size = new System.Drawing.Size(90, 17);
            this.CaliperTabCaliperUsedCheckbox.TabIndex = 0;
            this.CaliperTabCaliperUsedCheckbox.Text = "Caliper used?";
            this.CaliperTabCaliperUsedCheckbox.UseVisualStyleBackColor = true;
            // 
            // CancelChangesButton
            // 
            this.CancelChangesButton.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.CancelChangesButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelChangesButton.Location = new System.Drawing.Point(631, 422);
            this.CancelChangesButton.Name = "CancelChangesButton";
            this.CancelChangesButton.Size = new System.Drawing.Size(75, 21);
            this.CancelChangesButton.TabIndex = 2;
            this.CancelChangesButton.Text = "&Cancel";
            this.CancelChangesButton.UseVisualStyleBackColor = true;
            // 
            // SaveChangesButton
            // 
            this.SaveChangesButton.Anchor = ( (System.Windows.Forms.AnchorStyles)( ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right ) ) );
            this.SaveChangesButton.Location = new System.Drawing.Point(550, 422);
            this.SaveChangesButton.Name = "SaveChangesButton";
            this.SaveChangesButton.Size = new System.Drawing.Size(75, 21);
            this.SaveChangesButton.TabIndex = 1;
            this.SaveChangesButton.Text = "&Save";
            this.SaveChangesButton.UseVisualStyleBackColor = true;
            // 
            // SystemConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = (System.Windows.Forms.IButtonControl)CancelChangesButton;
            this.ClientSize = new System.Drawing.Size(722, 453);
            this.Controls.Add(this.SaveChangesButton);
            this.Controls.Add(this.CancelChangesButton);
            this.Controls.Add(this.MainTabContainer);
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(738, 473);
            this.Name = nameof(SystemConfiguration);
            this.Text = "Configuration";
            this.MainTabContainer.ResumeLayout(false);
            this.FileLocationsTab.ResumeLayout(false);
            this.FileLocationsTab.PerformLayout();
            this.FontTab.ResumeLayout(false);
            this.FontTab.PerformLayout();
            this.ClusterAlertsTab.ResumeLayout(false);
            this.ClusterAlertsFlowPanel.ResumeLayout(false);
            this.ClusterAlertsFlowPanel.PerformLayout();
            this.ClusterAlertsPanel.ResumeLayout(false);
            this.ClusterAlertsPanel.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            this.ClusterAlertsSaTScanDebugPanel.ResumeLayout(false);
            this.ClusterAlertsSaTScanDebugPanel.PerformLayout();
            this.ClusterAlertsReplicate56Panel.ResumeLayout(false);
            this.ClusterAlertsReplicate56Panel.PerformLayout();
            this.ClusterAlertsStartDatePanel.ResumeLayout(false);
            this.ClusterAlertsStartDatePanel.PerformLayout();
            this.ClusterAlerts56BaselinePanel.ResumeLayout(false);
            this.ClusterAlerts56BaselinePanel.PerformLayout();
            this.ClusterAlertsKeepSaTScanTempFilesPanel.ResumeLayout(false);
            this.ClusterAlertsKeepSaTScanTempFilesPanel.PerformLayout();
            this.CaliperTab.ResumeLayout(false);
            this.CaliperTab.PerformLayout();
            this.CaliperTabCaliperPanel.ResumeLayout(false);
            this.CaliperTabCaliperPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabDataBits)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabBaudRate)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CaliperTabComPortNumber)).EndInit();
            this.Load += new System.EventHandler(this.LoadPrefs);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.HandleShortcuts);
            base.ResumeLayout(false);

        }
        #endregion
    }
}
