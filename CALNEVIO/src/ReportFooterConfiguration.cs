using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The footer of the clinical report (twin of VB frmDataEntryReportFooter), opened from ModifyClinicalReport: whether it is
    /// printed, and two footer lines with their alignment (0 left, 1 centre, 2 right). Edits
    /// Globals.s_clinicalReportFormatTemporary (arrays 1-based) when closed with OK; the footer fonts are kept as they are.
    /// </summary>
    internal class ReportFooterConfiguration : ReportLinesConfiguration
    {
        public ReportFooterConfiguration() : base(2, 40, 520)
        {
            InitializeComponent();
        }

        /// <summary>The footer a laboratory starts with: date, time and the meaning of the interpretation letters.</summary>
        internal static string DefaultFooter() =>
            "[DATE]  [TIME]       R = Resistant     I = Intermediate     S = Susceptible     NS = Non-susceptible";

        private void ReportFooterConfiguration_Load(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            chkIncludeReportFooter.Checked = format.ReportFooterInclude;
            ShowLines(ref format.ReportFooter, ref format.ReportFooterFont, ref format.ReportFooterAlignment, 0, DefaultFooter(), string.Empty);
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            format.ReportFooterInclude = chkIncludeReportFooter.Checked;
            SaveLines(out format.ReportFooter, format.ReportFooterAlignment);
        }

        #region Designer

        private CheckBox chkIncludeReportFooter;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            SuspendLayout();
            chkIncludeReportFooter = new CheckBox { Name = "chkIncludeReportFooter", Text = "Print the footer", Location = new Point(12, 10), Size = new Size(300, 22) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(464, 110), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(556, 110), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            cmdOK.Click += cmdOK_Click;
            //
            // ReportFooterConfiguration
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(652, 147);
            Controls.AddRange(new Control[] { chkIncludeReportFooter, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmDataEntryReportFooter";
            Text = "Report footer";
            Load += ReportFooterConfiguration_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
