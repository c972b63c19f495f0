using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Xunit;

namespace CSharp.Tests
{
    // The CALTELIO (EGASP) export and its data check report.
    public class CaltelioTests
    {
        // EGASP data check: a record without egasp_id is reported as missing a required field; a
        // MIC outside the EGASP MIC list is reported with its value, while a listed MIC, an empty
        // one and the 9999 sentinel are not.
        [Fact]
        public void EgaspDataCheckReportsMissingValuesAndMicsOutsideTheList()
        {
            string db = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".sqlite");
            try
            {
                SQLiteConnection.CreateFile(db);
                using (var connection = new SQLiteConnection($"Data Source={db}"))
                {
                    connection.Open();
                    new SQLiteCommand("CREATE TABLE [EGASP_Data] (id_site, pt_id, egasp_id, date_c, anat, sex, age, cfm, cfm_1, cro, cro_1, azm, azm_1, gen, gen_1, cip)", connection).ExecuteNonQuery();
                    new SQLiteCommand("INSERT INTO [EGASP_Data] VALUES ('S1', 'P1', 'E1', '2026-01-05', '1', '1', '30', '0.125', NULL, '9999', NULL, '1', NULL, '8', NULL, '0.5')", connection).ExecuteNonQuery();
                    new SQLiteCommand("INSERT INTO [EGASP_Data] VALUES ('S1', 'P2', NULL, '2026-01-06', '1', '2', '25', '0.1', NULL, NULL, NULL, '2', NULL, '4', NULL, '1')", connection).ExecuteNonQuery();
                }

                var issues = CALNEVIO.CALTELIO.DataCheckAndMonitoringReport.GenerateStatistics(db);

                Assert.Equal(new[] { "cfm", "egasp_id" }, issues.Select(i => i.FieldName).OrderBy(f => f));
                var missing = issues.Single(i => i.FieldName == "egasp_id");
                Assert.Equal(TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing, missing.Message);
                Assert.Equal("P2", missing.Data.Rows.Cast<System.Data.DataRow>().Single()[0]);
                var mic = issues.Single(i => i.FieldName == "cfm");
                Assert.Equal("0.1", mic.Data.Rows.Cast<System.Data.DataRow>().Single()[3]);
            }
            finally
            {
                SQLiteConnection.ClearAllPools();
                File.Delete(db);
            }
        }
    }
}
