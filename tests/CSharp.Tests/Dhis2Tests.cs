using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using TorroTec;
using TorroTec.DHIS2;
using Xunit;

namespace CSharp.Tests
{
    // The DHIS2 import files written from an analysis output table (TorroTec.DHIS2.Library).
    public class Dhis2Tests
    {
        private static SQLiteConnection OpenTable(string createAndInsert)
        {
            var connection = new SQLiteConnection("Data Source=:memory:");
            connection.Open();
            using (var command = new SQLiteCommand(createAndInsert, connection))
            {
                command.ExecuteNonQuery();
            }
            return connection;
        }

        // Listing: one event per isolate at its laboratory, values only for fields the laboratory
        // knows and only when filled; a second export adds to the same metadata file without
        // repeating the organisation unit.
        [Fact]
        public void IsolateListingWritesEventsForKnownFilledFieldsAndMergesMetadata()
        {
            string folder = Path.Combine(Path.GetTempPath(), "dhis2_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                var options = new Options();
                Options.Initailize(ref options);
                options.ParentOrgUnitID = "ImspTQPwCqd";
                options.OutputFileName1 = Path.Combine(folder, "events.csv");
                options.MetadataFileName = Path.Combine(folder, "metadata.json");
                var fields = new DataField[3];
                fields[1].dbName = "ORGANISM"; fields[1].Description = "Organism"; fields[1].dbType = FieldTypes.Text;
                fields[2].dbName = "SPEC_DATE"; fields[2].Description = "Specimen date"; fields[2].dbType = FieldTypes.Date_;
                using (var connection = OpenTable("CREATE TABLE L (LABORATORY TEXT, SPEC_DATE TEXT, ORGANISM TEXT, NOTE TEXT);" +
                    "INSERT INTO L VALUES ('ABC','2024-03-05','eco','x'), ('ABC','2024-03-06','',NULL);"))
                {
                    Library.IsolateListingExport(connection, "L", options, fields);
                    Library.IsolateAlertListingExport(connection, "L", options, fields);
                }

                string[] lines = File.ReadAllLines(options.OutputFileName1);
                // header + 2 values of isolate 1 + the date of isolate 2 (blank organism skipped)
                Assert.Equal(4, lines.Length);
                Assert.All(lines.Skip(1), l => Assert.Matches("^[A-Za-z][A-Za-z0-9]{10},COMPLETED,", l));
                Assert.Contains(lines, l => l.EndsWith(",eco") && l.Contains(",2024-03-05,"));
                string metadata = File.ReadAllText(options.MetadataFileName);
                Assert.Single(System.Text.RegularExpressions.Regex.Matches(metadata, "\"name\":\"ABC\"").Cast<object>());
                Assert.Contains("CALNEVIO - Isolate listing", metadata);
                Assert.Contains("CALNEVIO - Isolate alerts", metadata);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        // %S summary: the drug's column is the summary type's letter and the drug's complete code,
        // the specimen date row variable (quarter "20242") gives the period, and a row whose date
        // is no quarter is left out.
        [Fact]
        public void PercentSusceptibilitySummaryWritesOneValuePerDrugAndQuarter()
        {
            string file = Path.GetTempFileName();
            try
            {
                var options = new Options();
                Options.Initailize(ref options);
                options.OutputFileName1 = file;
                var drug = new Drug { DrugCode = "AMP", DrugCodeComplete = "AMP_ND10", DrugCodeDisplay = "AMP" };
                using (var connection = OpenTable("CREATE TABLE R (ORGANISM TEXT, CODE1 TEXT, CODE2 TEXT, RAMP_ND10 REAL, SAMP_ND10 REAL);" +
                    "INSERT INTO R VALUES ('eco','ur','20242',40.5,59.5), ('eco','ur','All',50,50);"))
                {
                    Library.PercentSusceptibilitySummaryExport(connection, "R", options, null, null, "FRA", "LAB", SusceptibilitySummaryTypes.Resistant,
                        new[] { drug }, "SPEC_TYPE", "", "SPEC_DATE", "q");
                }

                string[] lines = File.ReadAllLines(file);
                Assert.Equal(2, lines.Length);
                string[] value = lines[1].Split(',');
                Assert.Equal("2024Q2", value[1]);
                Assert.Equal(Library.GenerateUid("OU:FRA-LAB"), value[2]);
                Assert.Equal("40.5", value[5]);
            }
            finally
            {
                File.Delete(file);
            }
        }

        // Listing summary: COLUMN1.. are the intervals from the lowest date on (months here, over a
        // year end); COLUMN0 (unknown date) has no period and blank counts write nothing.
        [Fact]
        public void IsolateSummaryWritesTheIntervalColumnsFromTheLowestDate()
        {
            string file = Path.GetTempFileName();
            try
            {
                var options = new Options();
                Options.Initailize(ref options);
                using (var connection = OpenTable("CREATE TABLE S (CODE1 TEXT, DESCRIPT1 TEXT, COLUMN0 INTEGER, COLUMN1 INTEGER, COLUMN2 INTEGER, COLUMN3 INTEGER);" +
                    "INSERT INTO S VALUES ('ur','Urine',7,3,NULL,5);"))
                {
                    Library.IsolateSummaryExport(connection, "S", options, null, null, file, "FRA", "LAB", "SPEC_TYPE", "", "", "m", 3, new DateTime(2024, 11, 20), true);
                }

                string[] lines = File.ReadAllLines(file);
                Assert.Equal(new[] { "202411", "202501" }, lines.Skip(1).Select(l => l.Split(',')[1]).ToArray());
                Assert.Equal(new[] { "3", "5" }, lines.Skip(1).Select(l => l.Split(',')[5]).ToArray());
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
