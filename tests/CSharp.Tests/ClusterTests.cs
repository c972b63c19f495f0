using System;
using System.Data.SQLite;
using System.IO;
using System.Linq;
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

        // A "Cluster alerts" macro (space-time permutation, locations by ward) run as `CALNEVIO.exe <file>.mcr` over
        // 80 E. coli isolates, one a day from 1 January 2024 in wards W1-W5 in turn, and ten more in W1 on 9 and 10
        // February, mid-period (a retrospective scan, whose windows need not end on the last day): SaTScan (its stand-in)
        // finds that burst, and the text output lists it with its dates, its 11 cases (with the W1 isolate of 10 February)
        // and the 3.47 expected (W1's 26 of 90 cases times the 12 of those two days, over 90), its isolates under the
        // monthly column headed Feb (the columns count months from January, as their headings).
        [Fact]
        public void ClusterAlertsFindABurstAtOneWard()
        {
            string folder = Path.Combine(Path.GetTempPath(), "clu-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder + "home");
            File.WriteAllLines(folder + "LABTST.T1", new[] { "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "", "[Data Fields]",
                "Country,COUNTRY_A,3,TEXT,HIDDEN", "Laboratory,LABORATORY,10,TEXT,HIDDEN", "Identification number,PATIENT_ID,12,TEXT,ORIGIN", "Location,WARD,20,TEXT,LOCATION", "Specimen number,SPEC_NUM,12,TEXT,SPECIMEN",
                "Specimen date,SPEC_DATE,8,DATE,SPECIMEN", "Organism,ORGANISM,3,TEXT,MICROBIOLOGY", "", "[Antibiotics]", "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17" });
            using (var connection = new SQLiteConnection("Data Source=" + folder + "data.sqlite"))
            {
                connection.Open();
                Execute(connection, "CREATE TABLE Isolates (COUNTRY_A TEXT, LABORATORY TEXT, PATIENT_ID TEXT, WARD TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, ORGANISM TEXT, AMP_ND10 TEXT)");
                for (int i = 0; i < 90; i++)
                    Execute(connection, "INSERT INTO Isolates VALUES ('TST', 'T1', @n, @ward, @n, @date, 'eco', '20')", ("@n", "P" + i),
                        ("@ward", i < 80 ? "W" + (1 + i % 5) : "W1"), ("@date", new DateTime(2024, 1, 1).AddDays(i < 80 ? i : 39 + i % 2)));
            }
            SQLiteConnection.ClearAllPools();
            File.WriteAllLines(folder + "burst.mcr", new[] { "Macro name = Burst", "Laboratory = " + folder + "LABTST.T1", "Data file = " + folder + "data.sqlite",
                "Study = Cluster alerts (Rows = WARD)", "Organisms = eco", "Cluster alerts:  Analysis method = Space-Time Permutation (Retrospective)",
                "Output = Text File (" + folder + "burst.txt)" });

            var (exitCode, error) = CommandLineTests.RunCalnevio(folder + "home", folder + "burst.mcr");

            Assert.True(exitCode == 0, error);
            string[][] lines = File.ReadAllLines(folder + "burst.txt").Select(line => line.Split(',')).ToArray();
            string Value(string heading) => lines[1][Array.IndexOf(lines[0], heading)];
            Assert.Equal(2, lines.Length);
            Assert.Equal("W1", Value("Cluster Code"));
            Assert.Equal("2024-02-09", Value("Start Date"));
            Assert.Equal("2024-02-10", Value("Signal Date"));
            Assert.Equal("11", Value("Number Observed"));
            Assert.Equal("3.47", Value("Number Expected"));
            Assert.Equal("11", Value("Feb"));
            Assert.True(double.Parse(Value("P Value"), System.Globalization.CultureInfo.InvariantCulture) <= 0.05, Value("P Value"));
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
