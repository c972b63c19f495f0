/*
 * Moves the analysis-selection form's RIS, susceptibility-summary and scatterplot settings between
 * the form's controls and the shared Globals.Analysis and Globals.s_analysisOptions objects. The
 * form calls ValidateRis before SaveRisAndTestSummary, and that save writes one of two study types
 * depending on which mode radio button is checked. LoadScatterplotOptions and SaveScatterplot
 * convert between the 1-based antibiotic numbers kept in Globals and the 0-based combo indexes.
 * The CheckedChanged handlers keep panels and combos enabled or visible in step with their
 * controlling radio buttons and checkboxes. The Initialize methods fill the quality-control strain
 * and MIC panel combos.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO
{
    public partial class AnalysisSelection : FormTemplate
    {
        #region Private Methods

        /// <summary>
        /// Returns false and shows a message for the first rule that fails, so the user sees at
        /// most one message per call. The rules are checked in order: output type, then summary
        /// statistics, then antibiotics.
        /// </summary>
        private bool ValidateRis()
        {
            bool success;

            // Only the tables and graphs checkboxes of the active mode count. The inactive mode's
            // checkboxes can stay checked without affecting the result.
            if (Ris_RF_RisAndTestMeasurementsRadioButton.Checked)
                success = Ris_RF_RisTablesCheckbox.Checked | Ris_RF_RisGraphsCheckbox.Checked;
            else
                success = Ris_RF_SummaryTablesCheckbox.Checked | Ris_RF_SummaryGraphsCheckbox.Checked;

            if (success)
            {
                // In summary mode at least one column statistic must be ticked. RIS mode skips
                // this check.
                if (Ris_RF_SummaryRadioButton.Checked)
                {
                    success = Ris_RF_SummaryColumnsChecklist.CheckedItems.Count > 0;

                    if (!success)
                        MessageBox.Show(TorroTec_Resources.Resources.YouMustSelectAtLeastOneSummaryStatistic);
                }

                if (success)
                {
                    // Passes when all antibiotics are chosen, or when a selection was made and
                    // HistogramAntibiotics holds more than one element. A one-element array fails
                    // here, the same case the browse button turns back into "all antibiotics".
                    success = Ris_Abx_AllAntibioticsRadioButton.Checked || (Ris_Abx_SelectAntibioticsRadioButton.Checked && Globals.Analysis.HistogramAntibiotics.Length > 1);

                    if (!success)
                        MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotSelectedAnyAntibiotics);
                }
            }
            else
                MessageBox.Show(TorroTec_Resources.Resources.YouMustSelectAtLeastOneSubOptionTablesOrGraphs);

            return success;
        }

        private void SaveRisAndTestSummary()
        {
            // The mode radio button decides which set of Globals fields is written and which study
            // type is recorded. Fields for the other mode keep their earlier values.
            if (Ris_RF_RisAndTestMeasurementsRadioButton.Checked)
            {
                Globals.Analysis.Study = AnalysisStudyTypes.RIS;
                // Row variables are stored as combo SelectedIndex values. SelectedValue.ToString()
                // on the time-interval combos throws if a combo has no selection, so each one must
                // hold a value before saving.
                Globals.Analysis.RisRowVariable1 = Ris_RF_RisRow2.SelectedIndex;
                Globals.Analysis.RisRowTimeInterval1 = Ris_RF_RisRow2TimeInterval.SelectedValue.ToString();
                Globals.Analysis.RisRowVariable2 = Ris_RF_Row3.SelectedIndex;
                Globals.Analysis.RisRowTimeInterval2 = Ris_RF_RisRow3TimeInterval.SelectedValue.ToString();
                Globals.Analysis.RisRowVariable3 = Ris_RF_RisRow4.SelectedIndex;
                Globals.Analysis.RisRowTimeInterval3 = Ris_RF_RisRow4TimeInterval.SelectedValue.ToString();
                Globals.Analysis.RisShowTables = Ris_RF_RisTablesCheckbox.Checked;
                Globals.Analysis.RisShowGraphs = Ris_RF_RisGraphsCheckbox.Checked;
            }
            else
            {
                Globals.Analysis.Study = AnalysisStudyTypes.SusceptibilitySummary;
                // In summary mode the first row is fixed to the organism field taken from the lab
                // data fields, not to a user choice.
                Globals.Analysis.RisSummaryRowVariable1 = modAnalysisRoutines.MacroAnalyses.GetOrganismFieldNumber(Globals.s_labDataFields);
                Globals.Analysis.RisSummaryRowVariable2 = Ris_RF_SummaryRow2.SelectedIndex;
                Globals.Analysis.RisSummaryRowTimeInterval2 = Ris_RF_SummaryRow2TimeInterval.SelectedValue.ToString();
                Globals.Analysis.RisSummaryRowVariable3 = Ris_RF_SummaryRow3.SelectedIndex;
                Globals.Analysis.RisSummaryRowTimeInterval3 = Ris_RF_SummaryRow3TimeInterval.SelectedValue.ToString();

                // Cleared first so that repeated saves replace the list instead of appending to
                // it.
                Globals.Analysis.RisSummaryColumnVariables.Clear();
                // The foreach cast needs every checked item to be a Tuple<string,
                // SusceptibilitySummaryTypes>; any other item type throws InvalidCastException.
                // Only the enum part is kept.
                foreach (Tuple<string, SusceptibilitySummaryTypes> item in Ris_RF_SummaryColumnsChecklist.CheckedItems)
                {
                    Globals.Analysis.RisSummaryColumnVariables.Add(item.Item2);
                }

                Globals.Analysis.RisSummaryShowTables = Ris_RF_SummaryTablesCheckbox.Checked;
                Globals.Analysis.RisSummaryShowGraphs = Ris_RF_SummaryGraphsCheckbox.Checked;
            }

            Globals.Analysis.AllAntibiotics = Ris_Abx_AllAntibioticsRadioButton.Checked;

            Globals.s_analysisOptions.RISCounts = Ris_O_NumberOfIsolatesRadioButton.Checked;
            // The low disk value is fixed at 4. The high value falls back to -1 when the combo has
            // no value.
            Globals.s_analysisOptions.LowDiskValue = 4;
            Globals.s_analysisOptions.HighDiskValue = DatabaseHelper.NullSafeInt(Ris_O_HighDiskValueComboBox.SelectedValue, -1);

            // Swaps the two values so that low never exceeds high. For example, an empty high
            // combo gives low 4 and high -1, which become low -1 and high 4.
            if (Globals.s_analysisOptions.LowDiskValue > Globals.s_analysisOptions.HighDiskValue)
                (Globals.s_analysisOptions.HighDiskValue, Globals.s_analysisOptions.LowDiskValue) = (Globals.s_analysisOptions.LowDiskValue, Globals.s_analysisOptions.HighDiskValue);

            Globals.s_analysisOptions.LowMicValue = DatabaseHelper.NullSafeSingle(Ris_O_LowMicValueComboBox.SelectedValue);
            Globals.s_analysisOptions.HighMicValue = DatabaseHelper.NullSafeSingle(Ris_O_HighMicValueComboBox.SelectedValue);

            // Applies the same ordering to the MIC bounds, so picking them in reverse order still
            // gives a valid range.
            if (Globals.s_analysisOptions.LowMicValue > Globals.s_analysisOptions.HighMicValue)
                (Globals.s_analysisOptions.HighMicValue, Globals.s_analysisOptions.LowMicValue) = (Globals.s_analysisOptions.LowMicValue, Globals.s_analysisOptions.HighMicValue);

            Globals.s_analysisOptions.HistogramQCLines = Ris_O_QualityControlRadioButton.Checked;
            // Reads the Item2 key that InitializeQCRangeComboBox bound as ValueMember, not the
            // displayed text.
            Globals.s_analysisOptions.HistogramQCStrain = DatabaseHelper.NullSafeString(Ris_O_QualityControlStrainComboBox.SelectedValue);
            Globals.s_analysisOptions.HistogramEnableMICPanels = Ris_O_MIC_PanelsCheckbox.Checked;
            // MIC panel items are plain strings, so SelectedItem is read directly.
            Globals.s_analysisOptions.HistogramMICPanel = DatabaseHelper.NullSafeString(Ris_O_MIC_PanelsComboBox.SelectedItem);
            Globals.s_analysisOptions.HistogramShowLegend = Ris_O_DisplayHistogramLegendCheckbox.Checked;

            Globals.s_analysisOptions.RIS_EnableMinimumNumberOfIsolates = Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Checked;
            Globals.s_analysisOptions.RIS_MinimumNumberOfIsolates = Convert.ToInt32(Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Value);

            Globals.s_analysisOptions.RIS_EnableMinimumPercentageOfIsolates = Ris_Min_EnableMinimumPercentageOfIsolatesCheckbox.Checked;
            Globals.s_analysisOptions.RIS_MinimumPercentageOfIsolates = Convert.ToInt32(Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Value);
        }

        /// <summary>
        /// Each mode radio button has its own handler that copies its Checked state to its panels.
        /// Switching modes fires both handlers, so one panel set is shown and the other is hidden.
        /// </summary>
        private void Ris_RF_RisAndTestMeasurementsRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton w = ((RadioButton)sender);

            Ris_RF_RisTablesAndGraphsPanel.Enabled = w.Checked;
            Ris_RF_RisAndTestMeasurementsPanel.Visible = w.Checked;
        }

        private void Ris_RF_SummaryRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton w = ((RadioButton)sender);

            Ris_RF_SummaryTablesAndGraphsPanel.Enabled = w.Checked;
            Ris_RF_SummaryPanel.Visible = w.Checked;
        }

        private void Ris_Abx_AllAntibioticsRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton w = ((RadioButton)sender);
            // Browsing is only possible while a specific-antibiotic selection is active.
            Ris_Abx_BrowseAbxButton.Enabled = !w.Checked;
        }

        private void Ris_Abx_BrowseAbxButton_Click(object sender, EventArgs e)
        {
            LoadAbxSelectionForm();

            // UBound of 0 means the array has exactly one element, which the code treats as "no
            // selection" and so reverts to all antibiotics. Setting either radio button also runs
            // its CheckedChanged handler, which updates the browse button.
            if (Information.UBound(Globals.Analysis.HistogramAntibiotics, 1) == 0)
                Ris_Abx_AllAntibioticsRadioButton.Checked = true;
            else
                Ris_Abx_SelectAntibioticsRadioButton.Checked = true;
        }

        private void Ris_O_QualityControlRadioButton_CheckedChanged(object s, EventArgs e)
        {
            RadioButton w = ((RadioButton)s);
            Ris_O_QualityControlStrainComboBox.Enabled = w.Checked;
        }

        private void Ris_O_MIC_PanelsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            CheckBox w = ((CheckBox)sender);
            Ris_O_MIC_PanelsComboBox.Enabled = w.Checked;
        }

        private void InitializeQCRangeComboBox()
        {
            // Item1 and Item2 are the Tuple property names, so the combo displays the label and
            // its SelectedValue returns the lowercase key.
            Ris_O_QualityControlStrainComboBox.DisplayMember = "Item1";
            Ris_O_QualityControlStrainComboBox.ValueMember = "Item2";

            var QCStrainComboBoxItems = new List<Tuple<string, string>> {
                new ("ATCC 22019  (cpa)", "atcc22019"),
                new ("ATCC 24433  (cal)", "atcc24433"),
                new ("ATCC 25285  (bfr)", "atcc25285"),
                new ("ATCC 25922  (eco)", "atcc25922"),
                new ("ATCC 25923  (sau)", "atcc25923"),
                new ("ATCC 27853  (pae)", "atcc27853"),
                new ("ATCC 29212  (efa)", "atcc29212"),
                new ("ATCC 29213  (sau)", "atcc29213"),
                new ("ATCC 29741  (bth)", "atcc29741"),
                new ("ATCC 33186  (efa)", "atcc33186"),
                new ("ATCC 33560  (caj)", "atcc33560"),
                new ("ATCC 35218  (eco)", "atcc35218"),
                new ("ATCC 43055  (ele)", "atcc43055"),
                new ("ATCC 43504  (hpy)", "atcc43504"),
                new ("ATCC 49226  (ngo)", "atcc49226"),
                new ("ATCC 49247  (hin)", "atcc49247"),
                new ("ATCC 49619  (spn)", "atcc49619"),
                new ("ATCC 49766  (hin)", "atcc49766"),
                new ("ATCC 6258  (ckr)", "atcc6258"),
                new ("ATCC 750  (ctr)", "atcc750"),
                new ("ATCC 90018  (cpa)", "atcc90018"),
                new ("ATCC 90028  (cal)", "atcc90028"),
                new ("NCTC 10418  (eco)", "nctc10418"),
                new ("NCTC 10662  (pae)", "nctc10662"),
                new ("NCTC 11931  (hin)", "nctc11931"),
                new ("NCTC 6571  (bsa)", "nctc6571"),
            };

            // The data source is assigned after the member names are set, so binding picks them
            // up.
            Ris_O_QualityControlStrainComboBox.DataSource = QCStrainComboBoxItems;
        }

        private void InitializeMIC_PanelsComboBox()
        {
            // The HashSet removes panel names that repeat across rows of s_micPanelsTable. Null
            // cells come through NullSafeString.
            var panelSet = new HashSet<string>();
            int i;

            for (i = 0; i <= Globals.s_micPanelsTable.Rows.Count - 1; i++)
                panelSet.Add(DatabaseHelper.NullSafeString(Globals.s_micPanelsTable.Rows[i][CodeLookup.MIC_PanelsColumns.Panel.ColumnName]));

            // Sorted with the default string comparer and added as objects, because Items.AddRange
            // takes object[].
            Ris_O_MIC_PanelsComboBox.Items.AddRange(panelSet.OrderBy(p => p).Select(p => (object)p).ToArray());
        }

        private void InitializeScatterplot()
        {
            // Both axis combos are filled the same way, so an index means the same antibiotic on
            // either axis.
            InitializeAntibioticComboBox(Scatterplot_Abx_XAxisDrug);
            InitializeAntibioticComboBox(Scatterplot_Abx_YAxisDrug);
        }

        private void LoadScatterplotOptions()
        {
            // The stored flag picks one of two radio buttons. Setting one unchecks its partner in
            // the same group.
            if (Globals.Analysis.ScatterPlotQualitative)
                Scatterplot_RF_TestInterpretationsRadioButton.Checked = true;
            else
                Scatterplot_RF_TestMeasurementsRadioButton.Checked = true;

            // XAxisAntibioticNum is 1-based. For example, 3 selects index 2. Values of 0 or beyond
            // the item count fall back to the first item, or leave the combo alone if it is empty.
            if (Globals.Analysis.XAxisAntibioticNum > 0 && Globals.Analysis.XAxisAntibioticNum <= Scatterplot_Abx_XAxisDrug.Items.Count)
                Scatterplot_Abx_XAxisDrug.SelectedIndex = Globals.Analysis.XAxisAntibioticNum - 1;
            else if (Scatterplot_Abx_XAxisDrug.Items.Count > 0)
                Scatterplot_Abx_XAxisDrug.SelectedIndex = 0;

            if (Globals.Analysis.YAxisAntibioticNum > 0 && Globals.Analysis.YAxisAntibioticNum <= Scatterplot_Abx_YAxisDrug.Items.Count)
                Scatterplot_Abx_YAxisDrug.SelectedIndex = Globals.Analysis.YAxisAntibioticNum - 1;
            else if (Scatterplot_Abx_YAxisDrug.Items.Count > 0)
                Scatterplot_Abx_YAxisDrug.SelectedIndex = 0;

            Scatterplot_O_NumberOfIsolatesRadioButton.Checked = Globals.s_analysisOptions.ScatterPlotCounts;
            Scatterplot_O_IncludeRegressionLineCheckbox.Checked = Globals.s_analysisOptions.RegressionLine;
        }

        private void SaveScatterplot()
        {
            Globals.Analysis.ScatterPlotQualitative = Scatterplot_RF_TestInterpretationsRadioButton.Checked;
            // Converts back to 1-based numbers. An empty combo gives SelectedIndex -1, which is
            // stored as 0.
            Globals.Analysis.XAxisAntibioticNum = Scatterplot_Abx_XAxisDrug.SelectedIndex + 1;
            Globals.Analysis.YAxisAntibioticNum = Scatterplot_Abx_YAxisDrug.SelectedIndex + 1;

            // The 1-based numbers index s_labDrugs directly. Matching test methods on the two
            // drugs pick the same-method scatterplot study; otherwise the different-method study
            // is used.
            if (Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod == Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod)
                Globals.Analysis.Study = AnalysisStudyTypes.ScatterplotSameTestMethod;
            else
                Globals.Analysis.Study = AnalysisStudyTypes.ScatterplotDifferentTestMethod;

            Globals.s_analysisOptions.ScatterPlotCounts = Scatterplot_O_NumberOfIsolatesRadioButton.Checked;
            Globals.s_analysisOptions.RegressionLine = Scatterplot_O_IncludeRegressionLineCheckbox.Checked;
        }

        #endregion

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // "is object" is a null test, so designer components are disposed only when they
                // exist and only on an explicit dispose.
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Kept in finally so that base disposal runs even if disposing the components
                // throws.
                base.Dispose(disposing);
            }
        }
    }
}
