/*
 * Lets the user view and manage the expert rules that belong to one selective-reporting panel. It
 * works on a 1-based ExpertRule array whose index doubles as each rule's number. The constructor
 * keeps the array and fills a DataTable with one row per matching rule; each row holds two display
 * strings built by GetRuleTextForGrid and the hidden array index, and the grid is bound to that
 * table. New, Edit, Delete and Copy change the array and the table together so the hidden
 * RuleNumber column keeps pointing at array indices. New and Edit pass rule data to and from the
 * define dialog through Globals.s_expertRulesAbxReportingTemp, and the caller reads the whole
 * array back through RetrieveFormOptions.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{

    partial class SelectiveRuleListConfiguration : FormTemplate
    {
        /// <summary>
        /// PanelNumber must be set before LoadForm() runs, because LoadForm() picks rules by it;
        /// the table and grid columns are built here in the constructor, before the form's Load
        /// handler sizes them.
        /// </summary>
        public SelectiveRuleListConfiguration(int panelNumber_, ExpertRule[] initialRules)
        {
            InitializeComponent();
            PanelNumber = panelNumber_;
            _localRules = initialRules;
            LoadForm();
        }

        /// <summary>
        /// Handler for the form's Load event, wired in the designer; the grid is already bound by
        /// then, so this first resize call can split the width between the two text columns.
        /// </summary>
        private void LoadForm(object eventSender, EventArgs eventArgs)
        {
            GridResized(null, null);
        }

        protected override void ApplyTranslations()
        {
            Cancel_Button.Text = Resources.Cancel1;
            OKButton.Text = Resources.OK1;
            CopyButton.Text = Resources.Copy;
            EditButton.Text = Resources.Edit1;
            NewButton.Text = Resources.New1;
            DeleteButton.Text = Resources.Delete1;
            // The window title is the translated caption, a hyphen spacer and the profile name
            // indexed by this form's panel number.
            Text = Resources.AdditionalRules + TextConstants.HyphenSpacer + Globals.s_profileNames[PanelNumber];
        }

        private int PanelNumber { get; set; }

        readonly DataTable _selectiveRuleTable = new();
        /// <summary>
        /// Working copy of the rule array, 1-based: index 0 is skipped by every loop here, and a
        /// rule's index is the number stored in the hidden RuleNumber column.
        /// </summary>
        private ExpertRule[] _localRules;

        private class Columns
        {
            public static string IsolateCriteria { get; private set; } = "IsolateCriteria";

            public static string AntibioticsForReport { get; private set; } = "AntibioticsForReport";

            public static string RuleNumber { get; private set; } = "RuleNumber";
        }

        #region AdditionalRuleToolStrip

        private void LoadForm()
        {
            _selectiveRuleTable.Columns.AddRange(new[] { new DataColumn(Columns.IsolateCriteria, typeof(string)), new DataColumn(Columns.AntibioticsForReport, typeof(string)), new DataColumn(Columns.RuleNumber, typeof(int)) });
            {
                // UBound gives the last valid index, so an array of length 5 yields rules 1 to 4.
                int loopTo = Information.UBound(_localRules, 1);
                for (int ruleIndex = 1; ruleIndex <= loopTo; ruleIndex++)
                {
                    // Only rules assigned to this panel get a row, but the array still holds all
                    // rules, so the others are returned unchanged.
                    if (_localRules[ruleIndex].AbxSelectivePanel == PanelNumber)
                    {
                        DataRow r = _selectiveRuleTable.NewRow();
                        int field = 0;
                        r[Columns.IsolateCriteria] = GetRuleTextForGrid(ref ruleIndex, ref field, ref _localRules);
                        field = 1;
                        r[Columns.AntibioticsForReport] = GetRuleTextForGrid(ref ruleIndex, ref field, ref _localRules);
                        // Stores the array index, not a row count, so the handlers can go from a
                        // grid row back to the array element.
                        r[Columns.RuleNumber] = ruleIndex;
                        _selectiveRuleTable.Rows.Add(r);
                    }
                }
            }
            _selectiveRuleTable.AcceptChanges();
            var g = SelectiveRulesDataGrid;
            g.DataSource = _selectiveRuleTable;
            g.AllowUserToAddRows = false;
            g.AllowUserToDeleteRows = false;
            g.AllowUserToResizeColumns = true;
            g.Columns[0].HeaderText = Resources.IsolateCriteria;
            g.Columns[1].HeaderText = Resources.AntibioticsForTheClinicalReport;
            g.Columns[2].HeaderText = Resources.RuleNumber;
            // The rule number is the third column and stays hidden; Edit and Copy read it as the
            // last column by position.
            g.Columns[2].Visible = false;
            for (int i = 0; i <= 2; i++)
            {
                g.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                g.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                g.Columns[i].HeaderCell.Style.WrapMode = DataGridViewTriState.True;
                g.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            }
            // With no rules for this panel, Edit, Delete and Copy start disabled.
            AdjustButtonsEnabled();
        }

        /// <summary>
        /// Returns the whole working array, rules of other panels included, with any changes made
        /// in this dialog.
        /// </summary>
        public ExpertRule[] RetrieveFormOptions()
        {
            return _localRules;
        }

        private void OKButton_Click(object s, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        private void NewButton_Click(object s, EventArgs e)
        {
            // frmAbxSelectiveRuleDefine works on the shared global temp rule, which is reset
            // before the dialog opens in new mode (LoadForm(false)).
            Globals.s_expertRulesAbxReportingTemp.Initialize();
            bool cancel = false;
            using (frmAbxSelectiveRuleDefine frm = new())
            {
                frm.LoadForm(false);
                FormHelper.ShowModalChild(this, frm, false);
                frm.RetrieveFormOptions(ref cancel);
            }

            if (!cancel)
            {
                // Grows the array by one element: UBound + 1 is the current length, plus one more;
                // e.g. UBound 3 (length 4) becomes length 5 and the new rule goes to index 4.
                Array.Resize(ref _localRules, Information.UBound(_localRules, 1) + 1 + 1);
                int ruleNumber = Information.UBound(_localRules, 1);
                // The new rule is tied to this panel and numbered by its array index before it is
                // stored.
                Globals.s_expertRulesAbxReportingTemp.AbxSelectivePanel = PanelNumber;
                Globals.s_expertRulesAbxReportingTemp.RuleNumber = Information.UBound(_localRules, 1);
                _localRules[ruleNumber] = Globals.s_expertRulesAbxReportingTemp;
                DataRow r = _selectiveRuleTable.NewRow();
                int field = 0;
                r[Columns.IsolateCriteria] = GetRuleTextForGrid(ref ruleNumber, ref field, ref _localRules);
                field = 1;
                r[Columns.AntibioticsForReport] = GetRuleTextForGrid(ref ruleNumber, ref field, ref _localRules);
                r[Columns.RuleNumber] = ruleNumber;
                _selectiveRuleTable.Rows.Add(r);
                AdjustButtonsEnabled();
            }
        }

        private void EditButton_Click(object s, EventArgs e)
        {
            // Reads the hidden RuleNumber cell, the last column, of the current row; its value is
            // the array index of the rule to edit.
            int ruleIndex = DatabaseHelper.NullSafeInt(SelectiveRulesDataGrid.Rows[SelectiveRulesDataGrid.CurrentRow.Index].Cells[SelectiveRulesDataGrid.Columns.Count - 1].Value, -1);
            Globals.s_expertRulesAbxReportingTemp.Initialize();
            // In edit mode (LoadForm(true)) the dialog works on the global temp rule, so the
            // selected rule is placed there first and copied back only if the user did not cancel.
            Globals.s_expertRulesAbxReportingTemp = _localRules[ruleIndex];
            bool cancel = false;
            using (frmAbxSelectiveRuleDefine frm = new())
            {
                frm.LoadForm(true);
                FormHelper.ShowModalChild(this, frm, false);
                frm.RetrieveFormOptions(ref cancel);
            }

            if (!cancel)
            {
                _localRules[ruleIndex] = Globals.s_expertRulesAbxReportingTemp;
                // Filters the table to the row whose RuleNumber equals the edited index, then
                // refreshes that row's two display strings through dataView[0].
                using (var dataView = new DataView(_selectiveRuleTable) { RowFilter = string.Format("[{0}] = '{1}'", Columns.RuleNumber, ruleIndex) })
                {
                    int x = 0;
                    dataView[0][Columns.IsolateCriteria] = GetRuleTextForGrid(ref ruleIndex, ref x, ref _localRules);
                    x = 1;
                    dataView[0][Columns.AntibioticsForReport] = GetRuleTextForGrid(ref ruleIndex, ref x, ref _localRules);
                }
            }
        }

        private void DeleteButton_Click(object s, EventArgs e)
        {
            var g = SelectiveRulesDataGrid;
            if (g.SelectedRows.Count == 0)
            {
                MessageBox.Show("Please select the rule you want to delete!");
                return;
            }

            // Reads the rule number by column name from the selected row; a null cell gives -1.
            int tempRuleNumber = DatabaseHelper.NullSafeInt(g.SelectedRows[0].Cells[Columns.RuleNumber].Value, -1);
            if (MessageBox.Show(Resources.DoYouWantToDeleteThisRule, Resources.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Removing a row from a grid bound to a DataTable also removes the row from
                // _selectiveRuleTable.
                g.Rows.Remove(g.SelectedRows[0]);
                // Shifts every later rule down one slot and lowers its RuleNumber so indices stay
                // contiguous; e.g. deleting 2 with UBound 4 moves rules 3 and 4 into slots 2 and
                // 3. Rules of other panels are renumbered too.
                for (int i = tempRuleNumber, loopTo = Information.UBound(_localRules, 1) - 1; i <= loopTo; i++)
                {
                    _localRules[i] = _localRules[i + 1];
                    _localRules[i].RuleNumber -= 1;
                }

                // Resizing to the old UBound drops the last slot, which now duplicates the one
                // before it: length 5 becomes 4.
                Array.Resize(ref _localRules, Information.UBound(_localRules, 1));
                // Table rows numbered above the deleted rule are lowered by one to match the
                // shifted array, so in the example rows 3 and 4 become 2 and 3.
                using (var dataView = new DataView(_selectiveRuleTable) { RowFilter = string.Format("[{0}] > '{1}'", Columns.RuleNumber, tempRuleNumber) })
                {
                    foreach (DataRowView row in dataView)
                    {
                        row[Columns.RuleNumber] = DatabaseHelper.NullSafeInt(row[Columns.RuleNumber], -1) - 1;
                    }
                }
                AdjustButtonsEnabled();
            }
        }

        private void CopyButton_Click(object s, EventArgs e)
        {
            var g = SelectiveRulesDataGrid;
            if (g.SelectedRows.Count == 0)
            {
                MessageBox.Show(Resources.NoRecordHasBeenSelected);
            }
            else
            {
                // Unlike Delete, this reads the current row's last column by position; with
                // MultiSelect off and full-row selection, that row is the selected rule.
                int tempRuleNumber = DatabaseHelper.NullSafeInt(g.Rows[g.CurrentRow.Index].Cells[g.Columns.Count - 1].Value, -1);
                if (MessageBox.Show("Do you want to copy this rule?", "Copy rule", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // Same one-element growth as New; the source rule goes into the new last slot,
                    // is renumbered to that index and marked user-defined. It keeps the source's
                    // panel, so the copy shows in this grid.
                    Array.Resize(ref _localRules, Information.UBound(_localRules, 1) + 1 + 1);
                    _localRules[Information.UBound(_localRules, 1)] = _localRules[tempRuleNumber];
                    int ruleNumber = Information.UBound(_localRules, 1);
                    _localRules[ruleNumber].RuleNumber = ruleNumber;
                    _localRules[ruleNumber].RuleSource = "User-defined";
                    DataRow r = _selectiveRuleTable.NewRow();
                    int field = 0;
                    r[Columns.IsolateCriteria] = GetRuleTextForGrid(ref ruleNumber, ref field, ref _localRules);
                    field = 1;
                    r[Columns.AntibioticsForReport] = GetRuleTextForGrid(ref ruleNumber, ref field, ref _localRules);
                    r[Columns.RuleNumber] = ruleNumber;
                    _selectiveRuleTable.Rows.Add(r);
                }
            }
        }

        #endregion

        /// <summary>
        /// Splits the grid's usable width between the two visible text columns; integer division
        /// gives any odd pixel to the second column, e.g. 587 becomes 293 and 294.
        /// </summary>
        private void GridResized(object s, EventArgs e)
        {
            // if grid doesn't contain any columns, return
            if (SelectiveRulesDataGrid.Columns.Count != 0)
            {
                int usableGridWidth = SelectiveRulesDataGrid.GetUsableGridWidth();
                int newIsolateCriteriaColumnWidth = usableGridWidth / 2;
                SelectiveRulesDataGrid.Columns[Columns.IsolateCriteria].Width = newIsolateCriteriaColumnWidth;
                SelectiveRulesDataGrid.Columns[Columns.AntibioticsForReport].Width = usableGridWidth - newIsolateCriteriaColumnWidth;
            }
        }

        /// <summary>
        /// Builds one display string for a rule: field 0 tells which isolates it applies to, field
        /// 1 which antibiotics are reported, field 2 the rule number; any other field yields an
        /// empty string. The ref parameters are not reassigned here.
        /// </summary>
        private string GetRuleTextForGrid(ref int theRuleNumber, ref int theFieldIndex, ref ExpertRule[] theRules)
        {
            string retVal, temp;
            ref var theRule = ref theRules[theRuleNumber];
            retVal = string.Empty;
            switch (theFieldIndex)
            {
                case 0:
                    {
                        retVal = string.Empty;
                        // Each general criterion is written as the translated lab field
                        // description, a colon, its display text and an optional Exclude mark.
                        int loopTo = Information.UBound(theRule.Criteria, 1);
                        for (int criteriaNum = 1; criteriaNum <= loopTo; criteriaNum++)
                        {
                            ref var ct = ref theRule.Criteria[criteriaNum];
                            retVal = retVal + DynamicTranslator.DataField(Globals.s_labDataFields[ct.VariableFieldNumber].Description) + ": ";
                            retVal += ct.DisplayText;
                            if (ct.ExcludeIsolate)
                                retVal += string.Format("  ({0})", Resources.Exclude);
                            // A comma follows each general criterion but the last, and also the
                            // last one when the first drug criteria set has entries in
                            // DrugCriteria, so the drug criteria continue the list.
                            if (criteriaNum != Information.UBound(theRule.Criteria, 1) || Information.UBound(theRule.DrugCriteriaSets[1].DrugCriteria, 1) > 0)
                                retVal += ", ";
                        }

                        // Drug criteria come only from the first set's abridged list, each written
                        // as the drug's display code followed by the criterion text.
                        int loopTo1 = Information.UBound(theRule.DrugCriteriaSets[1].DrugCriteriaAbridged, 1);
                        for (int criteriaNum = 1; criteriaNum <= loopTo1; criteriaNum++)
                        {
                            ref var ct = ref theRule.DrugCriteriaSets[1].DrugCriteriaAbridged[criteriaNum];
                            retVal += Globals.s_labDrugs[ct.AntibioticNumber].DrugCodeCompleteDisplay;
                            retVal += ct.DisplayText;
                            if (ct.ExcludeIsolate)
                                retVal += string.Format("  ({0})", Resources.Exclude);
                            if (criteriaNum != Information.UBound(theRule.DrugCriteriaSets[1].DrugCriteriaAbridged, 1))
                                retVal += ", ";
                        }

                        // A rule with no criteria of either kind is shown as applying to all
                        // isolates.
                        if (string.IsNullOrEmpty(retVal))
                            retVal = Resources.AllIsolates;
                        break;
                    }
                case 1:
                    {
                        retVal = string.Empty;
                        int loopTo2 = Information.UBound(theRule.AbxSelectiveReporting, 1);
                        for (int abxReportingRule = 1; abxReportingRule <= loopTo2; abxReportingRule++)
                        {
                            // Negative entries stand for groups: -2 for all first- and second-line
                            // antibiotics, -1 for all antibiotics; any other value is an index
                            // into s_labDrugs.
                            switch (theRule.AbxSelectiveReporting[abxReportingRule])
                            {
                                case -2:
                                    {
                                        temp = Resources.AllFirstAndSecondLineAntibiotics;
                                        break;
                                    }

                                case -1:
                                    {
                                        temp = Resources.AllAntibiotics;
                                        break;
                                    }

                                default:
                                    {
                                        temp = Globals.s_labDrugs[theRule.AbxSelectiveReporting[abxReportingRule]].DrugCodeCompleteDisplay;
                                        break;
                                    }
                            }

                            retVal += temp;
                            if (abxReportingRule < Information.UBound(theRule.AbxSelectiveReporting, 1))
                                retVal += ", ";
                        }

                        // A single Exclude mark for the whole list is appended when
                        // AbxSelectiveReportingExclude is set.
                        retVal += Interaction.IIf(theRule.AbxSelectiveReportingExclude == false, "", " (" + Resources.Exclude + ")");
                        break;
                    }
                case 2:
                    {
                        retVal = theRuleNumber.ToString();
                        break;
                    }
            }

            return retVal;
        }

        private void AdjustButtonsEnabled()
        {
            // Edit, Delete and Copy need a row to act on, so they are enabled only while the grid
            // has rows; each assignment is skipped when the button already has that state.
            bool b = SelectiveRulesDataGrid.Rows.Count > 0;
            if (EditButton.Enabled != b)
                EditButton.Enabled = b;
            if (DeleteButton.Enabled != b)
                DeleteButton.Enabled = b;
            if (CopyButton.Enabled != b)
                CopyButton.Enabled = b;
        }
    }
}
