using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The heading of the clinical report (twin of VB frmDataEntryReportHeader), opened from ModifyClinicalReport: four heading
    /// lines with their alignment (0 left, 1 centre, 2 right) and the line the report itself begins on. Edits
    /// Globals.s_clinicalReportFormatTemporary (arrays 1-based) when closed with OK; the heading fonts are kept as they are.
    /// </summary>
    internal class ReportHeaderConfiguration : ReportLinesConfiguration
    {
        /// <summary>
        /// This creates four line boxes, 420 pixels wide, starting at y 12 and spaced 30 pixels
        /// apart.
        /// </summary>
        public ReportHeaderConfiguration() : base(4, 12, 420)
        {
            InitializeComponent();
        }

        private void ReportHeaderConfiguration_Load(object sender, EventArgs e)
        {
            for (int i = 1; i <= 10; i++) cmbBeginReport.Items.Add(i.ToString());
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            // A stored value outside 1 to 10, such as 0, shows as 2.
            cmbBeginReport.Text = format.BeginReport >= 1 && format.BeginReport <= 10 ? format.BeginReport.ToString() : "2";
            // a new heading starts with the laboratory's name, centred
            ShowLines(ref format.ReportHeading, ref format.ReportHeadingFont, ref format.ReportHeadingAlignment, (int)modCommonRoutines.TextAlignEnum.Centered,
                (Globals.Laboratory.LaboratoryName ?? string.Empty).ToUpperInvariant());
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            // The combo box is editable, so typed text is parsed with Val. "3x" gives 3, while
            // "abc" gives 0, and the result is not range-checked here.
            format.BeginReport = (int)Microsoft.VisualBasic.Conversion.Val(cmbBeginReport.Text);
            SaveLines(out format.ReportHeading, format.ReportHeadingAlignment);
        }

        #region Designer

        private Label lblBeginReport;
        private ComboBox cmbBeginReport;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            SuspendLayout();
            lblBeginReport = new Label { Name = "lblBeginReport", Text = "Line where the report begins", Location = new Point(12, 138), Size = new Size(250, 20) };
            cmbBeginReport = new ComboBox { Name = "cmbBeginReport", DropDownStyle = ComboBoxStyle.DropDown, Location = new Point(270, 136), Size = new Size(60, 21) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(364, 174), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(456, 174), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            cmdOK.Click += cmdOK_Click;
            //
            // ReportHeaderConfiguration
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(552, 211);
            Controls.AddRange(new Control[] { lblBeginReport, cmbBeginReport, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmDataEntryReportHeader";
            Text = "Report heading";
            Load += ReportHeaderConfiguration_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
