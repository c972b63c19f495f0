/*
 * Backs a column filter dialog that lists a column's distinct values as checkable rows in a
 * DataTable bound to the grid. Row 0 of that table is a select-all row, and toggling it copies its
 * state to every row the search box leaves visible. OK closes the dialog only when at least one
 * real value is checked. RetrieveFormOptions then returns the sort choice plus the checked values,
 * or null when every value is checked.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public partial class EnumeratedFilterDialog : FilterFormBase
    {
        /// <summary>
        /// Column 0 holds the bool Include flag and column 1 the display Value, and row 0 is the
        /// select-all row. The handlers below index into both by position.
        /// </summary>
        private DataTable _filteringTable;

        #region Misc Properties and Procedures
        /// <summary>
        /// Wrapped in parentheses like the "(Blank)" row, and used as the sentinel that marks the
        /// select-all row when reading selections.
        /// </summary>
        private string SelectAll { get; set; } = $"({Resources.SelectAll})";
        #endregion

        #region Initialization
        public EnumeratedFilterDialog(
            string columnName,
            string columnSorting,
            List<string> availableFilterValues,
            List<string> initiallySelectedFilterValues) : base(columnName, columnSorting)
        {
            // The grid must exist before PopulateFilterOptions assigns the table as its
            // DataSource.
            this.InitializeComponent();
            this.PopulateFilterOptions(availableFilterValues, initiallySelectedFilterValues);
        }

        public void LoadHandler(object s, EventArgs e)
        {
            // Freezing the select-all row keeps it in view while the list scrolls.
            this.FilterOptionsDataGrid.Rows[0].Frozen = true;
        }
        #endregion

        #region Public methods
        public void RetrieveFormOptions(
            ref string sortOption,
            ref List<string> selectedFilterValues)
        {
            sortOption = this.RetrieveFormOptions();

            List<string> filterValues = new();
            // Iterates the filtered view, so values hidden by the current search text are left out
            // even if checked.
            foreach (DataRowView row in this._filteringTable.DefaultView)
            {
                if ((DatabaseHelper.NullSafeString(row[1]) ?? "") != (this.SelectAll ?? "") && DatabaseHelper.NullSafeBool(row[0]) == true)
                {
                    filterValues.Add(DatabaseHelper.NullSafeString(row[1]));
                }
            }

            // Rows.Count includes the select-all row, hence the minus one. With three values all
            // checked, 3 == 4 - 1 and null is returned, which PopulateFilterOptions reads back as
            // everything selected.
            if (filterValues.Count == this._filteringTable.Rows.Count - 1)
            {
                selectedFilterValues = null;
            }
            else
            {
                selectedFilterValues = filterValues;
            }
        }
        #endregion

        #region Event handlers
        private void SearchValueList(object s, EventArgs e)
        {
            var t = (TextBox)s;

            // The first clause keeps the select-all row whatever the search text. Typing "ab"
            // leaves that row plus every value containing "ab".
            this._filteringTable.DefaultView.RowFilter = 
                $"[Value] = '{this.SelectAll}' OR [Value] LIKE '%{String_Ext.EscapeRowFilterTerm(t.Text)}%'";
        }

        private void CommitChange(object s, EventArgs e)
        {
            // A checkbox edit stays pending until committed, so committing at once makes
            // CellValueChanged, and thus SelectAllToggled, fire on each click.
            if (this.FilterOptionsDataGrid.IsCurrentCellDirty)
            {
                this.FilterOptionsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        private void SelectAllToggled(object s, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == 0 && e.ColumnIndex == 0)
            {
                // The view has no sort and the select-all row always passes the row filter, so
                // table row 0 and view row 0 are the same row.
                var include = DatabaseHelper.NullSafeBool(this._filteringTable.Rows[0][0]);

                // Starts at 1 to skip the select-all row and walks the view, so only rows matching
                // the search text change.
                for (var i = 1; i <= this._filteringTable.DefaultView.Count - 1; i++)
                {
                    this._filteringTable.DefaultView[i][0] = include;
                }
            }
        }

        protected override void OkButton_Click(object sender, EventArgs e)
        {
            var selectionExists = false;
            // Uses the same test as RetrieveFormOptions, so a checked select-all row alone does
            // not count as a selection.
            foreach (DataRowView row in this._filteringTable.DefaultView)
            {
                if ((DatabaseHelper.NullSafeString(row[1]) ?? "") != (this.SelectAll ?? "") && DatabaseHelper.NullSafeBool(row[0]) == true)
                {
                    selectionExists = true;
                    break;
                }
            }

            if (selectionExists)
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
            {
                // The dialog stays open until a value is checked or the user cancels.
                MessageBox.Show(Resources.NoCodeSelected);
            }
        }
        #endregion

        #region Internal procedures
        private void PopulateFilterOptions(List<string> availableFilterValues, List<string> initiallySelectedFilterValues)
        {
            this._filteringTable = new DataTable();
            this._filteringTable.Columns.AddRange(new[] {
                new DataColumn("Include", typeof(bool)),
                new DataColumn("Value", typeof(string))
            });

            // A null initial selection means no filter is active, so the select-all row and every
            // value row start checked.
            this._filteringTable.Rows.Add(
                initiallySelectedFilterValues == null,
                this.SelectAll);

            foreach (var value in availableFilterValues.OrderBy(v => v))
            {
                // Null, empty and whitespace values are shown as the "(Blank)" row, checked if the
                // earlier selection holds either that label or an empty string.
                if (String.IsNullOrWhiteSpace(value))
                {
                    this._filteringTable.Rows.Add(
                        initiallySelectedFilterValues == null || initiallySelectedFilterValues.Contains($"({Resources.Blank})") || initiallySelectedFilterValues.Contains(String.Empty),
                        $"({Resources.Blank})");
                }
                else
                {
                    this._filteringTable.Rows.Add(
                        initiallySelectedFilterValues == null || initiallySelectedFilterValues.Contains(value),
                        value);
                }
            }

            this.FilterOptionsDataGrid.DataSource = this._filteringTable;

            // Disabling sorting keeps the select-all row at index 0, which the handlers rely on.
            foreach (DataGridViewColumn col in this.FilterOptionsDataGrid.Columns)
            {
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
            }
        }
        #endregion
    }
}
