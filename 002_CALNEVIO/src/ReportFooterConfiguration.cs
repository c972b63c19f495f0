using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The footer of the clinical report (twin of VB frmDataEntryReportFooter), opened from ModifyClinicalReport: whether it is
    /// printed, and two footer lines with their alignment (0 left, 1 right, 2 centre). Edits
    /// Globals.s_clinicalReportFormatTemporary (arrays 1-based) when closed with OK; the footer fonts are kept as they are.
    /// </summary>
    internal class ReportFooterConfiguration : FormTemplate
    {
        private const int NumberOfLines = 2;
        private readonly TextBox[] txtReportFooter = new TextBox[NumberOfLines];
        private readonly ComboBox[] cmbAlignment = new ComboBox[NumberOfLines];

        public ReportFooterConfiguration()
        {
            InitializeComponent();
        }

        /// <summary>The footer a laboratory starts with: date, time and the meaning of the interpretation letters.</summary>
        internal static string DefaultFooter() =>
            "[DATE]  [TIME]       R = Resistant     I = Intermediate     S = Susceptible     NS = Non-susceptible";

        private void ReportFooterConfiguration_Load(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            Array.Resize(ref format.ReportFooter, NumberOfLines + 1);
            Array.Resize(ref format.ReportFooterFont, NumberOfLines + 1);
            Array.Resize(ref format.ReportFooterAlignment, NumberOfLines + 1);
            chkIncludeReportFooter.Checked = format.ReportFooterInclude;
            bool haveFooter = false;
            for (int i = 1; i <= NumberOfLines; i++)
            {
                if (!string.IsNullOrWhiteSpace(format.ReportFooter[i]))
                    haveFooter = true;
                else
                    format.ReportFooterAlignment[i] = 0;
            }
            if (!haveFooter)
            {
                format.ReportFooter[1] = DefaultFooter();
                format.ReportFooter[2] = string.Empty;
            }
            for (int i = 1; i <= NumberOfLines; i++)
            {
                txtReportFooter[i - 1].Text = format.ReportFooter[i];
                cmbAlignment[i - 1].SelectedIndex = Math.Max(0, Math.Min(2, format.ReportFooterAlignment[i]));
            }
        }

        private void cmbAlignment_SelectedIndexChanged(object sender, EventArgs e)
        {
            int line = Array.IndexOf(cmbAlignment, sender);
            if (line >= 0 && cmbAlignment[line].SelectedIndex >= 0)
                txtReportFooter[line].TextAlign = (HorizontalAlignment)cmbAlignment[line].SelectedIndex;
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            format.ReportFooterInclude = chkIncludeReportFooter.Checked;
            format.ReportFooter = new string[NumberOfLines + 1];
            for (int i = 1; i <= NumberOfLines; i++)
            {
                format.ReportFooter[i] = txtReportFooter[i - 1].Text;
                format.ReportFooterAlignment[i] = Math.Max(0, cmbAlignment[i - 1].SelectedIndex);
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private CheckBox chkIncludeReportFooter;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            SuspendLayout();
            chkIncludeReportFooter = new CheckBox { Name = "chkIncludeReportFooter", Text = "Print the footer", Location = new Point(12, 10), Size = new Size(300, 22) };
            for (int i = 0; i < NumberOfLines; i++)
            {
                txtReportFooter[i] = new TextBox { Name = "txtReportFooter_" + i, Location = new Point(12, 40 + 30 * i), Size = new Size(520, 20) };
                cmbAlignment[i] = new ComboBox { Name = "cmbAlignment_" + i, DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(540, 40 + 30 * i), Size = new Size(100, 21) };
                cmbAlignment[i].Items.AddRange(new object[] { "Left", "Right", "Center" });
                cmbAlignment[i].SelectedIndexChanged += cmbAlignment_SelectedIndexChanged;
                Controls.Add(txtReportFooter[i]);
                Controls.Add(cmbAlignment[i]);
            }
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
