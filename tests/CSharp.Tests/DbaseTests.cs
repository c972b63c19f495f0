/*
 * Tests the dBASE library by writing small .dbf files into a temporary directory with Writer, then
 * checking them through Reader, GetSchema, FindTargetRowOffset, IsValid_dBASE and ConvertToSQLite.
 * Most tests build the file with WriteIsolates, which uses a fixed six-column layout. Some then
 * reopen it with a Writer given no field list to delete or overwrite records before reading back.
 * xUnit creates a new instance for each test, so each test has its own directory, which Dispose
 * removes.
 */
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
    // The dBASE library: files written by Writer must read back through Reader, GetSchema and SQLite.
    public class DbaseTests : IDisposable
    {
        /// <summary>
        /// Code page 28591 is ISO-8859-1, a single-byte encoding. Every write and read here uses
        /// it, so a non-ASCII value such as "sté" round-trips.
        /// </summary>
        private static readonly Encoding Latin1 = Encoding.GetEncoding(28591);
        /// <summary>
        /// The "N" format gives 32 hex digits with no hyphens, and the Guid makes the directory
        /// unique to this test instance.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "dbase_" + Guid.NewGuid().ToString("N"));

        public DbaseTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            // The recursive delete also removes the .dbf and .sqlite files the tests leave behind.
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Length, precision and scale default to 0, so string and date fields pass only what their
        /// type needs.
        /// </summary>
        private static KeyValuePair<string, dBASE_Field> F(string name, Type t, long length = 0, long precision = 0, long scale = 0)
        {
            return new KeyValuePair<string, dBASE_Field>(name, new dBASE_Field(t, length, precision, scale));
        }

        private const string Organism = CommonFields.Microbiology.Organism, SpecimenType = CommonFields.Hidden.SpecimenTypeNumeric;
        private static readonly string RowIndex = DatabaseHelper.RowIndexColumnName;

        /// <summary>
        /// Every call writes to the same isolates.dbf path, so a test holds a single isolates file.
        /// </summary>
        private string WriteIsolates(params Dictionary<string, object>[] records)
        {
            string file = Path.Combine(_dir, "isolates.dbf");
            // GetSchema reports the columns in this order. The numeric fields' widths come from
            // precision: RowIndex takes 20 bytes and AMP_ND10 takes 6.
            var fields = new List<KeyValuePair<string, dBASE_Field>>
            {
                F(RowIndex, typeof(int), 0, 20, 5),
                F(Organism, typeof(string), 6),
                F("SPEC_DATE", typeof(DateTime)),
                F("AMP_ND10", typeof(double), 0, 6, 2),
                F("ESBL", typeof(bool)),
                F(SpecimenType, typeof(string), 2)
            };
            using (var writer = new dBASE_Library.Writer(file, fields, Latin1))
            {
                foreach (var record in records)
                {
                    // None of these records carries a RowIndex, and the first test shows they are
                    // numbered 0, 1, … in append order.
                    writer.UpdateOrAppendRecord(true, record);
                }
            }
            return file;
        }

        /// <summary>
        /// Only organism and specimen type are set, and the columns left unset read back as DBNull.
        /// </summary>
        private static Dictionary<string, object> Isolate(string organism, string specType = "")
        {
            return new Dictionary<string, object> { { Organism, organism }, { SpecimenType, specType } };
        }

        [Fact]
        public void WrittenRecordsReadBackWithTheirTypesAndNewRowIndexes()
        {
            var full = new Dictionary<string, object>
            {
                { Organism, "sté" }, { "SPEC_DATE", new DateTime(2024, 2, 29) }, { "AMP_ND10", 12.25 }, { "ESBL", true }
            };
            string file = WriteIsolates(full, Isolate("eco"));

            using (var reader = new dBASE_Library.Reader(file, Latin1))
            {
                var first = reader.GetNextRecord();
                // The record had no RowIndex, yet it reads back as 0 because the write assigned it
                // one.
                Assert.Equal(0, first[RowIndex]);
                Assert.Equal("sté", first[Organism]);
                Assert.Equal(new DateTime(2024, 2, 29), first["SPEC_DATE"]);
                Assert.Equal(12.25, first["AMP_ND10"]);
                Assert.Equal(true, first["ESBL"]);
                var second = reader.GetNextRecord();
                Assert.Equal(1, second[RowIndex]);
                // The second record never set SPEC_DATE or ESBL, so both come back as DBNull
                // rather than default values.
                Assert.Equal(DBNull.Value, second["SPEC_DATE"]);
                Assert.Equal(DBNull.Value, second["ESBL"]);
                // A null return marks the end of the records.
                Assert.Null(reader.GetNextRecord());
            }
        }

        [Fact]
        public void GetSchemaDescribesTheColumnsAfterABlankFirstSlot()
        {
            string file = WriteIsolates(Isolate("eco"), Isolate("sau"));
            int recordCount = 0;
            ushort recordLength = 0;

            // The record count and record length come back through the ref parameters, and the
            // array holds the fields.
            DataField[] fields = dBASE_Library.GetSchema(file, ref recordCount, ref recordLength);

            Assert.Equal(2, recordCount);
            // The leading 1 is the per-record flag byte, followed by 20 for RowIndex, 6 for
            // Organism, 8 for the date, 6 for AMP_ND10, 1 for ESBL and 2 for specimen type,
            // totalling 44.
            Assert.Equal(1 + 20 + 6 + 8 + 6 + 1 + 2, recordLength);
            // Slot 0 is blank, so column i sits at fields[i], and fields[4] is AMP_ND10 with scale
            // 2.
            Assert.Null(fields[0].dbName);
            Assert.Equal(new[] { RowIndex, Organism, "SPEC_DATE", "AMP_ND10", "ESBL", SpecimenType }, fields.Skip(1).Select(f => f.dbName));
            Assert.Equal(new[] { FieldTypes.Integer_, FieldTypes.Text, FieldTypes.Date_, FieldTypes.Double_, FieldTypes.Boolean_, FieldTypes.Text }, fields.Skip(1).Select(f => f.dbType));
            Assert.Equal(2, fields[4].dbScale);
        }

        [Fact]
        public void DeletedRecordIsNeitherReadNorFound()
        {
            string file = WriteIsolates(Isolate("eco"), Isolate("sau"), Isolate("kpn"));
            // The search is by row index, here 1 for "sau", and -1 means no match.
            int offset = dBASE_Library.FindTargetRowOffset(file, 1, Latin1);
            Assert.NotEqual(-1, offset);

            // Passing a null field list opens the existing file, keeping its records.
            using (var writer = new dBASE_Library.Writer(file, null, Latin1))
            {
                writer.DeleteRecord(offset);
            }

            // After the delete the row is not found by index, and Reader skips it, so "kpn"
            // follows "eco".
            Assert.Equal(-1, dBASE_Library.FindTargetRowOffset(file, 1, Latin1));
            using (var reader = new dBASE_Library.Reader(file, Latin1))
            {
                Assert.Equal("eco", reader.GetNextRecord()[Organism]);
                Assert.Equal("kpn", reader.GetNextRecord()[Organism]);
                Assert.Null(reader.GetNextRecord());
            }
        }

        [Fact]
        public void UpdateOrAppendOverwritesTheRecordWithTheSameRowIndex()
        {
            string file = WriteIsolates(Isolate("eco"), Isolate("sau"));

            using (var writer = new dBASE_Library.Writer(file, null, Latin1))
            {
                // RowIndex 1 matches the second record, so it is replaced and the table stays at
                // two rows.
                writer.UpdateOrAppendRecord(true, new Dictionary<string, object> { { RowIndex, 1 }, { Organism, "pae" } });
            }

            using (var reader = new dBASE_Library.Reader(file, Latin1))
            {
                var table = reader.GetDataTable(true);
                Assert.Equal(2, table.Rows.Count);
                Assert.Equal("pae", table.Rows[1][Organism]);
            }
        }

        [Fact]
        public void ReaderLeavesOutOtherOrganismsAndQualityControlRecords()
        {
            string file = WriteIsolates(Isolate("eco"), Isolate("eco", "99"), Isolate("sau"), Isolate("eco", "1"));

            // Records 0 and 3 pass the filter. Record 1 ("eco" with type "99") and record 2
            // ("sau") are dropped.
            using (var reader = new dBASE_Library.Reader(file, Latin1, new HashSet<string> { "eco" }, true, false))
            {
                Assert.Equal(0, reader.GetNextRecord()[RowIndex]);
                Assert.Equal(3, reader.GetNextRecord()[RowIndex]);
                Assert.Null(reader.GetNextRecord());
            }
        }

        [Fact]
        public void IsValidRejectsAFileWithoutOrganismWhenOneIsRequired()
        {
            string file = Path.Combine(_dir, "codes.dbf");
            // The empty using body writes a file with one column and no records.
            using (new dBASE_Library.Writer(file, new List<KeyValuePair<string, dBASE_Field>> { F("WHONETCODE", typeof(string), 20) }, Latin1))
            { }
            string text = Path.Combine(_dir, "notes.dbf");
            // The file is plain CSV text under a .dbf name, and it is expected to be judged
            // Invalid.
            File.WriteAllText(text, "ORGANISM,SPEC_DATE\r\neco,2024-01-01\r\n");
            DataField[] fields = null;

            Assert.Equal(dBASE_Library.dBASE_FileStatus.Valid, dBASE_Library.IsValid_dBASE(file, ref fields));
            // Index 1 is the first column, because slot 0 is blank.
            Assert.Equal("WHONETCODE", fields[1].dbName);
            // With the third argument true, the same file becomes Invalid because it has no
            // organism column.
            Assert.Equal(dBASE_Library.dBASE_FileStatus.Invalid, dBASE_Library.IsValid_dBASE(file, ref fields, true));
            Assert.Equal(dBASE_Library.dBASE_FileStatus.Invalid, dBASE_Library.IsValid_dBASE(text, ref fields));
        }

        [Fact]
        public void ConvertToSQLiteCopiesTheRecordsUnderANewRowIndex()
        {
            string file = WriteIsolates(Isolate("eco"), Isolate("sau"), Isolate("kpn"));
            using (var writer = new dBASE_Library.Writer(file, null, Latin1))
            {
                // This deletes the "eco" record at row index 0 before conversion.
                writer.DeleteRecord(dBASE_Library.FindTargetRowOffset(file, 0, Latin1));
            }
            string sqlite = Path.Combine(_dir, "isolates.sqlite");

            dBASE_Library.ConvertToSQLite(file, sqlite, true, Latin1);

            using (var connection = new SQLiteConnection("Data Source=" + sqlite))
            {
                connection.Open();
                using (var cmd = new SQLiteCommand($"SELECT [{RowIndex}], [{Organism}] FROM [{DatabaseHelper.IsolatesTableName}] ORDER BY 1", connection))
                using (var reader = cmd.ExecuteReader())
                {
                    Assert.True(reader.Read());
                    // SQLite returns integers as Int64, hence 1L. The deleted row is absent and
                    // "sau" keeps index 1.
                    Assert.Equal(1L, reader.GetInt64(0));
                    Assert.Equal("sau", reader.GetString(1));
                    Assert.True(reader.Read());
                    Assert.Equal("kpn", reader.GetString(1));
                    Assert.False(reader.Read());
                }
            }
        }
    }
}
