/*
 * Lets the user build a list of search terms in a grid, on top of the sort options from
 * FilterFormBase. Terms come from the initial list or from pressing Return in the text box. They
 * leave through the Delete button in their row. RetrieveFormOptions then reads the sort choice
 * from the base and the terms in grid order.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;


namespace TorroTec
{
    public partial class ManualSearchDialog : FilterFormBase
    {
        /// <summary>
        /// These names are used both to build the grid and to look up cells and clicked columns.
        /// </summary>
        private class ColumnNames
        {
            public const string SearchTerm = "SearchTerm";
            public const string DeleteColumn = "Delete";
        }

        public ManualSearchDialog(string columnName, string columnSorting, List<string> initialSearchTerms) :
            base(columnName, columnSorting)
        {
            this.InitializeComponent();

            // The button column shows the same Delete text on every row through
            // UseColumnTextForButtonValue.
            this.ManualEntriesDataGrid.Columns.AddRange(
                new DataGridViewColumn[] {
                    new DataGridViewTextBoxColumn() {
                        Name = ColumnNames.SearchTerm,
                        HeaderText = Resources.DataFilter
                    },
                    new DataGridViewButtonColumn() {
                        Name = ColumnNames.DeleteColumn,
                        HeaderText = Resources.Delete,
                        UseColumnTextForButtonValue = true,
                        Text = Resources.Delete
                    }
                }
            );

            if (initialSearchTerms != null)
            {
                foreach (var searchTerm in initialSearchTerms)
                {
                    // Only the first cell gets a value; the button cell takes the column text.
                    this.ManualEntriesDataGrid.Rows.Add(new object[] { searchTerm });
                }
            }
        }

        public void RetrieveFormOptions(ref string sortOption,
                                        ref List<string> selectedFilterValues)
        {
            sortOption = base.RetrieveFormOptions();

            var searchTerms = new List<string>();

            foreach (DataGridViewRow row in this.ManualEntriesDataGrid.Rows)
            {
                searchTerms.Add(DatabaseHelper.NullSafeString(row.Cells[ColumnNames.SearchTerm].Value));
            }

            // An empty grid yields null rather than an empty list.
            if (searchTerms.Count == 0)
            {
                selectedFilterValues = null;
                return;
            }

            selectedFilterValues = searchTerms;
        }

        private void SearchTermAdded(object s, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                var textBox = (TextBox)s;

                var currentSearchTerm = textBox.Text;

                // An empty entry is stored as the translated Blank word in parentheses, so the row
                // never shows an empty term.
                if (String.IsNullOrEmpty(currentSearchTerm))
                {
                    currentSearchTerm = $"({Resources.Blank})";
                }

                this.ManualEntriesDataGrid.Rows.Add(new object[] { currentSearchTerm });

                textBox.Clear();

                // Marks the key as handled and suppresses its key press, so Return does nothing
                // further once the term is added.
                e.Handled = true;
                e.SuppressKeyPress = true;
            }
        }

        private void DeleteButtonPressed(object s,DataGridViewCellEventArgs e)
        {
            var dataGrid = (DoubleBufferedDataGridView)s;

            // RowIndex is -1 for header clicks. The column-name check keeps clicks in the
            // search-term column from removing rows.
            if (e.RowIndex >= 0)
            {
                if ((dataGrid.Columns[e.ColumnIndex].Name ?? "") == ColumnNames.DeleteColumn)
                {
                    dataGrid.Rows.RemoveAt(e.RowIndex);
                }
            }
        }
    }
}
