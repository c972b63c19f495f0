/*
 * Edits the alert flags of the expert rule held in Globals.s_expertRuleUserDefinedTemp, using a
 * fixed dialog of check boxes and a drop-down list of quality control problems. LoadForm fills the
 * drop-down and copies the rule's values into the controls, so it must be called after
 * construction and before the form is shown. Checking the quality control alert enables the
 * drop-down. OK writes every control back into the same global and closes with DialogResult.OK.
 * Cancel closes through its own DialogResult and leaves the global unchanged.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The alerts an expert rule raises (opened from DefineExpertRule): quality control alert with its problem, important
    /// species or resistance, save the isolate, send to a reference laboratory, infection control, therapy comment, other.
    /// Edits Globals.s_expertRuleUserDefinedTemp when closed with OK.
    /// </summary>
    internal class frmExpertRuleAlerts : FormTemplate
    {
        public frmExpertRuleAlerts()
        {
            InitializeComponent();
        }

        public void LoadForm()
        {
            var rule = Globals.s_expertRuleUserDefinedTemp;
            cmbQualityControlProblem.Items.Clear();
            cmbQualityControlProblem.Items.AddRange(QualityControlAlerts.GetQualityControlAlerts());
            chkQualityControlAlert.Checked = rule.QualityControlAlert;
            // A stored index outside the list, such as -1, leaves the drop-down with no selection
            // instead of throwing on SelectedIndex.
            if (rule.QualityControlProblem >= 0 && rule.QualityControlProblem < cmbQualityControlProblem.Items.Count)
                cmbQualityControlProblem.SelectedIndex = rule.QualityControlProblem;
            cmbQualityControlProblem.Enabled = rule.QualityControlAlert;
            chkImportantSpecies.Checked = rule.ImportantSpecies;
            chkImportantResistance.Checked = rule.ImportantAbxResistance;
            chkSaveIsolate.Checked = rule.SaveIsolate;
            chkSendToReferenceLaboratory.Checked = rule.SendToReferenceLaboratory;
            chkInfectionControlAlert.Checked = rule.InfectionControlAlert;
            chkTherapyComment.Checked = rule.TherapyComment;
            chkOtherAlert.Checked = rule.OtherAlert;
        }

        private void chkQualityControlAlert_CheckedChanged(object sender, EventArgs e)
        {
            cmbQualityControlProblem.Enabled = chkQualityControlAlert.Checked;
            // Checking the alert picks the first problem only when none is chosen yet, so an
            // earlier choice is kept.
            if (chkQualityControlAlert.Checked && cmbQualityControlProblem.SelectedIndex < 0 && cmbQualityControlProblem.Items.Count > 0)
                cmbQualityControlProblem.SelectedIndex = 0;
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // The ref local aliases the global field, so each assignment below lands in it
            // directly.
            ref var rule = ref Globals.s_expertRuleUserDefinedTemp;
            rule.QualityControlAlert = chkQualityControlAlert.Checked;
            // With the alert on and nothing selected, the index -1 is clamped to 0. With the alert
            // off, the problem is reset to 0 whatever is selected.
            rule.QualityControlProblem = chkQualityControlAlert.Checked ? Math.Max(cmbQualityControlProblem.SelectedIndex, 0) : 0;
            rule.ImportantSpecies = chkImportantSpecies.Checked;
            rule.ImportantAbxResistance = chkImportantResistance.Checked;
            rule.SaveIsolate = chkSaveIsolate.Checked;
            rule.SendToReferenceLaboratory = chkSendToReferenceLaboratory.Checked;
            rule.InfectionControlAlert = chkInfectionControlAlert.Checked;
            rule.TherapyComment = chkTherapyComment.Checked;
            rule.OtherAlert = chkOtherAlert.Checked;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private CheckBox chkQualityControlAlert;
        private ComboBox cmbQualityControlProblem;
        private CheckBox chkImportantSpecies;
        private CheckBox chkImportantResistance;
        private CheckBox chkSaveIsolate;
        private CheckBox chkSendToReferenceLaboratory;
        private CheckBox chkInfectionControlAlert;
        private CheckBox chkTherapyComment;
        private CheckBox chkOtherAlert;
        private Button cmdOK;
        private Button cmdCancel;

        private CheckBox NewCheckBox(string name, string text, int top)
        {
            // Each box gets a fixed left edge of 16 and the given top. Callers space the boxes 26
            // apart.
            var box = new CheckBox { Name = name, Text = text, Location = new Point(16, top), Size = new Size(400, 22) };
            Controls.Add(box);
            return box;
        }

        private void InitializeComponent()
        {
            SuspendLayout();
            chkQualityControlAlert = NewCheckBox("chkQualityControlAlert", TorroTec_Resources.Resources.QualityControlAlert, 12);
            chkQualityControlAlert.CheckedChanged += chkQualityControlAlert_CheckedChanged;
            cmbQualityControlProblem = new ComboBox
            {
                Name = "cmbQualityControlProblem",
                DropDownStyle = ComboBoxStyle.DropDownList,
                Location = new Point(36, 38),
                Size = new Size(380, 21)
            };
            Controls.Add(cmbQualityControlProblem);
            chkImportantSpecies = NewCheckBox("chkImportantSpecies", TorroTec_Resources.Resources.ImportantSpecies, 70);
            chkImportantResistance = NewCheckBox("chkImportantResistance", TorroTec_Resources.Resources.ImportantResistance, 96);
            chkSaveIsolate = NewCheckBox("chkSaveIsolate", TorroTec_Resources.Resources.SaveTheIsolate, 122);
            chkSendToReferenceLaboratory = NewCheckBox("chkSendToReferenceLaboratory", TorroTec_Resources.Resources.SendToAReferenceLaboratory, 148);
            chkInfectionControlAlert = NewCheckBox("chkInfectionControlAlert", TorroTec_Resources.Resources.InfectionControlAlert, 174);
            chkTherapyComment = NewCheckBox("chkTherapyComment", TorroTec_Resources.Resources.TherapyComment, 200);
            chkOtherAlert = NewCheckBox("chkOtherAlert", TorroTec_Resources.Resources.OtherAlert, 226);
            //
            // cmdOK
            //
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(240, 262), Size = new Size(84, 25) };
            cmdOK.Click += cmdOK_Click;
            //
            // cmdCancel
            //
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(332, 262), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            //
            // frmExpertRuleAlerts
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(430, 299);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmExpertRuleAlerts";
            Text = "Alerts";
            ResumeLayout(false);
        }

        #endregion
    }
}
