/*
 * Builds a temporary SQLite file holding the Model A temp table with three rows of one group, runs
 * the Model B export on the open connection, then reads the CSV it writes and checks the single
 * summed row. The database and the export both sit in the temp folder and are removed in the
 * finally block.
 */
using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using CALNEVIO.TelviRen;
using Xunit;

namespace CSharp.Tests
{
    // The TelviRen (PrilaLia) exports.
    public class TelviRenTests
    {
        // Model B file: isolates of one group are summed per antibiotic (S/I/R per isolate) while
        // N_SAMPLES counts distinct samples; antibiotics no isolate was tested with are left out.
        // The counts use aggregate FILTER clauses, so this also needs SQLite 3.30 or later.
        [Fact]
        public void ModelBFileSumsResultsAndCountsDistinctSamples()
        {
            string db = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".sqlite");
            string output = Guid.NewGuid() + ".csv";
            try
            {
                SQLiteConnection.CreateFile(db);
                using (var connection = new SQLiteConnection($"Data Source={db}"))
                {
                    connection.Open();
                    // Twenty descriptive columns come first, then one INT_ column per code in
                    // Constants.DrugCodeList; the inserts fill only the first twenty and INT_AMP,
                    // so every other result column stays null.
                    string[] columns = new[] { "YCOORD", "XCOORD", "ORIGIN", "SPECIES", "SPECIES_SCALE", "SPECIES_PROD", "MARKET_CAT", "REASON", "SPECIMEN", "MICROORG",
                                               "MICROORG_SEROTYPE", "RES_PHENOTYPE", "GUIDELINE", "GUIDELINE_VERSION", "MET_AST", "INT_CRITERIA", "ID_SAMPLE", "ID_LAB", "ID_ANIMAL", "SPECIMEN_DATE" }
                                       .Concat(Constants.DrugCodeList.Select(d => "INT_" + d)).ToArray();
                    new SQLiteCommand($"CREATE TABLE [{Constants.ModelA_TempTableName}] ({string.Join(", ", columns.Select(c => $"[{c}]"))})", connection).ExecuteNonQuery();
                    // Sixteen values shared by every row, for YCOORD through INT_CRITERIA; each
                    // row adds ID_SAMPLE, ID_LAB, ID_ANIMAL, SPECIMEN_DATE and its INT_AMP result.
                    string group = "'1', '2', 'A', 'CATTLE', 'S', 'P', 'M', 'R', 'FAE', 'eco', '', '', 'EUCAST', '2024', 'MIC', 'ECOFF'";
                    // Sample S1 has two isolates (R and S) and S2 one (S): summed that gives S =
                    // 2, R = 1 and N_AST = 3, while distinct samples give N_SAMPLES = 2.
                    foreach (string sampleAndResult in new[] { "'S1', 'L1', 'A1', '2024-01-01', 'R'", "'S1', 'L1', 'A1', '2024-01-01', 'S'", "'S2', 'L1', 'A2', '2024-01-02', 'S'" })
                    {
                        new SQLiteCommand($"INSERT INTO [{Constants.ModelA_TempTableName}] ([{string.Join("], [", columns.Take(20))}], [INT_AMP]) VALUES ({group}, {sampleAndResult})", connection).ExecuteNonQuery();
                    }

                    CALNEVIO.TelviRen.Model_B.Model_B_Export.CreateTempTableAndExportFile(connection, Path.GetTempPath(), output);
                }

                string[][] lines = File.ReadAllLines(Path.Combine(Path.GetTempPath(), output)).Select(l => l.Split(',').Select(v => v.Trim('"')).ToArray()).ToArray();
                Assert.Equal(2, lines.Length);
                // Finds a column by its header name, so the checks do not depend on the column
                // order of the export.
                Func<string, string> value = name => lines[1][Array.IndexOf(lines[0], name)];
                Assert.Equal("AMP", value("ANTIBIOTIC"));
                Assert.Equal("2", value("S"));
                Assert.Equal("1", value("R"));
                Assert.Equal("2", value("N_SAMPLES"));
                Assert.Equal("3", value("N_AST"));
            }
            finally
            {
                // Pooled connections can keep the file open, and the delete would then fail.
                SQLiteConnection.ClearAllPools();
                File.Delete(db);
                File.Delete(Path.Combine(Path.GetTempPath(), output));
            }
        }
    }
}
