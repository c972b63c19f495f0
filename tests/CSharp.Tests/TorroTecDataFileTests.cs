using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec;
using TorroTec.DataManipulation;
using Xunit;

namespace CSharp.Tests
{
    // The SQLite data file jobs of the shared library: combining two files, removing fields.
    public class TorroTecDataFileTests : IDisposable
    {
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
            var fields = new[] { default(DataField), new DataField { dbName = DatabaseHelper.RowIndexColumnName, dbType = FieldTypes.Integer_ } }
                .Concat(fieldNames.Select(f => new DataField { dbName = f, dbType = FieldTypes.Text, dbLength = 20 })).ToArray();
            SQLite_Database.CreateDatabase(file);
            SQLite_Database.CreateSQLiteTableDef(file, DatabaseHelper.IsolatesTableName, fields);
            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
            {
                connection.Open();
                var paramDictionary = new Dictionary<string, int>();
                var insertFields = new[] { default(DataField) }.Concat(fields.Skip(2)).ToArray();
                using (var insert = SQLite_Database.CreateInsertCommand(connection, DatabaseHelper.IsolatesTableName, insertFields, ref paramDictionary))
                {
                    foreach (var row in rows)
                    {
                        SQLite_Database.ResetAllParameters(insert);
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

            new Concatenator(input, output, Encoding.UTF8).RunInThread();

            Assert.Equal(2, SQLite_Database.GetRowCount(output, DatabaseHelper.IsolatesTableName));
            Assert.Equal(new[] { "eco", "sau" }, Values(output, "ORGANISM"));
            Assert.Equal(new[] { "", "icu" }, Values(output, "WARD"));
        }

        [Fact]
        public void RemovedFieldGoesAndTheRowsStay()
        {
            string file = MakeFile("data", new[] { "ORGANISM", "WARD", "SPEC_TYPE" }, new[] { "eco", "icu", "ur" }, new[] { "sau" });

            SQLite_Database.RemoveFieldsFromTable(file, DatabaseHelper.IsolatesTableName, new List<string> { "ward" });

            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
            {
                connection.Open();
                var fields = SQLite_Database.GetTableSchema_DataField(connection, DatabaseHelper.IsolatesTableName, false);
                Assert.Equal(new[] { DatabaseHelper.RowIndexColumnName, "ORGANISM", "SPEC_TYPE" }, fields.Skip(1).Select(f => f.dbName));
            }
            Assert.Equal(new[] { "eco", "sau" }, Values(file, "ORGANISM"));
            // the second row set no specimen type: the first row's value did not carry over
            Assert.Equal(new[] { "", "ur" }, Values(file, "SPEC_TYPE"));
        }
    }
}
