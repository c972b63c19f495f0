/*
 * Shows the saved analysis options in a dialog and writes the user's changes back into
 * Globals.s_analysisOptions. GetAnalysisOptions fills the lists and then sets each control from
 * the options. The radio-button handlers copy their pairs into the global as soon as a choice
 * changes. The checkboxes, the text box, the combo boxes and the ranges are copied only in the
 * FormClosed handler. Loading and saving both go through QCStrainCode to match a shown strain with
 * its saved code. The disk range is stored two below the value shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Analysis options (test interpretations, %RIS and histograms, resistance profiles,
    /// scatterplot, isolate listing). Twin of the old frmAnalysisOptions: the choices go to
    /// Globals.s_analysisOptions as the radio buttons change and when the form closes.
    /// </summary>
    public partial class AnalysisSubOptions : FormTemplate
    {
        /// <summary>
        /// Passed to the shared error handler together with the failing method's name.
        /// </summary>
        private const string ModuleName = "AnalysisSubOptions";

        // Shown as "ATCC 25922  (eco)"; saved lower case without blanks up to the bracket ("atcc25922").
        private static readonly string[] s_qcStrains =
        {
            "ATCC 22019  (cpa)", "ATCC 24433  (cal)", "ATCC 25285  (bfr)", "ATCC 25922  (eco)", "ATCC 25923  (sau)",
            "ATCC 27853  (pae)", "ATCC 29212  (efa)", "ATCC 29213  (sau)", "ATCC 29741  (bth)", "ATCC 33186  (efa)",
            "ATCC 33560  (caj)", "ATCC 35218  (eco)", "ATCC 43055  (ele)", "ATCC 43504  (hpy)", "ATCC 49226  (ngo)",
            "ATCC 49247  (hin)", "ATCC 49619  (spn)", "ATCC 49766  (hin)", "ATCC 6258  (ckr)", "ATCC 750  (ctr)",
            "ATCC 90018  (cpa)", "ATCC 90028  (cal)", "NCTC 10418  (eco)", "NCTC 10662  (pae)", "NCTC 11931  (hin)",
            "NCTC 6571  (bsa)"
        };

        /// <summary>
        /// True only while GetAnalysisOptions runs, so a call made during that time returns at
        /// once; the finally block clears it even after an error.
        /// </summary>
        private bool _loading;

        public AnalysisSubOptions()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the lists and shows the current analysis options.
        /// </summary>
        public void GetAnalysisOptions()
        {
            if (_loading)
                return;

            _loading = true;
            try
            {
                float lowMic = 0.002f, highMic = 2048.0f;
                modAnalysisRoutines.DefineAcceptableMicValues(ref lowMic, ref highMic);

                QCStrainsComboBox.Items.AddRange(s_qcStrains);
                QCStrainsComboBox.SelectedIndex = 2;

                MethodPriorityComboBox.Items.Add(Resources.Etest + " > " + Resources.MIC + " > " + Resources.Disk);
                MethodPriorityComboBox.Items.Add(Resources.Etest + " > " + Resources.Disk + " > " + Resources.MIC);
                MethodPriorityComboBox.Items.Add(Resources.MIC + " > " + Resources.Etest + " > " + Resources.Disk);
                MethodPriorityComboBox.Items.Add(Resources.MIC + " > " + Resources.Disk + " > " + Resources.Etest);
                MethodPriorityComboBox.Items.Add(Resources.Disk + " > " + Resources.Etest + " > " + Resources.MIC);
                MethodPriorityComboBox.Items.Add(Resources.Disk + " > " + Resources.MIC + " > " + Resources.Etest);

                // The low disk list offers only 6 and is disabled, so its value is not picked by
                // the user.
                LowDiskComboBox.Items.Add("6");
                LowDiskComboBox.Enabled = false;
                // Fills the high disk list with odd values from 7 to 81, which is 38 entries.
                for (int diskValue = 7; diskValue <= 81; diskValue += 2)
                    HighDiskComboBox.Items.Add(diskValue.ToString());

                // Takes every second entry of s_micUsualValues, starting at index 3 and stopping
                // one short of the upper bound, into both MIC lists; with an upper bound of 10
                // that is indexes 3, 5, 7 and 9.
                for (int micIndex = 3; micIndex <= Information.UBound(Globals.s_micUsualValues) - 1; micIndex += 2)
                {
                    LowMicComboBox.Items.Add(Globals.s_micUsualValues[micIndex].Trim());
                    HighMicComboBox.Items.Add(Globals.s_micUsualValues[micIndex].Trim());
                }

                var options = Globals.s_analysisOptions;
                UseExpertInterpretationsCheckbox.Checked = options.UseExpertInterpretations;
                (options.LineListTestInterpretations ? LineListInterpretationsRadioButton : LineListResultsRadioButton).Checked = true;
                EncryptPatientInfoCheckbox.Checked = options.EncryptPatientInfo;
                (options.LineListSummaryByIsolate ? LineListByIsolateRadioButton : LineListByPatientRadioButton).Checked = true;
                (options.RISCounts ? RisCountsRadioButton : RisPercentRadioButton).Checked = true;
                (options.HistogramQCLines ? HistogramQCLinesRadioButton : HistogramBreakpointLinesRadioButton).Checked = true;
                (options.DoNotRoundHalfDilutions ? HalfDilutionsNoRoundRadioButton : HalfDilutionsRoundRadioButton).Checked = true;

                CombineMethodsCheckbox.Checked = options.CombineTestMethods;
                // The index is the priority's position among the six orders added above, so the
                // stored value must lie in 0 to 5; a value outside that range throws and goes to
                // the catch block, and the controls after it keep their defaults.
                MethodPriorityComboBox.SelectedIndex = options.CombineTestMethodsPriority;
                // Set here as well as in the checkbox handler, so the list's look matches the
                // loaded state before any click.
                SetEnabledLook(MethodPriorityComboBox, CombineMethodsCheckbox.Checked);

                // Shown as the saved value plus two, and the FormClosed handler subtracts two
                // again, so a saved 4 shows as 6 and is saved back as 4.
                LowDiskComboBox.Text = (options.LowDiskValue + 2).ToString();
                HighDiskComboBox.Text = options.HighDiskValue.ToString();
                // Saved MIC values are matched to the first list entry at or near them, not by
                // exact text.
                SelectFirstMicAtLeast(LowMicComboBox, options.LowMicValue);
                SelectFirstMicAtLeast(HighMicComboBox, options.HighMicValue);

                (options.ScatterPlotCounts ? ScatterplotCountsRadioButton : ScatterplotPercentRadioButton).Checked = true;
                RegressionLineCheckbox.Checked = options.RegressionLine;
                (options.ProfilesOmitWithMissingAbx ? ProfilesOmitRadioButton : ProfilesIncludeAllRadioButton).Checked = true;
                NumMissingAbxInProfileTextBox.Text = options.ProfilesOmitNumMissingAbx.ToString();
                (options.ProfileIntWithSusc ? ProfileIntWithSuscRadioButton : ProfileIntWithResRadioButton).Checked = true;
                (options.ProfileSummaryByIsolate ? ProfileByIsolateRadioButton : ProfileByPatientRadioButton).Checked = true;

                // Strains are matched by their code rather than by their shown text; an unknown
                // code selects the fourth entry.
                int strainIndex = Array.FindIndex(s_qcStrains, s => QCStrainCode(s) == options.HistogramQCStrain);
                QCStrainsComboBox.SelectedIndex = strainIndex >= 0 ? strainIndex : 3;
            }
            catch (Exception ex)
            {
                var cancelled = false;
                // Any error goes to the shared handler, and the controls set before it keep their
                // values.
                modMiscellaneous.SystemErrorHandler(ex, "GetAnalysisOptions", ModuleName, false, ref cancelled);
            }
            finally
            {
                _loading = false;
            }
        }

        /// <summary>"ATCC 25922  (eco)" becomes "atcc25922".</summary>
        private static string QCStrainCode(string strainText)
        {
            // Without an opening bracket the whole text is used, so text that lacks one still
            // gives a code.
            int bracket = strainText.IndexOf('(');
            return strainText.Substring(0, bracket < 0 ? strainText.Length : bracket).Trim().ToLower().Replace(" ", "");
        }

        // The first value of the list that reaches 95% of the saved one is selected.
        private static void SelectFirstMicAtLeast(ComboBox comboBox, float micValue)
        {
            // With a saved 0.25 the threshold is 0.2375, and an entry "0.25" is selected; if no
            // entry reaches the threshold, the selection is left as it was.
            for (int i = 0; i < comboBox.Items.Count; i++)
            {
                // Conversion.Val reads the number at the start of the entry's text.
                if (micValue * 0.95 <= Conversion.Val(comboBox.Items[i].ToString()))
                {
                    comboBox.SelectedIndex = i;
                    return;
                }
            }
        }

        private static void SetEnabledLook(ComboBox comboBox, bool enabled)
        {
            comboBox.Enabled = enabled;
            // Besides Enabled, switches the background between the window and control system
            // colours.
            comboBox.BackColor = enabled ? SystemColors.Window : SystemColors.Control;
        }

        private void AnalysisSubOptions_Load(object sender, EventArgs e)
        {
            // Built from resources at load, so the label follows the current language.
            HalfDilutionsLabel.Text = Resources.MIC + " / " + Resources.Etest + " - " + Resources.InterpretationOfHalfDilutions;
            // Only one breakpoint choice is offered, and it is selected at once.
            AnalysisBreakpointsComboBox.Items.Add("Current breakpoints");
            AnalysisBreakpointsComboBox.SelectedIndex = 0;
        }

        private void CombineMethodsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // Only the list's state changes here; the checkbox and the chosen priority are saved
            // when the form closes.
            SetEnabledLook(MethodPriorityComboBox, CombineMethodsCheckbox.Checked);
        }

        private void HistogramLinesRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // This option is written as soon as the choice changes, and the strain list can be
            // used only while QC lines are chosen.
            Globals.s_analysisOptions.HistogramQCLines = HistogramQCLinesRadioButton.Checked;
            SetEnabledLook(QCStrainsComboBox, HistogramQCLinesRadioButton.Checked);
        }

        // The paired radio buttons write their option at once, as the old form did.
        private void OptionRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // The ref local writes straight into the global field, so the changes reach it even if
            // the options type is a value type.
            ref var options = ref Globals.s_analysisOptions;
            // Every pair is rewritten from the current checks, whichever button raised the event,
            // so one handler serves all eight pairs and the order of the events does not matter.
            options.DoNotRoundHalfDilutions = HalfDilutionsNoRoundRadioButton.Checked;
            options.LineListTestInterpretations = LineListInterpretationsRadioButton.Checked;
            options.LineListSummaryByIsolate = LineListByIsolateRadioButton.Checked;
            options.ProfileIntWithSusc = ProfileIntWithSuscRadioButton.Checked;
            options.ProfileSummaryByIsolate = ProfileByIsolateRadioButton.Checked;
            options.ProfilesOmitWithMissingAbx = ProfilesOmitRadioButton.Checked;
            options.RISCounts = RisCountsRadioButton.Checked;
            options.ScatterPlotCounts = ScatterplotCountsRadioButton.Checked;
        }

        private void NumMissingAbxInProfileTextBox_Enter(object sender, EventArgs e)
        {
            // Selects the whole text on entry, so typing replaces the number.
            NumMissingAbxInProfileTextBox.SelectionStart = 0;
            NumMissingAbxInProfileTextBox.SelectionLength = NumMissingAbxInProfileTextBox.Text.Length;
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Closing raises FormClosed, where the remaining options are saved.
            Close();
        }

        private void AnalysisSubOptions_FormClosed(object sender, FormClosedEventArgs e)
        {
            ref var options = ref Globals.s_analysisOptions;
            options.UseExpertInterpretations = UseExpertInterpretationsCheckbox.Checked;
            // Val gives 0 for text that does not start with a number, and the result is cast to
            // short.
            options.ProfilesOmitNumMissingAbx = (short)Conversion.Val(NumMissingAbxInProfileTextBox.Text);
            options.EncryptPatientInfo = EncryptPatientInfoCheckbox.Checked;
            options.RegressionLine = RegressionLineCheckbox.Checked;
            // Saved in code form, the same form that loading compares against.
            options.HistogramQCStrain = QCStrainCode(QCStrainsComboBox.Text);
            options.CombineTestMethods = CombineMethodsCheckbox.Checked;
            options.CombineTestMethodsPriority = MethodPriorityComboBox.SelectedIndex;

            // Reverses the plus two used when loading.
            options.LowDiskValue = (int)(Conversion.Val(LowDiskComboBox.Text) - 2);
            options.HighDiskValue = (int)Conversion.Val(HighDiskComboBox.Text);
            options.LowMicValue = (float)Conversion.Val(LowMicComboBox.Text);
            options.HighMicValue = (float)Conversion.Val(HighMicComboBox.Text);

            // Swaps a reversed range so that low never exceeds high; for example, a low of 16 and
            // a high of 2 are saved as 2 and 16.
            if (options.LowMicValue > options.HighMicValue)
                (options.LowMicValue, options.HighMicValue) = (options.HighMicValue, options.LowMicValue);
            if (options.LowDiskValue > options.HighDiskValue)
                (options.LowDiskValue, options.HighDiskValue) = (options.HighDiskValue, options.LowDiskValue);
        }
    }
}
