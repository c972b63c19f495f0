/*
 * Lists the codes a conversion could not match, one grid row per data field and column header,
 * read from the Unmatched_Codes table of the log SQLite database and filtered by laboratory code.
 * On load, LoadCodes builds a DataTable, binds it to the grid and hides or relabels its columns,
 * and then the resize handler sets the column widths. Double-clicking a row or pressing Define
 * codes opens ChooseNewCodeToDefine for the selected row and reloads the list afterwards. The
 * run-only flag set in the constructor decides both which isolate count is summed and whether
 * queries are limited to the current run.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SQLite;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    internal partial class NewCodeSummary : FormTemplate
    {
        private DataTable DisplayTable { get; set; }
        private Form FormInstance { get; set; }
        /// <summary>
        /// When true, every query adds a RunID filter and sums NumberOfIsolatesForRun instead of
        /// NumberOfIsolates; the constructor always overwrites this default.
        /// </summary>
        private bool DisplayCodesFromPreviousRunOnly { get; set; } = true;

        /// <summary>
        /// FormInstance and the run-only flag are only stored here and later handed on to
        /// ChooseNewCodeToDefine.
        /// </summary>
        public NewCodeSummary(bool displayCodesFromPreviousRunOnly_, Form formInstance_)
        {
            InitializeComponent();

            DisplayCodesFromPreviousRunOnly = displayCodesFromPreviousRunOnly_;
            FormInstance = formInstance_;
        }

        /// <summary>
        /// Replaces the designer's fixed English captions with the translated resource strings.
        /// </summary>
        protected override void ApplyTranslations()
        {
            ViewMessageFileButton.Text = TorroTec.TorroTec_Resources.Resources.ViewMessageFile1;
            ContinueButton.Text = TorroTec.TorroTec_Resources.Resources.Continue1;
            DefineCodesButton.Text = TorroTec.TorroTec_Resources.Resources.DefineCodes;
            InstructionsLabel1.Text = TorroTec.TorroTec_Resources.Resources.IfYouWantToDefineTheCodesChooseADataFieldAndClickOnDefineCodes;
            InstructionsLabel2.Text = TorroTec.TorroTec_Resources.Resources.BacLinkDidNotUnderstandTheFollowingCodes;
            Text = TorroTec.TorroTec_Resources.Resources.UnrecognizedCodes;
        }

        private void InitializedCodesOnLoad(object eventSender, EventArgs eventArgs)
        {
            // The grid has no columns until LoadCodes binds the table, so Resize events raised
            // before this skipped the width step; calling the handler by hand sizes the newly
            // created columns.
            LoadCodes();
            UndefinedCodesDataGridView_Resized(UndefinedCodesDataGridView, new EventArgs());
        }

        private void DefineThisCode(object sender, EventArgs e)
        {
            // Returns early when no data is bound or no row is selected. The grid allows only a
            // single full-row selection, so SelectedRows[0] is the chosen row. This handler serves
            // both the double-click and the button.
            if (UndefinedCodesDataGridView.Columns.Count == 0 || UndefinedCodesDataGridView.SelectedRows.Count == 0)
                return;

            // The hidden ColumnHeader cell of the row identifies which group of codes to define.
            using (ChooseNewCodeToDefine frm = new ChooseNewCodeToDefine(DatabaseHelper.NullSafeString(UndefinedCodesDataGridView.SelectedRows[0].Cells[BacLinkNewCodeColumnNames.ColumnHeader].Value), DisplayCodesFromPreviousRunOnly, FormInstance))
            {
                FormHelper.ShowModalChild(this, frm, false);
            }

            // Refresh the displayed codes
            LoadCodes();
        }

        private void ViewMessageFileButton_Click(object sender, EventArgs e)
        {
            using (frmViewTextFile frm = new frmViewTextFile())
            {
                FormHelper.ShowModalChild(this, frm, false);
            }
        }

        private void ContinueButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// The two counts are typed long so that the grid sorts them by number rather than as text.
        /// </summary>
        private DataTable GenerateFieldsDataTable()
        {
            return new DataTable()
            {
                Columns =
                {
                    {BacLinkNewCodeColumnNames.ColumnHeader, typeof(string) },
                    {BacLinkNewCodeColumnNames.FieldNameTranslated, typeof(string) },
                    {BacLinkNewCodeColumnNames.Codes, typeof(string) },
                    {BacLinkNewCodeColumnNames.NumberOfCodes, typeof(long) },
                    {BacLinkNewCodeColumnNames.NumberOfIsolates, typeof(long) },
                }
            };
        }

        private void UndefinedCodesDataGridView_Resized(object s, EventArgs e)
        {
            DoubleBufferedDataGridView dgv = (DoubleBufferedDataGridView)s;

            // The grid has no columns before LoadCodes runs, so widths are skipped. The hidden
            // ColumnHeader column is not sized. For a usable width of 645, columnWidth is 80:
            // field 160, codes 320, number 80, and isolates 645 - 560 = 85, so the last column
            // takes up the rounding remainder.
            if (dgv.ColumnCount > 0)
            {
                // Reserve room for the scroll bar
                int usableGridWidth = dgv.GetUsableGridWidth();
                
                // Divide the width into 8 equal parts
                int columnWidth = usableGridWidth / 8;

                // Assign proprtional widths to grid columns
                dgv.Columns[BacLinkNewCodeColumnNames.FieldNameTranslated].Width = 2 * columnWidth;
                dgv.Columns[BacLinkNewCodeColumnNames.Codes].Width = 4 * columnWidth;
                dgv.Columns[BacLinkNewCodeColumnNames.NumberOfCodes].Width = 1 * columnWidth;
                dgv.Columns[BacLinkNewCodeColumnNames.NumberOfIsolates].Width = usableGridWidth - 7 * columnWidth;
            }
        }

        private void LoadCodes()
        {
            DisplayTable = GenerateFieldsDataTable();

            string numberOfIsolatesColumnName;

            // Chooses which stored isolate count is summed and used to rank codes, depending on
            // whether only the current run is shown.
            if (DisplayCodesFromPreviousRunOnly)
            {
                numberOfIsolatesColumnName = BacLinkNewCodeColumnNames.NumberOfIsolatesForRun;
            }
            else
            {
                numberOfIsolatesColumnName = BacLinkNewCodeColumnNames.NumberOfIsolates;
            }

            using (SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.ApplicationPath + Globals.BacLinkLogSQLiteFileName, true)))
            {
                // Determine how many instances there are of each unmatched code
                string FieldAndCodeCountSQL = string.Format("SELECT [{0}], [{1}], COUNT(1) AS [{2}], SUM([{3}]) AS [{3}] FROM [Unmatched_Codes] WHERE [{4}] = @labCode", BacLinkNewCodeColumnNames.FieldNameEnglish, BacLinkNewCodeColumnNames.ColumnHeader, BacLinkNewCodeColumnNames.NumberOfCodes, numberOfIsolatesColumnName, BacLinkNewCodeColumnNames.LabCode);
                // This filter and the @runID parameter below are added under the same condition,
                // so the SQL and its parameters stay in step.
                if (DisplayCodesFromPreviousRunOnly) { FieldAndCodeCountSQL += string.Format(" AND [{0}] = @runID", BacLinkNewCodeColumnNames.RunID); }
                // Each group is one field and header pair. NumberOfCodes counts its rows, and the
                // isolate sum is aliased back to the column's own name, so the reader can fetch it
                // by numberOfIsolatesColumnName.
                FieldAndCodeCountSQL += string.Format(" GROUP BY [{0}], [{1}]", BacLinkNewCodeColumnNames.FieldNameEnglish, BacLinkNewCodeColumnNames.ColumnHeader);
                // This order sets how rows are read and added, but the grid re-sorts by
                // NumberOfCodes after binding.
                FieldAndCodeCountSQL += string.Format(" ORDER BY COUNT(1) DESC, [{0}] ASC", BacLinkNewCodeColumnNames.FieldNameEnglish);

                using (SQLiteCommand cmdFieldCount = new SQLiteCommand(FieldAndCodeCountSQL, conn))
                {
                    cmdFieldCount.Parameters.AddWithValue("@labCode", Globals.BaclinkConfig.LaboratoryCode);
                    // The run ID is bound as the text form of CurrentConversionID.
                    if (DisplayCodesFromPreviousRunOnly) { cmdFieldCount.Parameters.AddWithValue("@runID", Globals.CurrentConversionID.ToString()); }

                    // The connection is opened once. The summary reader and the per-group code
                    // command then both run on it, with the second command run while the summary
                    // reader is still open.
                    conn.Open();

                    // When we've got a list of unmatched codes, we'll need a way to get the first five codes

                    #region Get codes

                    string getCodeSQL = string.Format("SELECT [{0}] FROM [Unmatched_Codes] WHERE [{1}] = @fieldName AND [{2}] = @colHeader AND [{3}] = @labCode", BacLinkNewCodeColumnNames.Code, BacLinkNewCodeColumnNames.FieldNameEnglish, BacLinkNewCodeColumnNames.ColumnHeader, BacLinkNewCodeColumnNames.LabCode);
                    if (DisplayCodesFromPreviousRunOnly) { getCodeSQL += string.Format(" AND [{0}] = @runID", BacLinkNewCodeColumnNames.RunID); }
                    // Takes at most five codes per group, ranked by the same isolate column,
                    // highest first.
                    getCodeSQL += string.Format(" ORDER BY [{0}] DESC LIMIT 5", numberOfIsolatesColumnName);

                    using (SQLiteCommand cmdGetCodes = new SQLiteCommand(getCodeSQL, conn))
                    {
                        using (SQLiteDataReader rst = cmdFieldCount.ExecuteReader())
                        {
                            while (rst.Read())
                            {
                                string colName = DatabaseHelper.NullSafeString(rst[BacLinkNewCodeColumnNames.FieldNameEnglish]);
                                string colHeader = DatabaseHelper.NullSafeString(rst[BacLinkNewCodeColumnNames.ColumnHeader]);
                                long count = DatabaseHelper.NullSafeLong(rst[BacLinkNewCodeColumnNames.NumberOfCodes]);
                                long countOfIsolates = DatabaseHelper.NullSafeLong(rst[numberOfIsolatesColumnName]);

                                // The command is reused for every group, so its old parameters
                                // must be cleared before new ones are bound.
                                cmdGetCodes.Parameters.Clear();
                                cmdGetCodes.Parameters.AddWithValue("@fieldName", colName);
                                cmdGetCodes.Parameters.AddWithValue("@colHeader", colHeader);
                                cmdGetCodes.Parameters.AddWithValue("@labCode", Globals.BaclinkConfig.LaboratoryCode);
                                if (DisplayCodesFromPreviousRunOnly) { cmdGetCodes.Parameters.AddWithValue("@runID", Globals.CurrentConversionID.ToString()); }

                                using (SQLiteDataReader rst2 = cmdGetCodes.ExecuteReader())
                                {
                                    List<string> codesForGrid = new List<string>();

                                    while (rst2.Read())
                                    {
                                        codesForGrid.Add(DatabaseHelper.NullSafeString(rst2[BacLinkNewCodeColumnNames.Code]));
                                    }

                                    // count is the number of rows in the group, not how many codes
                                    // were read. For example, 7 rows give five codes followed by
                                    // "...", while exactly 5 rows give no ellipsis.
                                    if (count > 5)
                                    {
                                        codesForGrid.Add("...");
                                    }

                                    string s = string.Join(", ", codesForGrid);

                                    DataRow row = DisplayTable.NewRow();

                                    row[BacLinkNewCodeColumnNames.ColumnHeader] = colHeader;
                                    // The English field name is kept for querying, and only its
                                    // translation is shown to the user.
                                    row[BacLinkNewCodeColumnNames.FieldNameTranslated] = DynamicTranslator.DataField(colName);
                                    row[BacLinkNewCodeColumnNames.Codes] = s;
                                    row[BacLinkNewCodeColumnNames.NumberOfCodes] = count;
                                    row[BacLinkNewCodeColumnNames.NumberOfIsolates] = countOfIsolates;
                                    DisplayTable.Rows.Add(row);
                                }
                            }
                        }
                    }

                    #endregion Get codes
                }
            }

            DataGridView dgv = UndefinedCodesDataGridView;

            dgv.DataSource = DisplayTable;
            // The column is kept but hidden, because DefineThisCode reads the selected row's value
            // from it.
            dgv.Columns[BacLinkNewCodeColumnNames.ColumnHeader].Visible = false;
            dgv.Columns[BacLinkNewCodeColumnNames.FieldNameTranslated].HeaderText = TorroTec.TorroTec_Resources.Resources.DataField;
            dgv.Columns[BacLinkNewCodeColumnNames.Codes].HeaderText = TorroTec.TorroTec_Resources.Resources.Codes;
            dgv.Columns[BacLinkNewCodeColumnNames.NumberOfCodes].HeaderText = TorroTec.TorroTec_Resources.Resources.Number;
            // Both numeric columns are right-aligned.
            dgv.Columns[BacLinkNewCodeColumnNames.NumberOfCodes].CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
            dgv.Columns[BacLinkNewCodeColumnNames.NumberOfIsolates].HeaderText = TorroTec.TorroTec_Resources.Resources.NumberOfIsolates;
            dgv.Columns[BacLinkNewCodeColumnNames.NumberOfIsolates].CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
            // The final display order is by code count, highest first, whatever order the SQL
            // returned.
            dgv.Sort(dgv.Columns[BacLinkNewCodeColumnNames.NumberOfCodes], ListSortDirection.Descending);
        }
    }
}
