/*
 * Each action opens its own short-lived connection, and the page shown is always re-read from the
 * file. The constructor loads the first page, and the paging buttons move between pages. Find and
 * Replace open the FindAndReplace dialog with this form and the current page's columns. The public
 * Invoke methods start a search or a replacement through RunInBackground, which reports through
 * the two events, while SelectRow and InvokeDisplayUpdate bring a record into view. _pageIndex and
 * _rowCount are kept up to date only by LoadPage.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    /// <summary>
    /// Shows one table of a SQLite data file a page at a time, and runs the searches and replacements
    /// of the FindAndReplace dialog in the background. Records are identified by their ROW_IDX value and
    /// ordered by it; RowNum is a record's 0-based position in that order, PageNum its 1-based page.
    /// </summary>
    public class DatabaseVisualizer : FormTemplate
    {
        /// <summary>
        /// Used both for the grid pages and for the PageNum of search results, so both always agree
        /// on which page holds a record.
        /// </summary>
        public const int PageSize = 1000;

        /// <summary>
        /// Columns copied into every search result, so a match can be recognised without opening its page.
        /// </summary>
        public static string[] AdditionalInfoColumns { get; private set; } = { CommonFields.Origin.PatientID, CommonFields.Specimen.SpecimenNumber, CommonFields.Specimen.SpecimenDate, CommonFields.Microbiology.Organism };

        /// <summary>
        /// Raised on the thread that starts the operation, before the work is queued.
        /// </summary>
        public event Action BackgroundOperationStarted;

        /// <summary>
        /// Raised on the form's thread; the result is a DataTable for a search, a HashSet&lt;long&gt; of
        /// updated ROW_IDX values for a replacement, or null after a failure.
        /// </summary>
        public event Action<object> BackgroundOperationCompleted;

        private readonly string _databaseFile;
        private readonly string _tableName;
        /// <summary>
        /// The 0-based page shown; the label shows it plus one.
        /// </summary>
        private int _pageIndex;
        /// <summary>
        /// Refreshed by every LoadPage call.
        /// </summary>
        private long _rowCount;

        internal DoubleBufferedDataGridView DataGrid;
        internal Button PreviousPageButton;
        internal Button NextPageButton;
        internal Button FindButton;
        internal Button ReplaceButton;
        internal Label PageLabel;

        public DatabaseVisualizer(string databaseFile, string tableName)
        {
            _databaseFile = databaseFile;
            _tableName = tableName;
            InitializeComponent();
            // -1 is passed wherever no record is to be selected. InitializeComponent must run
            // first because LoadPage writes to the grid, label and buttons.
            LoadPage(0, -1);
        }

        /// <summary>
        /// The button texts are set in ApplyTranslations and the page label in LoadPage, because
        /// the label carries page numbers.
        /// </summary>
        private void InitializeComponent()
        {
            DataGrid = new DoubleBufferedDataGridView() { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false };
            PreviousPageButton = new Button() { AutoSize = true };
            PreviousPageButton.Click += (s, e) => LoadPage(_pageIndex - 1, -1);
            NextPageButton = new Button() { AutoSize = true };
            NextPageButton.Click += (s, e) => LoadPage(_pageIndex + 1, -1);
            FindButton = new Button() { AutoSize = true };
            FindButton.Click += (s, e) => ShowFindAndReplace(true);
            ReplaceButton = new Button() { AutoSize = true };
            ReplaceButton.Click += (s, e) => ShowFindAndReplace(false);
            PageLabel = new Label() { AutoSize = true, Padding = new Padding(0, 6, 0, 0) };
            var buttons = new FlowLayoutPanel() { Dock = DockStyle.Bottom, AutoSize = true };
            buttons.Controls.AddRange(new Control[] { PreviousPageButton, PageLabel, NextPageButton, FindButton, ReplaceButton });
            Controls.Add(DataGrid);
            Controls.Add(buttons);
            Name = "DatabaseVisualizer";
            Width = 900;
            Height = 600;
            Text = _tableName;
        }

        protected override void ApplyTranslations()
        {
            PreviousPageButton.Text = Resources.PreviousPage;
            NextPageButton.Text = Resources.NextPage;
            FindButton.Text = Resources.Find1;
            ReplaceButton.Text = Resources.Replace1;
        }

        private SQLiteConnection OpenConnection()
        {
            // The caller owns the open connection and disposes it.
            var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(_databaseFile));
            connection.Open();
            return connection;
        }

        /// <summary>
        /// Shows page pageIndex (kept within the pages there are) and selects the record rowIndex on it, if there.
        /// </summary>
        private void LoadPage(int pageIndex, long rowIndex)
        {
            using (var connection = OpenConnection())
            {
                _rowCount = SQLite_Database.GetRowCount(connection, _tableName);
                // Integer division gives the 0-based last page: 2500 records give 2499 / 1000 = 2,
                // shown as "3 / 3"; 1000 records give 0; an empty table gives -1 / 1000 = 0, so
                // one empty page is shown.
                int lastPage = (int)Math.Max(0, (_rowCount - 1) / PageSize);
                // Clamping keeps a request past either end, or a page that no longer exists after
                // records were removed, within 0..lastPage.
                _pageIndex = Math.Max(0, Math.Min(pageIndex, lastPage));
                // Ordering by ROW_IDX makes page positions match the RowNum that the searches and
                // InvokeDisplayUpdate compute.
                using (var cmd = new SQLiteCommand($"SELECT * FROM [{_tableName}] ORDER BY [{DatabaseHelper.RowIndexColumnName}] LIMIT @limit OFFSET @offset", connection))
                {
                    cmd.Parameters.AddWithValue("@limit", PageSize);
                    // Widened to long so that the offset is computed without int overflow.
                    cmd.Parameters.AddWithValue("@offset", (long)_pageIndex * PageSize);
                    DataGrid.DataSource = SQLite_Database.GetDataTableFromCommand(cmd);
                }
                PageLabel.Text = $"{Resources.Page} {_pageIndex + 1} / {lastPage + 1}";
                PreviousPageButton.Enabled = _pageIndex > 0;
                NextPageButton.Enabled = _pageIndex < lastPage;
            }
            // Starts with nothing selected, so that at most the requested record ends up selected.
            DataGrid.ClearSelection();
            foreach (DataGridViewRow r in DataGrid.Rows)
            {
                if (r.Cells[DatabaseHelper.RowIndexColumnName].Value.NullSafeLong() == rowIndex)
                {
                    r.Selected = true;
                    // Scrolls the selected record into view.
                    DataGrid.FirstDisplayedScrollingRowIndex = r.Index;
                    break;
                }
            }
        }

        private void ShowFindAndReplace(bool findMode)
        {
            var table = (DataTable)DataGrid.DataSource;
            // Column info comes from the current page's table without ROW_IDX, as (translated
            // display name, column name, type).
            var columnInfo = table.Columns.Cast<DataColumn>()
                .Where(c => c.ColumnName != DatabaseHelper.RowIndexColumnName)
                .Select(c => new Tuple<string, string, Type>(DynamicTranslator.DataField(c.ColumnName), c.ColumnName, c.DataType))
                .ToList();
            // With no current cell, the ?. chain yields null and the search starts empty.
            string initialSearch = DataGrid.CurrentCell?.Value.NullSafeString() ?? string.Empty;
            using (var dialog = new FindAndReplace(findMode, this, columnInfo, initialSearch))
            {
                dialog.ShowDialog(this);
            }
        }

        /// <summary>
        /// pageIndex is 0-based, while search results carry a 1-based PageNum.
        /// </summary>
        public void SelectRow(int pageIndex, long rowIndex)
        {
            LoadPage(pageIndex, rowIndex);
        }

        /// <summary>
        /// Reloads the current page; with a record given, shows the page holding it and selects it.
        /// </summary>
        public void InvokeDisplayUpdate(long rowIndex)
        {
            // Invoke runs the reload synchronously on the form's thread, so this can be called
            // from a worker thread.
            Invoke(new Action(() =>
            {
                using (var connection = OpenConnection())
                using (var cmd = new SQLiteCommand($"SELECT COUNT(*) FROM [{_tableName}] WHERE [{DatabaseHelper.RowIndexColumnName}] < @id", connection))
                {
                    cmd.Parameters.AddWithValue("@id", rowIndex);
                    long rowNum = Convert.ToInt64(cmd.ExecuteScalar());
                    LoadPage((int)(rowNum / PageSize), rowIndex);
                }
            }));
        }

        public void InvokeDisplayUpdate()
        {
            // Keeps the current page; LoadPage pulls it back if the table shrank.
            Invoke(new Action(() => LoadPage(_pageIndex, -1)));
        }

        /// <summary>
        /// Compares a cell with the search text: the whole cell or any part of it, with or without case.
        /// </summary>
        private static bool IsMatch(string value, string searchString, bool matchCase, bool matchEntireCell)
        {
            var comparison = matchCase ? StringComparison.InvariantCulture : StringComparison.InvariantCultureIgnoreCase;
            if (matchEntireCell)
            {
                // In whole-cell mode an empty search text matches only cells that compare equal to
                // it.
                return string.Equals(value, searchString, comparison);
            }
            // In part-of-cell mode an empty search text never matches.
            return !string.IsNullOrEmpty(searchString) && value.IndexOf(searchString, comparison) >= 0;
        }

        private List<string> SearchColumns(DataTable table, bool searchInAllColumns, string columnName)
        {
            // Only text columns are searched. If a single column is named that is missing or not
            // text, the list is empty and nothing matches.
            return table.Columns.Cast<DataColumn>()
                .Where(c => c.DataType == typeof(string) && (searchInAllColumns || c.ColumnName == columnName))
                .Select(c => c.ColumnName)
                .ToList();
        }

        private DataTable ReadAllRecords(SQLiteConnection connection)
        {
            // The whole table is read into memory in ROW_IDX order, so a row's position equals its
            // RowNum.
            using (var cmd = new SQLiteCommand($"SELECT * FROM [{_tableName}] ORDER BY [{DatabaseHelper.RowIndexColumnName}]", connection))
            {
                return SQLite_Database.GetDataTableFromCommand(cmd);
            }
        }

        /// <summary>
        /// Lists every record with a matching cell: ROW_IDX, RowNum, PageNum, MatchNum, the additional
        /// information columns and, for a search in one column, that column.
        /// </summary>
        public void InvokeFindAllMatches(string searchString, bool matchCase, bool matchEntireCell, bool searchInAllColumns, string columnName)
        {
            RunInBackground(() =>
            {
                using (var connection = OpenConnection())
                {
                    var records = ReadAllRecords(connection);
                    var columns = SearchColumns(records, searchInAllColumns, columnName);
                    var results = new DataTable();
                    results.Columns.Add(DatabaseHelper.RowIndexColumnName, typeof(long));
                    results.Columns.Add("RowNum", typeof(long));
                    results.Columns.Add("PageNum", typeof(long));
                    results.Columns.Add("MatchNum", typeof(long));
                    // The additional columns are kept in their listed order, and only those the
                    // table has. The searched column is appended unless it is already one of them.
                    var shownColumns = AdditionalInfoColumns.Where(records.Columns.Contains).ToList();
                    if (!searchInAllColumns && records.Columns.Contains(columnName) && !shownColumns.Contains(columnName))
                    {
                        shownColumns.Add(columnName);
                    }
                    foreach (string c in shownColumns)
                    {
                        results.Columns.Add(c, records.Columns[c].DataType);
                    }
                    long matchNum = 0;
                    for (int i = 0; i < records.Rows.Count; i++)
                    {
                        DataRow record = records.Rows[i];
                        // Any stops at the first matching column, so a record is listed once and
                        // MatchNum counts records, not cells.
                        if (columns.Any(c => IsMatch(record[c].NullSafeString(), searchString, matchCase, matchEntireCell)))
                        {
                            DataRow result = results.NewRow();
                            result[DatabaseHelper.RowIndexColumnName] = record[DatabaseHelper.RowIndexColumnName].NullSafeLong();
                            result["RowNum"] = (long)i;
                            // For example, position 2345 gives 2345 / 1000 + 1 = page 3.
                            result["PageNum"] = (long)(i / PageSize + 1);
                            result["MatchNum"] = ++matchNum;
                            foreach (string c in shownColumns)
                            {
                                result[c] = record[c];
                            }
                            results.Rows.Add(result);
                        }
                    }
                    return results;
                }
            });
        }

        /// <summary>
        /// In the given records, replaces the search text (the whole cell, or each occurrence in it) by
        /// replaceString, in every text column or in columnName only. Only records whose value changed are
        /// written and reported.
        /// </summary>
        public void InvokePerformReplacements(string searchString, string replaceString, bool matchCase, bool matchEntireCell, List<long> rowIndexes, bool allColumns, string columnName)
        {
            // Built on the calling thread before the work starts; the worker only looks values up
            // in it.
            var selectedRows = new HashSet<long>(rowIndexes);
            RunInBackground(() =>
            {
                var updated = new HashSet<long>();
                using (var connection = OpenConnection())
                {
                    var records = ReadAllRecords(connection);
                    var columns = SearchColumns(records, allColumns, columnName);
                    // Regex.Escape makes the search text literal, so characters such as "." or "("
                    // match themselves.
                    var pattern = new Regex(Regex.Escape(searchString ?? string.Empty), matchCase ? RegexOptions.None : RegexOptions.IgnoreCase);
                    // All updates are committed together at the end. If an exception leaves the
                    // using block first, the uncommitted transaction is disposed and
                    // RunInBackground reports null.
                    using (var transaction = connection.BeginTransaction())
                    {
                        foreach (DataRow record in records.Rows)
                        {
                            long rowIndex = record[DatabaseHelper.RowIndexColumnName].NullSafeLong();
                            if (!selectedRows.Contains(rowIndex))
                            {
                                continue;
                            }
                            foreach (string c in columns)
                            {
                                string value = record[c].NullSafeString();
                                if (!IsMatch(value, searchString, matchCase, matchEntireCell))
                                {
                                    continue;
                                }
                                // Dollar signs are doubled because Regex.Replace reads "$" as a
                                // substitution. For example, "a$1" becomes "a$$1" and is inserted
                                // as "a$1". In whole-cell mode replaceString is written as it is.
                                string newValue = matchEntireCell ? replaceString : pattern.Replace(value, (replaceString ?? string.Empty).Replace("$", "$$"));
                                using (var cmd = new SQLiteCommand($"UPDATE [{_tableName}] SET [{c}] = @value WHERE [{DatabaseHelper.RowIndexColumnName}] = @id", connection, transaction))
                                {
                                    cmd.Parameters.AddWithValue("@value", newValue);
                                    cmd.Parameters.AddWithValue("@id", rowIndex);
                                    cmd.ExecuteNonQuery();
                                }
                                // A record changed in several columns is reported once.
                                updated.Add(rowIndex);
                            }
                        }
                        transaction.Commit();
                    }
                }
                return updated;
            });
        }

        /// <summary>
        /// Raises BackgroundOperationStarted, runs the work on a worker thread and raises
        /// BackgroundOperationCompleted with its result on this form's thread.
        /// </summary>
        private void RunInBackground(Func<object> work)
        {
            BackgroundOperationStarted?.Invoke();
            Task.Run(work).ContinueWith(t =>
            {
                // Result is read only after a successful run, because reading it on a faulted task
                // would throw. Failure and cancellation both give null.
                object result = t.Status == TaskStatus.RanToCompletion ? t.Result : null;
                // BeginInvoke queues the reporting on the form's thread without blocking the
                // continuation.
                BeginInvoke(new Action(() =>
                {
                    if (t.IsFaulted)
                    {
                        // GetBaseException unwraps the task's AggregateException to show the
                        // innermost message.
                        MessageBox.Show(t.Exception.GetBaseException().Message);
                    }
                    // Raised after failures too, so listeners waiting since
                    // BackgroundOperationStarted always get an answer.
                    BackgroundOperationCompleted?.Invoke(result);
                }));
            });
        }
    }
}
