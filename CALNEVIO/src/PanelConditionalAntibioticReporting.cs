/*
 * Lets the user choose, per antibiotic panel, whether each antibiotic is reported as first-line,
 * second-line or not printed, and set the panel's second-line printing options. The constructor
 * copies the passed-in panel arrays and rule arrays into new arrays, binds a six-column DataTable
 * to the grid and fills the panel combo. Choosing a panel sets _currentPanelNumber and then calls
 * LoadDrugPanel to refill the table. Grid checkbox edits write straight into _drugPanelsSelective,
 * and the option controls write into the current panel's entry of _expertRulesAbxPanels. OK runs
 * ReadPanelsFromGrid before closing, and callers then fetch the edited arrays through
 * RetrieveFormOptions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class PanelConditionalAntibioticReporting : FormTemplate
    {
        /// <summary>
        /// Handlers find the columns by position, not by name: 0 and 1 hold the list position and
        /// drug number, 2 holds the name, and 3 to 5 are the checkboxes for selective values 0, 1
        /// and 2.
        /// </summary>
        private readonly DataTable _conditionalReportingDataTable = new DataTable();
        private readonly ExpertAbxSelectivePanels[] _expertRulesAbxPanels;
        private readonly List<int> _comboPanelNumbers = new List<int>();
        private int[,] _drugPanels;
        private int[,] _drugPanelsSelective;
        private int _currentPanelNumber;
        private ExpertRule[] _expertRulesAbxReporting;

        public PanelConditionalAntibioticReporting(int[,] TheDrugPanels, int[,] TheDrugPanelsSelective, ExpertAbxSelectivePanels[] expertRulesAbxPanels_, ExpertRule[] expertRulesAbxReporting_)
        {
            InitializeComponent();

            // GetUpperBound plus one gives each dimension's length. Array.Copy walks both arrays
            // in row-major order, so when their shapes match every element lands in the same
            // position.
            _drugPanels = new int[TheDrugPanels.GetUpperBound(0) + 1, TheDrugPanels.GetUpperBound(1) + 1];
            Array.Copy(TheDrugPanels, _drugPanels, TheDrugPanels.Length);
            _drugPanelsSelective = new int[TheDrugPanelsSelective.GetUpperBound(0) + 1, TheDrugPanelsSelective.GetUpperBound(1) + 1];
            Array.Copy(TheDrugPanelsSelective, _drugPanelsSelective, TheDrugPanelsSelective.Length);

            // ToArray gives the form its own arrays, so the caller's arrays are not touched until
            // RetrieveFormOptions hands these back.
            _expertRulesAbxPanels = expertRulesAbxPanels_.ToArray();
            _expertRulesAbxReporting = expertRulesAbxReporting_.ToArray();
            _conditionalReportingDataTable.Columns.AddRange(new[]
            {
                new DataColumn("ABX_INDEX", typeof(int)),
                new DataColumn("ABX_NUMBER", typeof(int)),
                new DataColumn("PANELS", typeof(string)),
                new DataColumn("INCLUDE", typeof(bool)),
                new DataColumn("INCLUDE_R", typeof(bool)),
                new DataColumn("NO_INCLUDE", typeof(bool)),
            });

            // The variable is the grid itself. Setting DataSource generates the six columns from
            // the table, so the table's columns must be added first or the loop below would index
            // columns that do not exist.
            var columnsToTranslate = ConditionalPanelReportingGrid;
            {
                columnsToTranslate.DataSource = _conditionalReportingDataTable;
                columnsToTranslate.Visible = true;
                columnsToTranslate.AllowUserToAddRows = false;
                columnsToTranslate.AllowUserToDeleteRows = false;
                columnsToTranslate.AllowUserToResizeColumns = true;

                // The first switch sets the header text and the second sets the layout. Columns 0
                // and 1 are hidden, the name column is as wide as 25 'W' characters and each
                // checkbox column as wide as 15.
                for (var i = 0; i <= 5; i++)
                {
                    switch (i)
                    {
                        case 0:
                            columnsToTranslate.Columns[i].HeaderText = "Index";
                            break;
                        case 1:
                            columnsToTranslate.Columns[i].HeaderText = Resources.Number;
                            break;
                        case 2:
                            columnsToTranslate.Columns[i].HeaderText = Resources.Antibiotics;
                            break;
                        case 3:
                            columnsToTranslate.Columns[i].HeaderText = Resources.FirstLineAntibiotics;
                            break;
                        case 4:
                            columnsToTranslate.Columns[i].HeaderText = Resources.SecondLineAntibiotics;
                            break;
                        case 5:
                            columnsToTranslate.Columns[i].HeaderText = Resources.DoNotPrint;
                            break;
                    }

                    switch (i)
                    {
                        case 0:
                        case 1:
                            columnsToTranslate.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            columnsToTranslate.Columns[i].Visible = false;
                            break;
                        case 2:
                            columnsToTranslate.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            columnsToTranslate.Columns[i].Width = modMiscellaneous.TextWidth(new string('W', 25), Font);
                            break;
                        case 3:
                        case 4:
                        case 5:
                            columnsToTranslate.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            columnsToTranslate.Columns[i].Width = modMiscellaneous.TextWidth(new string('W', 15), Font);
                            break;
                    }

                    columnsToTranslate.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                    columnsToTranslate.Columns[i].HeaderCell.Style.WrapMode = DataGridViewTriState.True;
                }
            }

            // The items are "1" to "5", so item index = count - 1: a stored count of 3 selects
            // index 2, whose text "3" is parsed back on change.
            for (var i = 1; i <= 5; i++)
            {
                cmbNumberOfResistances.Items.Add(i.ToString());
            }

            // Starting at 1 leaves out entry 0, and profiles with no name are skipped.
            // _comboPanelNumbers keeps the real panel number for each combo entry. For example, if
            // profile 2 has no name, combo index 1 maps to panel 3.
            for (var t = 1; t <= Information.UBound(Globals.s_drugPanels, 1); t++)
            {
                if (!string.IsNullOrEmpty(Globals.s_profileNames[t]))
                {
                    cmbAntibioticPanel.Items.Add(Globals.s_profileNames[t]);
                    _comboPanelNumbers.Add(t);
                }
            }
        }

        /// <summary>
        /// Selecting index 0 fires cmbAntibioticPanel_SelectedIndexChanged, which loads the first
        /// panel. With an empty combo nothing loads and _currentPanelNumber stays 0.
        /// </summary>
        private void FormLoadHandler(object s, EventArgs e)
        {
            if (cmbAntibioticPanel.Items.Count > 0)
            {
                cmbAntibioticPanel.SelectedIndex = 0;
            }
        }

        protected override void ApplyTranslations()
        {
            SecondLineAbxLabel.Text = Resources.SecondLineAntibiotics;
            cmdSelectiveReporting.Text = Resources.AdditionalRules1;
            chkPrintIfResistant.Text = Resources.PrintAllSecondLineAntibioticsWithAResultOfResistantOrIntermediate;
            chkPrintIfFirstLinesResistant.Text = Resources.PrintAllSecondLineAntibioticsIfTheIsolateIsResistantToMultipleFirstLineAntibiotics;
            Label1.Text = Resources.ResistantOrIntermediateToHowManyAntibiotics;
            Cancel_Button.Text = Resources.Cancel1;
            OKButton.Text = Resources.OK1;
            lblNoAntibiotics.Text = Resources.NoAntibioticsHaveBeenDefinedForThisPanel;
            Label2.Text = Resources.AntibioticPanel;
            Text = Resources.ConditionalAntibioticReporting;
        }

        /// <summary>
        /// Entry 0 of the rule array is skipped. The result is true if any later rule has this
        /// panel as its AbxSelectivePanel.
        /// </summary>
        private bool IfAnyRulesForPanel(int thePanelNumber)
        {
            return _expertRulesAbxReporting.Skip(1).Any(exp => exp.AbxSelectivePanel == thePanelNumber);
        }

        /// <summary>
        /// Setting the checkboxes and the combo fires their change handlers, which write the same
        /// values back to the current panel. The stored count must be 0 to 5; a count of 0 gives
        /// index -1, which clears the selection.
        /// </summary>
        private void LoadDrugPanel(ref int theCurrentPanelNumber, ref int[,] theDrugPanels, ref int[,] theDrugPanelsSelective)
        {
            ref var LocalPanel = ref _expertRulesAbxPanels[theCurrentPanelNumber];

            chkPrintIfResistant.Checked = LocalPanel.PrintSecondLineIfResistant;
            chkPrintIfFirstLinesResistant.Checked = LocalPanel.PrintSecondLineIfFirstLineResistant;
            cmbNumberOfResistances.SelectedIndex = LocalPanel.NumberOfFirstLineResistant - 1;
            chkAdditionalRules.Checked = IfAnyRulesForPanel(theCurrentPanelNumber);

            _conditionalReportingDataTable.Rows.Clear();

            // Both loops run to the upper bound of s_labDrugs. For each value of PanelNumber, the
            // first drug Y whose entry equals that value gives one row, and the inner break stops
            // the search. Rows therefore come out sorted by that value, drugs with 0 never appear,
            // and when several drugs share a value only the lowest Y is shown. For example,
            // entries [p,4]=1 and [p,2]=2 give rows (1,4) and then (2,2).
            for (var PanelNumber = 1; PanelNumber <= Information.UBound(Globals.s_labDrugs, 1); PanelNumber++)
            {
                for (var Y = 1; Y <= Information.UBound(Globals.s_labDrugs, 1); Y++)
                {
                    if (theDrugPanels[theCurrentPanelNumber, Y] != PanelNumber)
                    {
                        continue;
                    }

                    var NewDataRow = _conditionalReportingDataTable.NewRow();
                    NewDataRow[0] = PanelNumber;
                    NewDataRow[1] = Y;
                    NewDataRow[2] = Globals.s_labDrugs[Y].DrugNameComplete;
                    // Any selective value other than 0, 1 or 2 leaves all three checkbox cells
                    // empty.
                    switch (theDrugPanelsSelective[theCurrentPanelNumber, Y])
                    {
                        case 0:
                            NewDataRow[3] = true;
                            break;
                        case 1:
                            NewDataRow[4] = true;
                            break;
                        case 2:
                            NewDataRow[5] = true;
                            break;
                    }
                    _conditionalReportingDataTable.Rows.Add(NewDataRow);
                    break;
                }
            }

            ConditionalPanelReportingGrid.Refresh();
            // An empty table swaps the grid for the "no antibiotics" label and disables the option
            // panel.
            var HasData = _conditionalReportingDataTable.Rows.Count > 0;

            ConditionalPanelReportingGrid.Visible = HasData;
            lblNoAntibiotics.Visible = !HasData;
            ContentSplitContainer.Panel2.Enabled = HasData;
        }

        /// <summary>
        /// A checkbox click stays a pending edit until EndEdit. Committing on mouse-up makes
        /// CellValueChanged, and so HandleRowCheckboxes, run at once instead of when the cell loses
        /// focus.
        /// </summary>
        private void CommitCheckboxEdit(object s, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex >= 3 && e.RowIndex >= 0)
            {
                ConditionalPanelReportingGrid.EndEdit();
            }
        }

        /// <summary>
        /// Only a box that becomes checked is handled. Unchecking returns early, so a row can end
        /// with no box checked while the array keeps its last value.
        /// </summary>
        private void HandleRowCheckboxes(object s, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex < 3 || e.RowIndex < 0)
            {
                return;
            }

            if (!ConditionalPanelReportingGrid[e.ColumnIndex, e.RowIndex].Value.NullSafeBool())
            {
                return;
            }

            // Clearing the other two boxes raises CellValueChanged again, but those calls see
            // false and return at the check above, so the handler does not recurse. This keeps at
            // most one box checked per row.
            new[] { 3, 4, 5 }.Except(new[] { e.ColumnIndex })
                .ToList()
                .ForEach(idx =>
                {
                    var cell = ConditionalPanelReportingGrid[idx, e.RowIndex];
                    if (cell.Value.NullSafeBool())
                    {
                        cell.Value = false;
                    }
                });

            // The hidden column 1 holds the drug number, and a missing value becomes -1 and is
            // skipped. For example, checking column 4 on the row for drug 7 sets [panel, 7] to 1.
            var adIdx = ConditionalPanelReportingGrid[1, e.RowIndex].Value.NullSafeInt(-1);
            if (adIdx > 0)
            {
                var abxIndex = e.ColumnIndex - 3;
                _drugPanelsSelective[_currentPanelNumber, adIdx] = abxIndex;
            }
        }

        /// <summary>
        /// Returns the form's own arrays, not copies, so they should be read once the dialog has
        /// closed.
        /// </summary>
        public void RetrieveFormOptions(ref int[,] DrugPanels, ref int[,] DrugPanelsSelective, ref ExpertAbxSelectivePanels[] expertRulesAbxPanels_, ref ExpertRule[] expertRulesAbxReporting_)
        {
            DrugPanels = _drugPanels;
            DrugPanelsSelective = _drugPanelsSelective;
            expertRulesAbxPanels_ = _expertRulesAbxPanels;
            expertRulesAbxReporting_ = _expertRulesAbxReporting;
        }

        /// <summary>
        /// Reads only the table row at position theCurrentPanelNumber - 1, and only when the table
        /// has that many rows; for panel 3 that is the third row. It writes that row's column 0
        /// back into theDrugPanels at the row's drug number.
        /// </summary>
        private void ReadPanelsFromGrid(ref int theCurrentPanelNumber, ref int[,] theDrugPanels, ref int[,] theDrugPanelsSelective)
        {
            if (theCurrentPanelNumber > 0 && _conditionalReportingDataTable.Rows.Count >= theCurrentPanelNumber)
            {
                var GridRow = _conditionalReportingDataTable.Rows[theCurrentPanelNumber - 1];
                var Panel = GridRow[0].NullSafeInt(-1);
                var Y = GridRow[1].NullSafeInt(-1);
                theDrugPanels[theCurrentPanelNumber, Y] = Panel;

                // The first checked box among columns 3 to 5 gives selective value 0, 1 or 2. If
                // none is checked, the stored value is left as it was.
                for (var i = 3; i <= 5; i++)
                {
                    if (!GridRow[i].NullSafeBool())
                    {
                        continue;
                    }

                    theDrugPanelsSelective[theCurrentPanelNumber, Y] = i - 3;
                    break;
                }
            }
        }

        /// <summary>
        /// Also fires while LoadDrugPanel sets the box, which is why the panel number must already
        /// be current.
        /// </summary>
        private void chkPrintIfFirstLinesResistant_CheckStateChanged(object eventSender, EventArgs eventArgs)
        {
            _expertRulesAbxPanels[_currentPanelNumber].PrintSecondLineIfFirstLineResistant = chkPrintIfFirstLinesResistant.CheckState == CheckState.Checked;
        }

        private void chkPrintIfResistant_CheckStateChanged(object eventSender, EventArgs eventArgs)
        {
            _expertRulesAbxPanels[_currentPanelNumber].PrintSecondLineIfResistant = chkPrintIfResistant.CheckState == CheckState.Checked;
        }

        private void cmbAntibioticPanel_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // The combo index maps to the panel number recorded by the loop in the constructor.
            // The number is set before LoadDrugPanel so the handlers fired while loading write to
            // the new panel.
            _currentPanelNumber = cmbAntibioticPanel.SelectedIndex >= 0 ? _comboPanelNumbers[cmbAntibioticPanel.SelectedIndex] : 0;
            LoadDrugPanel(ref _currentPanelNumber, ref _drugPanels, ref _drugPanelsSelective);

            if (cmbAntibioticPanel.Visible)
            {
                cmbAntibioticPanel.Focus();
            }

            // The title shows the profile name of the panel just loaded.
            Text = $"{Resources.AntibioticsForTheClinicalReport}{TextConstants.HyphenSpacer}{Globals.s_profileNames[_currentPanelNumber]}";
        }

        private void cmbNumberOfResistances_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // Index -1, which LoadDrugPanel sets for a stored count of 0, must not overwrite that
            // count.
            if (cmbNumberOfResistances.SelectedIndex < 0)
            {
                return;
            }

            _expertRulesAbxPanels[_currentPanelNumber].NumberOfFirstLineResistant = Conversions.ToShort(cmbNumberOfResistances.Text);
        }

        /// <summary>
        /// LoadDrugPanel sets this box from IfAnyRulesForPanel, but the user can also tick it to
        /// enable the button before any rule exists.
        /// </summary>
        private void chkAdditionalRules_CheckedChanged(object s, EventArgs e)
        {
            var senderCheckBox = (CheckBox)s;
            cmdSelectiveReporting.Enabled = senderCheckBox.Checked;
        }

        private void OKButton_Click(object s, EventArgs e)
        {
            // The grid is read before the result is set, so RetrieveFormOptions returns arrays
            // that include it.
            ReadPanelsFromGrid(ref _currentPanelNumber, ref _drugPanels, ref _drugPanelsSelective);
            DialogResult = DialogResult.OK;
            Close();
        }

        private void cmdSelectiveReporting_Click(object eventSender, EventArgs eventArgs)
        {
            // The rule array is replaced only when the child form returns OK; on cancel the
            // current rules stay as they are.
            using (var SelectiveRules = new SelectiveRuleListConfiguration(_currentPanelNumber, _expertRulesAbxReporting))
            {
                if (FormHelper
                        .ShowModalChild(
                            this,
                            SelectiveRules,
                            false,
                            FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    _expertRulesAbxReporting = SelectiveRules.RetrieveFormOptions();
                }
            }

            // Brings the checkbox back in line with the rules that now exist. Changing it fires
            // chkAdditionalRules_CheckedChanged, which disables the button if this panel has no
            // rules left.
            var selectiveRulesActive = IfAnyRulesForPanel(_currentPanelNumber);
            if (selectiveRulesActive != chkAdditionalRules.Checked)
            {
                chkAdditionalRules.Checked = selectiveRulesActive;
            }
        }
    }
}
