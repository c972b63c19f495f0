using System;
using System.Data.SQLite;
using System.IO;
using System.Windows.Forms;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // The cluster store (CLUSTER/*, "Synchronize clusters" study) and the EARS-Net data scan.
    public class ClusterTests
    {
        static string TempFile(string extension) => Path.Combine(Path.GetTempPath(), "clu-" + Guid.NewGuid().ToString("N") + extension);

        static void Execute(SQLiteConnection connection, string sql, params (string name, object value)[] parameters)
        {
            using (var command = new SQLiteCommand(sql, connection))
            {
                foreach (var p in parameters) command.Parameters.AddWithValue(p.name, p.value);
                command.ExecuteNonQuery();
            }
        }

        static long Scalar(string database, string sql)
        {
            using (var connection = new SQLiteConnection("Data Source=" + database))
            {
                connection.Open();
                using (var command = new SQLiteCommand(sql, connection)) return Convert.ToInt64(command.ExecuteScalar());
            }
        }

        // A cluster alerts database with three signals: signals 1 and 2 share the isolate of patient P1,
        // signal 3 has an isolate of its own (without a specimen date). The first two make one signal
        // series, the third another; synchronizing the same database again stores nothing new.
        [Fact]
        public void SignalsSharingAnIsolateFormOneSeries()
        {
            string input = TempFile(".sqlite"), output = TempFile(".sqlite");
            using (var connection = new SQLiteConnection("Data Source=" + input))
            {
                connection.Open();
                Execute(connection, "CREATE TABLE [1 - Cluster details] ([MACRONAME] TEXT, [CLUSTNUM1] INTEGER, [CLUSTNUM] INTEGER, [CLUSTCODE] TEXT, [STARTDATE] DATE, [ENDDATE] DATE, [REC_INTERV] DOUBLE, [PVALUE] DOUBLE, [EXPCLUSTS] DOUBLE, [TESTSTATS] DOUBLE, [ORGCODES] TEXT)");
                Execute(connection, "CREATE TABLE [2 - Isolate listing] ([CLUSTNUM1] INTEGER, [CLUSTNUM] INTEGER, [PATIENT_ID] TEXT, [INSTITUT] TEXT, [WARD] TEXT, [ORGANISM] TEXT, [SPEC_NUM] TEXT, [SPEC_DATE] DATE)");
                for (int signal = 1; signal <= 3; signal++)
                {
                    Execute(connection, "INSERT INTO [1 - Cluster details] VALUES ('KPN.mcr', 1, @n, @code, @start, @end, 20, 0.05, 1.5, 3.2, 'kpn')",
                        ("@n", signal), ("@code", "W" + signal), ("@start", new DateTime(2024, 1, signal)), ("@end", new DateTime(2024, 1, signal + 2)));
                }
                var isolates = new[] { (1, "P1", "S1"), (1, "P2", "S2"), (2, "P1", "S1"), (3, "P9", "S9") };
                foreach (var (signal, patient, specimen) in isolates)
                {
                    Execute(connection, "INSERT INTO [2 - Isolate listing] VALUES (1, @n, @patient, 'H1', 'ICU', 'kpn', @spec, @date)",
                        ("@n", signal), ("@patient", patient), ("@spec", specimen), ("@date", signal == 3 ? (object)DBNull.Value : new DateTime(2024, 1, 2)));
                }
            }

            Assert.True(modAnalysisRoutines.SynchronizeClustersAnalysisRoutines.SynchronizeClusters(input, output));
            Assert.Equal(3, Scalar(output, "SELECT COUNT(*) FROM [Signals]"));
            Assert.Equal(3, Scalar(output, "SELECT COUNT(*) FROM [Isolates]"));
            Assert.Equal(2, Scalar(output, "SELECT COUNT(*) FROM [SignalSeries]"));
            Assert.Equal(1, Scalar(output, "SELECT COUNT(DISTINCT [SignalSeriesID]) FROM [SignalsInSignalSeries] WHERE [SignalID] IN (SELECT [SignalID] FROM [IsolatesInSignals] i JOIN [Isolates] s ON s.[ID] = i.[IsolateID] JOIN [Patients] p ON p.[ID] = s.[PatientID] WHERE p.[PatientID] = 'P1')"));

            Assert.True(modAnalysisRoutines.SynchronizeClustersAnalysisRoutines.SynchronizeClusters(input, output));
            Assert.Equal(3, Scalar(output, "SELECT COUNT(*) FROM [Signals]"));
            Assert.Equal(3, Scalar(output, "SELECT COUNT(*) FROM [Isolates]"));
            Assert.Equal(2, Scalar(output, "SELECT COUNT(*) FROM [SignalSeries]"));
        }

        // The EARS-Net report counts each pathogen and agent and gives the resistant, intermediate and
        // susceptible shares; a CAESAR file names the agent column "Antibiotic". Written as text here.
        [Fact]
        public void EarsNetScanSummarizesResultsPerPathogenAndAgent()
        {
            string folder = Path.GetTempPath(), data = Path.GetFileName(TempFile(".csv")), report = Path.GetFileName(TempFile(".txt"));
            File.WriteAllText(Path.Combine(folder, data), "RecordID,Pathogen,Antibiotic,SIR\n1,STAAUR,OXA,R\n2,STAAUR,OXA,S\n3,STAAUR,OXA,S\n4,STAAUR,OXA,I\n5,ESCCOL,\"CTX\",R\n");
            Form parent = null;
            OutputModes mode = OutputModes.File;
            bool o1 = true, o2 = true, o3 = true, o4 = true, o5 = true, o6 = true, o7 = true, o8 = true;
            using (var window = new StandardReportOutput(StandardReportOutput.SpecialReportTypes.EARSNet))
            {
                modScanData.ScanEARS_NetDataFile(ref parent, window, ref folder, ref data, ref mode, ref folder, ref report, ref o1, ref o2, ref o3, ref o4, ref o5, ref o6, ref o7, ref o8);
            }
            string[] lines = File.ReadAllLines(Path.Combine(folder, report));
            Assert.Equal("Pathogen\tAntimicrobialAgent\tNumber\t%R\t%I\t%S", lines[0]);
            Assert.Equal("ESCCOL\tCTX\t1\t100\t0\t0", lines[1]);
            Assert.Equal("STAAUR\tOXA\t4\t25\t25\t50", lines[2]);
        }
    }
}
