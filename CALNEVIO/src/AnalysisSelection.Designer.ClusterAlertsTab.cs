/*
 * Sets layout, text and event handlers for the cluster alerts tab, main buttons and form.
 */
using System;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Form for selecting report options.
    /// </summary>
    public partial class AnalysisSelection : FormTemplate
    {
        /// <summary>
        /// Ends by resuming layout of listed containers and the form after setting all properties.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponentPart4()
        {
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(AnalysisSelection));

            // ----- ClusterAlertsTab layout --------------------------------
            ClusterAlertsTab.Controls.Add(ClusterAlerts_OptionsGroupBox);
            ClusterAlertsTab.Controls.Add(Cluster_ReportFormatGroupBox);
            ClusterAlertsTab.Location = new System.Drawing.Point(4, 32);
            ClusterAlertsTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlertsTab.Name = "ClusterAlertsTab";
            ClusterAlertsTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlertsTab.Size = new System.Drawing.Size(1326, 682);
            ClusterAlertsTab.TabIndex = 6;
            ClusterAlertsTab.Text = "Cluster alerts";
            ClusterAlertsTab.UseVisualStyleBackColor = true;

            // ----- Cluster alerts options group box -----------------------
            ClusterAlerts_OptionsGroupBox.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom
                | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            ClusterAlerts_OptionsGroupBox.Controls.Add(ClusterAlerts_ResistanceProfilesOptionsGroupBox);
            ClusterAlerts_OptionsGroupBox.Controls.Add(Cluster_ClusterAlertsGroupBox);
            ClusterAlerts_OptionsGroupBox.Controls.Add(ClusterAlerts_ListingGroupBox);
            ClusterAlerts_OptionsGroupBox.Location = new System.Drawing.Point(9, 322);
            ClusterAlerts_OptionsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_OptionsGroupBox.Name = "ClusterAlerts_OptionsGroupBox";
            ClusterAlerts_OptionsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_OptionsGroupBox.Size = new System.Drawing.Size(1300, 192);
            ClusterAlerts_OptionsGroupBox.TabIndex = 1;
            ClusterAlerts_OptionsGroupBox.TabStop = false;
            ClusterAlerts_OptionsGroupBox.Text = "Options";

            // ----- Cluster alerts profiles group box ----------------------
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Controls.Add(ClusterAlerts_EditResistanceProfilesButton);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Controls.Add(ClusterAlerts_ResistanceProfilesComboBox);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Location = new System.Drawing.Point(794, 29);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Name = "ClusterAlerts_ResistanceProfilesOptionsGroupBox";
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Size = new System.Drawing.Size(498, 152);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.TabIndex = 2;
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.TabStop = false;
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Text = "Resistance profiles";

            ClusterAlerts_EditResistanceProfilesButton.Location = new System.Drawing.Point(9, 71);
            ClusterAlerts_EditResistanceProfilesButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_EditResistanceProfilesButton.Name = "ClusterAlerts_EditResistanceProfilesButton";
            ClusterAlerts_EditResistanceProfilesButton.Size = new System.Drawing.Size(224, 35);
            ClusterAlerts_EditResistanceProfilesButton.TabIndex = 1;
            ClusterAlerts_EditResistanceProfilesButton.Text = "Edit profiles";
            ClusterAlerts_EditResistanceProfilesButton.UseVisualStyleBackColor = true;
            ClusterAlerts_EditResistanceProfilesButton.Click += new System.EventHandler(ClusterAlerts_EditResistanceProfilesButton_Click);

            ClusterAlerts_ResistanceProfilesComboBox.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left
                | System.Windows.Forms.AnchorStyles.Right;
            ClusterAlerts_ResistanceProfilesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            ClusterAlerts_ResistanceProfilesComboBox.FormattingEnabled = true;
            ClusterAlerts_ResistanceProfilesComboBox.Location = new System.Drawing.Point(9, 29);
            ClusterAlerts_ResistanceProfilesComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_ResistanceProfilesComboBox.Name = "ClusterAlerts_ResistanceProfilesComboBox";
            ClusterAlerts_ResistanceProfilesComboBox.Size = new System.Drawing.Size(478, 28);
            ClusterAlerts_ResistanceProfilesComboBox.TabIndex = 0;

            // ----- Cluster alerts settings group box ----------------------
            Cluster_ClusterAlertsGroupBox.Controls.Add(SaTScanInfoLink);
            Cluster_ClusterAlertsGroupBox.Controls.Add(Cluster_O_SelectedAlgorithmLabel);
            Cluster_ClusterAlertsGroupBox.Controls.Add(Cluster_O_OptionsButton);
            Cluster_ClusterAlertsGroupBox.Location = new System.Drawing.Point(9, 29);
            Cluster_ClusterAlertsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_ClusterAlertsGroupBox.Name = "Cluster_ClusterAlertsGroupBox";
            Cluster_ClusterAlertsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_ClusterAlertsGroupBox.Size = new System.Drawing.Size(434, 152);
            Cluster_ClusterAlertsGroupBox.TabIndex = 0;
            Cluster_ClusterAlertsGroupBox.TabStop = false;
            Cluster_ClusterAlertsGroupBox.Text = "Cluster alerts";

            SaTScanInfoLink.AutoSize = true;
            SaTScanInfoLink.Location = new System.Drawing.Point(10, 114);
            SaTScanInfoLink.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            SaTScanInfoLink.Name = "SaTScanInfoLink";
            SaTScanInfoLink.Size = new System.Drawing.Size(85, 20);
            SaTScanInfoLink.TabIndex = 2;
            SaTScanInfoLink.TabStop = true;
            SaTScanInfoLink.Text = "SaTScan™";
            SaTScanInfoLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(SaTScanInfoLink_LinkClicked);

            Cluster_O_SelectedAlgorithmLabel.AutoSize = true;
            Cluster_O_SelectedAlgorithmLabel.Location = new System.Drawing.Point(10, 78);
            Cluster_O_SelectedAlgorithmLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Cluster_O_SelectedAlgorithmLabel.Name = "Cluster_O_SelectedAlgorithmLabel";
            Cluster_O_SelectedAlgorithmLabel.Size = new System.Drawing.Size(185, 20);
            Cluster_O_SelectedAlgorithmLabel.TabIndex = 1;
            Cluster_O_SelectedAlgorithmLabel.Text = "[Selected Algorithm Text]";

            Cluster_O_OptionsButton.Location = new System.Drawing.Point(10, 31);
            Cluster_O_OptionsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_O_OptionsButton.Name = "Cluster_O_OptionsButton";
            Cluster_O_OptionsButton.Size = new System.Drawing.Size(240, 35);
            Cluster_O_OptionsButton.TabIndex = 0;
            Cluster_O_OptionsButton.Text = "Options";
            Cluster_O_OptionsButton.UseVisualStyleBackColor = true;
            Cluster_O_OptionsButton.Click += new System.EventHandler(Cluster_O_OptionsButton_Click);

            // ----- Cluster alerts listing group box -----------------------
            ClusterAlerts_ListingGroupBox.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left
                | System.Windows.Forms.AnchorStyles.Right;
            ClusterAlerts_ListingGroupBox.Controls.Add(ClusterAlerts_Listing_TestInterpretationsRadioButton);
            ClusterAlerts_ListingGroupBox.Controls.Add(ClusterAlerts_Listing_TestResultsRadioButton);
            ClusterAlerts_ListingGroupBox.Location = new System.Drawing.Point(452, 29);
            ClusterAlerts_ListingGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_ListingGroupBox.Name = "ClusterAlerts_ListingGroupBox";
            ClusterAlerts_ListingGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_ListingGroupBox.Size = new System.Drawing.Size(333, 152);
            ClusterAlerts_ListingGroupBox.TabIndex = 1;
            ClusterAlerts_ListingGroupBox.TabStop = false;
            ClusterAlerts_ListingGroupBox.Text = "Listing";

            ClusterAlerts_Listing_TestInterpretationsRadioButton.AutoSize = true;
            ClusterAlerts_Listing_TestInterpretationsRadioButton.Location = new System.Drawing.Point(9, 65);
            ClusterAlerts_Listing_TestInterpretationsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_Listing_TestInterpretationsRadioButton.Name = "ClusterAlerts_Listing_TestInterpretationsRadioButton";
            ClusterAlerts_Listing_TestInterpretationsRadioButton.Size = new System.Drawing.Size(164, 24);
            ClusterAlerts_Listing_TestInterpretationsRadioButton.TabIndex = 1;
            ClusterAlerts_Listing_TestInterpretationsRadioButton.Text = "Test interpretations";
            ClusterAlerts_Listing_TestInterpretationsRadioButton.UseVisualStyleBackColor = true;

            ClusterAlerts_Listing_TestResultsRadioButton.AutoSize = true;
            ClusterAlerts_Listing_TestResultsRadioButton.Location = new System.Drawing.Point(9, 29);
            ClusterAlerts_Listing_TestResultsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ClusterAlerts_Listing_TestResultsRadioButton.Name = "ClusterAlerts_Listing_TestResultsRadioButton";
            ClusterAlerts_Listing_TestResultsRadioButton.Size = new System.Drawing.Size(109, 24);
            ClusterAlerts_Listing_TestResultsRadioButton.TabIndex = 0;
            ClusterAlerts_Listing_TestResultsRadioButton.Text = "Test results";
            ClusterAlerts_Listing_TestResultsRadioButton.UseVisualStyleBackColor = true;
            ClusterAlerts_Listing_TestResultsRadioButton.CheckedChanged += new System.EventHandler(SyncTestResultsOrInterpretationsSelection);

            // ----- Cluster alerts report format group box -----------------
            Cluster_ReportFormatGroupBox.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left
                | System.Windows.Forms.AnchorStyles.Right;
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_RowsAndColumnsPanel);
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_IsolateListingCheckbox);
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_SummaryPanel);
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_SignalSummaryCheckbox);
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_DailyPanel);
            Cluster_ReportFormatGroupBox.Controls.Add(Cluster_RF_DailySignalsCheckbox);
            Cluster_ReportFormatGroupBox.Location = new System.Drawing.Point(9, 9);
            Cluster_ReportFormatGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_ReportFormatGroupBox.Name = "Cluster_ReportFormatGroupBox";
            Cluster_ReportFormatGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_ReportFormatGroupBox.Size = new System.Drawing.Size(1300, 302);
            Cluster_ReportFormatGroupBox.TabIndex = 0;
            Cluster_ReportFormatGroupBox.TabStop = false;
            Cluster_ReportFormatGroupBox.Text = "Report format";

            Cluster_RF_RowsAndColumnsPanel.Anchor =
                System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom
                | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_ColumnsLabel);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Label8);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Label9);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Label10);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_RowsLabel);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_SummaryLabel);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_Row1);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_ColumnsTimeInterval);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_Row2);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_Columns);
            Cluster_RF_RowsAndColumnsPanel.Controls.Add(Cluster_RF_Row3);
            Cluster_RF_RowsAndColumnsPanel.Location = new System.Drawing.Point(660, 14);
            Cluster_RF_RowsAndColumnsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_RowsAndColumnsPanel.Name = "Cluster_RF_RowsAndColumnsPanel";
            Cluster_RF_RowsAndColumnsPanel.Size = new System.Drawing.Size(632, 235);
            Cluster_RF_RowsAndColumnsPanel.TabIndex = 5;

            Cluster_RF_ColumnsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_ColumnsLabel.AutoSize = true;
            Cluster_RF_ColumnsLabel.Location = new System.Drawing.Point(6, 192);
            Cluster_RF_ColumnsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Cluster_RF_ColumnsLabel.Name = "Cluster_RF_ColumnsLabel";
            Cluster_RF_ColumnsLabel.Size = new System.Drawing.Size(71, 20);
            Cluster_RF_ColumnsLabel.TabIndex = 24;
            Cluster_RF_ColumnsLabel.Text = "Columns";

            Label8.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Label8.AutoSize = true;
            Label8.Location = new System.Drawing.Point(90, 128);
            Label8.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label8.Name = "Label8";
            Label8.Size = new System.Drawing.Size(18, 20);
            Label8.TabIndex = 23;
            Label8.Text = "3";

            Label9.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Label9.AutoSize = true;
            Label9.Location = new System.Drawing.Point(90, 86);
            Label9.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label9.Name = "Label9";
            Label9.Size = new System.Drawing.Size(18, 20);
            Label9.TabIndex = 22;
            Label9.Text = "2";

            Label10.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Label10.AutoSize = true;
            Label10.Location = new System.Drawing.Point(90, 45);
            Label10.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label10.Name = "Label10";
            Label10.Size = new System.Drawing.Size(18, 20);
            Label10.TabIndex = 21;
            Label10.Text = "1";

            Cluster_RF_RowsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_RowsLabel.AutoSize = true;
            Cluster_RF_RowsLabel.Location = new System.Drawing.Point(6, 42);
            Cluster_RF_RowsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Cluster_RF_RowsLabel.Name = "Cluster_RF_RowsLabel";
            Cluster_RF_RowsLabel.Size = new System.Drawing.Size(49, 20);
            Cluster_RF_RowsLabel.TabIndex = 20;
            Cluster_RF_RowsLabel.Text = "Rows";

            Cluster_RF_SummaryLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_SummaryLabel.AutoSize = true;
            Cluster_RF_SummaryLabel.Location = new System.Drawing.Point(128, 11);
            Cluster_RF_SummaryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Cluster_RF_SummaryLabel.Name = "Cluster_RF_SummaryLabel";
            Cluster_RF_SummaryLabel.Size = new System.Drawing.Size(76, 20);
            Cluster_RF_SummaryLabel.TabIndex = 19;
            Cluster_RF_SummaryLabel.Text = "Summary";

            Cluster_RF_Row1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_Row1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Cluster_RF_Row1.FormattingEnabled = true;
            Cluster_RF_Row1.Location = new System.Drawing.Point(118, 40);
            Cluster_RF_Row1.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Row1.Name = "Cluster_RF_Row1";
            Cluster_RF_Row1.Size = new System.Drawing.Size(330, 28);
            Cluster_RF_Row1.TabIndex = 14;
            Cluster_RF_Row1.Tag = "";
            Cluster_RF_Row1.SelectedIndexChanged += new System.EventHandler(ClusterAlerts_ToggleResistanceProfileOptions);

            Cluster_RF_ColumnsTimeInterval.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_ColumnsTimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Cluster_RF_ColumnsTimeInterval.FormattingEnabled = true;
            Cluster_RF_ColumnsTimeInterval.Location = new System.Drawing.Point(459, 188);
            Cluster_RF_ColumnsTimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_ColumnsTimeInterval.Name = "Cluster_RF_ColumnsTimeInterval";
            Cluster_RF_ColumnsTimeInterval.Size = new System.Drawing.Size(160, 28);
            Cluster_RF_ColumnsTimeInterval.TabIndex = 18;

            Cluster_RF_Row2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_Row2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Cluster_RF_Row2.FormattingEnabled = true;
            Cluster_RF_Row2.Location = new System.Drawing.Point(118, 82);
            Cluster_RF_Row2.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Row2.Name = "Cluster_RF_Row2";
            Cluster_RF_Row2.Size = new System.Drawing.Size(330, 28);
            Cluster_RF_Row2.TabIndex = 15;
            Cluster_RF_Row2.Tag = "";
            Cluster_RF_Row2.SelectedIndexChanged += new System.EventHandler(ClusterAlerts_ToggleResistanceProfileOptions);

            Cluster_RF_Columns.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_Columns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Cluster_RF_Columns.FormattingEnabled = true;
            Cluster_RF_Columns.Location = new System.Drawing.Point(118, 188);
            Cluster_RF_Columns.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Columns.Name = "Cluster_RF_Columns";
            Cluster_RF_Columns.Size = new System.Drawing.Size(330, 28);
            Cluster_RF_Columns.TabIndex = 17;
            Cluster_RF_Columns.Tag = "Cluster_RF_ColumnsTimeInterval";
            Cluster_RF_Columns.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);

            Cluster_RF_Row3.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            Cluster_RF_Row3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Cluster_RF_Row3.FormattingEnabled = true;
            Cluster_RF_Row3.Location = new System.Drawing.Point(118, 122);
            Cluster_RF_Row3.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Row3.Name = "Cluster_RF_Row3";
            Cluster_RF_Row3.Size = new System.Drawing.Size(330, 28);
            Cluster_RF_Row3.TabIndex = 16;
            Cluster_RF_Row3.Tag = "";
            Cluster_RF_Row3.SelectedIndexChanged += new System.EventHandler(ClusterAlerts_ToggleResistanceProfileOptions);

            Cluster_RF_IsolateListingCheckbox.AutoSize = true;
            Cluster_RF_IsolateListingCheckbox.Location = new System.Drawing.Point(9, 266);
            Cluster_RF_IsolateListingCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_IsolateListingCheckbox.Name = "Cluster_RF_IsolateListingCheckbox";
            Cluster_RF_IsolateListingCheckbox.Size = new System.Drawing.Size(120, 24);
            Cluster_RF_IsolateListingCheckbox.TabIndex = 4;
            Cluster_RF_IsolateListingCheckbox.Text = "Isolate listing";
            Cluster_RF_IsolateListingCheckbox.UseVisualStyleBackColor = true;

            Cluster_RF_SummaryPanel.Controls.Add(Cluster_RF_Summary_GraphsCheckbox);
            Cluster_RF_SummaryPanel.Controls.Add(Cluster_RF_Summary_TablesCheckbox);
            Cluster_RF_SummaryPanel.Location = new System.Drawing.Point(33, 182);
            Cluster_RF_SummaryPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_SummaryPanel.Name = "Cluster_RF_SummaryPanel";
            Cluster_RF_SummaryPanel.Size = new System.Drawing.Size(309, 74);
            Cluster_RF_SummaryPanel.TabIndex = 3;

            Cluster_RF_Summary_GraphsCheckbox.AutoSize = true;
            Cluster_RF_Summary_GraphsCheckbox.Location = new System.Drawing.Point(4, 40);
            Cluster_RF_Summary_GraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Summary_GraphsCheckbox.Name = "Cluster_RF_Summary_GraphsCheckbox";
            Cluster_RF_Summary_GraphsCheckbox.Size = new System.Drawing.Size(81, 24);
            Cluster_RF_Summary_GraphsCheckbox.TabIndex = 1;
            Cluster_RF_Summary_GraphsCheckbox.Text = "Graphs";
            Cluster_RF_Summary_GraphsCheckbox.UseVisualStyleBackColor = true;

            Cluster_RF_Summary_TablesCheckbox.AutoSize = true;
            Cluster_RF_Summary_TablesCheckbox.Location = new System.Drawing.Point(4, 5);
            Cluster_RF_Summary_TablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Summary_TablesCheckbox.Name = "Cluster_RF_Summary_TablesCheckbox";
            Cluster_RF_Summary_TablesCheckbox.Size = new System.Drawing.Size(75, 24);
            Cluster_RF_Summary_TablesCheckbox.TabIndex = 0;
            Cluster_RF_Summary_TablesCheckbox.Text = "Tables";
            Cluster_RF_Summary_TablesCheckbox.UseVisualStyleBackColor = true;

            Cluster_RF_SignalSummaryCheckbox.AutoSize = true;
            Cluster_RF_SignalSummaryCheckbox.Checked = true;
            Cluster_RF_SignalSummaryCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Cluster_RF_SignalSummaryCheckbox.Location = new System.Drawing.Point(9, 148);
            Cluster_RF_SignalSummaryCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_SignalSummaryCheckbox.Name = "Cluster_RF_SignalSummaryCheckbox";
            Cluster_RF_SignalSummaryCheckbox.Size = new System.Drawing.Size(140, 24);
            Cluster_RF_SignalSummaryCheckbox.TabIndex = 2;
            Cluster_RF_SignalSummaryCheckbox.Text = "Signal summary";
            Cluster_RF_SignalSummaryCheckbox.UseVisualStyleBackColor = true;
            Cluster_RF_SignalSummaryCheckbox.CheckedChanged += new System.EventHandler(Cluster_RF_SignalSummaryCheckbox_CheckedChanged);

            Cluster_RF_DailyPanel.Controls.Add(Cluster_RF_Daily_GraphsCheckbox);
            Cluster_RF_DailyPanel.Controls.Add(Cluster_RF_Daily_TablesCheckbox);
            Cluster_RF_DailyPanel.Location = new System.Drawing.Point(33, 65);
            Cluster_RF_DailyPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_DailyPanel.Name = "Cluster_RF_DailyPanel";
            Cluster_RF_DailyPanel.Size = new System.Drawing.Size(309, 74);
            Cluster_RF_DailyPanel.TabIndex = 1;

            Cluster_RF_Daily_GraphsCheckbox.AutoSize = true;
            Cluster_RF_Daily_GraphsCheckbox.Location = new System.Drawing.Point(4, 40);
            Cluster_RF_Daily_GraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Daily_GraphsCheckbox.Name = "Cluster_RF_Daily_GraphsCheckbox";
            Cluster_RF_Daily_GraphsCheckbox.Size = new System.Drawing.Size(81, 24);
            Cluster_RF_Daily_GraphsCheckbox.TabIndex = 1;
            Cluster_RF_Daily_GraphsCheckbox.Text = "Graphs";
            Cluster_RF_Daily_GraphsCheckbox.UseVisualStyleBackColor = true;

            Cluster_RF_Daily_TablesCheckbox.AutoSize = true;
            Cluster_RF_Daily_TablesCheckbox.Location = new System.Drawing.Point(4, 5);
            Cluster_RF_Daily_TablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_Daily_TablesCheckbox.Name = "Cluster_RF_Daily_TablesCheckbox";
            Cluster_RF_Daily_TablesCheckbox.Size = new System.Drawing.Size(75, 24);
            Cluster_RF_Daily_TablesCheckbox.TabIndex = 0;
            Cluster_RF_Daily_TablesCheckbox.Text = "Tables";
            Cluster_RF_Daily_TablesCheckbox.UseVisualStyleBackColor = true;

            Cluster_RF_DailySignalsCheckbox.AutoSize = true;
            Cluster_RF_DailySignalsCheckbox.Checked = true;
            Cluster_RF_DailySignalsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Cluster_RF_DailySignalsCheckbox.Location = new System.Drawing.Point(9, 29);
            Cluster_RF_DailySignalsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Cluster_RF_DailySignalsCheckbox.Name = "Cluster_RF_DailySignalsCheckbox";
            Cluster_RF_DailySignalsCheckbox.Size = new System.Drawing.Size(115, 24);
            Cluster_RF_DailySignalsCheckbox.TabIndex = 0;
            Cluster_RF_DailySignalsCheckbox.Text = "Daily signals";
            Cluster_RF_DailySignalsCheckbox.UseVisualStyleBackColor = true;
            Cluster_RF_DailySignalsCheckbox.CheckedChanged += new System.EventHandler(Cluster_RF_DailySignalsCheckbox_CheckedChanged);

            // ----- Main form buttons --------------------------------------
            OkButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            OkButton.Location = new System.Drawing.Point(1164, 746);
            OkButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            OkButton.Name = "OkButton";
            OkButton.Size = new System.Drawing.Size(182, 35);
            OkButton.TabIndex = 2;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            OkButton.Click += new System.EventHandler(OkButton_Click);

            ExpertRulesButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            ExpertRulesButton.Location = new System.Drawing.Point(748, 746);
            ExpertRulesButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ExpertRulesButton.Name = "ExpertRulesButton";
            ExpertRulesButton.Size = new System.Drawing.Size(291, 35);
            ExpertRulesButton.TabIndex = 1;
            ExpertRulesButton.Text = "Expert rules";
            ExpertRulesButton.UseVisualStyleBackColor = true;
            ExpertRulesButton.Click += new System.EventHandler(ExpertRulesButton_Click);

            UseDynamicBreakpointsCheckbox.Anchor =
                System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            UseDynamicBreakpointsCheckbox.AutoSize = true;
            UseDynamicBreakpointsCheckbox.Location = new System.Drawing.Point(18, 752);
            UseDynamicBreakpointsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            UseDynamicBreakpointsCheckbox.Name = "UseDynamicBreakpointsCheckbox";
            UseDynamicBreakpointsCheckbox.Size = new System.Drawing.Size(273, 24);
            UseDynamicBreakpointsCheckbox.TabIndex = 3;
            UseDynamicBreakpointsCheckbox.Text = "New CALNEVIO breakpoint strategy";
            UseDynamicBreakpointsCheckbox.UseVisualStyleBackColor = true;
            UseDynamicBreakpointsCheckbox.CheckedChanged += new System.EventHandler(UseDynamicBreakpointsCheckbox_CheckedChanged);

            ConfigureDynamicBreakpointsButton.Anchor =
                System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            ConfigureDynamicBreakpointsButton.Enabled = false;
            ConfigureDynamicBreakpointsButton.Location = new System.Drawing.Point(462, 746);
            ConfigureDynamicBreakpointsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ConfigureDynamicBreakpointsButton.Name = "ConfigureDynamicBreakpointsButton";
            ConfigureDynamicBreakpointsButton.Size = new System.Drawing.Size(278, 35);
            ConfigureDynamicBreakpointsButton.TabIndex = 4;
            ConfigureDynamicBreakpointsButton.Text = "Configuration";
            ConfigureDynamicBreakpointsButton.UseVisualStyleBackColor = true;
            ConfigureDynamicBreakpointsButton.Click += new System.EventHandler(ConfigureDynamicBreakpointsButton_Click);

            // ----- Form -----
            this.AutoScaleDimensions = new System.Drawing.SizeF(9F, 20F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1364, 800);
            this.Controls.Add(ConfigureDynamicBreakpointsButton);
            this.Controls.Add(UseDynamicBreakpointsCheckbox);
            this.Controls.Add(ExpertRulesButton);
            this.Controls.Add(OkButton);
            this.Controls.Add(TabContainer);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AnalysisSelection";
            this.Text = "Analysis selection";
            this.Load += new System.EventHandler(LoadFormSettings);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(ToggleTabs);

            // resume layout for each container
            TabContainer.ResumeLayout(false);
            IsolateListingAndSummaryTab.ResumeLayout(false);
            IsolateListing_Options.ResumeLayout(false);
            IsolateListing_O_SummaryGroupBox.ResumeLayout(false);
            IsolateListing_O_SummaryGroupBox.PerformLayout();
            IsolateListing_O_ListingGroupBox.ResumeLayout(false);
            IsolateListing_O_ListingGroupBox.PerformLayout();
            IsolateListing_RF.ResumeLayout(false);
            IsolateListing_RF.PerformLayout();
            IsolateListing_RF_SummaryPanel.ResumeLayout(false);
            IsolateListing_RF_SummaryPanel.PerformLayout();
            IsolateListing_RF_TablesAndGraphsPanel.ResumeLayout(false);
            IsolateListing_RF_TablesAndGraphsPanel.PerformLayout();
            RisTab.ResumeLayout(false);
            RisOptionsGroupBox.ResumeLayout(false);
            Ris_Min_MinimumNumberOfIsolatesGroupBox.ResumeLayout(false);
            Ris_Min_MinimumNumberOfIsolatesGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(Ris_Min_MinimumPercentageOfIsolatesNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(Ris_Min_MinimumNumberOfIsolatesNumericUpDown)).EndInit();
            Ris_O_HistogramsGroupBox.ResumeLayout(false);
            Ris_O_HistogramsGroupBox.PerformLayout();
            Ris_O_MeasurementRangeGroupBox.ResumeLayout(false);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.ResumeLayout(false);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.PerformLayout();
            Ris_AntibioticsGroupBox.ResumeLayout(false);
            Ris_AntibioticsGroupBox.PerformLayout();
            Ris_RF.ResumeLayout(false);
            Ris_RF.PerformLayout();
            Ris_RF_RisAndSummaryFlowPanel.ResumeLayout(false);
            Ris_RF_RisAndTestMeasurementsPanel.ResumeLayout(false);
            Ris_RF_RisAndTestMeasurementsPanel.PerformLayout();
            Ris_RF_SummaryPanel.ResumeLayout(false);
            Ris_RF_SummaryPanel.PerformLayout();
            Ris_RF_SummaryTablesAndGraphsPanel.ResumeLayout(false);
            Ris_RF_SummaryTablesAndGraphsPanel.PerformLayout();
            Ris_RF_RisTablesAndGraphsPanel.ResumeLayout(false);
            Ris_RF_RisTablesAndGraphsPanel.PerformLayout();
            ScatterplotTab.ResumeLayout(false);
            Scatterplot_O_GroupBox.ResumeLayout(false);
            Scatterplot_O_GroupBox.PerformLayout();
            Scatterplot_AntibioticsGroupBox.ResumeLayout(false);
            Scatterplot_AntibioticsGroupBox.PerformLayout();
            Scatterplot_ReportFormatGroupBox.ResumeLayout(false);
            Scatterplot_ReportFormatGroupBox.PerformLayout();
            ResistanceProfilesTab.ResumeLayout(false);
            ResistanceProfiles_OptionsGroupBox.ResumeLayout(false);
            ResistanceProfiles_ListingGroupBox.ResumeLayout(false);
            ResistanceProfiles_ListingGroupBox.PerformLayout();
            ResistanceProfiles_IG_IntermediateGroupingGroupBox.ResumeLayout(false);
            ResistanceProfiles_SummaryGroupBox.ResumeLayout(false);
            ResistanceProfiles_SummaryGroupBox.PerformLayout();
            ResistanceProfiles_AntibioticsGroupBox.ResumeLayout(false);
            ResistanceProfiles_AntibioticsGroupBox.PerformLayout();
            ResistanceProfiles_ProfileRestrictions_GroupBox.ResumeLayout(false);
            ResistanceProfiles_ProfileRestrictions_GroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown)).EndInit();
            ResistanceProfiles_ReportFormatGroupBox.ResumeLayout(false);
            ResistanceProfiles_ReportFormatGroupBox.PerformLayout();
            ResistanceProfiles_RF_TablesAndGraphsPanel.ResumeLayout(false);
            ResistanceProfiles_RF_TablesAndGraphsPanel.PerformLayout();
            ResistanceProfiles_RF_RowsAndColumnsPanel.ResumeLayout(false);
            ResistanceProfiles_RF_RowsAndColumnsPanel.PerformLayout();
            BacTrack_IsolateAlertsTab.ResumeLayout(false);
            BacTrack_AlertsGroupBox.ResumeLayout(false);
            BacTrack_AlertsGroupBox.PerformLayout();
            BacTrack_ReportFormatGroupBox.ResumeLayout(false);
            BacTrack_ReportFormatGroupBox.PerformLayout();
            BacTrack_RF_ListingAndSummaryPanel.ResumeLayout(false);
            BacTrack_RF_ListingAndSummaryPanel.PerformLayout();
            ClusterAlertsTab.ResumeLayout(false);
            ClusterAlerts_OptionsGroupBox.ResumeLayout(false);
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.ResumeLayout(false);
            Cluster_ClusterAlertsGroupBox.ResumeLayout(false);
            Cluster_ClusterAlertsGroupBox.PerformLayout();
            ClusterAlerts_ListingGroupBox.ResumeLayout(false);
            ClusterAlerts_ListingGroupBox.PerformLayout();
            Cluster_ReportFormatGroupBox.ResumeLayout(false);
            Cluster_ReportFormatGroupBox.PerformLayout();
            Cluster_RF_RowsAndColumnsPanel.ResumeLayout(false);
            Cluster_RF_RowsAndColumnsPanel.PerformLayout();
            Cluster_RF_SummaryPanel.ResumeLayout(false);
            Cluster_RF_SummaryPanel.PerformLayout();
            Cluster_RF_DailyPanel.ResumeLayout(false);
            Cluster_RF_DailyPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
