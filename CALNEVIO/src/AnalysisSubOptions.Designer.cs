namespace CALNEVIO
{
    partial class AnalysisSubOptions
    {
        private System.Windows.Forms.GroupBox InterpretationsGroupBox, RisGroupBox, HistogramsGroupBox, ProfilesGroupBox, ScatterplotGroupBox, ListingGroupBox;
        private System.Windows.Forms.CheckBox UseExpertInterpretationsCheckbox, CombineMethodsCheckbox, RegressionLineCheckbox, EncryptPatientInfoCheckbox;
        private System.Windows.Forms.ComboBox AnalysisBreakpointsComboBox, MethodPriorityComboBox, QCStrainsComboBox, LowDiskComboBox, HighDiskComboBox, LowMicComboBox, HighMicComboBox;
        private System.Windows.Forms.RadioButton HalfDilutionsRoundRadioButton, HalfDilutionsNoRoundRadioButton, RisPercentRadioButton, RisCountsRadioButton,
            HistogramBreakpointLinesRadioButton, HistogramQCLinesRadioButton, ProfileByPatientRadioButton, ProfileByIsolateRadioButton,
            ProfileIntWithResRadioButton, ProfileIntWithSuscRadioButton, ProfilesIncludeAllRadioButton, ProfilesOmitRadioButton,
            ScatterplotPercentRadioButton, ScatterplotCountsRadioButton, LineListByPatientRadioButton, LineListByIsolateRadioButton,
            LineListResultsRadioButton, LineListInterpretationsRadioButton;
        private System.Windows.Forms.Label HalfDilutionsLabel;
        private System.Windows.Forms.TextBox NumMissingAbxInProfileTextBox;
        private System.Windows.Forms.Button CloseButton;

        #region Windows Form Designer generated code

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            InterpretationsGroupBox = NewGroup("Test interpretations", 8, 8, 420, 190);
            UseExpertInterpretationsCheckbox = Add<System.Windows.Forms.CheckBox>(InterpretationsGroupBox, "Use expert interpretation rules", 10, 20, 300);
            Add<System.Windows.Forms.Label>(InterpretationsGroupBox, "Breakpoints", 10, 48, 100);
            AnalysisBreakpointsComboBox = Add<System.Windows.Forms.ComboBox>(InterpretationsGroupBox, "", 120, 45, 280);
            CombineMethodsCheckbox = Add<System.Windows.Forms.CheckBox>(InterpretationsGroupBox, "Combine disk, MIC, and Etest results", 10, 76, 300);
            Add<System.Windows.Forms.Label>(InterpretationsGroupBox, "Priority", 30, 104, 80);
            MethodPriorityComboBox = Add<System.Windows.Forms.ComboBox>(InterpretationsGroupBox, "", 120, 101, 280);
            HalfDilutionsLabel = Add<System.Windows.Forms.Label>(InterpretationsGroupBox, "MIC and Etest half-dilutions", 10, 130, 400);
            HalfDilutionsRoundRadioButton = Add<System.Windows.Forms.RadioButton>(InterpretationsGroupBox, "Round up to full dilution (Recommended)", 20, 150, 260);
            HalfDilutionsNoRoundRadioButton = Add<System.Windows.Forms.RadioButton>(InterpretationsGroupBox, "Do not round up", 290, 150, 120);

            RisGroupBox = NewGroup("%RIS and histograms", 8, 204, 420, 110);
            RisPercentRadioButton = Add<System.Windows.Forms.RadioButton>(RisGroupBox, "Percentage of isolates", 10, 20, 190);
            RisCountsRadioButton = Add<System.Windows.Forms.RadioButton>(RisGroupBox, "Number of isolates", 210, 20, 190);
            Add<System.Windows.Forms.Label>(RisGroupBox, "Disk diffusion", 10, 50, 110);
            LowDiskComboBox = Add<System.Windows.Forms.ComboBox>(RisGroupBox, "", 130, 47, 70);
            HighDiskComboBox = Add<System.Windows.Forms.ComboBox>(RisGroupBox, "", 220, 47, 70);
            Add<System.Windows.Forms.Label>(RisGroupBox, "mm", 300, 50, 40);
            Add<System.Windows.Forms.Label>(RisGroupBox, "MIC and Etest", 10, 80, 110);
            LowMicComboBox = Add<System.Windows.Forms.ComboBox>(RisGroupBox, "", 130, 77, 70);
            HighMicComboBox = Add<System.Windows.Forms.ComboBox>(RisGroupBox, "", 220, 77, 70);
            Add<System.Windows.Forms.Label>(RisGroupBox, "ug/ml", 300, 80, 50);

            HistogramsGroupBox = NewGroup("Histograms", 8, 320, 420, 80);
            HistogramBreakpointLinesRadioButton = Add<System.Windows.Forms.RadioButton>(HistogramsGroupBox, "Breakpoints", 10, 20, 150);
            HistogramQCLinesRadioButton = Add<System.Windows.Forms.RadioButton>(HistogramsGroupBox, "Quality control", 10, 46, 150);
            QCStrainsComboBox = Add<System.Windows.Forms.ComboBox>(HistogramsGroupBox, "", 170, 44, 230);

            ProfilesGroupBox = NewGroup("Resistance profile", 436, 8, 420, 160);
            ProfileByPatientRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Number of patients", 10, 20, 190);
            ProfileByIsolateRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Number of isolates", 210, 20, 190);
            ProfileIntWithResRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Group intermediate with resistant", 10, 48, 390);
            ProfileIntWithSuscRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Group intermediate with susceptible", 10, 72, 390);
            ProfilesIncludeAllRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Include all isolates", 10, 100, 390);
            ProfilesOmitRadioButton = Add<System.Windows.Forms.RadioButton>(ProfilesGroupBox, "Omit isolate if profile antibiotics are missing", 10, 124, 300);
            Add<System.Windows.Forms.Label>(ProfilesGroupBox, ">=", 320, 127, 25);
            NumMissingAbxInProfileTextBox = Add<System.Windows.Forms.TextBox>(ProfilesGroupBox, "1", 350, 124, 50);
            // each pair is its own choice, so each pair sits on its own panel
            GroupPair(ProfileByPatientRadioButton, ProfileByIsolateRadioButton);
            GroupPair(ProfileIntWithResRadioButton, ProfileIntWithSuscRadioButton);
            GroupPair(ProfilesIncludeAllRadioButton, ProfilesOmitRadioButton);

            ScatterplotGroupBox = NewGroup("Scatterplot", 436, 174, 420, 80);
            ScatterplotPercentRadioButton = Add<System.Windows.Forms.RadioButton>(ScatterplotGroupBox, "Percentage of isolates", 10, 20, 190);
            ScatterplotCountsRadioButton = Add<System.Windows.Forms.RadioButton>(ScatterplotGroupBox, "Number of isolates", 210, 20, 190);
            RegressionLineCheckbox = Add<System.Windows.Forms.CheckBox>(ScatterplotGroupBox, "Regression line", 10, 48, 190);

            ListingGroupBox = NewGroup("Isolate listing and summary", 436, 260, 420, 110);
            LineListResultsRadioButton = Add<System.Windows.Forms.RadioButton>(ListingGroupBox, "Test results", 10, 20, 190);
            LineListInterpretationsRadioButton = Add<System.Windows.Forms.RadioButton>(ListingGroupBox, "Test interpretations", 210, 20, 190);
            LineListByPatientRadioButton = Add<System.Windows.Forms.RadioButton>(ListingGroupBox, "Number of patients", 10, 48, 190);
            LineListByIsolateRadioButton = Add<System.Windows.Forms.RadioButton>(ListingGroupBox, "Number of isolates", 210, 48, 190);
            EncryptPatientInfoCheckbox = Add<System.Windows.Forms.CheckBox>(ListingGroupBox, "&Encrypt patient information", 10, 76, 300);
            GroupPair(LineListResultsRadioButton, LineListInterpretationsRadioButton);
            GroupPair(LineListByPatientRadioButton, LineListByIsolateRadioButton);

            CloseButton = new System.Windows.Forms.Button { Text = "&OK", Location = new System.Drawing.Point(756, 376), Size = new System.Drawing.Size(100, 28), Name = "CloseButton" };
            CloseButton.Click += new System.EventHandler(CloseButton_Click);
            Controls.Add(CloseButton);

            foreach (var comboBox in new[] { AnalysisBreakpointsComboBox, MethodPriorityComboBox, QCStrainsComboBox, LowDiskComboBox, HighDiskComboBox, LowMicComboBox, HighMicComboBox })
                comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;

            CombineMethodsCheckbox.CheckedChanged += new System.EventHandler(CombineMethodsCheckbox_CheckedChanged);
            HistogramBreakpointLinesRadioButton.CheckedChanged += new System.EventHandler(HistogramLinesRadioButton_CheckedChanged);
            HistogramQCLinesRadioButton.CheckedChanged += new System.EventHandler(HistogramLinesRadioButton_CheckedChanged);
            foreach (var radioButton in new[] { HalfDilutionsRoundRadioButton, HalfDilutionsNoRoundRadioButton, RisPercentRadioButton, RisCountsRadioButton,
                ProfileByPatientRadioButton, ProfileByIsolateRadioButton, ProfileIntWithResRadioButton, ProfileIntWithSuscRadioButton,
                ProfilesIncludeAllRadioButton, ProfilesOmitRadioButton, ScatterplotPercentRadioButton, ScatterplotCountsRadioButton,
                LineListByPatientRadioButton, LineListByIsolateRadioButton, LineListResultsRadioButton, LineListInterpretationsRadioButton })
                radioButton.CheckedChanged += new System.EventHandler(OptionRadioButton_CheckedChanged);
            NumMissingAbxInProfileTextBox.Enter += new System.EventHandler(NumMissingAbxInProfileTextBox_Enter);

            AcceptButton = CloseButton;
            ClientSize = new System.Drawing.Size(866, 414);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AnalysisSubOptions";
            Text = "Analysis options";
            Load += new System.EventHandler(AnalysisSubOptions_Load);
            FormClosed += new System.Windows.Forms.FormClosedEventHandler(AnalysisSubOptions_FormClosed);
        }

        private System.Windows.Forms.GroupBox NewGroup(string text, int x, int y, int width, int height)
        {
            var groupBox = new System.Windows.Forms.GroupBox { Text = text, Location = new System.Drawing.Point(x, y), Size = new System.Drawing.Size(width, height) };
            Controls.Add(groupBox);
            return groupBox;
        }

        private static T Add<T>(System.Windows.Forms.Control parent, string text, int x, int y, int width) where T : System.Windows.Forms.Control, new()
        {
            var control = new T { Text = text, Location = new System.Drawing.Point(x, y), Size = new System.Drawing.Size(width, 24) };
            parent.Controls.Add(control);
            return control;
        }

        // Moves two radio buttons onto a panel of their own in the same place, so they form one choice.
        private static void GroupPair(System.Windows.Forms.RadioButton first, System.Windows.Forms.RadioButton second)
        {
            var parent = first.Parent;
            var panel = new System.Windows.Forms.Panel { Location = new System.Drawing.Point(0, first.Top), Size = new System.Drawing.Size(parent.Width - 4, second.Bottom - first.Top) };
            parent.Controls.Add(panel);
            foreach (var radioButton in new[] { first, second })
            {
                parent.Controls.Remove(radioButton);
                radioButton.Top -= panel.Top;
                panel.Controls.Add(radioButton);
            }
        }

        #endregion
    }
}
