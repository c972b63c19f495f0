/*
 * Sets layout, text and event wiring for scatterplot, resistance-profile and alert controls.
 */
using System.Diagnostics;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO;

public partial class AnalysisSelection : FormTemplate
{
    [DebuggerStepThrough]
    private void InitializeComponentPart3()
    {
    Scatterplot_AntibioticsGroupBox.Size = new System.Drawing.Size(1300, 122);
    Scatterplot_AntibioticsGroupBox.TabIndex = 1;
    Scatterplot_AntibioticsGroupBox.TabStop = false;
    Scatterplot_AntibioticsGroupBox.Text = "Antibiotics";
    //
    //Scatterplot_Abx_YAxisLabel
    //
    Scatterplot_Abx_YAxisLabel.AutoSize = true;
    Scatterplot_Abx_YAxisLabel.Location = new System.Drawing.Point(9, 75);
    Scatterplot_Abx_YAxisLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    Scatterplot_Abx_YAxisLabel.Name = "Scatterplot_Abx_YAxisLabel";
    Scatterplot_Abx_YAxisLabel.Size = new System.Drawing.Size(54, 20);
    Scatterplot_Abx_YAxisLabel.TabIndex = 3;
    Scatterplot_Abx_YAxisLabel.Text = "Y-Axis";
    //
    //Scatterplot_Abx_XAxisLabel
    //
    Scatterplot_Abx_XAxisLabel.AutoSize = true;
    Scatterplot_Abx_XAxisLabel.Location = new System.Drawing.Point(9, 34);
    Scatterplot_Abx_XAxisLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    Scatterplot_Abx_XAxisLabel.Name = "Scatterplot_Abx_XAxisLabel";
    Scatterplot_Abx_XAxisLabel.Size = new System.Drawing.Size(54, 20);
    Scatterplot_Abx_XAxisLabel.TabIndex = 2;
    Scatterplot_Abx_XAxisLabel.Text = "X-Axis";
    //
    //Scatterplot_Abx_YAxisDrug
    //
    Scatterplot_Abx_YAxisDrug.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    Scatterplot_Abx_YAxisDrug.FormattingEnabled = true;
    Scatterplot_Abx_YAxisDrug.Location = new System.Drawing.Point(171, 71);
    Scatterplot_Abx_YAxisDrug.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_Abx_YAxisDrug.Name = "Scatterplot_Abx_YAxisDrug";
    Scatterplot_Abx_YAxisDrug.Size = new System.Drawing.Size(432, 28);
    Scatterplot_Abx_YAxisDrug.TabIndex = 1;
    //
    //Scatterplot_Abx_XAxisDrug
    //
    Scatterplot_Abx_XAxisDrug.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    Scatterplot_Abx_XAxisDrug.FormattingEnabled = true;
    Scatterplot_Abx_XAxisDrug.Location = new System.Drawing.Point(171, 29);
    Scatterplot_Abx_XAxisDrug.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_Abx_XAxisDrug.Name = "Scatterplot_Abx_XAxisDrug";
    Scatterplot_Abx_XAxisDrug.Size = new System.Drawing.Size(432, 28);
    Scatterplot_Abx_XAxisDrug.TabIndex = 0;
    //
    //Scatterplot_ReportFormatGroupBox
    //
    Scatterplot_ReportFormatGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    Scatterplot_ReportFormatGroupBox.Controls.Add(Scatterplot_RF_TestInterpretationsRadioButton);
    Scatterplot_ReportFormatGroupBox.Controls.Add(Scatterplot_RF_TestMeasurementsRadioButton);
    Scatterplot_ReportFormatGroupBox.Location = new System.Drawing.Point(9, 9);
    Scatterplot_ReportFormatGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_ReportFormatGroupBox.Name = "Scatterplot_ReportFormatGroupBox";
    Scatterplot_ReportFormatGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_ReportFormatGroupBox.Size = new System.Drawing.Size(1300, 106);
    Scatterplot_ReportFormatGroupBox.TabIndex = 0;
    Scatterplot_ReportFormatGroupBox.TabStop = false;
    Scatterplot_ReportFormatGroupBox.Text = "Report format";
    //
    //Scatterplot_RF_TestInterpretationsRadioButton
    //
    Scatterplot_RF_TestInterpretationsRadioButton.AutoSize = true;
    Scatterplot_RF_TestInterpretationsRadioButton.Location = new System.Drawing.Point(9, 65);
    Scatterplot_RF_TestInterpretationsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_RF_TestInterpretationsRadioButton.Name = "Scatterplot_RF_TestInterpretationsRadioButton";
    Scatterplot_RF_TestInterpretationsRadioButton.Size = new System.Drawing.Size(209, 24);
    Scatterplot_RF_TestInterpretationsRadioButton.TabIndex = 1;
    Scatterplot_RF_TestInterpretationsRadioButton.TabStop = true;
    Scatterplot_RF_TestInterpretationsRadioButton.Text = "2. with test interpretations";
    Scatterplot_RF_TestInterpretationsRadioButton.UseVisualStyleBackColor = true;
    //
    //Scatterplot_RF_TestMeasurementsRadioButton
    //
    Scatterplot_RF_TestMeasurementsRadioButton.AutoSize = true;
    Scatterplot_RF_TestMeasurementsRadioButton.Location = new System.Drawing.Point(9, 29);
    Scatterplot_RF_TestMeasurementsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    Scatterplot_RF_TestMeasurementsRadioButton.Name = "Scatterplot_RF_TestMeasurementsRadioButton";
    Scatterplot_RF_TestMeasurementsRadioButton.Size = new System.Drawing.Size(213, 24);
    Scatterplot_RF_TestMeasurementsRadioButton.TabIndex = 0;
    Scatterplot_RF_TestMeasurementsRadioButton.TabStop = true;
    Scatterplot_RF_TestMeasurementsRadioButton.Text = "&1. with test measurements";
    Scatterplot_RF_TestMeasurementsRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfilesTab
    //
    ResistanceProfilesTab.BackColor = System.Drawing.SystemColors.Control;
    ResistanceProfilesTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
    ResistanceProfilesTab.Controls.Add(ResistanceProfiles_OptionsGroupBox);
    ResistanceProfilesTab.Controls.Add(ResistanceProfiles_AntibioticsGroupBox);
    ResistanceProfilesTab.Controls.Add(ResistanceProfiles_ReportFormatGroupBox);
    ResistanceProfilesTab.Location = new System.Drawing.Point(4, 32);
    ResistanceProfilesTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfilesTab.Name = "ResistanceProfilesTab";
    ResistanceProfilesTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfilesTab.Size = new System.Drawing.Size(1326, 682);
    ResistanceProfilesTab.TabIndex = 4;
    ResistanceProfilesTab.Text = "Resistance profiles";
    //
    //ResistanceProfiles_OptionsGroupBox
    //
    ResistanceProfiles_OptionsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
    ResistanceProfiles_OptionsGroupBox.Controls.Add(ResistanceProfiles_ListingGroupBox);
    ResistanceProfiles_OptionsGroupBox.Controls.Add(ResistanceProfiles_IG_IntermediateGroupingGroupBox);
    ResistanceProfiles_OptionsGroupBox.Controls.Add(ResistanceProfiles_SummaryGroupBox);
    ResistanceProfiles_OptionsGroupBox.Location = new System.Drawing.Point(9, 429);
    ResistanceProfiles_OptionsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_OptionsGroupBox.Name = "ResistanceProfiles_OptionsGroupBox";
    ResistanceProfiles_OptionsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_OptionsGroupBox.Size = new System.Drawing.Size(1300, 134);
    ResistanceProfiles_OptionsGroupBox.TabIndex = 2;
    ResistanceProfiles_OptionsGroupBox.TabStop = false;
    ResistanceProfiles_OptionsGroupBox.Text = "Options";
    //
    //ResistanceProfiles_ListingGroupBox
    //
    ResistanceProfiles_ListingGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    ResistanceProfiles_ListingGroupBox.Controls.Add(ResistanceProfiles_Listing_TestInterpretationsRadioButton);
    ResistanceProfiles_ListingGroupBox.Controls.Add(ResistanceProfiles_Listing_TestResultsRadioButton);
    ResistanceProfiles_ListingGroupBox.Location = new System.Drawing.Point(556, 29);
    ResistanceProfiles_ListingGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ListingGroupBox.Name = "ResistanceProfiles_ListingGroupBox";
    ResistanceProfiles_ListingGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ListingGroupBox.Size = new System.Drawing.Size(328, 97);
    ResistanceProfiles_ListingGroupBox.TabIndex = 2;
    ResistanceProfiles_ListingGroupBox.TabStop = false;
    ResistanceProfiles_ListingGroupBox.Text = "Listing";
    //
    //ResistanceProfiles_Listing_TestInterpretationsRadioButton
    //
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.AutoSize = true;
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.Location = new System.Drawing.Point(9, 60);
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.Name = "ResistanceProfiles_Listing_TestInterpretationsRadioButton";
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.Size = new System.Drawing.Size(164, 24);
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.TabIndex = 21;
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.Text = "Test interpretations";
    ResistanceProfiles_Listing_TestInterpretationsRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_Listing_TestResultsRadioButton
    //
    ResistanceProfiles_Listing_TestResultsRadioButton.AutoSize = true;
    ResistanceProfiles_Listing_TestResultsRadioButton.Location = new System.Drawing.Point(9, 29);
    ResistanceProfiles_Listing_TestResultsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Listing_TestResultsRadioButton.Name = "ResistanceProfiles_Listing_TestResultsRadioButton";
    ResistanceProfiles_Listing_TestResultsRadioButton.Size = new System.Drawing.Size(109, 24);
    ResistanceProfiles_Listing_TestResultsRadioButton.TabIndex = 20;
    ResistanceProfiles_Listing_TestResultsRadioButton.Text = "Test results";
    ResistanceProfiles_Listing_TestResultsRadioButton.UseVisualStyleBackColor = true;
    ResistanceProfiles_Listing_TestResultsRadioButton.CheckedChanged += new System.EventHandler(SyncTestResultsOrInterpretationsSelection);
    //
    //ResistanceProfiles_IG_IntermediateGroupingGroupBox
    //
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Controls.Add(_ResistanceProfiles_IG_GroupWithSusceptibleRadioButton);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Controls.Add(_ResistanceProfiles_IG_GroupWithResistantRadioButton);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Location = new System.Drawing.Point(9, 29);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Name = "ResistanceProfiles_IG_IntermediateGroupingGroupBox";
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Size = new System.Drawing.Size(538, 97);
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.TabIndex = 0;
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.TabStop = false;
    ResistanceProfiles_IG_IntermediateGroupingGroupBox.Text = "Intermediate grouping";
    //
    //_ResistanceProfiles_IG_GroupWithSusceptibleRadioButton
    //
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.BackColor = System.Drawing.SystemColors.Control;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Location = new System.Drawing.Point(9, 60);
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Name = "_ResistanceProfiles_IG_GroupWithSusceptibleRadioButton";
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Size = new System.Drawing.Size(520, 25);
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.TabIndex = 40;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.TabStop = true;
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Text = "Group intermediate with susceptible";
    _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.UseVisualStyleBackColor = true;
    //
    //_ResistanceProfiles_IG_GroupWithResistantRadioButton
    //
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.BackColor = System.Drawing.SystemColors.Control;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Location = new System.Drawing.Point(9, 29);
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Name = "_ResistanceProfiles_IG_GroupWithResistantRadioButton";
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Size = new System.Drawing.Size(520, 25);
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.TabIndex = 39;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.TabStop = true;
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.Text = "Group intermediate with resistant";
    _ResistanceProfiles_IG_GroupWithResistantRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_SummaryGroupBox
    //
    ResistanceProfiles_SummaryGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_SummaryGroupBox.Controls.Add(ResistanceProfiles_Summary_NumberOfIsolatesRadioButton);
    ResistanceProfiles_SummaryGroupBox.Controls.Add(ResistanceProfiles_Summary_NumberOfPatientsRadioButton);
    ResistanceProfiles_SummaryGroupBox.Controls.Add(ResistanceProfiles_Summary_SelectedAlgorithmLabel);
    ResistanceProfiles_SummaryGroupBox.Controls.Add(ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox);
    ResistanceProfiles_SummaryGroupBox.Controls.Add(ResistanceProfiles_Summary_ClusterAlertsOptionsButton);
    ResistanceProfiles_SummaryGroupBox.Location = new System.Drawing.Point(894, 29);
    ResistanceProfiles_SummaryGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_SummaryGroupBox.Name = "ResistanceProfiles_SummaryGroupBox";
    ResistanceProfiles_SummaryGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_SummaryGroupBox.Size = new System.Drawing.Size(398, 97);
    ResistanceProfiles_SummaryGroupBox.TabIndex = 3;
    ResistanceProfiles_SummaryGroupBox.TabStop = false;
    ResistanceProfiles_SummaryGroupBox.Text = "Summary";
    //
    //ResistanceProfiles_Summary_NumberOfIsolatesRadioButton
    //
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.AutoSize = true;
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 60);
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Name = "ResistanceProfiles_Summary_NumberOfIsolatesRadioButton";
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Size = new System.Drawing.Size(159, 24);
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.TabIndex = 20;
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.TabStop = true;
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Text = "Number of isolates";
    ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_Summary_NumberOfPatientsRadioButton
    //
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.AutoSize = true;
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Location = new System.Drawing.Point(9, 28);
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Name = "ResistanceProfiles_Summary_NumberOfPatientsRadioButton";
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Size = new System.Drawing.Size(162, 24);
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.TabIndex = 19;
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.TabStop = true;
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Text = "Number of patients";
    ResistanceProfiles_Summary_NumberOfPatientsRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_Summary_SelectedAlgorithmLabel
    //
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.AutoSize = true;
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.Location = new System.Drawing.Point(15, 191);
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.Name = "ResistanceProfiles_Summary_SelectedAlgorithmLabel";
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.Size = new System.Drawing.Size(193, 20);
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.TabIndex = 7;
    ResistanceProfiles_Summary_SelectedAlgorithmLabel.Text = "[Selected algorithm name]";
    //
    //ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox
    //
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.AutoSize = true;
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Checked = true;
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Location = new System.Drawing.Point(9, 115);
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Name = "ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox";
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Size = new System.Drawing.Size(174, 24);
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.TabIndex = 17;
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Text = "Include cluster alerts";
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.UseVisualStyleBackColor = true;
    ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.CheckedChanged += new System.EventHandler(ResistanceProfiles_Abx_IncludeClusterAlertsCheckbox_CheckedChanged);
    //
    //ResistanceProfiles_Summary_ClusterAlertsOptionsButton
    //
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Location = new System.Drawing.Point(20, 151);
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Name = "ResistanceProfiles_Summary_ClusterAlertsOptionsButton";
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Size = new System.Drawing.Size(237, 35);
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.TabIndex = 18;
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Text = "Options";
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.UseVisualStyleBackColor = true;
    ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Click += new System.EventHandler(ResistanceProfiles_Abx_ClusterAlertsOptionsButton_Click);
    //
    //ResistanceProfiles_AntibioticsGroupBox
    //
    ResistanceProfiles_AntibioticsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    ResistanceProfiles_AntibioticsGroupBox.Controls.Add(ResistanceProfiles_Abx_EditProfilesButton);
    ResistanceProfiles_AntibioticsGroupBox.Controls.Add(ResistanceProfiles_Abx_ResistanceProfileLabel);
    ResistanceProfiles_AntibioticsGroupBox.Controls.Add(ResistanceProfiles_Abx_ResistanceProfile);
    ResistanceProfiles_AntibioticsGroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_GroupBox);
    ResistanceProfiles_AntibioticsGroupBox.Location = new System.Drawing.Point(9, 254);
    ResistanceProfiles_AntibioticsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_AntibioticsGroupBox.Name = "ResistanceProfiles_AntibioticsGroupBox";
    ResistanceProfiles_AntibioticsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_AntibioticsGroupBox.Size = new System.Drawing.Size(1300, 166);
    ResistanceProfiles_AntibioticsGroupBox.TabIndex = 1;
    ResistanceProfiles_AntibioticsGroupBox.TabStop = false;
    ResistanceProfiles_AntibioticsGroupBox.Text = "Antibiotics";
    //
    //ResistanceProfiles_Abx_EditProfilesButton
    //
    ResistanceProfiles_Abx_EditProfilesButton.Location = new System.Drawing.Point(9, 94);
    ResistanceProfiles_Abx_EditProfilesButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Abx_EditProfilesButton.Name = "ResistanceProfiles_Abx_EditProfilesButton";
    ResistanceProfiles_Abx_EditProfilesButton.Size = new System.Drawing.Size(262, 35);
    ResistanceProfiles_Abx_EditProfilesButton.TabIndex = 16;
    ResistanceProfiles_Abx_EditProfilesButton.Text = "Edit profiles";
    ResistanceProfiles_Abx_EditProfilesButton.UseVisualStyleBackColor = true;
    ResistanceProfiles_Abx_EditProfilesButton.Click += new System.EventHandler(ResistanceProfiles_Abx_EditProfilesButton_Click);
    //
    //ResistanceProfiles_Abx_ResistanceProfileLabel
    //
    ResistanceProfiles_Abx_ResistanceProfileLabel.AutoSize = true;
    ResistanceProfiles_Abx_ResistanceProfileLabel.Location = new System.Drawing.Point(9, 25);
    ResistanceProfiles_Abx_ResistanceProfileLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_Abx_ResistanceProfileLabel.Name = "ResistanceProfiles_Abx_ResistanceProfileLabel";
    ResistanceProfiles_Abx_ResistanceProfileLabel.Size = new System.Drawing.Size(136, 20);
    ResistanceProfiles_Abx_ResistanceProfileLabel.TabIndex = 1;
    ResistanceProfiles_Abx_ResistanceProfileLabel.Text = "Resistance profile";
    //
    //ResistanceProfiles_Abx_ResistanceProfile
    //
    ResistanceProfiles_Abx_ResistanceProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_Abx_ResistanceProfile.FormattingEnabled = true;
    ResistanceProfiles_Abx_ResistanceProfile.ItemHeight = 20;
    ResistanceProfiles_Abx_ResistanceProfile.Location = new System.Drawing.Point(9, 52);
    ResistanceProfiles_Abx_ResistanceProfile.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_Abx_ResistanceProfile.Name = "ResistanceProfiles_Abx_ResistanceProfile";
    ResistanceProfiles_Abx_ResistanceProfile.Size = new System.Drawing.Size(388, 28);
    ResistanceProfiles_Abx_ResistanceProfile.TabIndex = 0;
    //
    //ResistanceProfiles_ProfileRestrictions_GroupBox
    //
    ResistanceProfiles_ProfileRestrictions_GroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_ProfileRestrictions_GroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Controls.Add(ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Location = new System.Drawing.Point(753, 25);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Name = "ResistanceProfiles_ProfileRestrictions_GroupBox";
    ResistanceProfiles_ProfileRestrictions_GroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ProfileRestrictions_GroupBox.Size = new System.Drawing.Size(538, 132);
    ResistanceProfiles_ProfileRestrictions_GroupBox.TabIndex = 1;
    ResistanceProfiles_ProfileRestrictions_GroupBox.TabStop = false;
    ResistanceProfiles_ProfileRestrictions_GroupBox.Text = "Profile antibiotic restrictions";
    //
    //ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel
    //
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.AutoSize = true;
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.Location = new System.Drawing.Point(327, 95);
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.Name = "ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel";
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.Size = new System.Drawing.Size(27, 20);
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.TabIndex = 4;
    ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel.Text = ">=";
    //
    //ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel
    //
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.AutoSize = true;
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.Location = new System.Drawing.Point(38, 95);
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.Name = "ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel";
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.Size = new System.Drawing.Size(167, 20);
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.TabIndex = 3;
    ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel.Text = "How many antibiotics?";
    //
    //ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown
    //
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Enabled = false;
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Location = new System.Drawing.Point(364, 92);
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Maximum = new decimal(new int[] { 50, 0, 0, 0 });
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Name = "ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown";
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Size = new System.Drawing.Size(48, 26);
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.TabIndex = 2;
    ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
    //
    //ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton
    //
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.AutoSize = true;
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Location = new System.Drawing.Point(9, 65);
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Name = "ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton";
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Size = new System.Drawing.Size(328, 24);
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.TabIndex = 1;
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.TabStop = true;
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Text = "Omit isolate if profile antibiotics are missing";
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.UseVisualStyleBackColor = true;
    ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.CheckedChanged += new System.EventHandler(ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton_CheckedChanged);
    //
    //ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton
    //
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.AutoSize = true;
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Location = new System.Drawing.Point(9, 29);
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Name = "ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton";
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Size = new System.Drawing.Size(156, 24);
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.TabIndex = 0;
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.TabStop = true;
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Text = "Include all isolates";
    ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_ReportFormatGroupBox
    //
    ResistanceProfiles_ReportFormatGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    ResistanceProfiles_ReportFormatGroupBox.Controls.Add(ResistanceProfiles_RF_BothRadioButton);
    ResistanceProfiles_ReportFormatGroupBox.Controls.Add(ResistanceProfiles_RF_TablesAndGraphsPanel);
    ResistanceProfiles_ReportFormatGroupBox.Controls.Add(ResistanceProfiles_RF_SummaryRadioButton);
    ResistanceProfiles_ReportFormatGroupBox.Controls.Add(ResistanceProfiles_RF_ListingRadioButton);
    ResistanceProfiles_ReportFormatGroupBox.Controls.Add(ResistanceProfiles_RF_RowsAndColumnsPanel);
    ResistanceProfiles_ReportFormatGroupBox.Location = new System.Drawing.Point(9, 9);
    ResistanceProfiles_ReportFormatGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ReportFormatGroupBox.Name = "ResistanceProfiles_ReportFormatGroupBox";
    ResistanceProfiles_ReportFormatGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_ReportFormatGroupBox.Size = new System.Drawing.Size(1300, 235);
    ResistanceProfiles_ReportFormatGroupBox.TabIndex = 0;
    ResistanceProfiles_ReportFormatGroupBox.TabStop = false;
    ResistanceProfiles_ReportFormatGroupBox.Text = "Report format";
    //
    //ResistanceProfiles_RF_BothRadioButton
    //
    ResistanceProfiles_RF_BothRadioButton.AutoSize = true;
    ResistanceProfiles_RF_BothRadioButton.Location = new System.Drawing.Point(9, 182);
    ResistanceProfiles_RF_BothRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_BothRadioButton.Name = "ResistanceProfiles_RF_BothRadioButton";
    ResistanceProfiles_RF_BothRadioButton.Size = new System.Drawing.Size(78, 24);
    ResistanceProfiles_RF_BothRadioButton.TabIndex = 3;
    ResistanceProfiles_RF_BothRadioButton.TabStop = true;
    ResistanceProfiles_RF_BothRadioButton.Text = "&3. Both";
    ResistanceProfiles_RF_BothRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_RF_TablesAndGraphsPanel
    //
    ResistanceProfiles_RF_TablesAndGraphsPanel.Controls.Add(ResistanceProfiles_RF_GraphsCheckbox);
    ResistanceProfiles_RF_TablesAndGraphsPanel.Controls.Add(ResistanceProfiles_RF_TablesCheckbox);
    ResistanceProfiles_RF_TablesAndGraphsPanel.Location = new System.Drawing.Point(38, 102);
    ResistanceProfiles_RF_TablesAndGraphsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_TablesAndGraphsPanel.Name = "ResistanceProfiles_RF_TablesAndGraphsPanel";
    ResistanceProfiles_RF_TablesAndGraphsPanel.Size = new System.Drawing.Size(212, 72);
    ResistanceProfiles_RF_TablesAndGraphsPanel.TabIndex = 4;
    //
    //ResistanceProfiles_RF_GraphsCheckbox
    //
    ResistanceProfiles_RF_GraphsCheckbox.AutoSize = true;
    ResistanceProfiles_RF_GraphsCheckbox.Checked = true;
    ResistanceProfiles_RF_GraphsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
    ResistanceProfiles_RF_GraphsCheckbox.Location = new System.Drawing.Point(4, 40);
    ResistanceProfiles_RF_GraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_GraphsCheckbox.Name = "ResistanceProfiles_RF_GraphsCheckbox";
    ResistanceProfiles_RF_GraphsCheckbox.Size = new System.Drawing.Size(81, 24);
    ResistanceProfiles_RF_GraphsCheckbox.TabIndex = 5;
    ResistanceProfiles_RF_GraphsCheckbox.Text = "Graphs";
    ResistanceProfiles_RF_GraphsCheckbox.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_RF_TablesCheckbox
    //
    ResistanceProfiles_RF_TablesCheckbox.AutoSize = true;
    ResistanceProfiles_RF_TablesCheckbox.Checked = true;
    ResistanceProfiles_RF_TablesCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
    ResistanceProfiles_RF_TablesCheckbox.Location = new System.Drawing.Point(4, 5);
    ResistanceProfiles_RF_TablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_TablesCheckbox.Name = "ResistanceProfiles_RF_TablesCheckbox";
    ResistanceProfiles_RF_TablesCheckbox.Size = new System.Drawing.Size(75, 24);
    ResistanceProfiles_RF_TablesCheckbox.TabIndex = 4;
    ResistanceProfiles_RF_TablesCheckbox.Text = "Tables";
    ResistanceProfiles_RF_TablesCheckbox.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_RF_SummaryRadioButton
    //
    ResistanceProfiles_RF_SummaryRadioButton.AutoSize = true;
    ResistanceProfiles_RF_SummaryRadioButton.Location = new System.Drawing.Point(9, 65);
    ResistanceProfiles_RF_SummaryRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_SummaryRadioButton.Name = "ResistanceProfiles_RF_SummaryRadioButton";
    ResistanceProfiles_RF_SummaryRadioButton.Size = new System.Drawing.Size(111, 24);
    ResistanceProfiles_RF_SummaryRadioButton.TabIndex = 2;
    ResistanceProfiles_RF_SummaryRadioButton.TabStop = true;
    ResistanceProfiles_RF_SummaryRadioButton.Text = "&2. Summary";
    ResistanceProfiles_RF_SummaryRadioButton.UseVisualStyleBackColor = true;
    //
    //ResistanceProfiles_RF_ListingRadioButton
    //
    ResistanceProfiles_RF_ListingRadioButton.AutoSize = true;
    ResistanceProfiles_RF_ListingRadioButton.Location = new System.Drawing.Point(9, 29);
    ResistanceProfiles_RF_ListingRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_ListingRadioButton.Name = "ResistanceProfiles_RF_ListingRadioButton";
    ResistanceProfiles_RF_ListingRadioButton.Size = new System.Drawing.Size(90, 24);
    ResistanceProfiles_RF_ListingRadioButton.TabIndex = 1;
    ResistanceProfiles_RF_ListingRadioButton.TabStop = true;
    ResistanceProfiles_RF_ListingRadioButton.Text = "&1. Listing";
    ResistanceProfiles_RF_ListingRadioButton.UseVisualStyleBackColor = true;
    ResistanceProfiles_RF_ListingRadioButton.CheckedChanged += new System.EventHandler(ResistanceProfiles_RF_ListingRadioButton_CheckedChanged);
    //
    //ResistanceProfiles_RF_RowsAndColumnsPanel
    //
    ResistanceProfiles_RF_RowsAndColumnsPanel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Row3TimeInterval);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Row2TimeInterval);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_ColumnsLabel);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(Label3);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(Label6);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(Label7);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_RowsLabel);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_SummaryLabel);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Row1);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_ColumnsTimeInterval);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Row2);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Columns);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Controls.Add(ResistanceProfiles_RF_Row3);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Location = new System.Drawing.Point(633, 20);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_RowsAndColumnsPanel.Name = "ResistanceProfiles_RF_RowsAndColumnsPanel";
    ResistanceProfiles_RF_RowsAndColumnsPanel.Size = new System.Drawing.Size(658, 206);
    ResistanceProfiles_RF_RowsAndColumnsPanel.TabIndex = 7;
    //
    //ResistanceProfiles_RF_Row3TimeInterval
    //
    ResistanceProfiles_RF_Row3TimeInterval.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Row3TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Row3TimeInterval.FormattingEnabled = true;
    ResistanceProfiles_RF_Row3TimeInterval.Location = new System.Drawing.Point(489, 122);
    ResistanceProfiles_RF_Row3TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Row3TimeInterval.Name = "ResistanceProfiles_RF_Row3TimeInterval";
    ResistanceProfiles_RF_Row3TimeInterval.Size = new System.Drawing.Size(160, 28);
    ResistanceProfiles_RF_Row3TimeInterval.TabIndex = 11;
    //
    //ResistanceProfiles_RF_Row2TimeInterval
    //
    ResistanceProfiles_RF_Row2TimeInterval.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Row2TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Row2TimeInterval.FormattingEnabled = true;
    ResistanceProfiles_RF_Row2TimeInterval.Location = new System.Drawing.Point(489, 80);
    ResistanceProfiles_RF_Row2TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Row2TimeInterval.Name = "ResistanceProfiles_RF_Row2TimeInterval";
    ResistanceProfiles_RF_Row2TimeInterval.Size = new System.Drawing.Size(160, 28);
    ResistanceProfiles_RF_Row2TimeInterval.TabIndex = 9;
    //
    //ResistanceProfiles_RF_ColumnsLabel
    //
    ResistanceProfiles_RF_ColumnsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_ColumnsLabel.AutoSize = true;
    ResistanceProfiles_RF_ColumnsLabel.Location = new System.Drawing.Point(4, 168);
    ResistanceProfiles_RF_ColumnsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_RF_ColumnsLabel.Name = "ResistanceProfiles_RF_ColumnsLabel";
    ResistanceProfiles_RF_ColumnsLabel.Size = new System.Drawing.Size(71, 20);
    ResistanceProfiles_RF_ColumnsLabel.TabIndex = 24;
    ResistanceProfiles_RF_ColumnsLabel.Text = "Columns";
    //
    //Label3
    //
    Label3.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    Label3.AutoSize = true;
    Label3.Location = new System.Drawing.Point(120, 126);
    Label3.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    Label3.Name = "Label3";
    Label3.Size = new System.Drawing.Size(18, 20);
    Label3.TabIndex = 23;
    Label3.Text = "3";
    //
    //Label6
    //
    Label6.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    Label6.AutoSize = true;
    Label6.Location = new System.Drawing.Point(120, 85);
    Label6.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    Label6.Name = "Label6";
    Label6.Size = new System.Drawing.Size(18, 20);
    Label6.TabIndex = 22;
    Label6.Text = "2";
    //
    //Label7
    //
    Label7.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    Label7.AutoSize = true;
    Label7.Location = new System.Drawing.Point(120, 42);
    Label7.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    Label7.Name = "Label7";
    Label7.Size = new System.Drawing.Size(18, 20);
    Label7.TabIndex = 21;
    Label7.Text = "1";
    //
    //ResistanceProfiles_RF_RowsLabel
    //
    ResistanceProfiles_RF_RowsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_RowsLabel.AutoSize = true;
    ResistanceProfiles_RF_RowsLabel.Location = new System.Drawing.Point(4, 42);
    ResistanceProfiles_RF_RowsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_RF_RowsLabel.Name = "ResistanceProfiles_RF_RowsLabel";
    ResistanceProfiles_RF_RowsLabel.Size = new System.Drawing.Size(49, 20);
    ResistanceProfiles_RF_RowsLabel.TabIndex = 20;
    ResistanceProfiles_RF_RowsLabel.Text = "Rows";
    //
    //ResistanceProfiles_RF_SummaryLabel
    //
    ResistanceProfiles_RF_SummaryLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_SummaryLabel.AutoSize = true;
    ResistanceProfiles_RF_SummaryLabel.Location = new System.Drawing.Point(158, 9);
    ResistanceProfiles_RF_SummaryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    ResistanceProfiles_RF_SummaryLabel.Name = "ResistanceProfiles_RF_SummaryLabel";
    ResistanceProfiles_RF_SummaryLabel.Size = new System.Drawing.Size(76, 20);
    ResistanceProfiles_RF_SummaryLabel.TabIndex = 19;
    ResistanceProfiles_RF_SummaryLabel.Text = "Summary";
    //
    //ResistanceProfiles_RF_Row1
    //
    ResistanceProfiles_RF_Row1.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Row1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Row1.FormattingEnabled = true;
    ResistanceProfiles_RF_Row1.Location = new System.Drawing.Point(148, 38);
    ResistanceProfiles_RF_Row1.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Row1.Name = "ResistanceProfiles_RF_Row1";
    ResistanceProfiles_RF_Row1.Size = new System.Drawing.Size(330, 28);
    ResistanceProfiles_RF_Row1.TabIndex = 7;
    ResistanceProfiles_RF_Row1.Tag = "IsolateListing_RF_Var1Date";
    //
    //ResistanceProfiles_RF_ColumnsTimeInterval
    //
    ResistanceProfiles_RF_ColumnsTimeInterval.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_ColumnsTimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_ColumnsTimeInterval.FormattingEnabled = true;
    ResistanceProfiles_RF_ColumnsTimeInterval.Location = new System.Drawing.Point(489, 162);
    ResistanceProfiles_RF_ColumnsTimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_ColumnsTimeInterval.Name = "ResistanceProfiles_RF_ColumnsTimeInterval";
    ResistanceProfiles_RF_ColumnsTimeInterval.Size = new System.Drawing.Size(160, 28);
    ResistanceProfiles_RF_ColumnsTimeInterval.TabIndex = 13;
    //
    //ResistanceProfiles_RF_Row2
    //
    ResistanceProfiles_RF_Row2.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Row2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Row2.FormattingEnabled = true;
    ResistanceProfiles_RF_Row2.Location = new System.Drawing.Point(148, 80);
    ResistanceProfiles_RF_Row2.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Row2.Name = "ResistanceProfiles_RF_Row2";
    ResistanceProfiles_RF_Row2.Size = new System.Drawing.Size(330, 28);
    ResistanceProfiles_RF_Row2.TabIndex = 8;
    ResistanceProfiles_RF_Row2.Tag = "ResistanceProfiles_RF_Row2TimeInterval";
    ResistanceProfiles_RF_Row2.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
    //
    //ResistanceProfiles_RF_Columns
    //
    ResistanceProfiles_RF_Columns.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Columns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Columns.FormattingEnabled = true;
    ResistanceProfiles_RF_Columns.Location = new System.Drawing.Point(148, 162);
    ResistanceProfiles_RF_Columns.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Columns.Name = "ResistanceProfiles_RF_Columns";
    ResistanceProfiles_RF_Columns.Size = new System.Drawing.Size(330, 28);
    ResistanceProfiles_RF_Columns.TabIndex = 12;
    ResistanceProfiles_RF_Columns.Tag = "ResistanceProfiles_RF_ColumnsTimeInterval";
    ResistanceProfiles_RF_Columns.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
    //
    //ResistanceProfiles_RF_Row3
    //
    ResistanceProfiles_RF_Row3.Anchor = AnchorStyles.Top | AnchorStyles.Right;
    ResistanceProfiles_RF_Row3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
    ResistanceProfiles_RF_Row3.FormattingEnabled = true;
    ResistanceProfiles_RF_Row3.Location = new System.Drawing.Point(148, 122);
    ResistanceProfiles_RF_Row3.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    ResistanceProfiles_RF_Row3.Name = "ResistanceProfiles_RF_Row3";
    ResistanceProfiles_RF_Row3.Size = new System.Drawing.Size(330, 28);
    ResistanceProfiles_RF_Row3.TabIndex = 10;
    ResistanceProfiles_RF_Row3.Tag = "ResistanceProfiles_RF_Row3TimeInterval";
    ResistanceProfiles_RF_Row3.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
    //
    //BacTrack_IsolateAlertsTab
    //
    BacTrack_IsolateAlertsTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
    BacTrack_IsolateAlertsTab.Controls.Add(BacTrack_AlertsGroupBox);
    BacTrack_IsolateAlertsTab.Controls.Add(BacTrack_ReportFormatGroupBox);
    BacTrack_IsolateAlertsTab.Location = new System.Drawing.Point(4, 32);
    BacTrack_IsolateAlertsTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_IsolateAlertsTab.Name = "BacTrack_IsolateAlertsTab";
    BacTrack_IsolateAlertsTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_IsolateAlertsTab.Size = new System.Drawing.Size(1326, 682);
    BacTrack_IsolateAlertsTab.TabIndex = 5;
    BacTrack_IsolateAlertsTab.Text = "Microbiological alerts";
    BacTrack_IsolateAlertsTab.UseVisualStyleBackColor = true;
    //
    //BacTrack_AlertsGroupBox
    //
    BacTrack_AlertsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    BacTrack_AlertsGroupBox.Controls.Add(BacTrack_Alerts_ListingOptionsButton);
    BacTrack_AlertsGroupBox.Controls.Add(BacTrack_Alerts_ListingLabel);
    BacTrack_AlertsGroupBox.Location = new System.Drawing.Point(9, 202);
    BacTrack_AlertsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_AlertsGroupBox.Name = "BacTrack_AlertsGroupBox";
    BacTrack_AlertsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_AlertsGroupBox.Size = new System.Drawing.Size(1300, 98);
    BacTrack_AlertsGroupBox.TabIndex = 1;
    BacTrack_AlertsGroupBox.TabStop = false;
    BacTrack_AlertsGroupBox.Text = "Alerts";
    //
    //BacTrack_Alerts_ListingOptionsButton
    //
    BacTrack_Alerts_ListingOptionsButton.Location = new System.Drawing.Point(9, 52);
    BacTrack_Alerts_ListingOptionsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_Alerts_ListingOptionsButton.Name = "BacTrack_Alerts_ListingOptionsButton";
    BacTrack_Alerts_ListingOptionsButton.Size = new System.Drawing.Size(248, 35);
    BacTrack_Alerts_ListingOptionsButton.TabIndex = 1;
    BacTrack_Alerts_ListingOptionsButton.Text = "Options";
    BacTrack_Alerts_ListingOptionsButton.UseVisualStyleBackColor = true;
    BacTrack_Alerts_ListingOptionsButton.Click += new System.EventHandler(DisplayIsolateAlertsForm);
    //
    //BacTrack_Alerts_ListingLabel
    //
    BacTrack_Alerts_ListingLabel.AutoSize = true;
    BacTrack_Alerts_ListingLabel.Location = new System.Drawing.Point(9, 25);
    BacTrack_Alerts_ListingLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
    BacTrack_Alerts_ListingLabel.Name = "BacTrack_Alerts_ListingLabel";
    BacTrack_Alerts_ListingLabel.Size = new System.Drawing.Size(55, 20);
    BacTrack_Alerts_ListingLabel.TabIndex = 0;
    BacTrack_Alerts_ListingLabel.Text = "Listing";
    //
    //BacTrack_ReportFormatGroupBox
    //
    BacTrack_ReportFormatGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
    BacTrack_ReportFormatGroupBox.Controls.Add(BacTrack_RF_ListingAndSummaryPanel);
    BacTrack_ReportFormatGroupBox.Controls.Add(BacTrack_RF_IsolateAlertsRadioButton);
    BacTrack_ReportFormatGroupBox.Controls.Add(BacTrack_RF_CreateDictionaryRadioButton);
    BacTrack_ReportFormatGroupBox.Location = new System.Drawing.Point(9, 9);
    BacTrack_ReportFormatGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_ReportFormatGroupBox.Name = "BacTrack_ReportFormatGroupBox";
    BacTrack_ReportFormatGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_ReportFormatGroupBox.Size = new System.Drawing.Size(1300, 182);
    BacTrack_ReportFormatGroupBox.TabIndex = 0;
    BacTrack_ReportFormatGroupBox.TabStop = false;
    BacTrack_ReportFormatGroupBox.Text = "Report format";
    //
    //BacTrack_RF_ListingAndSummaryPanel
    //
    BacTrack_RF_ListingAndSummaryPanel.Controls.Add(BacTrack_RF_SummaryCheckbox);
    BacTrack_RF_ListingAndSummaryPanel.Controls.Add(BacTrack_RF_ListingCheckbox);
    BacTrack_RF_ListingAndSummaryPanel.Location = new System.Drawing.Point(38, 100);
    BacTrack_RF_ListingAndSummaryPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_RF_ListingAndSummaryPanel.Name = "BacTrack_RF_ListingAndSummaryPanel";
    BacTrack_RF_ListingAndSummaryPanel.Size = new System.Drawing.Size(285, 74);
    BacTrack_RF_ListingAndSummaryPanel.TabIndex = 2;
    //
    //BacTrack_RF_SummaryCheckbox
    //
    BacTrack_RF_SummaryCheckbox.AutoSize = true;
    BacTrack_RF_SummaryCheckbox.Checked = true;
    BacTrack_RF_SummaryCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
    BacTrack_RF_SummaryCheckbox.Location = new System.Drawing.Point(4, 40);
    BacTrack_RF_SummaryCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_RF_SummaryCheckbox.Name = "BacTrack_RF_SummaryCheckbox";
    BacTrack_RF_SummaryCheckbox.Size = new System.Drawing.Size(95, 24);
    BacTrack_RF_SummaryCheckbox.TabIndex = 1;
    BacTrack_RF_SummaryCheckbox.Text = "Summary";
    BacTrack_RF_SummaryCheckbox.UseVisualStyleBackColor = true;
    //
    //BacTrack_RF_ListingCheckbox
    //
    BacTrack_RF_ListingCheckbox.AutoSize = true;
    BacTrack_RF_ListingCheckbox.Checked = true;
    BacTrack_RF_ListingCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
    BacTrack_RF_ListingCheckbox.Location = new System.Drawing.Point(4, 5);
    BacTrack_RF_ListingCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_RF_ListingCheckbox.Name = "BacTrack_RF_ListingCheckbox";
    BacTrack_RF_ListingCheckbox.Size = new System.Drawing.Size(74, 24);
    BacTrack_RF_ListingCheckbox.TabIndex = 0;
    BacTrack_RF_ListingCheckbox.Text = "Listing";
    BacTrack_RF_ListingCheckbox.UseVisualStyleBackColor = true;
    //
    //BacTrack_RF_IsolateAlertsRadioButton
    //
    BacTrack_RF_IsolateAlertsRadioButton.AutoSize = true;
    BacTrack_RF_IsolateAlertsRadioButton.Location = new System.Drawing.Point(9, 65);
    BacTrack_RF_IsolateAlertsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_RF_IsolateAlertsRadioButton.Name = "BacTrack_RF_IsolateAlertsRadioButton";
    BacTrack_RF_IsolateAlertsRadioButton.Size = new System.Drawing.Size(190, 24);
    BacTrack_RF_IsolateAlertsRadioButton.TabIndex = 1;
    BacTrack_RF_IsolateAlertsRadioButton.TabStop = true;
    BacTrack_RF_IsolateAlertsRadioButton.Text = "&2. Microbiological alerts";
    BacTrack_RF_IsolateAlertsRadioButton.UseVisualStyleBackColor = true;
    //
    //BacTrack_RF_CreateDictionaryRadioButton
    //
    BacTrack_RF_CreateDictionaryRadioButton.AutoSize = true;
    BacTrack_RF_CreateDictionaryRadioButton.Location = new System.Drawing.Point(9, 29);
    BacTrack_RF_CreateDictionaryRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
    BacTrack_RF_CreateDictionaryRadioButton.Name = "BacTrack_RF_CreateDictionaryRadioButton";
    BacTrack_RF_CreateDictionaryRadioButton.Size = new System.Drawing.Size(163, 24);
    BacTrack_RF_CreateDictionaryRadioButton.TabIndex = 0;
    BacTrack_RF_CreateDictionaryRadioButton.TabStop = true;
    BacTrack_RF_CreateDictionaryRadioButton.Text = "&1. Create dictionary";
    BacTrack_RF_CreateDictionaryRadioButton.UseVisualStyleBackColor = true;
    BacTrack_RF_CreateDictionaryRadioButton.CheckedChanged += new System.EventHandler(BacTrack_RF_CreateDictionaryRadioButton_CheckedChanged);
    ClusterAlertsTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
    }
}
