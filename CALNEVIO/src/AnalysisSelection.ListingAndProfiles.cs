/*
 * Fills, loads, checks and saves the isolate listing, resistance profile and RIS tabs of the
 * analysis selection form, along with cluster alert handlers. Each tab has an Initialize method
 * that fills its combo boxes, a Load method that copies Globals.Analysis and
 * Globals.s_analysisOptions into the controls, and, for the listing and profile tabs, Validate,
 * Save and Get methods that write the controls back. Initialize must run before Load, as
 * LoadFormSettings does, because Load sets SelectedIndex on items that Initialize adds. Stored
 * field numbers and combo positions differ by one or match, depending on whether a box starts with
 * the None entry. CheckedChanged handlers enable or hide dependent panels as the user switches
 * options.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using CALNEVIO;
using TorroTec;
using static TorroTec.TorroTec_Resources.Resources;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    public partial class AnalysisSelection : FormTemplate
    {
        /// <summary>
        /// Selecting anything past index 0 (a real field, in the boxes whose index 0 is None)
        /// unchecks the cluster graph checkboxes under the conditions below; choosing None again
        /// leaves them as they are.
        /// </summary>
        private void DisableGraphs_MultiVariable(object sender, EventArgs e)
        {
            var rowVariableComboBox = (ComboBox)sender;

            if (rowVariableComboBox.SelectedIndex > 0)
            {
                if (Cluster_RF_Daily_TablesCheckbox.Checked) Cluster_RF_Daily_GraphsCheckbox.Checked = false;
                if (Cluster_RF_Summary_GraphsCheckbox.Checked) Cluster_RF_Summary_GraphsCheckbox.Checked = false;
            }
        }


        /// <summary>
        /// Shows the SaTScan message box; the clicked link itself is not read.
        /// </summary>
        private void SaTScanInfoLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs linkClickEventArgs) => modMiscellaneous.DisplaySaTScanMessageBox();


        //----------------
        // Cluster Alerts
        //----------------

        private void ClusterAlerts_EditResistanceProfilesButton_Click(object sender, EventArgs e)
        {
            // The using block disposes the profile form once its modal dialog closes.
            using (var profileForm = new ProfileConfiguration())
            {
                FormHelper.ShowModalChild(this, profileForm);
            }
        }

        /// <summary>
        /// Cluster_RF_Row1 has no None entry, so the entry just past its lab data fields sits at
        /// index N; Row2 and Row3 start with None, so the same entry sits at N+1. With 10 fields,
        /// the group enables when Row1 is 10 or Row2 or Row3 is 11.
        /// </summary>
        private void ClusterAlerts_ToggleResistanceProfileOptions(object s, EventArgs e)
        {
            var indexOfLabDataFieldsNoAbx = Globals.s_numLabDataFieldsWithoutAbx;

            //Only enable abx profile options if abx results are included in analysis
            ClusterAlerts_ResistanceProfilesOptionsGroupBox.Enabled = Cluster_RF_Row1.SelectedIndex == indexOfLabDataFieldsNoAbx ||
                                                              Cluster_RF_Row2.SelectedIndex == indexOfLabDataFieldsNoAbx + 1 ||
                                                              Cluster_RF_Row3.SelectedIndex == indexOfLabDataFieldsNoAbx + 1;
        }

        //----------------
        // Isolate Listing
        //----------------
        private void InitializeIsolateListingAndSummary()
        {
            // RowField 1 Initialization
            InitializeFieldListComboBox(IsolateListingSummary_RF_Row1);
            // Each date box gets its own list and defaults to "m".
            InitializeDateOptionComboBox(IsolateListing_RF_Row1Date);

            // RowField 2 Initialization
            IsolateListingSummary_RF_Row2.Items.Add(NoneOptionText);
            // With None at index 0, field i of s_labDataFields lands at combo index i.
            InitializeFieldListComboBox(IsolateListingSummary_RF_Row2);
            InitializeDateOptionComboBox(IsolateListing_RF_Row2Date);

            // RowField 3 Initialization
            IsolateListingSummary_RF_Row3.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(IsolateListingSummary_RF_Row3);
            InitializeDateOptionComboBox(IsolateListing_RF_Row3Date);

            // Listing and Summary additional RowField 4
            IsolateListingColumnsVariable.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(IsolateListingColumnsVariable);
            InitializeDateOptionComboBox(IsolateListingColumnsTimeInterval);
        }

        /// <summary>
        /// Copies the listing settings into the controls; runs after
        /// InitializeIsolateListingAndSummary so every SelectedIndex below refers to an item that
        /// exists.
        /// </summary>
        private void LoadIsolateListingAndSummaryOptions()
        {
            // Any study other than the two listing types shows the Both option as checked.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.IsolateListing:

                    if (Globals.Analysis.LineListingAndSummary)
                        IsolateListing_RF_BothRadioButton.Checked = true;
                    else
                        IsolateListing_RF_ListingRadioButton.Checked = true;

                    break;

                case AnalysisStudyTypes.IsolateListingSummary:
                    IsolateListing_RF_SummaryRadioButton.Checked = true;
                    break;

                default:
                    IsolateListing_RF_BothRadioButton.Checked = true;
                    break;
            }

            // Row Fields
            if (Globals.Analysis.ListingSummaryRowVariable1 == 0)
            {
                // A stored 0 counts as unset and falls back to the organism field. Row1 has no
                // None entry, so field 3 becomes combo index 2. OrganismFieldIndex rescans
                // s_labDataFields on each read.
                if (OrganismFieldIndex != InvalidComboBoxIndex)
                {
                    IsolateListingSummary_RF_Row1.SelectedIndex = OrganismFieldIndex - 1;
                }
                else if (IsolateListingSummary_RF_Row1.Items.Count > 0)
                {
                    // With no organism field, the first field is taken, if any exists.
                    IsolateListingSummary_RF_Row1.SelectedIndex = 0;
                }
            }
            else
            {
                // A stored row variable of 4 selects combo index 3, the same field after the
                // one-place shift.
                IsolateListingSummary_RF_Row1.SelectedIndex = Globals.Analysis.ListingSummaryRowVariable1 - 1;
            }

            IsolateListing_RF_Row1Date.SelectedValue = Globals.Analysis.ListingSummaryRowTimeInterval1;
            // Rows 2 and 3 start with None, so the stored number is the combo index, and 0 selects
            // None.
            IsolateListingSummary_RF_Row2.SelectedIndex = Globals.Analysis.ListingSummaryRowVariable2;
            IsolateListing_RF_Row2Date.SelectedValue = Globals.Analysis.ListingSummaryRowTimeInterval2;
            IsolateListingSummary_RF_Row3.SelectedIndex = Globals.Analysis.ListingSummaryRowVariable3;
            IsolateListing_RF_Row3Date.SelectedValue = Globals.Analysis.ListingSummaryRowTimeInterval3;

            // Column Field
            if (Globals.Analysis.ListingSummaryColumnVariable == 0)
            {
                // For the columns a stored 0 means unset and falls back to the specimen date
                // field, while NoneOptionValue means the user chose None.
                if (SpecDateFieldIndex != InvalidComboBoxIndex)
                {
                    // No minus one here, because None shifts the fields down, so field 5 sits at
                    // index 5.
                    IsolateListingColumnsVariable.SelectedIndex = SpecDateFieldIndex;
                }
                else if (IsolateListingColumnsVariable.Items.Count > 1)
                {
                    // Index 1 is the first real field after None.
                    IsolateListingColumnsVariable.SelectedIndex = 1;
                }
            }
            else if (Globals.Analysis.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
            {
                // NoneOptionValue is kept as a separate value from 0 so that a saved None is not
                // taken as unset.
                IsolateListingColumnsVariable.SelectedIndex = 0;
            }
            else
            {
                // A stored 7 selects combo index 7, which is field 7 because of the leading None.
                IsolateListingColumnsVariable.SelectedIndex = Globals.Analysis.ListingSummaryColumnVariable;
            }
            IsolateListingColumnsTimeInterval.SelectedValue = Globals.Analysis.ListingSummaryColumnTimeInterval;

            IsolateListing_RF_TablesCheckbox.Checked = Globals.Analysis.LineListingSummaryShowTables;
            IsolateListing_RF_GraphsCheckbox.Checked = Globals.Analysis.LineListingSummaryShowGraphs;

            IsolateListing_O_IncludeIsolateAlertsCheckbox.Checked = Globals.Analysis.LineListingIsolateAlerts;

            IsolateListing_O_IncludeClusterAlertsCheckbox.Checked = Globals.Analysis.LineListingSummaryClusterDetection;
            if (IsolateListing_O_IncludeClusterAlertsCheckbox.Checked)
            {
                // The algorithm name is looked up by the integer value of the saved cluster
                // detection method.
                IsolateListing_O_SelectedClusterAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)Globals.s_analysisClusterDetectionOptions.AnalysisMethod];
            }

            // When interpretations are on, the same choice is shown on three tabs. Otherwise only
            // the listing tab's test results button is set, and the other tabs keep their designer
            // state.
            if (Globals.s_analysisOptions.LineListTestInterpretations)
            {
                IsolateListing_O_TestInterpretationsRadioButton.Checked = true;
                ResistanceProfiles_Listing_TestInterpretationsRadioButton.Checked = true;
                ClusterAlerts_Listing_TestInterpretationsRadioButton.Checked = true;
            }
            else
            {
                IsolateListing_O_TestResultsRadioButton.Checked = true;
            }

            if (Globals.s_analysisOptions.LineListSummaryByIsolate)
            {
                IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Checked = true;
            }
            else
            {
                IsolateListing_O_SummaryNumberOfPatientsRadioButton.Checked = true;
            }
        }

        /// <summary>
        /// Returns false after a message when the study includes a summary but neither tables nor
        /// graphs are checked; listing alone needs neither.
        /// </summary>
        private bool ValidateIsolateListingAndSummary()
        {
            if ((IsolateListing_RF_SummaryRadioButton.Checked || IsolateListing_RF_BothRadioButton.Checked) &&
                (!IsolateListing_RF_TablesCheckbox.Checked && !IsolateListing_RF_GraphsCheckbox.Checked))
            {
                // Shows the message with no owner or title.
                MessageBox.Show(YouMustSelectAtLeastOneSubOptionTablesOrGraphs);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Writes both globals back: the study and field settings go to Globals.Analysis, and the
        /// listing options go to Globals.s_analysisOptions.
        /// </summary>
        private void SaveIsolateListingAndSummaryOptions()
        {
            Globals.Analysis = GetListingAndSummarySettings(Globals.Analysis);
            Globals.s_analysisOptions = GetListingAndSummaryAdditionalOptions(Globals.s_analysisOptions);
        }

        /// <summary>
        /// If selected, change the analysis locally.
        /// This function is necessary when cluster alert options are to be accessed.
        /// </summary>
        private Analysis GetListingAndSummarySettings(Analysis initialSettings)
        {
            // Study option selections
            if (IsolateListing_RF_ListingRadioButton.Checked)
            {
                // Listing only: IsolateListing study with no summary.
                initialSettings.Study = AnalysisStudyTypes.IsolateListing;
                initialSettings.LineListingAndSummary = false;
            }
            else if (IsolateListing_RF_SummaryRadioButton.Checked)
            {
                // Summary only uses its own study type.
                initialSettings.Study = AnalysisStudyTypes.IsolateListingSummary;
                initialSettings.LineListingAndSummary = false;
            }
            else
            {
                // Both is stored as the listing study with LineListingAndSummary set, which
                // LoadIsolateListingAndSummaryOptions reads back as the Both button.
                initialSettings.Study = AnalysisStudyTypes.IsolateListing;
                initialSettings.LineListingAndSummary = true;
            }

            // Row fields
            initialSettings.ListingSummaryRowVariable1 = IsolateListingSummary_RF_Row1.SelectedIndex + 1;
            // SelectedValue is null when nothing is selected, and ToString would then throw, so
            // each date box needs a selection before this runs.
            initialSettings.ListingSummaryRowTimeInterval1 = IsolateListing_RF_Row1Date.SelectedValue.ToString();
            // Rows 2 and 3 are stored as the raw combo index, so 0 stands for None.
            initialSettings.ListingSummaryRowVariable2 = IsolateListingSummary_RF_Row2.SelectedIndex;
            initialSettings.ListingSummaryRowTimeInterval2 = IsolateListing_RF_Row2Date.SelectedValue.ToString();
            initialSettings.ListingSummaryRowVariable3 = IsolateListingSummary_RF_Row3.SelectedIndex;
            initialSettings.ListingSummaryRowTimeInterval3 = IsolateListing_RF_Row3Date.SelectedValue.ToString();

            // Column fields
            if (IsolateListingColumnsVariable.SelectedIndex == 0)
            {
                // None at index 0 is saved as NoneOptionValue, not 0, because a 0 is loaded back
                // as unset and replaced by the specimen date field.
                initialSettings.ListingSummaryColumnVariable = modAnalysisRoutines.NoneOptionValue;
            }
            else
            {
                // Combo index 5 is saved as 5, which is field 5 because of the leading None.
                initialSettings.ListingSummaryColumnVariable = IsolateListingColumnsVariable.SelectedIndex;
            }
            initialSettings.ListingSummaryColumnTimeInterval = IsolateListingColumnsTimeInterval.SelectedValue.ToString();

            // Output options
            initialSettings.LineListingSummaryShowTables = IsolateListing_RF_TablesCheckbox.Checked;
            initialSettings.LineListingSummaryShowGraphs = IsolateListing_RF_GraphsCheckbox.Checked;
            initialSettings.LineListingIsolateAlerts = IsolateListing_O_IncludeIsolateAlertsCheckbox.Checked;
            // For a listing-only study, Study is IsolateListing and LineListingAndSummary is
            // false, so this is false and cluster detection is saved off even when its checkbox
            // stays checked.
            var studyIsSummaryOrBoth = initialSettings.Study == AnalysisStudyTypes.IsolateListingSummary || initialSettings.LineListingAndSummary;
            initialSettings.LineListingSummaryClusterDetection = studyIsSummaryOrBoth && IsolateListing_O_IncludeClusterAlertsCheckbox.Checked;

            return initialSettings;
        }

        /// <summary>
        /// Only the listing tab's options are written; every other member of the options passed in
        /// is returned as it came.
        /// </summary>
        private AnalysisOptions GetListingAndSummaryAdditionalOptions(AnalysisOptions initialOptions)
        {
            // The resistance profile tab also writes LineListTestInterpretations, so the saved
            // value comes from whichever save runs last.
            initialOptions.LineListTestInterpretations = IsolateListing_O_TestInterpretationsRadioButton.Checked;
            initialOptions.LineListSummaryByIsolate = IsolateListing_O_SummaryNumberOfIsolatesRadioButton.Checked;
            return initialOptions;
        }


        /// <summary>
        /// Only enable test results options if the "Summary" or "Isolate listing and summary" options are selected
        /// </summary>
        private void IsolateListing_RF_RadioButtons_CheckedChanged(object s, EventArgs e)
        {
            // The summary options group is enabled exactly when the button that raised the event
            // is not checked, on both its check and its uncheck.
            var radioButton = (RadioButton)s;
            IsolateListing_O_SummaryGroupBox.Enabled = !radioButton.Checked;
        }

        /// <summary>
        /// Enable the option buttons for each when selected.
        /// </summary>
        private void IsolateListing_O_IncludeIsolateAlertsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // The isolate alerts options button follows the checkbox state.
            var alertsCheckbox = (CheckBox)sender;
            IsolateListing_O_IsolateAlertsOptionsButton.Enabled = alertsCheckbox.Checked;
        }

        private void IsolateListing_O_IncludeClusterAlertsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            var clusterCheckbox = (CheckBox)sender;
            IsolateListing_O_ClusterAlertsOptionsButton.Enabled = clusterCheckbox.Checked;
            // Clearing the label on uncheck keeps a stale algorithm name from showing next to a
            // disabled option.
            if (!clusterCheckbox.Checked) IsolateListing_O_SelectedClusterAlgorithmLabel.Text = string.Empty;
        }

        /// <summary>
        /// Only enable the Listing summary controls if the "Isolate listing and summary" option is selected
        /// </summary>
        private void IsolateListing_RF_ListingRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            var radioButton = (RadioButton)sender;

            // Listing only hides the summary row and column fields and disables the tables and
            // graphs choices.
            IsolateListing_RF_SummaryPanel.Visible = !radioButton.Checked;
            IsolateListing_RF_TablesAndGraphsPanel.Enabled = !radioButton.Checked;
        }

        private void IsolateListing_O_ClusterAlertsOptionsButton_Click(object sender, EventArgs e)
        {
            // Builds settings from the controls as they are now, so the cluster options form gets
            // the study and row fields the user has chosen but not yet saved.
            var altSettings = GetListingAndSummarySettings(Globals.Analysis);

            // Sets the cluster settings variable
            ClusterAnalysisMethod analysisMethod = LoadClusterAlertsOptionsForm(altSettings.Study, altSettings.ListingSummaryRowVariable1, altSettings.ListingSummaryRowVariable2, altSettings.ListingSummaryRowVariable3);
            // Shows the name of the method the cluster form returns, looked up by its integer
            // value.
            IsolateListing_O_SelectedClusterAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)analysisMethod];
        }


        //--------------------
        // Resistance Profiles
        //--------------------

        private void InitializeResistanceProfiles()
        {
            // Row fields
            InitializeSusceptibilityOptionsComboBox(ResistanceProfiles_RF_Row1);

            // Rows 2 and 3 start with None, so their stored value equals the combo index.
            ResistanceProfiles_RF_Row2.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(ResistanceProfiles_RF_Row2);
            InitializeDateOptionComboBox(ResistanceProfiles_RF_Row2TimeInterval);

            ResistanceProfiles_RF_Row3.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(ResistanceProfiles_RF_Row3);
            InitializeDateOptionComboBox(ResistanceProfiles_RF_Row3TimeInterval);

            // Column field
            InitializeFieldListComboBox(ResistanceProfiles_RF_Columns);
            InitializeDateOptionComboBox(ResistanceProfiles_RF_ColumnsTimeInterval);

            // Profile option
            InitializeResistanceProfileSelectionComboBox(ResistanceProfiles_Abx_ResistanceProfile);
        }

        /// <summary>
        /// Copies the resistance profile settings into the controls. The switch has no default, so
        /// any other option value leaves the three radio buttons as the designer set them.
        /// </summary>
        private void LoadResistanceProfilesOptions()
        {
            // Analysis Options
            switch (Globals.Analysis.ProfileListingAndSummaryOption)
            {
                case ResistanceProfileAnalysisOptions.Listing:
                    ResistanceProfiles_RF_ListingRadioButton.Checked = true;
                    break;
                case ResistanceProfileAnalysisOptions.Summary:
                    ResistanceProfiles_RF_SummaryRadioButton.Checked = true;
                    break;
                case ResistanceProfileAnalysisOptions.ListingAndSummary:
                    ResistanceProfiles_RF_BothRadioButton.Checked = true;
                    break;
            }

            ResistanceProfiles_RF_TablesCheckbox.Checked = Globals.Analysis.ProfileSummaryShowTables;
            ResistanceProfiles_RF_GraphsCheckbox.Checked = Globals.Analysis.ProfileSummaryShowGraphs;

            // Row 1 uses the susceptibility options list, and its stored value is the combo index
            // as it is.
            ResistanceProfiles_RF_Row1.SelectedIndex = Globals.Analysis.ProfileSummaryRowVariable1;
            ResistanceProfiles_RF_Row2.SelectedIndex = Globals.Analysis.ProfileSummaryRowVariable2;
            ResistanceProfiles_RF_Row2TimeInterval.SelectedValue = Globals.Analysis.ProfileSummaryRowTimeInterval2;
            ResistanceProfiles_RF_Row3.SelectedIndex = Globals.Analysis.ProfileSummaryRowVariable3;
            ResistanceProfiles_RF_Row3TimeInterval.SelectedValue = Globals.Analysis.ProfileSummaryRowTimeInterval3;

            if (Globals.Analysis.ProfileSummaryColumnVariable == 0)
            {
                // A stored 0 means unset and falls back to the specimen date. Without a None
                // entry, field 5 becomes index 4, unlike the listing columns box, which uses index
                // 5.
                if (SpecDateFieldIndex != InvalidComboBoxIndex)
                {
                    ResistanceProfiles_RF_Columns.SelectedIndex = SpecDateFieldIndex - 1;
                }
                else if (ResistanceProfiles_RF_Columns.Items.Count > 0)
                {
                    ResistanceProfiles_RF_Columns.SelectedIndex = 0;
                }
            }
            else
            {
                // Stored field numbers for the columns are one-based, so a stored 6 selects index
                // 5.
                ResistanceProfiles_RF_Columns.SelectedIndex = Globals.Analysis.ProfileSummaryColumnVariable - 1;
            }
            ResistanceProfiles_RF_ColumnsTimeInterval.SelectedValue = Globals.Analysis.ProfileSummaryColumnTimeInterval;

            // The saved profile number is the combo index in the profile selection box.
            ResistanceProfiles_Abx_ResistanceProfile.SelectedIndex = Globals.Analysis.ProfileSelectionNumber;

            if (Globals.s_analysisOptions.ProfileIntWithSusc)
            {
                ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Checked = true;
            }
            else
            {
                ResistanceProfiles_IG_GroupWithResistantRadioButton.Checked = true;
            }

            if (Globals.s_analysisOptions.ProfilesOmitWithMissingAbx)
            {
                ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Checked = true;
            }
            else
            {
                ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton.Checked = true;
            }
            // Assigning a NumericUpDown value outside its Minimum to Maximum range throws
            // ArgumentOutOfRangeException, so the stored count must fit the control's range.
            ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Value = Globals.s_analysisOptions.ProfilesOmitNumMissingAbx;

            if (Globals.s_analysisOptions.ProfileSummaryByIsolate)
            {
                ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Checked = true;
            }
            else
            {
                ResistanceProfiles_Summary_NumberOfPatientsRadioButton.Checked = true;
            }
            ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Checked = Globals.Analysis.ProfileSummaryClusterDetection;
            if (ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Checked)
            {
                ResistanceProfiles_Summary_SelectedAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)Globals.s_analysisClusterDetectionOptions.AnalysisMethod];
            }
        }

        /// <summary>
        /// Same rule as the listing tab: a summary, alone or with the listing, needs tables or
        /// graphs checked.
        /// </summary>
        private bool ValidateResistanceProfiles()
        {
            if ((ResistanceProfiles_RF_SummaryRadioButton.Checked || ResistanceProfiles_RF_BothRadioButton.Checked) &&
                (!ResistanceProfiles_RF_TablesCheckbox.Checked && !ResistanceProfiles_RF_GraphsCheckbox.Checked))
            {
                MessageBox.Show(YouMustSelectAtLeastOneSubOptionTablesOrGraphs);
                return false;
            }
            return true;
        }

        private void SaveResistanceProfiles()
        {
            // Passes both globals by ref, so the settings are written straight into
            // Globals.Analysis and Globals.s_analysisOptions.
            GetResistanceProfileSettings(ref Globals.Analysis, ref Globals.s_analysisOptions);
        }

        private void GetResistanceProfileSettings(ref Analysis initialSettings, ref AnalysisOptions initialOptions)
        {
            // The study is always set to ResistanceProfiles here, even when it was
            // ResistanceProfileDistributions before.
            initialSettings.Study = AnalysisStudyTypes.ResistanceProfiles;

            // RowField selections
            if (ResistanceProfiles_RF_ListingRadioButton.Checked)
            {
                initialSettings.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.Listing;
            }
            else if (ResistanceProfiles_RF_SummaryRadioButton.Checked)
            {
                initialSettings.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.Summary;
            }
            else
            {
                // Any state other than the Listing or Summary button being checked is saved as
                // ListingAndSummary.
                initialSettings.ProfileListingAndSummaryOption = ResistanceProfileAnalysisOptions.ListingAndSummary;
            }

            initialSettings.ProfileSummaryShowTables = ResistanceProfiles_RF_TablesCheckbox.Checked;
            initialSettings.ProfileSummaryShowGraphs = ResistanceProfiles_RF_GraphsCheckbox.Checked;

            initialSettings.ProfileSummaryRowVariable1 = ResistanceProfiles_RF_Row1.SelectedIndex;
            initialSettings.ProfileSummaryRowVariable2 = ResistanceProfiles_RF_Row2.SelectedIndex;
            initialSettings.ProfileSummaryRowTimeInterval2 = ResistanceProfiles_RF_Row2TimeInterval.SelectedValue.ToString();
            initialSettings.ProfileSummaryRowVariable3 = ResistanceProfiles_RF_Row3.SelectedIndex;
            initialSettings.ProfileSummaryRowTimeInterval3 = ResistanceProfiles_RF_Row3TimeInterval.SelectedValue.ToString();
            // The reverse of the load: combo index 4 is saved as field 5.
            initialSettings.ProfileSummaryColumnVariable = ResistanceProfiles_RF_Columns.SelectedIndex + 1;
            initialSettings.ProfileSummaryColumnTimeInterval = ResistanceProfiles_RF_ColumnsTimeInterval.SelectedValue.ToString();

            // Profile selections            
            initialSettings.ProfileSelectionNumber = ResistanceProfiles_Abx_ResistanceProfile.SelectedIndex;

            initialOptions.ProfileIntWithSusc = ResistanceProfiles_IG_GroupWithSusceptibleRadioButton.Checked;
            initialOptions.ProfilesOmitWithMissingAbx = ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton.Checked;
            // Convert.ToInt32 on a decimal rounds to the nearest integer, with halves going to the
            // even number.
            initialOptions.ProfilesOmitNumMissingAbx = Convert.ToInt32(ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Value);

            initialOptions.ProfileSummaryByIsolate = ResistanceProfiles_Summary_NumberOfIsolatesRadioButton.Checked;

            // This writes the same option as the listing tab's test interpretations button.
            initialOptions.LineListTestInterpretations = ResistanceProfiles_Listing_TestInterpretationsRadioButton.Checked;

            initialSettings.ProfileSummaryClusterDetection = ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox.Checked;
        }


        /// <summary>
        /// Listing only hides the rows and columns and disables the tables, graphs and summary
        /// group, none of which apply without a summary.
        /// </summary>
        private void ResistanceProfiles_RF_ListingRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            var listingRadioButton = (RadioButton)sender;
            ResistanceProfiles_RF_TablesAndGraphsPanel.Enabled = !listingRadioButton.Checked;
            ResistanceProfiles_RF_RowsAndColumnsPanel.Visible = !listingRadioButton.Checked;

            ResistanceProfiles_SummaryGroupBox.Enabled = !listingRadioButton.Checked;
        }

        private void ResistanceProfiles_Abx_EditProfilesButton_Click(object sender, EventArgs e)
        {
            using (var profileForm = new ProfileConfiguration())
            {
                FormHelper.ShowModalChild(this, profileForm);
            }
        }

        // Cluster alerts options button
        private void ResistanceProfiles_Abx_ClusterAlertsOptionsButton_Click(object sender, EventArgs e)
        {
            // Set analysis settings since options for clusters access variables
            var altSettings = Globals.Analysis;
            // Collects this tab's pending choices into local variables, so the cluster form
            // receives the row fields shown on screen.
            var altAnalysisOptions = Globals.s_analysisOptions;
            GetResistanceProfileSettings(ref altSettings, ref altAnalysisOptions);

            // Sets the cluster settings variable
            ClusterAnalysisMethod analysisMethod = LoadClusterAlertsOptionsForm(altSettings.Study, altSettings.ProfileSummaryRowVariable1, altSettings.ProfileSummaryRowVariable2, altSettings.ProfileSummaryRowVariable3);
            ResistanceProfiles_Summary_SelectedAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)analysisMethod];
        }

        private void ResistanceProfiles_Abx_IncludeClusterAlertsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            var clusterCheckbox = (CheckBox)sender;
            // Unchecking also clears the algorithm label, as on the listing tab.
            ResistanceProfiles_Summary_ClusterAlertsOptionsButton.Enabled = clusterCheckbox.Checked;
            if (!clusterCheckbox.Checked) ResistanceProfiles_Summary_SelectedAlgorithmLabel.Text = string.Empty;
        }

        private void ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton_CheckedChanged(object s, EventArgs e)
        {
            var sender = (RadioButton)s;
            // The count of missing antibiotics only applies when isolates with missing results are
            // omitted.
            ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown.Enabled = sender.Checked;
        }

        //--------------------
        // RIS / TestMeasurements
        //--------------------

        private void InitializeRisAndTestMeasurements()
        {
            // RowField 1 Initialization
            Ris_RF_Row1DropDown.Items.Add(Antibiotic);

            // RowField 2 Initialization
            Ris_RF_RisRow2.Items.Add(NoneOptionText);
            // Row 1 is fixed to the single Antibiotic entry, so combo Ris_RF_RisRow2 holds
            // RisRowVariable1, and so on, one number lower than the combo name.
            InitializeFieldListComboBox(Ris_RF_RisRow2);
            InitializeDateOptionComboBox(Ris_RF_RisRow2TimeInterval);

            // RowField 3 Initialization
            Ris_RF_Row3.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(Ris_RF_Row3);
            InitializeDateOptionComboBox(Ris_RF_RisRow3TimeInterval);

            // RowField 4 Initialization
            Ris_RF_RisRow4.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(Ris_RF_RisRow4);
            InitializeDateOptionComboBox(Ris_RF_RisRow4TimeInterval);

            // Options ComboBox values
            var lowDiskValue = new Tuple<string, int>(6.ToInvariant(), 6);
            // The low disk box binds to a single entry with the value 6, and LoadRisOptions
            // selects index 0.
            Ris_O_LowDiskValueComboBox.DisplayMember = "Item1";
            Ris_O_LowDiskValueComboBox.ValueMember = "Item2";
            Ris_O_LowDiskValueComboBox.DataSource = new[] { lowDiskValue };

            var highDiskComboBoxValues = new List<Tuple<string, int>>();
            // Odd values from 7 to 81 give 38 entries. The display text and the int value come
            // from the same number.
            for (var i = 7; i <= 81; i += 2)
            {
                highDiskComboBoxValues.Add(new Tuple<string, int>(i.ToInvariant(), i));
            }
            Ris_O_HighDiskValueComboBox.DisplayMember = "Item1";
            Ris_O_HighDiskValueComboBox.ValueMember = "Item2";
            Ris_O_HighDiskValueComboBox.DataSource = highDiskComboBoxValues;

            Ris_O_LowMicValueComboBox.DisplayMember = "Item1";
            Ris_O_LowMicValueComboBox.ValueMember = "Item2";

            Ris_O_HighMicValueComboBox.DisplayMember = "Item1";
            Ris_O_HighMicValueComboBox.ValueMember = "Item2";

            var minMicRange = 0.002f;
            var maxMicRange = 2048f;
            // The starting bounds 0.002 and 2048 are passed by ref to DefineAcceptableMicValues.
            modAnalysisRoutines.DefineAcceptableMicValues(ref minMicRange, ref maxMicRange);

            var highMicComboBoxValues = new List<Tuple<string, float>>();
            var lowMicComboBoxValues = new List<Tuple<string, float>>();
            // Takes every second entry of s_micUsualValues from index 3 up to one below its upper
            // bound. With an upper bound of 20, these are indexes 3, 5 and so on up to 19.
            for (var i = 3; i <= Globals.s_micUsualValues.GetUpperBound(0) - 1; i += 2)
            {
                var micValue = Globals.s_micUsualValues[i].Trim();
                // Each entry is trimmed and parsed with the invariant culture, so the bound value
                // does not depend on the user's decimal separator.
                var micValueSingle = micValue.ToInvariantSingle();
                highMicComboBoxValues.Add(new Tuple<string, float>(micValue, micValueSingle));
                lowMicComboBoxValues.Add(new Tuple<string, float>(micValue, micValueSingle));
            }
            // The low and high boxes get separate lists; a shared list would share one currency
            // manager and move both selections together.
            Ris_O_LowMicValueComboBox.DataSource = lowMicComboBoxValues;
            Ris_O_HighMicValueComboBox.DataSource = highMicComboBoxValues;

            InitializeQCRangeComboBox();
            InitializeMIC_PanelsComboBox();
        }

        /// <summary>
        /// Row 1 of the summary is fixed to the single Organism entry; rows 2 and 3 start with
        /// None.
        /// </summary>
        private void InitializeRisSummary()
        {
            // RowField 1 Initialization
            Ris_RF_SummaryVar1DropDown.Items.Add(Resources.Organism);

            // RowField 2 Initialization
            Ris_RF_SummaryRow2.Items.Add(NoneOptionText);
            // As on the RIS side, field i sits at combo index i because of the leading None.
            InitializeFieldListComboBox(Ris_RF_SummaryRow2);
            InitializeDateOptionComboBox(Ris_RF_SummaryRow2TimeInterval);

            // RowField 3 Initialization
            Ris_RF_SummaryRow3.Items.Add(NoneOptionText);
            InitializeFieldListComboBox(Ris_RF_SummaryRow3);
            InitializeDateOptionComboBox(Ris_RF_SummaryRow3TimeInterval);

            // Options checkboxes
            InitializeSusceptibilityOptionCheckList(Ris_RF_SummaryColumnsChecklist);
        }

        /// <summary>
        /// Copies the RIS settings into the controls; runs after InitializeRisAndTestMeasurements
        /// so the bound data sources exist.
        /// </summary>
        private void LoadRisOptions()
        {
            // This is true for every study except SusceptibilitySummary, so a scatterplot or
            // listing study also shows RIS as the chosen mode. For SusceptibilitySummary, the RIS
            // panel is hidden instead.
            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS ||
                Globals.Analysis.Study != AnalysisStudyTypes.SusceptibilitySummary)
            {
                Ris_RF_RisAndTestMeasurementsRadioButton.Checked = true;
            }
            else
            {
                Ris_RF_RisAndTestMeasurementsPanel.Visible = false;
            }

            // Index 0 is the only entry, the fixed Antibiotic row.
            Ris_RF_Row1DropDown.SelectedIndex = 0;
            // Stored row variables 1 to 3 go to combos Row2 to Row4, with 0 selecting None.
            Ris_RF_RisRow2.SelectedIndex = Globals.Analysis.RisRowVariable1;
            Ris_RF_RisRow2TimeInterval.SelectedValue = Globals.Analysis.RisRowTimeInterval1;
            Ris_RF_Row3.SelectedIndex = Globals.Analysis.RisRowVariable2;
            Ris_RF_RisRow3TimeInterval.SelectedValue = Globals.Analysis.RisRowTimeInterval2;
            Ris_RF_RisRow4.SelectedIndex = Globals.Analysis.RisRowVariable3;
            Ris_RF_RisRow4TimeInterval.SelectedValue = Globals.Analysis.RisRowTimeInterval3;
            Ris_RF_RisTablesCheckbox.Checked = Globals.Analysis.RisShowTables;
            Ris_RF_RisGraphsCheckbox.Checked = Globals.Analysis.RisShowGraphs;

            if (Globals.Analysis.AllAntibiotics)
            {
                Ris_Abx_AllAntibioticsRadioButton.Checked = true;
            }
            else
            {
                Ris_Abx_SelectAntibioticsRadioButton.Checked = true;
            }

            if (Globals.s_analysisOptions.RISCounts)
            {
                Ris_O_NumberOfIsolatesRadioButton.Checked = true;
            }
            else
            {
                Ris_O_PercentageOfIsolatesRadioButton.Checked = true;
            }

            // The low disk box has only one entry.
            Ris_O_LowDiskValueComboBox.SelectedIndex = 0;
            // Both disk and MIC boxes are matched by SelectedValue against the bound Item2 values,
            // not by position.
            Ris_O_HighDiskValueComboBox.SelectedValue = Globals.s_analysisOptions.HighDiskValue;
            Ris_O_LowMicValueComboBox.SelectedValue = Globals.s_analysisOptions.LowMicValue;
            Ris_O_HighMicValueComboBox.SelectedValue = Globals.s_analysisOptions.HighMicValue;

            if (Globals.s_analysisOptions.HistogramQCLines)
            {
                Ris_O_QualityControlRadioButton.Checked = true;
            }
            else
            {
                Ris_O_BreakpointsRadioButton.Checked = true;
            }

            if (string.IsNullOrEmpty(Globals.s_analysisOptions.HistogramQCStrain))
            {
                // An empty saved strain falls back to a fixed default strain value.
                Ris_O_QualityControlStrainComboBox.SelectedValue = "atcc25922";
            }
            else
            {
                Ris_O_QualityControlStrainComboBox.SelectedValue = Globals.s_analysisOptions.HistogramQCStrain;
            }

            Ris_O_MIC_PanelsCheckbox.Checked = Globals.s_analysisOptions.HistogramEnableMICPanels;
            if (string.IsNullOrEmpty(Globals.s_analysisOptions.HistogramMICPanel))
            {
                // With no saved panel, the first panel in the list is selected.
                Ris_O_MIC_PanelsComboBox.SelectedIndex = 0;
            }
            else
            {
                // The panel is matched by item equality against the saved string.
                Ris_O_MIC_PanelsComboBox.SelectedItem = Globals.s_analysisOptions.HistogramMICPanel;
            }
            Ris_O_DisplayHistogramLegendCheckbox.Checked = Globals.s_analysisOptions.HistogramShowLegend;

            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Checked = Globals.s_analysisOptions.RIS_EnableMinimumNumberOfIsolates;
            // Both NumericUpDown assignments throw if the saved value is outside the control's
            // range.
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Value = Globals.s_analysisOptions.RIS_MinimumNumberOfIsolates;
            Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Checked = Globals.s_analysisOptions.RIS_EnableMinimumPercentageOfIsolates;
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Value = Globals.s_analysisOptions.RIS_MinimumPercentageOfIsolates;
        }

        /// <summary>
        /// Mirrors LoadRisOptions: only SusceptibilitySummary checks the summary button; any other
        /// study hides the summary panel, so exactly one of the two RIS panels stays visible.
        /// </summary>
        private void LoadRisSummaryOptions()
        {
            if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary)
            {
                Ris_RF_SummaryRadioButton.Checked = true;
            }
            else
            {
                Ris_RF_SummaryPanel.Visible = false;
            }

            // Index 0 is the single fixed Organism entry.
            Ris_RF_SummaryVar1DropDown.SelectedIndex = 0;
            // Summary rows 2 and 3 store the combo index directly, with 0 for None.
            Ris_RF_SummaryRow2.SelectedIndex = Globals.Analysis.RisSummaryRowVariable2;
            Ris_RF_SummaryRow2TimeInterval.SelectedValue = Globals.Analysis.RisSummaryRowTimeInterval2;
            Ris_RF_SummaryRow3.SelectedIndex = Globals.Analysis.RisSummaryRowVariable3;
            Ris_RF_SummaryRow3TimeInterval.SelectedValue = Globals.Analysis.RisSummaryRowTimeInterval3;

            foreach (var item in Globals.Analysis.RisSummaryColumnVariables)
            {
                // Each stored column variable, cast to int, is used as the item position in the
                // checklist. SetItemChecked throws ArgumentOutOfRangeException for a position past
                // the end of the list.
                Ris_RF_SummaryColumnsChecklist.SetItemChecked((int)item, true);
            }

            Ris_RF_SummaryTablesCheckbox.Checked = Globals.Analysis.RisSummaryShowTables;
            Ris_RF_SummaryGraphsCheckbox.Checked = Globals.Analysis.RisSummaryShowGraphs;
        }
    }
}
