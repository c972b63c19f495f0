/*
 * Load seeds the working format from the saved one and fills the reports-per-page list. The
 * heading, data and footer buttons open their editors modally. OK writes the chosen count into the
 * working format, makes that the saved format and writes the configuration. Cancel only closes the
 * dialog through CancelButton; it runs neither the assignment nor the save.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The layout of the clinical report (twin of VB frmDataEntryReportFormat): heading, data fields and footer in their own
    /// dialogs, and the number of reports per page (1 to 3). The dialogs edit a copy
    /// (Globals.s_clinicalReportFormatTemporary); OK makes it the laboratory's format and saves the configuration.
    /// </summary>
    internal class ModifyClinicalReport : FormTemplate
    {
        public ModifyClinicalReport()
        {
            InitializeComponent();
        }

        private void ModifyClinicalReport_Load(object sender, EventArgs e)
        {
            Globals.s_clinicalReportFormatTemporary = Globals.s_clinicalReportFormat;
            int reportsPerPage = Globals.s_clinicalReportFormatTemporary.NumberOfReportsPerPage;
            cmbNumReportsPerPage.Items.Clear();
            for (int i = 1; i <= 3; i++) cmbNumReportsPerPage.Items.Add(i.ToString());
            // A stored count outside 1 to 3 shows as 2. For example, 0 or 5 selects "2", while 3
            // selects "3".
            cmbNumReportsPerPage.Text = reportsPerPage >= 1 && reportsPerPage <= 3 ? reportsPerPage.ToString() : "2";
        }

        private void cmdHeader_Click(object sender, EventArgs e)
        {
            using (var frmChild = new ReportHeaderConfiguration())
                FormHelper.ShowModalChild(this, frmChild);
        }

        private void cmdData_Click(object sender, EventArgs e)
        {
            using (var frmChild = new SelectReportFields())
                FormHelper.ShowModalChild(this, frmChild);
        }

        private void cmdFooter_Click(object sender, EventArgs e)
        {
            using (var frmChild = new ReportFooterConfiguration())
                FormHelper.ShowModalChild(this, frmChild);
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // Val reads the leading number of the selected text, so "2" gives 2. The drop-down
            // list offers only 1 to 3, so the stored count stays in that range.
            Globals.s_clinicalReportFormatTemporary.NumberOfReportsPerPage = (int)Microsoft.VisualBasic.Conversion.Val(cmbNumReportsPerPage.Text);
            Globals.s_clinicalReportFormat = Globals.s_clinicalReportFormatTemporary;
            // The format is promoted before the save call, so the save sees the new layout.
            modConfigurationRoutines.SaveConfigurationFile();
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private Button cmdHeader;
        private Button cmdData;
        private Button cmdFooter;
        private Label lblNumReportsPerPage;
        private ComboBox cmbNumReportsPerPage;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            cmdHeader = new Button { Name = "cmdHeader", Text = "Heading", Location = new Point(12, 12), Size = new Size(200, 25) };
            cmdData = new Button { Name = "cmdData", Text = "Data", Location = new Point(12, 44), Size = new Size(200, 25) };
            cmdFooter = new Button { Name = "cmdFooter", Text = "Footer", Location = new Point(12, 76), Size = new Size(200, 25) };
            lblNumReportsPerPage = new Label { Name = "lblNumReportsPerPage", Text = "Reports per page", Location = new Point(12, 116), Size = new Size(140, 20) };
            cmbNumReportsPerPage = new ComboBox { Name = "cmbNumReportsPerPage", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(160, 114), Size = new Size(52, 21) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(236, 12), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(236, 44), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            cmdHeader.Click += cmdHeader_Click;
            cmdData.Click += cmdData_Click;
            cmdFooter.Click += cmdFooter_Click;
            cmdOK.Click += cmdOK_Click;
            //
            // ModifyClinicalReport
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(332, 150);
            Controls.AddRange(new Control[] { cmdHeader, cmdData, cmdFooter, lblNumReportsPerPage, cmbNumReportsPerPage, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmDataEntryReportFormat";
            Text = "Clinical report";
            Load += ModifyClinicalReport_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
