namespace CALNEVIO
{
    partial class DynamicBreakpointConfiguration
    {
        private System.Windows.Forms.Label GuidelineYearLabel, BreakpointTypesLabel, SitesOfInfectionLabel, UserDefinedBreakpointsFileLabel;
        private System.Windows.Forms.NumericUpDown GuidelineYearUpDown;
        private System.Windows.Forms.ListBox BreakpointTypesListBox;
        private System.Windows.Forms.CheckedListBox SitesOfInfectionListBox;
        private System.Windows.Forms.TextBox UserDefinedBreakpointsFileTextBox;
        private System.Windows.Forms.Button BreakpointTypeUpButton, BreakpointTypeDownButton, SiteUpButton, SiteDownButton, BrowseButton, OkButton, CancelFormButton;

        #region Windows Form Designer generated code

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            GuidelineYearLabel = new System.Windows.Forms.Label { Text = "Guideline year", Location = new System.Drawing.Point(12, 14), Size = new System.Drawing.Size(150, 20) };
            GuidelineYearUpDown = new System.Windows.Forms.NumericUpDown { Location = new System.Drawing.Point(170, 12), Size = new System.Drawing.Size(80, 24), Minimum = 2000, Maximum = 2100, Value = 2000, Name = "GuidelineYearUpDown" };
            BreakpointTypesLabel = new System.Windows.Forms.Label { Text = "Breakpoint types (in order of priority)", Location = new System.Drawing.Point(12, 46), Size = new System.Drawing.Size(300, 20) };
            BreakpointTypesListBox = new System.Windows.Forms.ListBox { Location = new System.Drawing.Point(12, 68), Size = new System.Drawing.Size(300, 80), Name = "BreakpointTypesListBox" };
            BreakpointTypeUpButton = new System.Windows.Forms.Button { Text = "▲", Location = new System.Drawing.Point(318, 68), Size = new System.Drawing.Size(34, 30), Name = "BreakpointTypeUpButton" };
            BreakpointTypeDownButton = new System.Windows.Forms.Button { Text = "▼", Location = new System.Drawing.Point(318, 104), Size = new System.Drawing.Size(34, 30), Name = "BreakpointTypeDownButton" };
            SitesOfInfectionLabel = new System.Windows.Forms.Label { Text = "Sites of infection (in order of priority; unchecked sites are not used)", Location = new System.Drawing.Point(12, 158), Size = new System.Drawing.Size(400, 20) };
            SitesOfInfectionListBox = new System.Windows.Forms.CheckedListBox { Location = new System.Drawing.Point(12, 180), Size = new System.Drawing.Size(300, 200), CheckOnClick = true, Name = "SitesOfInfectionListBox" };
            SiteUpButton = new System.Windows.Forms.Button { Text = "▲", Location = new System.Drawing.Point(318, 180), Size = new System.Drawing.Size(34, 30), Name = "SiteUpButton" };
            SiteDownButton = new System.Windows.Forms.Button { Text = "▼", Location = new System.Drawing.Point(318, 216), Size = new System.Drawing.Size(34, 30), Name = "SiteDownButton" };
            UserDefinedBreakpointsFileLabel = new System.Windows.Forms.Label { Text = "User-defined breakpoints file", Location = new System.Drawing.Point(12, 392), Size = new System.Drawing.Size(300, 20) };
            UserDefinedBreakpointsFileTextBox = new System.Windows.Forms.TextBox { Location = new System.Drawing.Point(12, 414), Size = new System.Drawing.Size(300, 24), Name = "UserDefinedBreakpointsFileTextBox" };
            BrowseButton = new System.Windows.Forms.Button { Text = "...", Location = new System.Drawing.Point(318, 412), Size = new System.Drawing.Size(34, 28), Name = "BrowseButton" };
            OkButton = new System.Windows.Forms.Button { Text = TorroTec.TorroTec_Resources.Resources.OK, Location = new System.Drawing.Point(126, 452), Size = new System.Drawing.Size(110, 30), Name = "OkButton" };
            CancelFormButton = new System.Windows.Forms.Button { Text = TorroTec.TorroTec_Resources.Resources.Cancel, Location = new System.Drawing.Point(242, 452), Size = new System.Drawing.Size(110, 30), Name = "CancelFormButton", DialogResult = System.Windows.Forms.DialogResult.Cancel };

            BreakpointTypeUpButton.Click += new System.EventHandler(BreakpointTypeUpButton_Click);
            BreakpointTypeDownButton.Click += new System.EventHandler(BreakpointTypeDownButton_Click);
            SiteUpButton.Click += new System.EventHandler(SiteUpButton_Click);
            SiteDownButton.Click += new System.EventHandler(SiteDownButton_Click);
            BrowseButton.Click += new System.EventHandler(BrowseButton_Click);
            OkButton.Click += new System.EventHandler(OkButton_Click);

            Controls.AddRange(new System.Windows.Forms.Control[] { GuidelineYearLabel, GuidelineYearUpDown, BreakpointTypesLabel, BreakpointTypesListBox,
                BreakpointTypeUpButton, BreakpointTypeDownButton, SitesOfInfectionLabel, SitesOfInfectionListBox, SiteUpButton, SiteDownButton,
                UserDefinedBreakpointsFileLabel, UserDefinedBreakpointsFileTextBox, BrowseButton, OkButton, CancelFormButton });
            AcceptButton = OkButton;
            CancelButton = CancelFormButton;
            ClientSize = new System.Drawing.Size(364, 494);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DynamicBreakpointConfiguration";
            Text = "Dynamic breakpoints";
        }

        #endregion
    }
}
