/*
 * Each test gets its own folder under the temp path, made by the constructor and deleted with its
 * contents by Dispose once SQLite pools are cleared. MakeFile builds an isolates table through the
 * library's create and insert calls, and Values reads back a field's distinct values for the
 * combine and remove-field checks. TypeIntoLastField and the dBASE rename test drive the
 * ModifyFileStructure form directly: they show it, call its private loader by reflection, and use
 * a WinForms timer to answer or close any modal window that opens while a call waits. AllControls
 * walks a control tree so the timer can reach controls inside a dialog.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using TorroTec;
using TorroTec.DataManipulation;
using Xunit;

namespace CSharp.Tests
{
    // The SQLite data file jobs of the shared library: combining two files, removing fields, the Modify data file structure screen.
    public class TorroTecDataFileTests : IDisposable
    {
        /// <summary>
        /// The "N" format gives 32 hex digits without dashes, so each test class instance has a
        /// folder of its own.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

        public TorroTecDataFileTests()
        {
            Directory.CreateDirectory(_folder);
        }

        public void Dispose()
        {
            SQLiteConnection.ClearAllPools();
            Directory.Delete(_folder, true);
        }

        // An isolates file with the row index and the given text fields, filled through the library's insert command.
        private string MakeFile(string name, string[] fieldNames, params string[][] rows)
        {
            string file = Path.Combine(_folder, name + FileExtensions.SQLite);
            // Slot 0 is left as a default entry and the row index comes next, so the named text
            // fields, each of length 20, start at slot 2.
            var fields = new[] { default(DataField), new DataField { dbName = DatabaseHelper.RowIndexColumnName, dbType = FieldTypes.Integer_ } }
                .Concat(fieldNames.Select(f => new DataField { dbName = f, dbType = FieldTypes.Text, dbLength = 20 })).ToArray();
            SQLite_Database.CreateDatabase(file);
            SQLite_Database.CreateSQLiteTableDef(file, DatabaseHelper.IsolatesTableName, fields);
            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
            {
                connection.Open();
                var paramDictionary = new Dictionary<string, int>();
                // The insert list keeps the default slot 0 but skips the row index; the loop below
                // assumes parameter i belongs to the i-th named field.
                var insertFields = new[] { default(DataField) }.Concat(fields.Skip(2)).ToArray();
                using (var insert = SQLite_Database.CreateInsertCommand(connection, DatabaseHelper.IsolatesTableName, insertFields, ref paramDictionary))
                {
                    foreach (var row in rows)
                    {
                        SQLite_Database.ResetAllParameters(insert);
                        // A row may give fewer values than there are fields, as the second row of
                        // RemovedFieldGoesAndTheRowsStay does; only the first row.Length
                        // parameters are set, the rest keep what the reset left.
                        for (int i = 0; i < row.Length; i++)
                        {
                            insert.Parameters[i].Value = row[i];
                        }
                        insert.ExecuteNonQuery();
                    }
                }
            }
            return file;
        }

        /// <summary>
        /// Opens its own connection for each call and returns the distinct values of one field of
        /// the isolates table, in the order GetDistinctValues gives them.
        /// </summary>
        private static List<string> Values(string file, string field)
        {
            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
            {
                connection.Open();
                return SQLite_Database.GetDistinctValues(connection, DatabaseHelper.IsolatesTableName, field);
            }
        }

        [Fact]
        public void CombiningAddsTheInputFieldsAndRowsToTheOutput()
        {
            string output = MakeFile("output", new[] { "ORGANISM" }, new[] { "eco" });
            string input = MakeFile("input", new[] { "ORGANISM", "WARD" }, new[] { "sau", "icu" });

            // The input has a WARD field the output lacks; afterwards the output holds both rows,
            // the original one with an empty WARD and the input's with "icu".
            new Concatenator(input, output, Encoding.UTF8).RunInThread();

            Assert.Equal(2, SQLite_Database.GetRowCount(output, DatabaseHelper.IsolatesTableName));
            Assert.Equal(new[] { "eco", "sau" }, Values(output, "ORGANISM"));
            Assert.Equal(new[] { "", "icu" }, Values(output, "WARD"));
        }

        [Fact]
        public void RemovedFieldGoesAndTheRowsStay()
        {
            string file = MakeFile("data", new[] { "ORGANISM", "WARD", "SPEC_TYPE" }, new[] { "eco", "icu", "ur" }, new[] { "sau" });

            // The field is named in lower case while the table has WARD, so the removal is
            // expected to match names without regard to case.
            SQLite_Database.RemoveFieldsFromTable(file, DatabaseHelper.IsolatesTableName, new List<string> { "ward" });

            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
            {
                connection.Open();
                var fields = SQLite_Database.GetTableSchema_DataField(connection, DatabaseHelper.IsolatesTableName, false);
                // Skip(1) drops the default slot 0, which leaves the row index as the first name.
                Assert.Equal(new[] { DatabaseHelper.RowIndexColumnName, "ORGANISM", "SPEC_TYPE" }, fields.Skip(1).Select(f => f.dbName));
            }
            Assert.Equal(new[] { "eco", "sau" }, Values(file, "ORGANISM"));
            // the second row set no specimen type: the first row's value did not carry over
            Assert.Equal(new[] { "", "ur" }, Values(file, "SPEC_TYPE"));
        }

        // Modify data file structure on the file, Edit table pressed: the text typed into the column of the last field
        // is committed as when the cell is left (a message box that opens is closed); gives the cell's value.
        private static object TypeIntoLastField(string file, string column, string text)
        {
            // An empty field list with only the FIELD_NAME and FIELD_DESC columns is handed to the
            // form.
            var fieldList = new System.Data.DataTable();
            fieldList.Columns.Add("FIELD_NAME");
            fieldList.Columns.Add("FIELD_DESC");
            using (var form = new ModifyFileStructure(new FileNameInfo(file), fieldList, "Lab", "LAB", Encoding.UTF8))
            using (var timer = new Timer { Interval = 100 })
            {
                form.Show();
                // the load that the form's timer runs
                typeof(ModifyFileStructure).GetMethod("LoadFileDataFields", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
                ((Button)form.Controls.Find("EditTableButton", true)[0]).PerformClick();
                var grid = (DataGridView)form.Controls.Find("FieldDataGrid", true)[0];
                // The last grid row stands for the last field of the file, e.g. PATIENT_ID in the
                // two tests that use MakeFile.
                grid.CurrentCell = grid[column, grid.RowCount - 1];
                grid.BeginEdit(true);
                // The text goes into the editing control rather than the cell, so EndEdit runs the
                // grid's own commit and checks, as when the user leaves the cell.
                grid.EditingControl.Text = text;
                // Every 100 ms the most recent modal form, if any, is closed; a modal dialog keeps
                // pumping messages, so the tick still fires while EndEdit waits on a message box.
                timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal)?.Close();
                timer.Start();
                Assert.True(grid.EndEdit());
                // The value after the commit shows what the form kept: "lab id" becomes "lab_id",
                // "5" for a text field becomes the number 5, and for a date field DBNull.
                return grid[column, grid.RowCount - 1].Value;
            }
        }

        // a field name typed with a space keeps an underscore in its place
        [Fact]
        public void TypedFieldNameKeepsAnUnderscore()
        {
            Assert.Equal("lab_id", TypeIntoLastField(MakeFile("data", new[] { "PATIENT_ID" }), "FieldName", "lab id"));
        }

        // a length typed for a text field is taken (under Mono the grid validates it as a number)
        [Fact]
        public void TypedLengthOfATextFieldIsTaken()
        {
            // The expected value is the int 5, not the string "5", so the check passes only if the
            // grid converted the typed text.
            Assert.Equal(5, TypeIntoLastField(MakeFile("data", new[] { "PATIENT_ID" }), "FieldLength", "5"));
        }

        // a date field has no length: one typed is cleared after the "Fixed value" message
        [Fact]
        public void LengthTypedForADateFieldIsCleared()
        {
            string file = Path.Combine(_folder, "dates" + FileExtensions.SQLite);
            SQLite_Database.CreateDatabase(file);
            // The table has only slot 0 and one date field, so SPEC_DATE is the last row of the
            // grid.
            SQLite_Database.CreateSQLiteTableDef(file, DatabaseHelper.IsolatesTableName, new[] { default(DataField), new DataField { dbName = "SPEC_DATE", dbType = FieldTypes.Date_ } });
            Assert.Equal(DBNull.Value, TypeIntoLastField(file, "FieldLength", "5"));
        }

        // a dBASE field renamed on the screen keeps its values in the copy that Save as writes
        [Fact]
        public void RenamedDbaseFieldKeepsItsValues()
        {
            string file = Path.Combine(_folder, "data.dbf"), output = Path.Combine(_folder, "out.dbf");
            // One ten-character text field description serves both PATIENT and WARD.
            var text = new dBASE_Field(typeof(string), 10, 0, 0);
            using (var writer = new dBASE_Library.Writer(file, new List<KeyValuePair<string, dBASE_Field>> { new KeyValuePair<string, dBASE_Field>("PATIENT", text), new KeyValuePair<string, dBASE_Field>("WARD", text) }, Encoding.UTF8))
                writer.UpdateOrAppendRecord(true, new Dictionary<string, object> { ["PATIENT"] = "P1", ["WARD"] = "ICU" });
            var fieldList = new System.Data.DataTable();
            fieldList.Columns.Add("FIELD_NAME");
            fieldList.Columns.Add("FIELD_DESC");
            using (var form = new ModifyFileStructure(new FileNameInfo(file), fieldList, "Lab", "LAB", Encoding.UTF8))
            using (var timer = new Timer { Interval = 100 })
            {
                form.Show();
                typeof(ModifyFileStructure).GetMethod("LoadFileDataFields", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
                // The form's private field table is reached by reflection, and its first row is
                // renamed directly without going through the grid.
                var fields = (System.Data.DataTable)typeof(ModifyFileStructure).GetField("_fieldDataTable", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                fields.Rows[0]["FieldName"] = "PAT_ID";
                // Mono's save dialog gets the output name; the message box that follows is closed
                timer.Tick += (s, e) =>
                {
                    // The newest modal form is taken; if it holds a plain ComboBox it is treated
                    // as the save dialog, otherwise it is closed.
                    var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                    // The exact type match leaves out ComboBox subclasses; the last plain one
                    // found is used as the file name box.
                    var name = dialog == null ? null : AllControls(dialog).OfType<ComboBox>().LastOrDefault(c => c.GetType() == typeof(ComboBox));
                    if (name != null)
                    {
                        name.Text = output;
                        AllControls(dialog).OfType<Button>().Single(b => b.Text == "Save").PerformClick();
                    }
                    else
                        dialog?.Close();
                };
                timer.Start();
                // The click handler is called directly, and the timer answers the save dialog and
                // the message box that it opens.
                typeof(ModifyFileStructure).GetMethod("SaveAsButton_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { form, EventArgs.Empty });
            }
            // The form is disposed by now; the first record of the copy must give the old PATIENT
            // value under PAT_ID and leave WARD unchanged.
            using (var reader = new dBASE_Library.Reader(output, Encoding.UTF8))
            {
                var record = reader.GetNextRecord();
                Assert.Equal("P1", record["PAT_ID"]);
                Assert.Equal("ICU", record["WARD"]);
            }
        }

        /// <summary>
        /// Depth first: each child comes before its own children, at any depth.
        /// </summary>
        private static IEnumerable<Control> AllControls(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control grandChild in AllControls(child))
                    yield return grandChild;
            }
        }
    }
}
