/*
 * Runs a search over a DataGridView supplied by the caller and moves the grid's selection to each
 * match. LoadSearch must run before any search, because cmdFind_Click reads the grid reference it
 * stores. It also rearranges the layout into a single text box with a match-whole-cell check box.
 * On Load, the last search text is restored and the title shows the field caption. On close, the
 * typed text is saved in a static property so the next dialog starts with it. Enter or F3 in a
 * search box runs the search, and Escape anywhere closes the form.
 */
using System;
using System.Data;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class frmSearchRecordset : FormTemplate
    {
        public frmSearchRecordset()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Replaces the designer's fixed captions with resource strings.
        /// </summary>
        protected override void ApplyTranslations()
        {
            ReplaceAllButton.Text = Resources.ReplaceAll1;
            ReplaceOneButton.Text = Resources.Replace1;
            Cancel_Button_1.Text = Resources.Cancel1;
            FindNextButton_2.Text = Resources.FindNext1;
            FindFirstButton_2.Text = Resources.FindFirst1;
            SearchLabel_2.Text = Resources.Search1;
            SearchLabel_3.Text = Resources.Search1;
            FindFirstButton.Text = Resources.Find1;
            FindNextButton.Text = Resources.FindNext1;
            Cancel_Button_2.Text = Resources.Cancel1;
            SearchLabel.Text = Resources.Search1;
            ExactMatchCheckbox.Text = Resources.MatchEntireCellContents;

            // Now the form Text
            this.Text = Resources.Search;
        }

        /// <summary>
        /// Static, so the text outlives this instance and is shared by every later dialog in the
        /// process.
        /// </summary>
        private static string PreviousSearch { get; set; } = string.Empty;
        private DataGridView _dataGridReference;
        private int _searchFieldNumber;
        private string _fieldCaption;

        /// <summary>
        /// Stores the grid and caption for later use, then hides the Find next button and both
        /// criteria lists, leaving one Find button.
        /// </summary>
        public void LoadSearch(ref DataGridView dataGridReference_, ref int searchFieldNumber_, ref string fieldCaption_)
        {
            // Parameters
            _dataGridReference = dataGridReference_;
            _searchFieldNumber = searchFieldNumber_;
            _fieldCaption = fieldCaption_;

            // Convert to User Defined Find
            FindFirstButton.TabIndex = 3;

            FindNextButton.Visible = false;
            cmbMatchCriteria1.Visible = false;
            cmbMatchCriteria2.Visible = false;

            Cancel_Button_1.Top = FindFirstButton.Bottom + 20;
            FindFirstButton.Top = SearchTextBox.Top;
            ExactMatchCheckbox.Checked = false;
            // Moves the check box below the search box, aligned to its left edge, and clears it so
            // partial matching is the default.
            ExactMatchCheckbox.Top = SearchTextBox.Bottom + 10;
            ExactMatchCheckbox.Left = SearchTextBox.Left;
            SearchTextBox.Select();
        }

        private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
        {
            Close();
        }

        private void EscapePressedAnywhereOnForm(object s, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                cmdCancel_Click(s, e);
            }
        }

        private void frmSearchRecordset_Load(object eventSender, EventArgs eventArgs)
        {
            var searchTextBox = SearchTextBox;
            searchTextBox.Text = PreviousSearch;
            // Places the caret after the restored text, ready for typing.
            searchTextBox.SelectionStart = Strings.Len(searchTextBox.Text);
            this.Text = Resources.Search + ":  " + _fieldCaption;
            var matchCriteria1 = cmbMatchCriteria1;
            matchCriteria1.Items.Add(Resources.SearchInTheCurrentFieldOnly);
            matchCriteria1.Items.Add(Resources.SearchInAllFields);
            matchCriteria1.SelectedIndex = 1;
            var matchCriteria2 = cmbMatchCriteria2;

            matchCriteria2.Items.Add(Resources.MatchWithPartOfTheField);
            matchCriteria2.Items.Add(Resources.MatchWithTheCompleteField);
            matchCriteria2.SelectedIndex = 0;
        }

        private void frmSearchRecordset_FormClosed(object eventSender, FormClosedEventArgs eventArgs)
        {
            PreviousSearch = SearchTextBox.Text;
        }

        private void cmdFind_Click(object sender, EventArgs e)
        {
            _dataGridReference.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            bool found = false;
            // Lowercased here and each cell is lowercased below, so matching ignores case.
            string searchText = SearchTextBox.Text.ToLowerInvariant();

            // Empty text is rejected only for partial matching; with exact match checked it is
            // still compared against each cell's text.
            if (string.IsNullOrEmpty(searchText) && ExactMatchCheckbox.Checked == false)
            {
                MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
                SearchTextBox.Focus();
                return;
            }

            int if_value = 0;

            foreach (DataGridViewRow dataGridViewRow in _dataGridReference.Rows)
            {
                // Cells and columns share indexes, so Columns[field] decides whether this cell is
                // searched; hidden columns are skipped.
                for (int field = 0, loopTo = dataGridViewRow.Cells.Count - 1; field <= loopTo; field++)
                {
                    if (_dataGridReference.Columns[field].Visible)
                    {
                        if (ExactMatchCheckbox.Checked == true)
                        {
                            if (Convert.ToString(dataGridViewRow.Cells[field].Value).NullSafeLowerInvariant() == searchText)
                            {
                                found = true;
                                if_value = field;
                                // The first visible matching column in a row wins, and the rest of
                                // that row is not checked.
                                break;
                            }
                        }
                        else
                        {
                            if (Convert.ToString(dataGridViewRow.Cells[field].Value).NullSafeLowerInvariant().Contains(searchText))
                            {
                                found = true;
                                if_value = field;
                                break;
                            }
                        }
                    }
                }

                // Found: make the matched cell current, select its row, then ask whether to
                // continue.
                if (found && dataGridViewRow.Index >= 0 && dataGridViewRow.Index < _dataGridReference.RowCount)
                {
                    _dataGridReference.CurrentCell = _dataGridReference[if_value, dataGridViewRow.Index];
                    _dataGridReference.Rows[dataGridViewRow.Index].Selected = true;
                    if (MessageBox.Show(
                        Resources.DoYouWantToFindAnotherIsolate,
                        Resources.ContinueSearch_Question,
                        MessageBoxButtons.YesNo
                        ) == DialogResult.Yes)
                    {
                        // Clearing found lets the outer loop resume at the next row. A row is
                        // reported at most once, even if several of its cells match.
                        found = false;
                    }
                    else
                    {
                        // Returning here skips the no-results message below.
                        return;
                    }
                }
            }

            // Because Yes resets found, this message also appears when the user keeps searching
            // past the last match.
            if (!found)
            {
                MessageBox.Show(Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria);
            }
        }

        private void InvokeSearchFromKeyboard(object sender, KeyEventArgs e)
        {
            // Marking the key handled keeps Enter from being processed further by the text box.
            if (e.KeyCode == Keys.Return || e.KeyCode == Keys.F3) { cmdFind_Click(sender, e); e.Handled = true; }
        }
    }
}
