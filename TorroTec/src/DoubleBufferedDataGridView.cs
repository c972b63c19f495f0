using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Threading;

/// <summary>
/// Provides a subclass of the standard data grid view control that adds an internal double-buffering for performance.
/// </summary>

namespace TorroTec
{
    public class DoubleBufferedDataGridView : DataGridView
    {
        public DoubleBufferedDataGridView()
            : base()
        {
            this.DoubleBuffered = true;
            this.EditMode = DataGridViewEditMode.EditOnEnter;
            this.ColumnAdded += AdjustFillWidth;
        }

        // Makes the Enter key move between cells like the Tab key.
        protected override bool ProcessDialogKey(Keys keyData)
        {
            Keys keyCommand = keyData;

            // Test for Shift+Enter.
            if (keyCommand == (Keys.LButton | Keys.MButton | Keys.Back | Keys.Shift))
            {
                keyCommand = Keys.LButton | Keys.Back | Keys.Shift;
            }
            else if (keyCommand == Keys.Return)
            {
                keyCommand = Keys.Tab;
            }

            return base.ProcessDialogKey(keyCommand);
        }

        public void CopyDataGridToClipboard()
        {
            // Copy the DataGridView to the clipboard

            StringBuilder outputString = new StringBuilder();
            // Assumes at least one visible column; with none, dc is null and the header loop
            // throws.
            DataGridViewColumn dc = NextVisibleColumn(null);

            do
            {
                outputString.AppendFormat("{0}{1}", dc.HeaderText.Replace("\r", " ").Replace("\n", " "), "\t");
                dc = NextVisibleColumn(dc);
            } while (dc != null);

            // Drops the trailing tab after the last header cell.
            outputString = outputString.Remove(outputString.Length - 1, 1);
            outputString.AppendLine();

            // The new-row placeholder, if shown, is included and copies as an empty line of tabs.
            foreach (DataGridViewRow dr in this.Rows)
            {
                dc = NextVisibleColumn(null);
                do
                {
                    // Null cells copy as empty text so column alignment is kept.
                    if (dr.Cells[dc.Index].Value != null) outputString.Append(dr.Cells[dc.Index].Value.ToString());
                    outputString.Append("\t");
                    dc = NextVisibleColumn(dc);
                } while (dc != null);

                outputString = outputString.Remove(outputString.Length - 1, 1);
                outputString.AppendLine();
            }
            var outputDataObject = new DataObject(outputString.ToString());
            
            CopyDataObjectToClipboard(outputDataObject);
        }

        public void CopySelectedDataToClipboard()
        {
            // Copy selected rows from the table to the clipboard

            StringBuilder outputString = new StringBuilder();
            DataGridViewColumn dc = NextVisibleColumn(null);

            do
            {
                outputString.AppendFormat("{0}{1}", dc.HeaderText.Replace("\r", " ").Replace("\n", " "), "\t");
                dc = NextVisibleColumn(dc);
            } while (dc != null);

            outputString = outputString.Remove(outputString.Length - 1, 1);
            outputString.AppendLine();

            // SelectedRows lists rows in selection order, so the copied order may differ from the
            // grid order.
            foreach (DataGridViewRow dr in this.SelectedRows)
            {
                dc = NextVisibleColumn(null);
                do
                {
                    if (dr.Cells[dc.Index].Value != null) outputString.Append(dr.Cells[dc.Index].Value.ToString());
                    outputString.Append("\t");
                    dc = NextVisibleColumn(dc);
                } while (dc != null);

                outputString = outputString.Remove(outputString.Length - 1, 1);
                outputString.AppendLine();
            }

            var outputDataObject = new DataObject(outputString.ToString());
            
            CopyDataObjectToClipboard(outputDataObject);
        }

        // The visible column after the given one (the first for null) in display order: under Mono the columns'
        // GetFirstColumn and GetNextColumn give null, so Copy table threw
        private DataGridViewColumn NextVisibleColumn(DataGridViewColumn previous) =>
            Columns.Cast<DataGridViewColumn>().Where(c => c.Visible && (previous == null || c.DisplayIndex > previous.DisplayIndex)).OrderBy(c => c.DisplayIndex).FirstOrDefault();

        private static void CopyDataObjectToClipboard(DataObject outputDataObject)
        {
            // Clipboard calls need an STA thread; a dedicated one makes this work from any caller.
            // Join blocks until the copy finishes.
            Thread clipboardCopyTread = new Thread(() =>
            {
                Clipboard.Clear();
                // Passing true keeps the data on the clipboard after the application exits.
                Clipboard.SetDataObject(outputDataObject, true);
            });
            clipboardCopyTread.SetApartmentState(ApartmentState.STA);
            clipboardCopyTread.Start();
            clipboardCopyTread.Join();
        }

        /// <summary>
        /// Gets the width of the usable grid frame area. Determines how much the grid can expand.
        /// </summary>
        public int GetUsableGridWidth()
        {
            int rowHeaderWidth = 0;
            int verticalScrollBarWidth = 0;  // Update these with new values if visible.
            int borderWidth = 2;             // Need to bump this by 2 to avoid drawing sluff during resizing.

            if (this.RowHeadersVisible)
            {
                rowHeaderWidth = this.RowHeadersWidth;
            }

            if (this.VerticalScrollBar.Visible) verticalScrollBarWidth = this.VerticalScrollBar.Width;
            if (rowHeaderWidth == 0 && verticalScrollBarWidth == 0)
            {
                borderWidth = 3; // Need to bump up the border width by 1 to avoid drawing 'sluff' during resizing operations.
            }

            // The result can be negative when the client area is narrower than the headers, scroll
            // bar and border.
            return this.ClientSize.Width - rowHeaderWidth - verticalScrollBarWidth - borderWidth;
        }

        private void AdjustFillWidth(object s, DataGridViewColumnEventArgs e)
        {
            // Every new column gets equal fill weight so fill-mode columns share width evenly.
            e.Column.FillWeight = 1;
        }
    }

    public static class DataGridViewExtensions
    {
        /// <summary>
        /// Fills the grid with the table's rows, one text column per table column (named as it), without binding it:
        /// under Mono a bound grid cannot hide the row at its binding position, which CurrentCell = null leaves in place,
        /// so a search that hides rows needs the grid filled this way, and a bound grid throws when the user types in its
        /// new row.
        /// </summary>
        public static void FillRows(this DataGridView grid, DataTable table)
        {
            foreach (DataColumn column in table.Columns)
                grid.Columns.Add(column.ColumnName, column.ColumnName);
            foreach (DataRow row in table.Rows)
                grid.Rows.Add(row.ItemArray);
        }
    }
}
