/*
 * LoadForm copies the rule's isolate criteria, its abridged antibiotic criteria and its reported
 * antibiotics out of Globals.s_expertRulesAbxReportingTemp into the form's own arrays and the
 * checked list. cmdIsolateCriteria_Click passes the criteria through Globals.s_criteria and
 * Globals.s_drugCriteriaAbridged while IsolateCriteriaList is shown, then takes them back.
 * cmdOK_Click writes everything into the same rule and clears m_Cancel, which RetrieveFormOptions
 * reports to the caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Defines one additional (selective reporting) rule of an antibiotic panel (SelectiveRuleListConfiguration): the isolates
    /// it applies to and the antibiotics it reports (or leaves out) on the clinical report. The rule is exchanged through
    /// Globals.s_expertRulesAbxReportingTemp; in AbxSelectiveReporting -1 stands for all antibiotics and -2 for all first- and
    /// second-line antibiotics, other values are antibiotic numbers.
    /// </summary>
    internal class frmAbxSelectiveRuleDefine : FormTemplate
    {
        /// <summary>
        /// Stays true unless OK stores the rule, so closing by Cancel or by the window's close box
        /// counts as cancelled.
        /// </summary>
        private bool m_Cancel = true;
        /// <summary>
        /// The criteria arrays are 1-based with slot 0 unused, so a length-1 array means no
        /// criteria.
        /// </summary>
        private Criteria[] RuleCriteria = new Criteria[1];
        private Criteria[] DrugCriteriaAbridged = new Criteria[1];
        // the value stored for each line of the antibiotic list
        private readonly List<int> AntibioticValues = new List<int>();

        public frmAbxSelectiveRuleDefine()
        {
            InitializeComponent();
        }

        public void LoadForm(bool editMode)
        {
            var rule = Globals.s_expertRulesAbxReportingTemp;
            // Works on a copy of the array, so the rule is not touched until OK.
            RuleCriteria = (rule.Criteria ?? new Criteria[1]).ToArray();
            // Only set 1 of DrugCriteriaSets is read; when it or its criteria are missing, the
            // form starts with no antibiotic criteria.
            DrugCriteriaAbridged = rule.DrugCriteriaSets != null && rule.DrugCriteriaSets.Length > 1 && rule.DrugCriteriaSets[1].DrugCriteriaAbridged != null
                ? rule.DrugCriteriaSets[1].DrugCriteriaAbridged.ToArray() : new Criteria[1];

            // Slot 0 is skipped: {0, -2, 5} ticks the first- and second-line line and antibiotic
            // 5.
            var reported = new HashSet<int>((rule.AbxSelectiveReporting ?? new int[1]).Skip(1));
            lstAntibiotics.Items.Clear();
            AntibioticValues.Clear();
            // The two group lines come first, so row 0 holds -1, row 1 holds -2 and row k + 1
            // holds antibiotic k.
            AddAntibiotic(-1, TorroTec_Resources.Resources.AllAntibiotics, reported);
            AddAntibiotic(-2, TorroTec_Resources.Resources.AllFirstAndSecondLineAntibiotics, reported);
            // UBound gives the highest index of s_labDrugs; antibiotics are numbered from 1.
            for (int k = 1; k <= Information.UBound(Globals.s_labDrugs, 1); k++)
                AddAntibiotic(k, Globals.s_labDrugs[k].DrugCodeCompleteDisplay + "\t" + Globals.s_labDrugs[k].DrugNameComplete, reported);

            // A new rule always starts as Print; only edit mode takes the stored exclude flag.
            optExclude.Checked = editMode && rule.AbxSelectiveReportingExclude;
            optInclude.Checked = !optExclude.Checked;
            DisplayIsolateSelections();
        }

        public void RetrieveFormOptions(ref bool cancel)
        {
            // Only ever sets cancel to true; after OK the caller's value is left as it was passed
            // in.
            if (m_Cancel) cancel = true;
        }

        private void AddAntibiotic(int value, string text, HashSet<int> reported)
        {
            // Value and row are added together, so AntibioticValues[i] belongs to row i of
            // lstAntibiotics.
            AntibioticValues.Add(value);
            lstAntibiotics.Items.Add(text, reported.Contains(value));
        }

        private void DisplayIsolateSelections()
        {
            lstIsolatesCriteria.Items.Clear();
            // Starts at 1 to skip the unused slot 0; VariableFieldNumber indexes
            // Globals.s_labDataFields.
            for (int i = 1; i < RuleCriteria.Length; i++)
            {
                string text = DynamicTranslator.DataField(Globals.s_labDataFields[RuleCriteria[i].VariableFieldNumber].Description) + ": " + RuleCriteria[i].DisplayText;
                if (RuleCriteria[i].ExcludeIsolate) text += string.Format("  ({0})", TorroTec_Resources.Resources.Exclude);
                lstIsolatesCriteria.Items.Add(text);
            }
            for (int i = 1; i < DrugCriteriaAbridged.Length; i++)
            {
                // The antibiotic's code is followed directly by the criterion's display text.
                string text = Globals.s_labDrugs[DrugCriteriaAbridged[i].AntibioticNumber].DrugCodeCompleteDisplay + DrugCriteriaAbridged[i].DisplayText;
                if (DrugCriteriaAbridged[i].ExcludeIsolate) text += string.Format("  ({0})", TorroTec_Resources.Resources.Exclude);
                lstIsolatesCriteria.Items.Add(text);
            }
            // A rule with no criteria applies to every isolate, shown as a single all-isolates
            // line.
            if (lstIsolatesCriteria.Items.Count == 0) lstIsolatesCriteria.Items.Add(TorroTec_Resources.Resources.AllIsolates);
        }

        private void cmdIsolateCriteria_Click(object sender, EventArgs e)
        {
            // the criteria list edits the shared criteria arrays: the rule's criteria go there and come back
            Globals.s_criteria = RuleCriteria.ToArray();
            // Copies go out, so what IsolateCriteriaList changes reaches this form only through
            // the copy back below.
            Globals.s_drugCriteriaAbridged = DrugCriteriaAbridged.ToArray();
            string[] lsDatabaseCodes = new string[1];
            string[] lsDisplayText = new string[1];
            int[] lnAnalysisCodes = new int[1];
            string[] lsVariableCodes = new string[1];
            // Fills the four parallel arrays of field codes and texts that GetIsolateCriteria
            // takes.
            modDatabaseTools.PutDataFieldInfoInArrays(ref Globals.s_labDataFields, ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);
            using (var isolateCriteriaList = new IsolateCriteriaList())
            {
                isolateCriteriaList.GetIsolateCriteria(ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);
                FormHelper.ShowModalChild(this, isolateCriteriaList, false, FormStartPosition.CenterParent);
            }
            // Read back however the child was closed; whatever it left in the shared arrays
            // becomes this form's criteria.
            RuleCriteria = Globals.s_criteria.ToArray();
            DrugCriteriaAbridged = Globals.s_drugCriteriaAbridged.ToArray();
            DisplayIsolateSelections();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // The leading 0 keeps the stored list 1-based, matching the Skip(1) in LoadForm.
            var reported = new List<int> { 0 };
            foreach (int index in lstAntibiotics.CheckedIndices)
                reported.Add(AntibioticValues[index]);
            // A count of 1 means nothing is ticked; the warning is shown and the dialog stays
            // open.
            if (reported.Count == 1)
            {
                MessageBox.Show(TorroTec_Resources.Resources.AntibioticsForTheClinicalReport, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // A ref local, so the assignments below change the global rule itself.
            ref var rule = ref Globals.s_expertRulesAbxReportingTemp;
            rule.Criteria = RuleCriteria.ToArray();
            rule.DrugCriteriaSets[1].DrugCriteriaAbridged = DrugCriteriaAbridged.ToArray();
            // DrugCriteriaAbridged and DrugCriteria of set 1 each get their own copy of the same
            // criteria.
            rule.DrugCriteriaSets[1].DrugCriteria = DrugCriteriaAbridged.ToArray();
            rule.AbxSelectiveReporting = reported.ToArray();
            rule.AbxSelectiveReportingExclude = optExclude.Checked;
            // The only place m_Cancel is cleared.
            m_Cancel = false;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private Button cmdIsolateCriteria;
        private ListBox lstIsolatesCriteria;
        private Label lblAntibiotics;
        private CheckedListBox lstAntibiotics;
        private RadioButton optInclude;
        private RadioButton optExclude;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            cmdIsolateCriteria = new Button { Name = "cmdIsolateCriteria", Text = TorroTec_Resources.Resources.IsolateCriteria, Location = new Point(12, 12), Size = new Size(140, 25) };
            lstIsolatesCriteria = new ListBox { Name = "lstIsolatesCriteria", Location = new Point(160, 12), Size = new Size(380, 70) };
            lblAntibiotics = new Label { Name = "lblAntibiotics", Text = TorroTec_Resources.Resources.AntibioticsForTheClinicalReport, Location = new Point(12, 94), Size = new Size(528, 18) };
            lstAntibiotics = new CheckedListBox { Name = "lstAntibiotics", CheckOnClick = true, Location = new Point(12, 114), Size = new Size(528, 214) };
            optInclude = new RadioButton { Name = "optInclude", Text = "Print", Location = new Point(12, 336), Size = new Size(160, 22) };
            optExclude = new RadioButton { Name = "optExclude", Text = TorroTec_Resources.Resources.DoNotPrint, Location = new Point(180, 336), Size = new Size(160, 22) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(364, 368), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(456, 368), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            cmdIsolateCriteria.Click += cmdIsolateCriteria_Click;
            cmdOK.Click += cmdOK_Click;
            //
            // frmAbxSelectiveRuleDefine
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(552, 405);
            Controls.AddRange(new Control[] { cmdIsolateCriteria, lstIsolatesCriteria, lblAntibiotics, lstAntibiotics, optInclude, optExclude, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmAbxSelectiveRuleDefine";
            Text = TorroTec_Resources.Resources.AdditionalRules;
            ResumeLayout(false);
        }

        #endregion
    }
}
