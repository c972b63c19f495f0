using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The heading of the clinical report (twin of VB frmDataEntryReportHeader), opened from ModifyClinicalReport: four heading
    /// lines with their alignment (0 left, 1 right, 2 centre) and the line the report itself begins on. Edits
    /// Globals.s_clinicalReportFormatTemporary (arrays 1-based) when closed with OK; the heading fonts are kept as they are.
    /// </summary>
    internal class ReportHeaderConfiguration : FormTemplate
    {
        private const int NumberOfLines = 4;
        private readonly TextBox[] txtReportHeading = new TextBox[NumberOfLines];
        private readonly ComboBox[] cmbAlignment = new ComboBox[NumberOfLines];

        public ReportHeaderConfiguration()
        {
            InitializeComponent();
        }

        private void ReportHeaderConfiguration_Load(object sender, EventArgs e)
        {
            for (int i = 1; i <= 10; i++) cmbBeginReport.Items.Add(i.ToString());
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            cmbBeginReport.Text = format.BeginReport >= 1 && format.BeginReport <= 10 ? format.BeginReport.ToString() : "2";

            Array.Resize(ref format.ReportHeading, NumberOfLines + 1);
            Array.Resize(ref format.ReportHeadingFont, NumberOfLines + 1);
            Array.Resize(ref format.ReportHeadingAlignment, NumberOfLines + 1);
            bool haveHeading = false;
            for (int i = 1; i <= NumberOfLines; i++)
            {
                if (!string.IsNullOrWhiteSpace(format.ReportHeading[i]))
                    haveHeading = true;
                else
                    format.ReportHeadingAlignment[i] = (int)HorizontalAlignment.Center;
            }
            // a new heading starts with the laboratory's name, centred
            if (!haveHeading)
            {
                format.ReportHeading[1] = (Globals.Laboratory.LaboratoryName ?? string.Empty).ToUpperInvariant();
                format.ReportHeadingAlignment[1] = (int)HorizontalAlignment.Center;
            }
            for (int i = 1; i <= NumberOfLines; i++)
            {
                txtReportHeading[i - 1].Text = format.ReportHeading[i];
                cmbAlignment[i - 1].SelectedIndex = Math.Max(0, Math.Min(2, format.ReportHeadingAlignment[i]));
            }
        }

        private void cmbAlignment_SelectedIndexChanged(object sender, EventArgs e)
        {
            int line = Array.IndexOf(cmbAlignment, sender);
            if (line >= 0 && cmbAlignment[line].SelectedIndex >= 0)
                txtReportHeading[line].TextAlign = (HorizontalAlignment)cmbAlignment[line].SelectedIndex;
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            ref var format = ref Globals.s_clinicalReportFormatTemporary;
            format.BeginReport = (int)Microsoft.VisualBasic.Conversion.Val(cmbBeginReport.Text);
            format.ReportHeading = new string[NumberOfLines + 1];
            for (int i = 1; i <= NumberOfLines; i++)
            {
                format.ReportHeading[i] = txtReportHeading[i - 1].Text;
                format.ReportHeadingAlignment[i] = Math.Max(0, cmbAlignment[i - 1].SelectedIndex);
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private Label lblBeginReport;
        private ComboBox cmbBeginReport;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            SuspendLayout();
            for (int i = 0; i < NumberOfLines; i++)
            {
                txtReportHeading[i] = new TextBox { Name = "txtReportHeading_" + i, Location = new Point(12, 12 + 30 * i), Size = new Size(420, 20) };
                cmbAlignment[i] = new ComboBox { Name = "cmbAlignment_" + i, DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(440, 12 + 30 * i), Size = new Size(100, 21) };
                cmbAlignment[i].Items.AddRange(new object[] { "Left", "Right", "Center" });
                cmbAlignment[i].SelectedIndexChanged += cmbAlignment_SelectedIndexChanged;
                Controls.Add(txtReportHeading[i]);
                Controls.Add(cmbAlignment[i]);
            }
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
