/*
 * Edits one user-defined expert rule that is shared with the caller through
 * Globals.s_expertRuleUserDefinedTemp. LoadForm either starts a fresh rule or copies the shared
 * rule's organism and criteria arrays into local fields. The Organisms and Isolate criteria
 * buttons change those local copies, while the Alerts and Messages dialogs act on the shared rule,
 * and each list is redrawn afterwards. OK writes the local copies and the form's settings back
 * into the shared rule. The AND/OR, QC and screening flags pass through Globals.Analysis in both
 * directions, so LoadForm must run before the criteria dialog or OK.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Defines or edits a user-defined expert (alert) rule (twin of VB frmExpertRuleDefine), opened from AlertEditor: the rule is
    /// exchanged through Globals.s_expertRuleUserDefinedTemp. Organisms, isolate and antibiotic criteria, alerts and messages are
    /// chosen in their own dialogs; OK needs at least an organism or a criterion.
    /// </summary>
    internal class DefineExpertRule : FormTemplate
    {
        /// <summary>
        /// Set only by the Cancel button; LoadForm passes its current value out through IfCancel.
        /// </summary>
        private bool m_Cancel;
        /// <summary>
        /// The four arrays keep slot 0 unused, so a length of 1 means an empty selection; every
        /// loop and length check in this form starts counting at index 1.
        /// </summary>
        private Organism[] AnalysisOrganisms = new Organism[1];
        private Criteria[] RuleCriteria = new Criteria[1];
        private Criteria[] DrugCriteria = new Criteria[1];
        private Criteria[] DrugCriteriaAbridged = new Criteria[1];

        public DefineExpertRule()
        {
            InitializeComponent();
        }

        /// <summary>
        /// IfEditMode is false for a new rule: a fresh rule is made and initialized in the shared
        /// slot and the local arrays are reset to empty. Otherwise the shared rule is read as it
        /// stands.
        /// </summary>
        public void LoadForm(ref bool IfEditMode, ref bool IfCancel)
        {
            if (!IfEditMode)
            {
                Globals.s_expertRuleUserDefinedTemp = new ExpertRule();
                Globals.s_expertRuleUserDefinedTemp.Initialize();
                AnalysisOrganisms = new Organism[1];
                RuleCriteria = new Criteria[1];
                DrugCriteria = new Criteria[1];
                DrugCriteriaAbridged = new Criteria[1];
            }
            else
            {
                var rule = Globals.s_expertRuleUserDefinedTemp;
                AnalysisOrganisms = rule.Organisms.ToArray();
                RuleCriteria = rule.Criteria.ToArray();
                // Only drug criteria set 1 is read here, and OK writes back only set 1.
                DrugCriteria = rule.DrugCriteriaSets[1].DrugCriteria.ToArray();
                DrugCriteriaAbridged = rule.DrugCriteriaSets[1].DrugCriteriaAbridged.ToArray();
            }

            var theRule = Globals.s_expertRuleUserDefinedTemp;
            // The rule's operator and exclusion flags are placed in Globals.Analysis for the
            // isolate criteria dialog to use; cmdOK_Click reads them back from there.
            Globals.Analysis.OrCriteria = theRule.UseOrOperator;
            Globals.Analysis.ExcludeQC = theRule.ExcludeQC;
            Globals.Analysis.ExcludeScreening = theRule.ExcludeScreening;
            txtDescription.Text = theRule.RuleDescriptionDisplay;
            cmbExpertRulePriority.Items.Clear();
            cmbExpertRulePriority.Items.Add(TorroTec_Resources.Resources.HighPriority);
            cmbExpertRulePriority.Items.Add(TorroTec_Resources.Resources.MediumPriority);
            cmbExpertRulePriority.Items.Add(TorroTec_Resources.Resources.LowPriority);
            // Items are listed High, Medium, Low, so the index is the priority's distance below
            // High. A rule one step below High shows index 1 (Medium). cmdOK_Click applies the
            // inverse mapping.
            cmbExpertRulePriority.SelectedIndex = ExpertRule.RulePriorities.High.Value - theRule.RulePriority.Value;
            chkActiveRule.Checked = theRule.RuleEnabled;

            DisplayOrganismSelections();
            DisplayIsolateSelections();
            DisplayExpertRuleMessages();
            DisplayExpertRuleAlerts();
            IfCancel = m_Cancel;
        }

        /// <summary>
        /// Rebuilds the alert list from the shared rule's flags, one line per flag that is set.
        /// </summary>
        private void DisplayExpertRuleAlerts()
        {
            var rule = Globals.s_expertRuleUserDefinedTemp;
            lstAlerts.Items.Clear();
            if (rule.QualityControlAlert)
            {
                string[] problems = QualityControlAlerts.GetQualityControlAlerts();
                // A QC problem index outside the list of known problems shows as an empty text,
                // not an exception.
                string problem = rule.QualityControlProblem >= 0 && rule.QualityControlProblem < problems.Length ? problems[rule.QualityControlProblem] : string.Empty;
                lstAlerts.Items.Add(TorroTec_Resources.Resources.QualityControlAlert + TextConstants.HyphenSpacer + DynamicTranslator.ExpertRule(problem));
            }
            if (rule.ImportantSpecies) lstAlerts.Items.Add(TorroTec_Resources.Resources.ImportantSpecies);
            if (rule.ImportantAbxResistance) lstAlerts.Items.Add(TorroTec_Resources.Resources.ImportantResistance);
            if (rule.SaveIsolate) lstAlerts.Items.Add(TorroTec_Resources.Resources.SaveTheIsolate);
            if (rule.SendToReferenceLaboratory) lstAlerts.Items.Add(TorroTec_Resources.Resources.SendToAReferenceLaboratory);
            if (rule.InfectionControlAlert) lstAlerts.Items.Add(TorroTec_Resources.Resources.InfectionControlAlert);
            if (rule.TherapyComment) lstAlerts.Items.Add(TorroTec_Resources.Resources.TherapyComment);
            if (rule.OtherAlert) lstAlerts.Items.Add(TorroTec_Resources.Resources.OtherAlert);
        }

        /// <summary>
        /// Each message is shown as a heading line followed by its text. The blank separator line
        /// is added only when both messages are present.
        /// </summary>
        private void DisplayExpertRuleMessages()
        {
            var rule = Globals.s_expertRuleUserDefinedTemp;
            lstMessages.Items.Clear();
            if (!string.IsNullOrEmpty(rule.MicrobiologistMessage))
            {
                lstMessages.Items.Add(TorroTec_Resources.Resources.Microbiologist);
                lstMessages.Items.Add(DynamicTranslator.ExpertRule(rule.MicrobiologistMessage));
            }
            if (!string.IsNullOrEmpty(rule.ClinicalReportMessage))
            {
                if (!string.IsNullOrEmpty(rule.MicrobiologistMessage)) lstMessages.Items.Add(string.Empty);
                lstMessages.Items.Add(TorroTec_Resources.Resources.ClinicalReport);
                lstMessages.Items.Add(DynamicTranslator.ExpertRule(rule.ClinicalReportMessage));
            }
        }

        /// <summary>
        /// Lists the isolate criteria and then the drug criteria, skipping slot 0 in each. Fields
        /// and drugs are resolved through the lab's field and drug tables by the numbers stored in
        /// each criterion, and "(Exclude)" marks the criteria that exclude isolates.
        /// </summary>
        private void DisplayIsolateSelections()
        {
            lstIsolatesCriteria.Items.Clear();
            for (int i = 1; i < RuleCriteria.Length; i++)
            {
                string text = DynamicTranslator.DataField(Globals.s_labDataFields[RuleCriteria[i].VariableFieldNumber].Description) + ":   " + RuleCriteria[i].DisplayText;
                if (RuleCriteria[i].ExcludeIsolate) text += string.Format("  ({0})", TorroTec_Resources.Resources.Exclude);
                lstIsolatesCriteria.Items.Add(text);
            }
            for (int i = 1; i < DrugCriteria.Length; i++)
            {
                string text = Globals.s_labDrugs[DrugCriteria[i].AntibioticNumber].DrugCodeComplete + ":   " + DrugCriteria[i].DisplayText;
                if (DrugCriteria[i].ExcludeIsolate) text += string.Format("  ({0})", TorroTec_Resources.Resources.Exclude);
                lstIsolatesCriteria.Items.Add(text);
            }
        }

        private void DisplayOrganismSelections()
        {
            lstAnalysisOrganisms.Items.Clear();
            for (int i = 1; i < AnalysisOrganisms.Length; i++)
                lstAnalysisOrganisms.Items.Add(AnalysisOrganisms[i].Code + "\t" + DynamicTranslator.Organism(AnalysisOrganisms[i].Name));
        }

        /// <summary>
        /// The chosen organisms replace the local array only when the dialog returns OK. The
        /// groupOrganisms value it returns is not used, and the list is redrawn in every case.
        /// </summary>
        private void cmdAnalysisOrganisms_Click(object sender, EventArgs e)
        {
            using (var selectOrganismsForm = new SelectOrganismsForm(SelectOrganismsForm.FormModeOptions.MultiSelect))
            {
                bool groupOrganisms = false;
                selectOrganismsForm.InitializeOrganismList(AnalysisOrganisms);
                if (FormHelper.ShowModalChild(this, selectOrganismsForm, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    selectOrganismsForm.RetrieveFormOptions(ref AnalysisOrganisms, ref groupOrganisms);
            }
            DisplayOrganismSelections();
        }

        private void cmdIsolatesSelective_Click(object sender, EventArgs e)
        {
            // the criteria list edits the shared criteria arrays: the rule's criteria go there and come back
            Globals.s_criteria = RuleCriteria.ToArray();
            // ToArray hands the dialog new arrays, so the local arrays stay as they were while it
            // runs.
            Globals.s_drugCriteriaAbridged = DrugCriteriaAbridged.ToArray();
            string[] lsDatabaseCodes = new string[1];
            string[] lsDisplayText = new string[1];
            int[] lnAnalysisCodes = new int[1];
            string[] lsVariableCodes = new string[1];
            modDatabaseTools.PutDataFieldInfoInArrays(ref Globals.s_labDataFields, ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);
            using (var isolateCriteriaList = new IsolateCriteriaList())
            {
                isolateCriteriaList.GetIsolateCriteria(ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);
                FormHelper.ShowModalChild(this, isolateCriteriaList, false, FormStartPosition.CenterParent);
            }
            // The globals are copied back whatever way the dialog closed. The full drug criteria
            // list is rebuilt from the abridged one.
            RuleCriteria = Globals.s_criteria.ToArray();
            DrugCriteriaAbridged = Globals.s_drugCriteriaAbridged.ToArray();
            DrugCriteria = DrugCriteriaAbridged.ToArray();
            DisplayIsolateSelections();
        }

        /// <summary>
        /// The alerts dialog works on the shared rule, so only the display needs refreshing after
        /// it closes.
        /// </summary>
        private void cmdExpertRuleAlerts_Click(object sender, EventArgs e)
        {
            using (var expertRuleAlerts = new frmExpertRuleAlerts())
            {
                expertRuleAlerts.LoadForm();
                FormHelper.ShowModalChild(this, expertRuleAlerts, false, FormStartPosition.CenterParent);
            }
            DisplayExpertRuleAlerts();
        }

        private void cmdExpertRuleMessages_Click(object sender, EventArgs e)
        {
            using (var expertRuleMessages = new frmAlertMessages())
            {
                expertRuleMessages.LoadForm();
                FormHelper.ShowModalChild(this, expertRuleMessages, false, FormStartPosition.CenterParent);
            }
            DisplayExpertRuleMessages();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // At least one organism, isolate criterion or drug criterion is required. With all
            // three arrays at length 1 (only the unused slot), the form stays open and focus goes
            // to the Organisms button.
            if (AnalysisOrganisms.Length <= 1 && RuleCriteria.Length <= 1 && DrugCriteria.Length <= 1)
            {
                cmdAnalysisOrganisms.Focus();
                MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotEnteredAnyOrganismOrIsolateCriteria, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // The ref local points to the shared global, so every assignment below changes the
            // rule the caller reads.
            ref var rule = ref Globals.s_expertRuleUserDefinedTemp;
            rule.RuleEnabled = chkActiveRule.Checked;
            rule.RuleSource = "User-defined";
            rule.RuleDescriptionDisplay = txtDescription.Text.Trim();
            rule.RuleDescriptionEnglish = rule.RuleDescriptionDisplay;
            // Inverse of the LoadForm mapping: selected index 2 (Low) gives the priority whose
            // value is High minus 2.
            rule.RulePriority = ExpertRule.RulePriorities.LookupByValue(ExpertRule.RulePriorities.High.Value - cmbExpertRulePriority.SelectedIndex);
            // When no laboratory code is set, the display source falls back to "User-defined".
            rule.RuleSourceDisplay = !string.IsNullOrEmpty(Globals.Laboratory.LaboratoryCode) ? Globals.Laboratory.LaboratoryCode : rule.RuleSource;
            // A single organism is shown by its name. Several are joined by code, for example
            // codes "eco" and "sau" give "eco, sau". With no organisms, Skip(1) leaves nothing and
            // the result is an empty string.
            if (AnalysisOrganisms.Length == 2)
                rule.OrganismNames = AnalysisOrganisms[1].Name;
            else
                rule.OrganismNames = string.Join(", ", AnalysisOrganisms.Skip(1).Select(o => o.Code));
            // Copies are stored, so later edits to the local arrays do not reach the saved rule.
            rule.Organisms = AnalysisOrganisms.ToArray();
            rule.Criteria = RuleCriteria.ToArray();
            rule.DrugCriteriaSets[1].DrugCriteria = DrugCriteria.ToArray();
            rule.DrugCriteriaSets[1].DrugCriteriaAbridged = DrugCriteriaAbridged.ToArray();
            rule.UseOrOperator = Globals.Analysis.OrCriteria;
            rule.ExcludeQC = Globals.Analysis.ExcludeQC;
            rule.ExcludeScreening = Globals.Analysis.ExcludeScreening;
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Closes the form without touching the shared rule. Any changes already made through the
        /// Alerts or Messages dialogs stay in it.
        /// </summary>
        private void cmdCancel_Click(object sender, EventArgs e)
        {
            m_Cancel = true;
            Close();
        }

        #region Designer

        private Label lblDescription;
        private TextBox txtDescription;
        private CheckBox chkActiveRule;
        private ComboBox cmbExpertRulePriority;
        private Button cmdAnalysisOrganisms;
        private ListBox lstAnalysisOrganisms;
        private Button cmdIsolatesSelective;
        private ListBox lstIsolatesCriteria;
        private Button cmdExpertRuleAlerts;
        private ListBox lstAlerts;
        private Button cmdExpertRuleMessages;
        private ListBox lstMessages;
        private Button cmdOK;
        private Button cmdCancel;

        /// <summary>
        /// Builds a fixed-size dialog with absolute control positions and wires the six buttons to
        /// their handlers. The form's Name is set to "frmExpertRuleDefine", not to the class name.
        /// </summary>
        private void InitializeComponent()
        {
            lblDescription = new Label { Name = "lblDescription", Text = "Description", Location = new Point(12, 14), Size = new Size(100, 18) };
            txtDescription = new TextBox { Name = "txtDescription", Location = new Point(116, 12), Size = new Size(420, 20) };
            chkActiveRule = new CheckBox { Name = "chkActiveRule", Text = "Active", Location = new Point(116, 40), Size = new Size(140, 22) };
            cmbExpertRulePriority = new ComboBox { Name = "cmbExpertRulePriority", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(336, 40), Size = new Size(200, 21) };
            cmdAnalysisOrganisms = new Button { Name = "cmdAnalysisOrganisms", Text = TorroTec_Resources.Resources.Organisms, Location = new Point(12, 76), Size = new Size(100, 25) };
            lstAnalysisOrganisms = new ListBox { Name = "lstAnalysisOrganisms", Location = new Point(116, 76), Size = new Size(420, 56) };
            cmdIsolatesSelective = new Button { Name = "cmdIsolatesSelective", Text = TorroTec_Resources.Resources.IsolateCriteria, Location = new Point(12, 140), Size = new Size(100, 25) };
            lstIsolatesCriteria = new ListBox { Name = "lstIsolatesCriteria", Location = new Point(116, 140), Size = new Size(420, 56) };
            cmdExpertRuleAlerts = new Button { Name = "cmdExpertRuleAlerts", Text = "Alerts", Location = new Point(12, 204), Size = new Size(100, 25) };
            lstAlerts = new ListBox { Name = "lstAlerts", Location = new Point(116, 204), Size = new Size(420, 56) };
            cmdExpertRuleMessages = new Button { Name = "cmdExpertRuleMessages", Text = "Messages", Location = new Point(12, 268), Size = new Size(100, 25) };
            lstMessages = new ListBox { Name = "lstMessages", Location = new Point(116, 268), Size = new Size(420, 56) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(360, 336), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(452, 336), Size = new Size(84, 25) };
            SuspendLayout();
            cmdAnalysisOrganisms.Click += cmdAnalysisOrganisms_Click;
            cmdIsolatesSelective.Click += cmdIsolatesSelective_Click;
            cmdExpertRuleAlerts.Click += cmdExpertRuleAlerts_Click;
            cmdExpertRuleMessages.Click += cmdExpertRuleMessages_Click;
            cmdOK.Click += cmdOK_Click;
            cmdCancel.Click += cmdCancel_Click;
            //
            // DefineExpertRule
            //
            ClientSize = new Size(548, 373);
            Controls.AddRange(new Control[] { lblDescription, txtDescription, chkActiveRule, cmbExpertRulePriority, cmdAnalysisOrganisms, lstAnalysisOrganisms,
                cmdIsolatesSelective, lstIsolatesCriteria, cmdExpertRuleAlerts, lstAlerts, cmdExpertRuleMessages, lstMessages, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmExpertRuleDefine";
            Text = "Expert rule";
            ResumeLayout(false);
        }

        #endregion
    }
}
