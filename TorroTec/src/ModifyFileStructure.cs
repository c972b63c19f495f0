/*
 * Lets the user rename, resize, reorder and drop the fields of a SQLite or dBASE data file, and
 * saves the result as a new file of the same kind. The constructor builds an empty bound grid with
 * controls disabled; the form's Load event starts a short timer whose tick reads the file's field
 * list into _fieldDataTable and sets Initialized, which gates the resize and validation handlers.
 * Edits go through the cell validation and end-edit handlers. Save As turns the kept rows, in grid
 * order, into output field definitions and copies every record from the source under the new
 * names.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Media;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using static TorroTec.dBASE_Library;
using static TorroTec.DataManipulation.ManipulationLibrary;
using static TorroTec.DatabaseHelper;
using static TorroTec.SQLite_Database;
using static TorroTec.String_Ext;

namespace TorroTec
{
    public partial class ModifyFileStructure : FormTemplate
    {

        #region "Private constants"

        /// <summary>
        /// Column names of _fieldDataTable; the grid's columns are generated from the bound table,
        /// so these also index FieldDataGrid.Columns.
        /// </summary>
        private class ColumnNames
        {
            public const string FieldNumber = "FieldNumber";
            public const string Description = "Description";
            public const string DataType = "DataType";
            public const string FieldName = "FieldName";
            public const string FieldLength = "FieldLength";
            public const string DeleteField = "DeleteField";
            /// <summary>
            /// Hidden column holding the field's name in the source file, so data can still be read
            /// after the user renames or moves the field.
            /// </summary>
            public const string OriginalColumnName = "OriginalColumnName";
        }

        #endregion

        #region "Private fields"

        /// <summary>
        /// Matches a letter followed by one or more letters, digits or underscores; it checks names
        /// after spaces are turned into underscores.
        /// </summary>
        private static readonly Regex s_validColumnName = new Regex("^[A-Za-z][A-Za-z0-9_]+$", RegexOptions.Compiled);

        #endregion
        #region "Private fields"

        private FileNameInfo TargetFile { get; set; }
        private string LaboratoryName { get; set; }
        private string LaboratoryCode { get; set; }
        /// <summary>
        /// Stays false until LoadFileDataFields has filled the table, so the resize and validating
        /// handlers do nothing while the grid is still empty.
        /// </summary>
        private bool Initialized { get; set; }
        /// <summary>
        /// Once set, FormControls keeps EditTableButton disabled even when it enables the other
        /// controls.
        /// </summary>
        private bool TableEditsEnabled { get; set; }
        private System.Text.Encoding dBaseEncoding { get; set; }
        /// <summary>
        /// Defers the file read to a tick after the Load handler returns, so the wait cursor is set
        /// before the slow read starts.
        /// </summary>
        private readonly System.Windows.Forms.Timer _loadDelayTimer = new System.Windows.Forms.Timer() { Interval = 10 };
        /// <summary>
        /// Bound to FieldDataGrid; no grid sorting or user row adding or deleting is allowed, so a
        /// grid row index is also the table row index, which the move and validation handlers rely
        /// on.
        /// </summary>
        private DataTable _fieldDataTable = null;
        /// <summary>
        /// Lookup table with FIELD_NAME and FIELD_DESC columns, used only for field descriptions.
        /// </summary>
        private readonly DataTable _masterFieldList = null;

        #endregion
        #region "Constructor / destructor functions"

        public ModifyFileStructure(FileNameInfo mappedInfo, DataTable masterFieldList_, string labName, string labCode, System.Text.Encoding dBaseEncoding_)
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();

            //Add any initialization after the InitializeComponent() call
            TargetFile = mappedInfo;
            _masterFieldList = masterFieldList_;
            LaboratoryName = labName;
            LaboratoryCode = labCode;
            dBaseEncoding = dBaseEncoding_;

            // Controls stay disabled until LoadFileDataFields runs; the grid columns must exist
            // before Load so they can be resized and configured.
            FormControls(false);
            SetupDataGrid();
        }

        #endregion
        #region "Form / control functions"

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.ModifyDataFileStructure;
            // The label shows FilePath and FileName joined with nothing between them.
            FileNameLabel.Text = $"{TorroTec_Resources.Resources.FileName} = {TargetFile.FilePath}{TargetFile.FileName}";
            MoveUpButton.Text = TorroTec_Resources.Resources.MoveUp1;
            MoveDownButton.Text = TorroTec_Resources.Resources.MoveDown1;
            EditTableButton.Text = TorroTec_Resources.Resources.EditTable1;
            SaveAsButton.Text = TorroTec_Resources.Resources.SaveAs1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        private void LoadDataFields(System.Object s, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;

            // The load runs on the first tick; LoadFileDataFields disables the timer first, so it
            // runs once.
            _loadDelayTimer.Tick += (obj, ev) => LoadFileDataFields();
            _loadDelayTimer.Enabled = true;
        }

        private void FieldDataGrid_Resize(System.Object s, EventArgs e)
        {
            if (Initialized)
            {
                DoubleBufferedDataGridView sndr = (DoubleBufferedDataGridView)s;
                Int32 usableWidth = sndr.GetUsableGridWidth();
                // The usable width is split into seven units: Description takes two, four columns
                // take one, and DeleteField takes the rest. For 800 pixels: colWidth 114,
                // Description 228, DeleteField 800 - 684 = 116.
                Int32 colWidth = usableWidth / 7;
                Int32 lastColWidth = usableWidth - (6 * colWidth);

                // Widths are set only when they differ, so an unchanged layout is not re-applied.
                if (sndr.Columns[ColumnNames.FieldNumber].Width != colWidth) sndr.Columns[ColumnNames.FieldNumber].Width = colWidth;
                if (sndr.Columns[ColumnNames.Description].Width != 2 * colWidth) sndr.Columns[ColumnNames.Description].Width = 2 * colWidth;
                if (sndr.Columns[ColumnNames.DataType].Width != colWidth) sndr.Columns[ColumnNames.DataType].Width = colWidth;
                if (sndr.Columns[ColumnNames.FieldName].Width != colWidth) sndr.Columns[ColumnNames.FieldName].Width = colWidth;
                if (sndr.Columns[ColumnNames.FieldLength].Width != colWidth) sndr.Columns[ColumnNames.FieldLength].Width = colWidth;
                if (sndr.Columns[ColumnNames.DeleteField].Width != lastColWidth) sndr.Columns[ColumnNames.DeleteField].Width = lastColWidth;
            }
        }

        private void MoveUpButton_Click(System.Object sender, EventArgs e)
        {
            DataGridViewSelectedCellCollection sc = FieldDataGrid.SelectedCells;

            if (sc.Count > 0)
            {
                // MultiSelect is off, so the first selected cell is the only one.
                Int32 rowIndex = sc[0].RowIndex;
                Int32 columnIndex = sc[0].ColumnIndex;

                if (rowIndex > 0)
                {
                    // A fresh row receives a copy of every column, including OriginalColumnName,
                    // so the source mapping travels with the field.
                    DataRow dr = _fieldDataTable.NewRow();
                    DataRow rMove = _fieldDataTable.Rows[rowIndex];

                    foreach (DataColumn col in rMove.Table.Columns)
                        dr[col.ColumnName] = rMove[col.ColumnName];

                    // FieldNumber is 1-based: the moved row lands at index rowIndex - 1, position
                    // rowIndex. Example: moving index 2 (field 3) up gives it number 2 and the row
                    // above it number 3.
                    dr[ColumnNames.FieldNumber] = rowIndex;

                    _fieldDataTable.Rows[rowIndex - 1][ColumnNames.FieldNumber] = rowIndex + 1;

                    _fieldDataTable.Rows.Remove(rMove);

                    _fieldDataTable.Rows.InsertAt(dr, rowIndex - 1);

                    // The selection follows the moved row so repeated clicks keep moving the same
                    // field.
                    FieldDataGrid.Rows[rowIndex - 1].Cells[columnIndex].Selected = true;
                }
            }
        }

        private void MoveDownButton_Click(System.Object sender, EventArgs e)
        {
            DataGridViewSelectedCellCollection sc = FieldDataGrid.SelectedCells;

            if (sc.Count > 0)
            {
                Int32 rowIndex = sc[0].RowIndex;
                Int32 columnIndex = sc[0].ColumnIndex;

                // The last row cannot move down.
                if (rowIndex < FieldDataGrid.RowCount - 1)
                {
                    DataRow dr = _fieldDataTable.NewRow();
                    DataRow rMove = _fieldDataTable.Rows[rowIndex];

                    foreach (DataColumn col in rMove.Table.Columns)
                        dr[col.ColumnName] = rMove[col.ColumnName];

                    // The moved row lands at index rowIndex + 1, 1-based position rowIndex + 2;
                    // the row it swaps with drops to position rowIndex + 1. Example: index 0 moved
                    // down becomes 2, the old second row becomes 1.
                    dr[ColumnNames.FieldNumber] = rowIndex + 2;

                    _fieldDataTable.Rows[rowIndex + 1][ColumnNames.FieldNumber] = rowIndex + 1;

                    _fieldDataTable.Rows.Remove(rMove);

                    _fieldDataTable.Rows.InsertAt(dr, rowIndex + 1);

                    FieldDataGrid.Rows[rowIndex + 1].Cells[columnIndex].Selected = true;
                }
            }
        }

        private void EditTableButton_Click(System.Object sender, EventArgs e)
        {
            EditTableButton.Enabled = false;
            // FieldName and FieldLength are the only columns opened here; every other column
            // except DeleteField stays read-only from SetupDataGrid.
            TableEditsEnabled = true;

            FieldDataGrid.Columns[ColumnNames.FieldName].ReadOnly = false;
            FieldDataGrid.Columns[ColumnNames.FieldLength].ReadOnly = false;
        }

        private void FieldDataGrid_TextChanged(System.Object s, DataGridViewCellValidatingEventArgs e)
        {
            if (Initialized)
            {
                // Only the FieldLength and FieldName columns are checked; other cells always pass.
                if ((_fieldDataTable.Columns[e.ColumnIndex].ColumnName ?? "") == (ColumnNames.FieldLength ?? ""))
                {
                    string gridTextValue = Convert.ToString(e.FormattedValue).Trim();
                    string typeValue = NullSafeString(_fieldDataTable.Rows[e.RowIndex][ColumnNames.DataType]);
                    if ((typeValue ?? "") == (TorroTec_Resources.Resources.Text ?? ""))
                    {
                        // For Text fields, 1 to 255 passes; "300" gets the maximum-length message;
                        // "0", "-5", empty or non-numeric text falls through to the invalid-entry
                        // message below. Either failure sets e.Cancel, keeping the user in the
                        // cell.
                        if (int.TryParse(gridTextValue, out int parsedValue))
                        {
                            if (parsedValue >= 1 && parsedValue <= 255) return;
                            else if (parsedValue > 255)
                            {
                                SystemSounds.Exclamation.Play();
                                MessageBox.Show(TorroTec_Resources.Resources.TheMaximumLengthIs255Characters);
                                e.Cancel = true;
                                return;
                            }
                        }
                    }
                    else if ((typeValue ?? "") == (TorroTec_Resources.Resources.Date_ ?? "") || (typeValue ?? "") == (TorroTec_Resources.Resources.Number ?? ""))
                    {
                        // Date and Number fields have no editable length. Any typed value triggers
                        // a warning and the edit is not cancelled; the grid commits it after this
                        // handler, so FieldDataGrid_CellEndEdit clears the length to DBNull.
                        if (!string.IsNullOrEmpty(gridTextValue))
                        {
                            SystemSounds.Exclamation.Play();
                            MessageBox.Show(TorroTec_Resources.Resources.FixedValue);
                        }

                        return;
                    }

                    // Reached by a Text length that is not a number or is below 1, and by any
                    // value for a field whose type is neither Text, Date nor Number.
                    SystemSounds.Exclamation.Play();
                    MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
                    e.Cancel = true;
                }
                else if ((_fieldDataTable.Columns[e.ColumnIndex].ColumnName ?? "") == (ColumnNames.FieldName ?? ""))
                {
                    // Example: " lab id" trims and becomes "lab_id", which passes; "1abc", "a" and
                    // "lab-id" fail the pattern.
                    string fnvalue = NullSafeString(e.FormattedValue).Trim();

                    if (fnvalue.Length > 0)
                    {
                        fnvalue = fnvalue.Replace(" ", "_");

                        // The pattern requires a leading letter followed by at least one letter,
                        // digit or underscore, so names are 2 or more characters long.
                        // MaxInputLength in SetupDataGrid caps them at 10.
                        // The grid commits the typed text after this handler (Mono even reads
                        // it before), so FieldDataGrid_CellEndEdit writes the normalised name.
                        if (s_validColumnName.IsMatch(fnvalue)) return;

                    }

                    SystemSounds.Exclamation.Play();
                    MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Runs once the grid has committed the typed text: a field name gets the normalisation
        /// that FieldDataGrid_TextChanged validated, e.g. " lab id" becomes "lab_id", and a date or
        /// number field loses the length typed.
        /// </summary>
        private void FieldDataGrid_CellEndEdit(System.Object s, DataGridViewCellEventArgs e)
        {
            // The stored name is normalised the same way the validating handler checked it, so the
            // table never keeps the spaced form.
            if ((_fieldDataTable.Columns[e.ColumnIndex].ColumnName ?? "") == (ColumnNames.FieldName ?? ""))
                _fieldDataTable.Rows[e.RowIndex][ColumnNames.FieldName] = NullSafeString(_fieldDataTable.Rows[e.RowIndex][ColumnNames.FieldName]).Trim().Replace(" ", "_");
            else if ((_fieldDataTable.Columns[e.ColumnIndex].ColumnName ?? "") == (ColumnNames.FieldLength ?? "") &&
                new[] { TorroTec_Resources.Resources.Date_, TorroTec_Resources.Resources.Number }.Contains(NullSafeString(_fieldDataTable.Rows[e.RowIndex][ColumnNames.DataType])))
                _fieldDataTable.Rows[e.RowIndex][ColumnNames.FieldLength] = DBNull.Value;
        }

        #endregion
        #region "Private methods"

        private void FormControls(bool enabled)
        {
            // Cancel_Button and the label are not in this list, so Cancel stays usable while
            // loading or saving.
            foreach (Control ctrl in new Control[] { MoveUpButton, MoveDownButton, EditTableButton, FieldDataGrid, SaveAsButton })
            {
                if ((ctrl.Name ?? "") == "EditTableButton")
                {
                    if (TableEditsEnabled) ctrl.Enabled = false;
                    else ctrl.Enabled = enabled;
                }
                else ctrl.Enabled = enabled;
            }
        }

        private void SetupDataGrid()
        {
            // Columns added here become the grid's columns when DataSource is set, so header and
            // style changes must come after that line.
            _fieldDataTable = new DataTable();

            _fieldDataTable.Columns.AddRange(new DataColumn[]
                { new DataColumn(ColumnNames.FieldNumber, typeof(System.Int32)),
                new DataColumn(ColumnNames.Description, typeof(string)),
                new DataColumn(ColumnNames.DataType, typeof(string)),
                new DataColumn(ColumnNames.FieldName, typeof(string)),
                new DataColumn(ColumnNames.FieldLength, typeof(System.Int32)),
                new DataColumn(ColumnNames.DeleteField, typeof(bool)),
                new DataColumn(ColumnNames.OriginalColumnName, typeof(string))});

            FieldDataGrid.DataSource = _fieldDataTable;

            FieldDataGrid.Columns[ColumnNames.FieldNumber].HeaderText = TorroTec.TorroTec_Resources.Resources.FieldNumber;
            FieldDataGrid.Columns[ColumnNames.Description].HeaderText = TorroTec.TorroTec_Resources.Resources.Description;
            FieldDataGrid.Columns[ColumnNames.DataType].HeaderText = TorroTec.TorroTec_Resources.Resources.Type;
            FieldDataGrid.Columns[ColumnNames.FieldName].HeaderText = TorroTec.TorroTec_Resources.Resources.FieldName;
            ((DataGridViewTextBoxColumn)FieldDataGrid.Columns[ColumnNames.FieldName]).MaxInputLength = 10;
            FieldDataGrid.Columns[ColumnNames.FieldLength].HeaderText = TorroTec.TorroTec_Resources.Resources.Length;
            FieldDataGrid.Columns[ColumnNames.DeleteField].HeaderText = TorroTec.TorroTec_Resources.Resources.DeleteField;
            FieldDataGrid.Columns[ColumnNames.OriginalColumnName].Visible = false;

            foreach (DataGridViewColumn col in FieldDataGrid.Columns)
            {
                // Sorting is off so the grid's row order always matches _fieldDataTable, which the
                // move handlers and the save order rely on.
                col.SortMode = DataGridViewColumnSortMode.NotSortable;
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                // Only DeleteField starts editable; EditTableButton_Click later opens FieldName
                // and FieldLength.
                if ((col.Name ?? "") != (ColumnNames.DeleteField ?? "")) col.ReadOnly = true;
                if ((col.Name ?? "") != (ColumnNames.Description ?? ""))
                {
                    // Every column except Description and FieldName is centred.
                    if ((col.Name ?? "") != (ColumnNames.FieldName ?? "")) col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                }
            }
        }

        private void LoadFileDataFields()
        {
            _loadDelayTimer.Enabled = false;

            List<KeyValuePair<string, DataManipulation.dBASE_Field>> fields;
            // The file kind is chosen from its name: SQLite files are read through their table
            // schema, others through the dBASE reader's field list.
            if (String_Ext.IsSQLite(TargetFile.FileName))
            {
                using (var connection = new System.Data.SQLite.SQLiteConnection(GetSQLiteConnectionString(TargetFile.FullPath)))
                {
                    connection.Open();
                    fields = GetTableSchema(connection, IsolatesTableName, true);
                }
            }
            else
            {
                using (Reader reader = new Reader(TargetFile.FullPath, dBaseEncoding, null, false, false, null))
                {
                    fields = ConvertDataFieldRepresentation(reader.Fields);
                }
            }

            Int32 fieldNum;

            // Each source field becomes one row, numbered 1 upward in source order.
            for (fieldNum = 0; fieldNum <= fields.Count - 1; fieldNum++)
            {
                DataRow dr = _fieldDataTable.NewRow();

                string fieldName, dasetSpecificDescription;

                var field = fields[fieldNum];

                fieldName = field.Key;

                dasetSpecificDescription = GetDescriptionFromConfiguration(fieldName);

                dr[ColumnNames.FieldNumber] = fieldNum + 1;
                dr[ColumnNames.Description] = DynamicTranslator.DataField(dasetSpecificDescription);

                Type dataType = field.Value.FieldType;

                // Only strings carry a length; Date and Number rows leave FieldLength as DBNull,
                // and any other type is shown as Unknown with no length.
                if (dataType == typeof(string))
                {
                    dr[ColumnNames.DataType] = TorroTec_Resources.Resources.Text;
                    dr[ColumnNames.FieldLength] = field.Value.MaxStringLength;
                }
                else if (dataType == typeof(DateTime)) dr[ColumnNames.DataType] = TorroTec_Resources.Resources.Date_;
                else if (dataType == typeof(double) || dataType == typeof(int) || dataType == typeof(long) ||
                    dataType == typeof(float) || dataType == typeof(decimal)) dr[ColumnNames.DataType] = TorroTec_Resources.Resources.Number;
                else dr[ColumnNames.DataType] = TorroTec_Resources.Resources.Unknown;

                dr[ColumnNames.FieldName] = fieldName;
                // The source name is kept apart from FieldName so a rename still finds the
                // original data when saving.
                dr[ColumnNames.OriginalColumnName] = fieldName;

                _fieldDataTable.Rows.Add(dr);
            }

            Cursor = Cursors.Arrow;
            FormControls(true);
            // Initialized is set after the rows exist, then a resize is forced because the earlier
            // resize events were skipped.
            Initialized = true;
            FieldDataGrid_Resize(FieldDataGrid, new EventArgs());
        }

        private string GetDescriptionFromConfiguration(string dBaseFieldName)
        {
            using (DataView view = new DataView(_masterFieldList))
            {
                // The field name is escaped for the row filter; entries with an empty description
                // are skipped.
                view.RowFilter = $"[FIELD_NAME] = '{dBaseFieldName.EscapeRowFilterTerm()}' AND " +
                    "[FIELD_DESC] <> ''";

                if (view.Count > 0)
                {
                    return NullSafeString(view[0].Row["FIELD_DESC"]);
                }
            }
            // With no usable entry the raw field name is returned, and the caller passes it
            // through DynamicTranslator like any description.
            return dBaseFieldName;
        }

        private void SaveAsButton_Click(System.Object sender, EventArgs e)
        {
            string dlgFilter, tempDataFileName;

            // The dialog offers only the source file's kind: SQLite for SQLite sources, the
            // laboratory extension or DBF otherwise.
            if (String_Ext.IsSQLite(TargetFile.FileName)) dlgFilter = $"CALNEVIO {Properties.Resources.NonTranslatedResources.SQLite} (*.sqlite)|*.sqlite";
            else dlgFilter = $"{LaboratoryName} (*.{LaboratoryCode})|*.{LaboratoryCode}|dBASE (*.DBF)|*.DBF";

            try
            {
                Cursor = Cursors.WaitCursor;

                using (SaveFileDialog sfd = new SaveFileDialog())
                {
                    sfd.OverwritePrompt = true;
                    sfd.Filter = dlgFilter;
                    if (String_Ext.IsSQLite(TargetFile.FileName)) sfd.DefaultExt = "sqlite";
                    else sfd.DefaultExt = "dbf";
                    sfd.AddExtension = true;

                    // A cancelled dialog returns here; the finally block still restores the
                    // cursor.
                    if (sfd.ShowDialog() == DialogResult.OK) tempDataFileName = sfd.FileName;
                    else return;
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }

            // Paths are compared case-insensitively, so the source file cannot be chosen as the
            // output.
            if ((tempDataFileName.ToUpperInvariant() ?? "") == (TargetFile.FullPath.ToUpperInvariant() ?? ""))
            {
                MessageBox.Show(TorroTec_Resources.Resources.PleaseChooseADifferentFileName);
                return;
            }

            // Converting between SQLite and dBASE is refused; both files must be the same kind.
            if (String_Ext.IsSQLite(TargetFile.FileName) != String_Ext.IsSQLite(tempDataFileName))
            {
                MessageBox.Show(TorroTec_Resources.Resources.PleaseChooseAnotherOutputFileType);
                return;
            }

            try
            {
                FormControls(false);
                Cursor = Cursors.WaitCursor;

                // Row changes are committed before the view below filters the table.
                _fieldDataTable.AcceptChanges();

                using (DataView view = new DataView(_fieldDataTable))
                {
                    // A field is kept when its DeleteField box was never ticked (null) or is
                    // unticked.
                    view.RowFilter = $"[{ColumnNames.DeleteField}] IS NULL OR [{ColumnNames.DeleteField}] = False";

                    // An empty view means every field was marked for deletion, which is refused
                    // with a message.
                    if (view.Count > 0)
                    {
                        List<Tuple<string, string, DataManipulation.dBASE_Field>> outputFields = new List<Tuple<string, string, DataManipulation.dBASE_Field>>();
                        List<KeyValuePair<string, DataManipulation.dBASE_Field>> fc = new List<KeyValuePair<string, DataManipulation.dBASE_Field>>();

                        foreach (DataRowView drv in view)
                        {
                            // Text and Unknown rows are saved as strings with their shown length,
                            // 0 when empty; Date becomes DateTime; Number becomes int with width
                            // 20 and 5 decimals.
                            Type fieldType = typeof(string);
                            Int32 fieldLength = NullSafeInt(drv[ColumnNames.FieldLength], 0);
                            ushort numericWidth = 0, decimalCount = 0;

                            if ((NullSafeString(drv[ColumnNames.DataType]) ?? "") == (TorroTec_Resources.Resources.Date_ ?? "")) fieldType = typeof(DateTime);
                            else if ((NullSafeString(drv[ColumnNames.DataType]) ?? "") == (TorroTec_Resources.Resources.Number ?? ""))
                            {
                                fieldType = typeof(int);
                                numericWidth = 20;
                                decimalCount = 5;
                            }

                            string outputFieldName = NullSafeString(drv[ColumnNames.FieldName]);
                            string originalFieldName = NullSafeString(drv[ColumnNames.OriginalColumnName]);

                            var dBaseField = new DataManipulation.dBASE_Field(fieldType, fieldLength, numericWidth, decimalCount);

                            var kvp = new KeyValuePair<string, DataManipulation.dBASE_Field>(outputFieldName, dBaseField);
                            fc.Add(kvp);

                            // Each entry pairs the source name with the output name and
                            // definition; fc and outputFields are filled in the same loop, so
                            // their order matches.
                            outputFields.Add(new Tuple<string, string, DataManipulation.dBASE_Field>(originalFieldName, outputFieldName, dBaseField));
                        }

                        if (String_Ext.IsSQLite(tempDataFileName))
                        {
                            //Create SQLite database and table, then build a SELECT clause to query the original SQLite file
                            if (System.IO.File.Exists(tempDataFileName)) System.IO.File.Delete(tempDataFileName);

                            CreateDatabase(tempDataFileName);
                            CreateSQLiteTableDef(tempDataFileName, IsolatesTableName, fc);

                            // Strings are cut to their new length with SUBSTR. Example: source
                            // NAME renamed LAB_NAME with length 20 gives "SUBSTR([NAME], 1, 20) AS
                            // [LAB_NAME]"; other types are copied as they are.
                            string selectClause = string.Join(", ", outputFields.Select(f => f.Item3.FieldType != typeof(string)
                                ? $"[{f.Item1}] AS [{f.Item2}]" : $"SUBSTR([{f.Item1}], 1, {f.Item3.MaxStringLength}) AS [{f.Item2}]"));
                            // INSERT ... SELECT matches columns by position, so the SELECT list
                            // must follow the same order as fc, which defined the output table.
                            string sql = $"INSERT INTO [OutputDB].[{IsolatesTableName}] SELECT {selectClause} FROM [{IsolatesTableName}]";

                            using (var connection = new System.Data.SQLite.SQLiteConnection(GetSQLiteConnectionString(TargetFile.FullPath)))
                            {
                                connection.Open();

                                // The new file is attached to the source connection as OutputDB,
                                // letting one statement copy every record across.
                                AttachDatabase(connection, tempDataFileName, "OutputDB");

                                using (var cmd = new System.Data.SQLite.SQLiteCommand(sql, connection))
                                {
                                    cmd.ExecuteNonQuery();
                                }
                            }
                        }
                        else
                        {
                            //Create dBASE database and table, then open the original database file for each row and write updated fields to the output file
                            string tempFile = GetTempFileName(TargetFile.FilePath, "DBF");

                            using (var writeData = new dBASE_Library.Writer(tempFile, fc, dBaseEncoding))
                            using (var readData = new Reader(TargetFile.FullPath, dBaseEncoding, null, false, false, null))
                            {
                                // GetNextRecord returns null once the source has no more records,
                                // which ends the loop.
                                var nextRecord = readData.GetNextRecord();

                                while (nextRecord != null)
                                {
                                    // The writer takes values by field name, so each kept source
                                    // value is passed under its new name; fc carries the new
                                    // names, order and lengths.
                                    var outputRecord = new Dictionary<string, object>();
                                    foreach (var f in outputFields) outputRecord[f.Item2] = nextRecord[f.Item1];
                                    writeData.UpdateOrAppendRecord(true, outputRecord);
                                    nextRecord = readData.GetNextRecord();
                                }
                            }

                            if (System.IO.File.Exists(tempDataFileName)) System.IO.File.Delete(tempDataFileName);

                            // The output file was deleted just above, so the move replaces it with
                            // the finished temporary file.
                            System.IO.File.Move(tempFile, tempDataFileName);
                        }

                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ChangesSavedSuccessfully);
                        return;
                    }
                    // Reached only when every field was marked for deletion.
                    MessageBox.Show(TorroTec_Resources.Resources.YouMayNotDeleteEveryDataField);
                    return;
                }
            }
            finally
            {
                // Runs on success, on an early return, and on an exception, so the cursor and
                // controls are always restored.
                Cursor = Cursors.Arrow;
                FormControls(true);
            }
        }

        #endregion

    }
}
