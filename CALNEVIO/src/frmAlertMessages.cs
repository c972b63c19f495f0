/*
 * LoadForm copies the two messages of Globals.s_expertRuleUserDefinedTemp into the text boxes,
 * showing null as empty text, and cmdOK_Click writes them back. Cancel closes without writing, so
 * the rule keeps its previous messages.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The messages of an expert rule (opened from DefineExpertRule): one for the microbiologist, one for the clinical
    /// report. Edits Globals.s_expertRuleUserDefinedTemp when closed with OK.
    /// </summary>
    internal class frmAlertMessages : FormTemplate
    {
        public frmAlertMessages()
        {
            InitializeComponent();
        }

        public void LoadForm()
        {
            txtMicrobiologistMessage.Text = Globals.s_expertRuleUserDefinedTemp.MicrobiologistMessage ?? string.Empty;
            txtClinicalReportMessage.Text = Globals.s_expertRuleUserDefinedTemp.ClinicalReportMessage ?? string.Empty;
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // Trim drops leading and trailing blanks and line breaks, so a message of only spaces
            // is stored as an empty string.
            Globals.s_expertRuleUserDefinedTemp.MicrobiologistMessage = txtMicrobiologistMessage.Text.Trim();
            Globals.s_expertRuleUserDefinedTemp.ClinicalReportMessage = txtClinicalReportMessage.Text.Trim();
            // cmdOK has no DialogResult of its own, so it is set here before closing.
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private Label lblMicrobiologist;
        private TextBox txtMicrobiologistMessage;
        private Label lblClinicalReport;
        private TextBox txtClinicalReportMessage;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            lblMicrobiologist = new Label { Name = "lblMicrobiologist", Text = TorroTec_Resources.Resources.Microbiologist, Location = new Point(12, 10), Size = new Size(420, 18) };
            txtMicrobiologistMessage = new TextBox { Name = "txtMicrobiologistMessage", Multiline = true, Location = new Point(12, 30), Size = new Size(420, 60) };
            lblClinicalReport = new Label { Name = "lblClinicalReport", Text = TorroTec_Resources.Resources.ClinicalReport, Location = new Point(12, 100), Size = new Size(420, 18) };
            txtClinicalReportMessage = new TextBox { Name = "txtClinicalReportMessage", Multiline = true, Location = new Point(12, 120), Size = new Size(420, 60) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(256, 192), Size = new Size(84, 25) };
            cmdOK.Click += cmdOK_Click;
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(348, 192), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            //
            // frmAlertMessages
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(444, 229);
            Controls.Add(lblMicrobiologist);
            Controls.Add(txtMicrobiologistMessage);
            Controls.Add(lblClinicalReport);
            Controls.Add(txtClinicalReportMessage);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmAlertMessages";
            Text = "Messages";
            ResumeLayout(false);
        }

        #endregion
    }
}
