using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// What the other pieces of AnalysisSelection use and no piece declares: the constructor, the
    /// field and time-interval lists, the Load handler and the controls the designer creates
    /// under their "_" names.
    /// </summary>
    public partial class AnalysisSelection : FormTemplate
    {
        internal ComboBox Ris_O_QualityControlStrainComboBox => _Ris_O_QualityControlStrainComboBox;
        internal RadioButton Ris_O_BreakpointsRadioButton => _Ris_O_BreakpointsRadioButton;
        internal RadioButton Ris_O_QualityControlRadioButton => _Ris_O_QualityControlRadioButton;
        internal RadioButton ResistanceProfiles_IG_GroupWithSusceptibleRadioButton => _ResistanceProfiles_IG_GroupWithSusceptibleRadioButton;
        internal RadioButton ResistanceProfiles_IG_GroupWithResistantRadioButton => _ResistanceProfiles_IG_GroupWithResistantRadioButton;

        private static string NoneOptionText => "(" + Resources.None + ")";

        // Combo boxes whose first entry is NoneOptionText, so their field positions are one further down.
        private static readonly HashSet<string> ComboBoxesWithNoneOption = new HashSet<string>
        {
            "IsolateListingSummary_RF_Row2", "IsolateListingSummary_RF_Row3", "IsolateListingColumnsVariable",
            "ResistanceProfiles_RF_Row2", "ResistanceProfiles_RF_Row3", "Ris_RF_RisRow2", "Ris_RF_Row3", "Ris_RF_RisRow4",
            "Ris_RF_SummaryRow2", "Ris_RF_SummaryRow3", "Cluster_RF_Row2", "Cluster_RF_Row3"
        };

        // Counts the CheckedChanged events still to ignore while the three result-format buttons follow each other.
        private int BlockTestResultsOrInterpEvents;

        /// <summary>1-based position in s_labDataFields of the organism field, or InvalidComboBoxIndex.</summary>
        private static int OrganismFieldIndex => FindLabDataField(CommonFields.Microbiology.Organism);

        /// <summary>1-based position in s_labDataFields of the specimen date field, or InvalidComboBoxIndex.</summary>
        private static int SpecDateFieldIndex => FindLabDataField(CommonFields.Specimen.SpecimenDate);

        public AnalysisSelection()
        {
            InitializeComponent();
        }

        private static int FindLabDataField(string databaseName)
        {
            for (int i = 1; i <= Globals.s_numLabDataFieldsWithoutAbx; i++)
            {
                if ((Globals.s_labDataFields[i].dbName ?? "") == databaseName)
                    return i;
            }

            return InvalidComboBoxIndex;
        }

        /// <summary>
        /// Adds the laboratory's data fields (antibiotics excluded), field 1 first, so a field's
        /// position in the list is its index in s_labDataFields less one (or the same index after
        /// a leading "None").
        /// </summary>
        private void InitializeFieldListComboBox(ComboBox comboBox)
        {
            for (int i = 1; i <= Globals.s_numLabDataFieldsWithoutAbx; i++)
                _ = comboBox.Items.Add(DynamicTranslator.DataField(Globals.s_labDataFields[i].Description));
        }

        /// <summary>
        /// Time intervals of a date field; the values are the short forms the analysis reads
        /// ("d", "w", "m", "q", "yyyy"). Each box gets a list of its own, so they do not move together.
        /// </summary>
        private void InitializeDateOptionComboBox(ComboBox comboBox)
        {
            comboBox.DisplayMember = "Item1";
            comboBox.ValueMember = "Item2";
            comboBox.DataSource = new List<Tuple<string, string>>
            {
                new Tuple<string, string>(Resources.Day, "d"),
                new Tuple<string, string>(Resources.Week, "w"),
                new Tuple<string, string>(Resources.Month, "m"),
                new Tuple<string, string>(Resources.Quarter, "q"),
                new Tuple<string, string>(Resources.Year, "yyyy")
            };
            comboBox.SelectedValue = "m";
        }

        /// <summary>
        /// Fills every tab and shows the current analysis settings, opening the tab of the
        /// current study.
        /// </summary>
        private void LoadFormSettings(object sender, EventArgs e)
        {
            InitializeIsolateListingAndSummary();
            InitializeRisAndTestMeasurements();
            InitializeRisSummary();
            InitializeScatterplot();
            InitializeResistanceProfiles();
            InitializeClusterAlerts();

            LoadIsolateListingAndSummaryOptions();
            LoadRisOptions();
            LoadRisSummaryOptions();
            LoadScatterplotOptions();
            LoadResistanceProfilesOptions();
            LoadBacTrackIsolateAlertsOptions();
            LoadClusterAlertsOptions();

            UseDynamicBreakpointsCheckbox.Checked = Globals.s_analysisOptions.UseDynamicBreakpoints;
            ConfigureDynamicBreakpointsButton.Enabled = UseDynamicBreakpointsCheckbox.Checked;

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                case AnalysisStudyTypes.SusceptibilitySummary:
                    TabContainer.SelectTab(RisTab);
                    break;
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    TabContainer.SelectTab(ScatterplotTab);
                    break;
                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.ResistanceProfileDistributions:
                    TabContainer.SelectTab(ResistanceProfilesTab);
                    break;
                case AnalysisStudyTypes.IsolateAlerts:
                case AnalysisStudyTypes.BacTrack:
                    TabContainer.SelectTab(BacTrack_IsolateAlertsTab);
                    break;
                case AnalysisStudyTypes.ClusterAlerts:
                    TabContainer.SelectTab(ClusterAlertsTab);
                    break;
                default:
                    TabContainer.SelectTab(IsolateListingAndSummaryTab);
                    break;
            }

            Text = string.Format("{0} - {1}", Resources.AnalysisSelection, TabContainer.SelectedTab.Text);
        }
    }
}
