/*
 * Moves one analysis's settings between the shared Globals.Analysis and Globals.s_analysisOptions
 * objects and the controls of the analysis-selection form. It covers two study types: the BacTrack
 * or isolate-alerts choice and the cluster-alerts report. Each follows a load, validate, save
 * sequence: a Load method copies stored values into controls, a Validate method shows a message
 * box and returns false on an invalid combination, and a Save method writes the controls back. For
 * cluster alerts, InitializeClusterAlerts must fill the combo boxes before
 * LoadClusterAlertsOptions runs, because loading sets selections by position in those lists.
 * Stored row variables are field numbers, and the code converts them to and from list positions,
 * with -1 standing for the resistance profile entry.
 */
#region Imports

using System;
using System.Windows.Forms;
using TorroTec;

#endregion

namespace CALNEVIO
{
	public partial class AnalysisSelection : FormTemplate
	{
		#region Controls

		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Control fields are grouped by tab through their name prefixes (IsolateListing_, Ris_,
		/// Scatterplot_, ResistanceProfiles_, BacTrack_, Cluster_ and ClusterAlerts_). The methods
		/// below only read and write the BacTrack_, Cluster_ and ClusterAlerts_ controls.
		/// </summary>
		internal TabControl TabContainer;
		internal TabPage IsolateListingAndSummaryTab;
		internal TabPage RisTab;
		internal TabPage ScatterplotTab;
		internal TabPage ResistanceProfilesTab;
		internal TabPage BacTrack_IsolateAlertsTab;
		internal Button OkButton;
		internal RadioButton IsolateListing_RF_ListingRadioButton;
		internal RadioButton IsolateListing_RF_SummaryRadioButton;
		internal Panel IsolateListing_RF_TablesAndGraphsPanel;
		internal CheckBox IsolateListing_RF_TablesCheckbox;
		internal CheckBox IsolateListing_RF_GraphsCheckbox;
		internal RadioButton IsolateListing_RF_BothRadioButton;
		internal ComboBox IsolateListingColumnsTimeInterval;
		internal ComboBox IsolateListingColumnsVariable;
		internal ComboBox IsolateListingSummary_RF_Row3;
		internal ComboBox IsolateListingSummary_RF_Row2;
		internal ComboBox IsolateListingSummary_RF_Row1;
		internal Label IsolateListingSummaryLabel;
		internal Label IsolateListing_Row1Label;
		internal Label IsolateListingRowsLabel;
		internal Label IsolateListing_Row2Label;
		internal Label IsolateListing_Row3Label;
		internal Label IsolateListing_ColumnsLabel;
		internal GroupBox IsolateListing_RF;
		internal GroupBox IsolateListing_Options;
		internal Button IsolateListing_O_IsolateAlertsOptionsButton;
		internal CheckBox IsolateListing_O_IncludeIsolateAlertsCheckbox;
		internal CheckBox IsolateListing_O_IncludeClusterAlertsCheckbox;
		internal Button IsolateListing_O_ClusterAlertsOptionsButton;
		internal ComboBox IsolateListing_RF_Row3Date;
		internal ComboBox IsolateListing_RF_Row2Date;
		internal ComboBox IsolateListing_RF_Row1Date;
		internal Label IsolateListing_O_SelectedClusterAlgorithmLabel;
		internal GroupBox Ris_RF;
		internal RadioButton Ris_RF_RisAndTestMeasurementsRadioButton;
		internal Panel Ris_RF_RisTablesAndGraphsPanel;
		internal CheckBox Ris_RF_RisTablesCheckbox;
		internal CheckBox Ris_RF_RisGraphsCheckbox;
		internal RadioButton Ris_RF_SummaryRadioButton;
		internal Panel Ris_RF_SummaryTablesAndGraphsPanel;
		internal CheckBox Ris_RF_SummaryGraphsCheckbox;
		internal CheckBox Ris_RF_SummaryTablesCheckbox;
		internal Label Ris_RF_Row1Label;
		internal ComboBox Ris_RF_Row1DropDown;
		internal Label Ris_RF_SummaryLabel;
		internal Label Ris_RF_RowsLabel;
		internal Label Ris_RF_SummaryColumnsLabel;
		internal Label Ris_RF_Row4Label;
		internal ComboBox Ris_RF_RisRow4;
		internal Label Ris_RF_Row3Label;
		internal ComboBox Ris_RF_Row3;
		internal Label Ris_RF_Row2Label;
		internal ComboBox Ris_RF_RisRow2;
		internal ComboBox Ris_RF_RisRow4TimeInterval;
		internal ComboBox Ris_RF_RisRow3TimeInterval;
		internal ComboBox Ris_RF_RisRow2TimeInterval;
		internal Label Ris_RF_SummarySummaryLabel;
		internal ComboBox Ris_RF_SummaryVar1DropDown;
		internal Label Label2;
		internal ComboBox Ris_RF_SummaryRow3TimeInterval;
		internal Label Ris_RF_SummaryRowsLabel;
		internal ComboBox Ris_RF_SummaryRow2TimeInterval;
		internal ComboBox Ris_RF_SummaryRow2;
		internal Label Label4;
		internal Label Label5;
		internal ComboBox Ris_RF_SummaryRow3;
		internal GroupBox Ris_AntibioticsGroupBox;
		internal RadioButton Ris_Abx_AllAntibioticsRadioButton;
		internal RadioButton Ris_Abx_SelectAntibioticsRadioButton;
		internal Button Ris_Abx_BrowseAbxButton;
		internal GroupBox Scatterplot_ReportFormatGroupBox;
		internal RadioButton Scatterplot_RF_TestMeasurementsRadioButton;
		internal RadioButton Scatterplot_RF_TestInterpretationsRadioButton;
		internal GroupBox Scatterplot_AntibioticsGroupBox;
		internal ComboBox Scatterplot_Abx_YAxisDrug;
		internal ComboBox Scatterplot_Abx_XAxisDrug;
		internal Label Scatterplot_Abx_XAxisLabel;
		internal Label Scatterplot_Abx_YAxisLabel;
		internal GroupBox ResistanceProfiles_ReportFormatGroupBox;
		internal Panel ResistanceProfiles_RF_RowsAndColumnsPanel;
		internal RadioButton ResistanceProfiles_RF_ListingRadioButton;
		internal RadioButton ResistanceProfiles_RF_SummaryRadioButton;
		internal Panel ResistanceProfiles_RF_TablesAndGraphsPanel;
		internal CheckBox ResistanceProfiles_RF_TablesCheckbox;
		internal CheckBox ResistanceProfiles_RF_GraphsCheckbox;
		internal RadioButton ResistanceProfiles_RF_BothRadioButton;
		internal ComboBox ResistanceProfiles_RF_Row3TimeInterval;
		internal ComboBox ResistanceProfiles_RF_Row2TimeInterval;
		internal Label ResistanceProfiles_RF_ColumnsLabel;
		internal Label Label3;
		internal Label Label6;
		internal Label Label7;
		internal Label ResistanceProfiles_RF_RowsLabel;
		internal Label ResistanceProfiles_RF_SummaryLabel;
		internal ComboBox ResistanceProfiles_RF_Row1;
		internal ComboBox ResistanceProfiles_RF_ColumnsTimeInterval;
		internal ComboBox ResistanceProfiles_RF_Row2;
		internal ComboBox ResistanceProfiles_RF_Columns;
		internal ComboBox ResistanceProfiles_RF_Row3;
		internal GroupBox ResistanceProfiles_AntibioticsGroupBox;
		internal Label ResistanceProfiles_Abx_ResistanceProfileLabel;
		internal ComboBox ResistanceProfiles_Abx_ResistanceProfile;
		internal Button ResistanceProfiles_Abx_EditProfilesButton;
		internal Button ResistanceProfiles_Summary_ClusterAlertsOptionsButton;
		internal CheckBox ResistanceProfiles_Summary_IncludeClusterAlertsCheckbox;
		internal Label ResistanceProfiles_Summary_SelectedAlgorithmLabel;
		internal GroupBox BacTrack_ReportFormatGroupBox;
		internal RadioButton BacTrack_RF_CreateDictionaryRadioButton;
		internal RadioButton BacTrack_RF_IsolateAlertsRadioButton;
		internal Panel BacTrack_RF_ListingAndSummaryPanel;
		internal CheckBox BacTrack_RF_ListingCheckbox;
		internal CheckBox BacTrack_RF_SummaryCheckbox;
		internal GroupBox BacTrack_AlertsGroupBox;
		internal Button BacTrack_Alerts_ListingOptionsButton;
		internal Label BacTrack_Alerts_ListingLabel;
		internal TabPage ClusterAlertsTab;
		internal GroupBox Cluster_ReportFormatGroupBox;
		internal CheckBox Cluster_RF_DailySignalsCheckbox;
		internal Panel Cluster_RF_DailyPanel;
		internal CheckBox Cluster_RF_Daily_GraphsCheckbox;
		internal CheckBox Cluster_RF_Daily_TablesCheckbox;
		internal Panel Cluster_RF_SummaryPanel;
		internal CheckBox Cluster_RF_Summary_GraphsCheckbox;
		internal CheckBox Cluster_RF_Summary_TablesCheckbox;
		internal CheckBox Cluster_RF_SignalSummaryCheckbox;
		internal CheckBox Cluster_RF_IsolateListingCheckbox;
		internal Panel Cluster_RF_RowsAndColumnsPanel;
		internal Label Cluster_RF_ColumnsLabel;
		internal Label Label8;
		internal Label Label9;
		internal Label Label10;
		internal Label Cluster_RF_RowsLabel;
		internal Label Cluster_RF_SummaryLabel;
		internal ComboBox Cluster_RF_Row1;
		internal ComboBox Cluster_RF_ColumnsTimeInterval;
		internal ComboBox Cluster_RF_Row2;
		internal ComboBox Cluster_RF_Columns;
		internal ComboBox Cluster_RF_Row3;
		internal GroupBox Cluster_ClusterAlertsGroupBox;
		internal Button Cluster_O_OptionsButton;
		internal Label Cluster_O_SelectedAlgorithmLabel;
		internal FlowLayoutPanel Ris_RF_RisAndSummaryFlowPanel;
		internal Panel Ris_RF_RisAndTestMeasurementsPanel;
		internal Panel Ris_RF_SummaryPanel;
		internal Panel IsolateListing_RF_SummaryPanel;
		internal LinkLabel SaTScanInfoLink;
		internal RadioButton IsolateListing_O_TestResultsRadioButton;
		internal RadioButton IsolateListing_O_TestInterpretationsRadioButton;
		internal RadioButton IsolateListing_O_SummaryNumberOfIsolatesRadioButton;
		internal RadioButton IsolateListing_O_SummaryNumberOfPatientsRadioButton;
		internal GroupBox IsolateListing_O_ListingGroupBox;
		internal GroupBox IsolateListing_O_SummaryGroupBox;
		internal Button ExpertRulesButton;
		internal GroupBox RisOptionsGroupBox;
		internal RadioButton Ris_O_PercentageOfIsolatesRadioButton;
		internal RadioButton Ris_O_NumberOfIsolatesRadioButton;
		internal ComboBox Ris_O_HighMicValueComboBox;
		internal Label Ris_O_DiskDiffusionLabel;
		internal ComboBox Ris_O_LowMicValueComboBox;
		internal Label Ris_O_MM_Label;
		internal ComboBox Ris_O_HighDiskValueComboBox;
		internal Label Ris_O_MicAndEtestLabel;
		internal ComboBox Ris_O_LowDiskValueComboBox;
		internal Label Ris_O_UpperHyphen;
		internal Label Ris_O_LowerHyphen;
		internal Label Ris_O_ugLabel;
		internal GroupBox Ris_O_PercentageOrNumberOfIsolatesGroupBox;
		internal GroupBox Ris_O_MeasurementRangeGroupBox;
		internal GroupBox Ris_O_HistogramsGroupBox;
		internal CheckBox Ris_O_DisplayHistogramLegendCheckbox;
		private ComboBox _Ris_O_QualityControlStrainComboBox;
		private RadioButton _Ris_O_BreakpointsRadioButton;
		private RadioButton _Ris_O_QualityControlRadioButton;
		internal GroupBox Scatterplot_O_GroupBox;
		internal RadioButton Scatterplot_O_PercentageOfIsolatesRadioButton;
		internal RadioButton Scatterplot_O_NumberOfIsolatesRadioButton;
		internal CheckBox Scatterplot_O_IncludeRegressionLineCheckbox;
		internal GroupBox ResistanceProfiles_IG_IntermediateGroupingGroupBox;
		private RadioButton _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton;
		private RadioButton _ResistanceProfiles_IG_GroupWithResistantRadioButton;
		internal GroupBox ResistanceProfiles_ProfileRestrictions_GroupBox;
		internal GroupBox ResistanceProfiles_SummaryGroupBox;
		internal RadioButton ResistanceProfiles_ProfileRestrictions_IncludeAllIsolatesRadioButton;
		internal RadioButton ResistanceProfiles_ProfileRestrictions_OmitMissingAbxRadioButton;
		internal NumericUpDown ResistanceProfiles_ProfileRestrictions_OmitNumericUpDown;
		internal Label ResistanceProfiles_ProfileRestrictions_HowManyAntibioticsLabel;
		internal RadioButton ResistanceProfiles_Summary_NumberOfPatientsRadioButton;
		internal RadioButton ResistanceProfiles_Summary_NumberOfIsolatesRadioButton;
		internal GroupBox ResistanceProfiles_OptionsGroupBox;
		internal Label ResistanceProfiles_ProfileRestrictions_GreaterThanOrEqualToLabel;
		internal GroupBox ResistanceProfiles_ListingGroupBox;
		internal RadioButton ResistanceProfiles_Listing_TestInterpretationsRadioButton;
		internal RadioButton ResistanceProfiles_Listing_TestResultsRadioButton;
		internal GroupBox ClusterAlerts_ListingGroupBox;
		internal RadioButton ClusterAlerts_Listing_TestInterpretationsRadioButton;
		internal RadioButton ClusterAlerts_Listing_TestResultsRadioButton;
		internal GroupBox ClusterAlerts_OptionsGroupBox;
		internal GroupBox ClusterAlerts_ResistanceProfilesOptionsGroupBox;
		internal Button ClusterAlerts_EditResistanceProfilesButton;
		internal ComboBox ClusterAlerts_ResistanceProfilesComboBox;
		internal CheckBox Ris_O_MIC_PanelsCheckbox;
		internal ComboBox Ris_O_MIC_PanelsComboBox;
		internal CheckBox UseDynamicBreakpointsCheckbox;
		internal Button ConfigureDynamicBreakpointsButton;
		internal ToolTip GeneralInstructionsToolTip;
		internal GroupBox Ris_Min_MinimumNumberOfIsolatesGroupBox;
		internal CheckBox Ris_Min_EnableMinimumNumberOfIsolatesCheckbox;
		internal NumericUpDown Ris_Min_MinimumNumberOfIsolatesNumericUpDown;
		internal CheckBox Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox;
		internal NumericUpDown Ris_Min_MinimumPercentageOfIsolatesNumericUpDown;
		internal CheckedListBox Ris_RF_SummaryColumnsChecklist;

		#endregion


		#region Class-level Variables

		private const string DisplayText = "DisplayText";
		private const string Value = "Value";

		#endregion


		#region User Methods

		/// <summary>
		/// Study IsolateAlerts selects the isolate-alerts radio button, and any other study value
		/// selects create-dictionary. The listing and summary checkboxes are filled from the stored
		/// flags in both cases, so they keep their earlier values even while the dictionary option
		/// disables them.
		/// </summary>
		private void LoadBacTrackIsolateAlertsOptions()
		{
			if (Globals.Analysis.Study==AnalysisStudyTypes.IsolateAlerts)
			{
				BacTrack_RF_IsolateAlertsRadioButton.Checked = true;
			}
			else
			{
				BacTrack_RF_CreateDictionaryRadioButton.Checked = true;
			}
			BacTrack_RF_ListingCheckbox.Checked = Globals.Analysis.IsolateAlertListing;
			BacTrack_RF_SummaryCheckbox.Checked = Globals.Analysis.IsolateAlertSummary;
		}

		/// <summary>
		/// Only isolate-alerts mode needs a report format. Create-dictionary mode passes whatever
		/// the two checkboxes hold, because the save path ignores them in that mode.
		/// </summary>
		private bool ValidateBacTrackIsolateAlerts()
		{
			//IF THE ISOLATE REVIEW RADIOBUTTON IS SELECTED AND NO ISOLATE ANALYSIS IS SELECTED, THEN THAT'S AN ERROR
			if (BacTrack_RF_IsolateAlertsRadioButton.Checked == true && BacTrack_RF_ListingCheckbox.Checked == false && BacTrack_RF_SummaryCheckbox.Checked == false)
			{
				// Returning false after the message leaves the caller free to keep the form open
				// instead of saving.
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.InvalidEntry);
				return false;
			}
			return true;
		}

		/// <summary>
		/// Call this only after ValidateBacTrackIsolateAlerts has passed. Otherwise isolate-alerts
		/// mode could be saved with both listing and summary turned off.
		/// </summary>
		private void SaveBacTrackIsolateAlerts()
		{
			//1) Find out which option is selected
			if (BacTrack_RF_CreateDictionaryRadioButton.Checked == true)
			{
				// In dictionary mode the listing and summary flags are deliberately left unchanged
				// in Globals.Analysis, so switching back to isolate alerts later brings back the
				// earlier choices.
				Globals.Analysis.Study = AnalysisStudyTypes.BacTrack;
			}
			else
			{
				Globals.Analysis.Study = AnalysisStudyTypes.IsolateAlerts;
				//2) Get the report formats checked
				Globals.Analysis.IsolateAlertListing = BacTrack_RF_ListingCheckbox.Checked;
				Globals.Analysis.IsolateAlertSummary = BacTrack_RF_SummaryCheckbox.Checked;
			}
		}

		/// <summary>
		/// Because the two BacTrack radio buttons toggle each other, this single handler covers
		/// both directions. Checking create-dictionary disables the listing/summary panel and the
		/// alerts group, and checking isolate alerts unchecks this button and enables them again.
		/// </summary>
		private void BacTrack_RF_CreateDictionaryRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			// The cast assumes the handler is wired only to a RadioButton. Any other sender type
			// throws InvalidCastException.
			RadioButton radioButton = (RadioButton)sender;
			BacTrack_RF_ListingAndSummaryPanel.Enabled = !radioButton.Checked;
			BacTrack_AlertsGroupBox.Enabled = !radioButton.Checked;
		}

		/// <summary>
		/// Builds the lists that LoadClusterAlertsOptions and GetClusterAlertsSettings index into,
		/// so it must run first. Row1 holds the field names followed by the resistance profile
		/// entry. Row2 and Row3 hold the same list with NoneOptionText placed in front. That
		/// leading None entry is why Row1 positions are one less than Row2/Row3 positions for the
		/// same field.
		/// </summary>
		private void InitializeClusterAlerts()
		{
			//ADDED ROW1 SO THAT IT SHOWS FIELD NAMES INSTEAD OF NUMBERS
			InitializeFieldListComboBox(Cluster_RF_Row1);
			Cluster_RF_Row1.Items.Add(TorroTec.TorroTec_Resources.Resources.ResistanceProfile);
			// None is added before the field list so that position 0 means "no second row
			// variable". Validation and saving both rely on that position.
			Cluster_RF_Row2.Items.Add(NoneOptionText);
			InitializeFieldListComboBox(Cluster_RF_Row2);
			Cluster_RF_Row2.Items.Add(TorroTec.TorroTec_Resources.Resources.ResistanceProfile);
			Cluster_RF_Row3.Items.Add(NoneOptionText);
			InitializeFieldListComboBox(Cluster_RF_Row3);
			Cluster_RF_Row3.Items.Add(TorroTec.TorroTec_Resources.Resources.ResistanceProfile);
			// The columns list holds only date fields. Its positions are date-field ordinals, not
			// field indexes, and are converted with FindDateFieldNumberFromFieldIndex and
			// FindNthDateField.
			InitializeFieldListComboBox_DateFieldsOnly(Cluster_RF_Columns);
			InitializeDateOptionComboBox(Cluster_RF_ColumnsTimeInterval);
			InitializeResistanceProfileSelectionComboBox(ClusterAlerts_ResistanceProfilesComboBox);
		}

		/// <summary>
		/// Requires InitializeClusterAlerts to have filled the combo boxes first. Setting
		/// SelectedIndex past the end of an unfilled list throws ArgumentOutOfRangeException.
		/// </summary>
		private void LoadClusterAlertsOptions()
		{
			Cluster_RF_DailySignalsCheckbox.Checked = Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals;
			Cluster_RF_Daily_TablesCheckbox.Checked = Globals.Analysis.ClusterAlertsDetailsShowTables;
			Cluster_RF_Daily_GraphsCheckbox.Checked = Globals.Analysis.ClusterAlertsDetailsShowGraphs;
			Cluster_RF_SignalSummaryCheckbox.Checked = Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary;
			Cluster_RF_Summary_TablesCheckbox.Checked = Globals.Analysis.ClusterAlertsSummaryShowTables;
			Cluster_RF_Summary_GraphsCheckbox.Checked = Globals.Analysis.ClusterAlertsSummaryShowGraphs;
			Cluster_RF_IsolateListingCheckbox.Checked = Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates;

			// Row1 stores a 1-based field number, 0 for "default to organism", or -1 for
			// resistance profile. Example: a stored 5 selects position 4, and
			// GetClusterAlertsSettings writes back 4 + 1 = 5.
			if (Globals.Analysis.ClusterAlertsRowVariable1 == -1)
			{
				Cluster_RF_Row1.SelectedIndex = Globals.s_numLabDataFieldsWithoutAbx;		//0-based, looking for "Resistance profile", which is the last field in the list prior to adding Abx
			}
			else if (Globals.Analysis.ClusterAlertsRowVariable1 == 0)
			{   //Pick Organism
				if (OrganismFieldIndex != InvalidComboBoxIndex)
				{
					// OrganismFieldIndex follows the same 1-based numbering as the stored value,
					// so subtracting 1 gives the Row1 position.
					Cluster_RF_Row1.SelectedIndex = (OrganismFieldIndex - 1);
				}
				else if (Cluster_RF_Row1.Items.Count > 0)
				{   //Just pick the first value then
					// When no organism field exists, the first list entry is used so that Row1
					// still has a selection. GetClusterAlertsSettings calls
					// SelectedItem.ToString() and would fail without one.
					Cluster_RF_Row1.SelectedIndex = 0;
				}
			}
			else
			{
				Cluster_RF_Row1.SelectedIndex = (Globals.Analysis.ClusterAlertsRowVariable1 - 1);
			}

			if (Globals.Analysis.ClusterAlertsRowVariable2 == -1)
			{
				// The extra 1 accounts for the None entry that Row2 has at position 0 and Row1
				// lacks. This makes the Row2 resistance profile entry sit one position later than
				// Row1's.
				Cluster_RF_Row2.SelectedIndex = (Globals.s_numLabDataFieldsWithoutAbx + 1);		//0-based, looking for "Resistance profile", which is the last field in the list prior to adding Abx
			}
			else
			{
				// Row2 positions equal stored values directly, since None fills position 0. A
				// stored 0 selects None, and a stored 3 selects field number 3.
				Cluster_RF_Row2.SelectedIndex = Globals.Analysis.ClusterAlertsRowVariable2;
			}

			if (Globals.Analysis.ClusterAlertsRowVariable3 == -1)
			{
				// Same offset as Row2: Row3 also starts with a None entry.
				Cluster_RF_Row3.SelectedIndex = (Globals.s_numLabDataFieldsWithoutAbx + 1);		//0-based, looking for "Resistance profile", which is the last field in the list prior to adding Abx
			}
			else
			{
				Cluster_RF_Row3.SelectedIndex = Globals.Analysis.ClusterAlertsRowVariable3;
			}

			// A stored column value of 0 means "default to the specimen date field". Any other
			// value is a field index, converted to a 1-based date-field ordinal and then to a
			// 0-based list position.
			if (Globals.Analysis.ClusterAlertsColumnVariable == 0)
			{//Pick Spec date
				if (SpecDateFieldIndex != InvalidComboBoxIndex)
				{
					// Example: if the specimen date is the second date field in the list,
					// FindDateFieldNumberFromFieldIndex returns 2, and position 1 is selected.
					Cluster_RF_Columns.SelectedIndex = (FindDateFieldNumberFromFieldIndex(SpecDateFieldIndex) - 1);
				}
				else if (Cluster_RF_Columns.Items.Count > 0)
				{
					// When no specimen date field is found, the first date field is chosen so that
					// the column combo always has a selection for saving.
					Cluster_RF_Columns.SelectedIndex = 0;
				}
			}
			else
			{
				Cluster_RF_Columns.SelectedIndex = (FindDateFieldNumberFromFieldIndex(Globals.Analysis.ClusterAlertsColumnVariable) - 1);
			}

			// The interval is chosen by value rather than by position. This depends on
			// InitializeDateOptionComboBox having given the combo a value member that matches the
			// stored interval strings.
			Cluster_RF_ColumnsTimeInterval.SelectedValue = Globals.Analysis.ClusterAlertsColumnTimeInterval;
			// The label shows the algorithm held in the global cluster-detection options, not one
			// stored on Globals.Analysis. The enum's integer value is used as a position in
			// s_clusterDetectionAlgorithms, so every enum value must have a matching entry.
			Cluster_O_SelectedAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)Globals.s_analysisClusterDetectionOptions.AnalysisMethod];
			// The stored profile selection number is used directly as a list position in the
			// resistance profile combo.
			ClusterAlerts_ResistanceProfilesComboBox.SelectedIndex = Globals.Analysis.ClusterAlertsProfileSelectionNumber;
		}

		/// <summary>
		/// Checks run in a fixed order and stop at the first failure, so only one message shows at
		/// a time. First at least one analysis must be chosen, then each chosen analysis needs
		/// tables or graphs, then the graph restrictions apply.
		/// </summary>
		private bool ValidateClusterAlerts()
		{
			if (!Cluster_RF_DailySignalsCheckbox.Checked && !Cluster_RF_SignalSummaryCheckbox.Checked && !Cluster_RF_IsolateListingCheckbox.Checked)
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustSelectAtLeastOneClusterAlertsAnalysis);
				return false;
			}

			if (Cluster_RF_DailySignalsCheckbox.Checked && !Cluster_RF_Daily_TablesCheckbox.Checked && !Cluster_RF_Daily_GraphsCheckbox.Checked)
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustSelectAtLeastOneSubOptionTablesOrGraphs);
				return false;
			}

			if (Cluster_RF_SignalSummaryCheckbox.Checked && !Cluster_RF_Summary_TablesCheckbox.Checked && !Cluster_RF_Summary_GraphsCheckbox.Checked)
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustSelectAtLeastOneSubOptionTablesOrGraphs);
				return false;
			}

			// The graph checks read the graph checkboxes even when their parent analysis is
			// unchecked and its panel is disabled. A graph box left ticked inside a disabled panel
			// still blocks saving here.
			if (Globals.s_analysisClusterDetectionOptions.GeoFileType != 0)
			{
				//When using map files, no graphs allowed (because they're only created for variable1)
				if (Cluster_RF_Daily_GraphsCheckbox.Checked || Cluster_RF_Summary_GraphsCheckbox.Checked)
				{
					MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustDisableGraphsWhenUsingMetaFileAnalyses);
					return false;
				}
			}
			//Also no graphs are allowed if Row 2 or Row 3 variables are selected
			if (Cluster_RF_Row2.SelectedIndex > 0 || Cluster_RF_Row3.SelectedIndex > 0)
			{
				if (Cluster_RF_Daily_GraphsCheckbox.Checked || Cluster_RF_Summary_GraphsCheckbox.Checked)
				{
					MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustDisableGraphsWhenMoreThanOneRowVariableIsSelected);
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Passes the globals themselves by ref, so the settings are written straight into
		/// Globals.Analysis and Globals.s_analysisOptions. Call this only after
		/// ValidateClusterAlerts returns true.
		/// </summary>
		private void SaveClusterAlerts()
		{
			GetClusterAlertsSettings(ref Globals.Analysis, ref Globals.s_analysisOptions);
		}

		/// <summary>
		/// Shared by the save path and the options button. The save path fills the globals, and the
		/// options button fills local variables. Every combo must have a selection, because
		/// SelectedItem.ToString() and SelectedValue.ToString() throw NullReferenceException on an
		/// empty selection.
		/// </summary>
		private void GetClusterAlertsSettings(ref Analysis initialSettings, ref AnalysisOptions initialOptions)
		{
			// Setting Study here makes cluster alerts the saved study type whenever these settings
			// are collected.
			initialSettings.Study = AnalysisStudyTypes.ClusterAlerts;
			initialSettings.ClusterAlertsSelectedAnalyses.DailySignals = Cluster_RF_DailySignalsCheckbox.Checked;
			initialSettings.ClusterAlertsDetailsShowTables = Cluster_RF_Daily_TablesCheckbox.Checked;
			initialSettings.ClusterAlertsDetailsShowGraphs = Cluster_RF_Daily_GraphsCheckbox.Checked;
			initialSettings.ClusterAlertsSelectedAnalyses.Summary = Cluster_RF_SignalSummaryCheckbox.Checked;
			initialSettings.ClusterAlertsSummaryShowTables = Cluster_RF_Summary_TablesCheckbox.Checked;
			initialSettings.ClusterAlertsSummaryShowGraphs = Cluster_RF_Summary_GraphsCheckbox.Checked;
			initialSettings.ClusterAlertsSelectedAnalyses.Isolates = Cluster_RF_IsolateListingCheckbox.Checked;

			// The resistance profile entry is recognised by its display text, not by position,
			// because its position differs between Row1 and Row2/Row3. When it matches, -1 is
			// stored, which LoadClusterAlertsOptions maps back to that entry.
			if ((Cluster_RF_Row1.SelectedItem.ToString() ?? "") == (TorroTec.TorroTec_Resources.Resources.ResistanceProfile ?? ""))
			{   //Pick Resistance profile
				initialSettings.ClusterAlertsRowVariable1 = -1;
			}
			else
			{
				// Row1 has no None entry, so 1 is added to turn the 0-based position into the
				// field number. Position 0 is stored as 1, which keeps 0 free as the "default to
				// organism" value.
				initialSettings.ClusterAlertsRowVariable1 = Cluster_RF_Row1.SelectedIndex + 1;
			}

			if ((Cluster_RF_Row2.SelectedItem.ToString() ?? "") == (TorroTec.TorroTec_Resources.Resources.ResistanceProfile ?? ""))
			{   //Pick Resistance profile
				initialSettings.ClusterAlertsRowVariable2 = -1;
			}
			else
			{
				// Row2 positions are stored unchanged, so choosing None stores 0.
				initialSettings.ClusterAlertsRowVariable2 = Cluster_RF_Row2.SelectedIndex;
			}

			if ((Cluster_RF_Row3.SelectedItem.ToString() ?? "") == (TorroTec.TorroTec_Resources.Resources.ResistanceProfile ?? ""))
			{   //Pick Resistance profile
				initialSettings.ClusterAlertsRowVariable3 = -1;
			}
			else
			{
				initialSettings.ClusterAlertsRowVariable3 = Cluster_RF_Row3.SelectedIndex;
			}


			// Turns the 0-based date list position into a 1-based ordinal, then into a field
			// index. Example: position 0 asks FindNthDateField for the first date field.
			initialSettings.ClusterAlertsColumnVariable = (FindNthDateField(Cluster_RF_Columns.SelectedIndex + 1));
			initialSettings.ClusterAlertsColumnTimeInterval = Cluster_RF_ColumnsTimeInterval.SelectedValue.ToString();
			initialSettings.ClusterAlertsProfileSelectionNumber = ClusterAlerts_ResistanceProfilesComboBox.SelectedIndex;
			// The test interpretations choice for the cluster listing goes into the analysis
			// options object rather than the analysis settings.
			initialOptions.LineListTestInterpretations = ClusterAlerts_Listing_TestInterpretationsRadioButton.Checked;
		}

		/// <summary>
		/// Mirrors the daily-signals checkbox onto its tables/graphs panel. The checkboxes in a
		/// disabled panel keep their state and are still saved by GetClusterAlertsSettings.
		/// </summary>
		private void Cluster_RF_DailySignalsCheckbox_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox checkBox = (CheckBox)sender;
			if (checkBox.Checked) Cluster_RF_DailyPanel.Enabled = true;
			else Cluster_RF_DailyPanel.Enabled = false;
		}

		/// <summary>
		/// Same pattern for the signal summary. The summary tables/graphs values stay stored while
		/// the panel is disabled.
		/// </summary>
		private void Cluster_RF_SignalSummaryCheckbox_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox checkBox = (CheckBox)sender;
			if (checkBox.Checked) Cluster_RF_SummaryPanel.Enabled = true;
			else Cluster_RF_SummaryPanel.Enabled = false;
		}

		/// <summary>
		/// Collects the current, unsaved control values so the options form opens with the study
		/// and row variables now shown on screen. It then updates the algorithm label from the
		/// method the options form returns.
		/// </summary>
		private void Cluster_O_OptionsButton_Click(object sender, EventArgs e)
		{
			// Local references are filled through ref, so GetClusterAlertsSettings can run before
			// validation and without being a full save.
			Analysis initialSettings = Globals.Analysis;
			AnalysisOptions initialOptions = Globals.s_analysisOptions;
			GetClusterAlertsSettings(ref initialSettings, ref initialOptions);
			ClusterAnalysisMethod initialAnalysis;
			initialAnalysis = LoadClusterAlertsOptionsForm(initialSettings.Study, initialSettings.ClusterAlertsRowVariable1, initialSettings.ClusterAlertsRowVariable2, initialSettings.ClusterAlertsRowVariable3);
			// The returned method indexes s_clusterDetectionAlgorithms the same way
			// LoadClusterAlertsOptions does, so the label reflects the choice just made instead of
			// the stored one.
			Cluster_O_SelectedAlgorithmLabel.Text = Globals.s_clusterDetectionAlgorithms[(int)initialAnalysis];
		}
		#endregion
	}
}
