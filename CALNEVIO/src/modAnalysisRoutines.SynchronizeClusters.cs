/*
 * The "Synchronize clusters" study: copies the cluster signals of a CALNEVIO cluster alerts database
 * (CLUSTER INPUT DATABASE) with their isolates into the cluster store (CLUSTER OUTPUT FILE, SQLite),
 * then groups the signals not yet in a series into signal series (CLUSTER.SignalSeries).
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using CALNEVIO.CLUSTER;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static class SynchronizeClustersAnalysisRoutines
        {
            /// <summary>
            /// Tables of the cluster store, created when missing.
            /// </summary>
            private static readonly string[] s_storeTables =
            {
                "CREATE TABLE IF NOT EXISTS [Institutions] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [InstitutionCode] TEXT, [InstitutionText] TEXT)",
                "CREATE TABLE IF NOT EXISTS [WardTypes] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [WardTypeCode] TEXT, [WardTypeText] TEXT)",
                "CREATE TABLE IF NOT EXISTS [Wards] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [InstitutionID] INTEGER, [WardTypeID] INTEGER, [WardCode] TEXT, [WardText] TEXT)",
                "CREATE TABLE IF NOT EXISTS [SpecimenTypes] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [TextCode] TEXT, [NumericCode] INTEGER, [SpecimenTypeText] TEXT)",
                "CREATE TABLE IF NOT EXISTS [Organisms] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [OrgCode] TEXT, [OrgText] TEXT)",
                "CREATE TABLE IF NOT EXISTS [Patients] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [PatientID] TEXT, [Sex] TEXT, [FirstName] TEXT, [LastName] TEXT, [DOB] DATETIME, [SecondaryPatientID] TEXT)",
                "CREATE TABLE IF NOT EXISTS [Isolates] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [PatientID] INTEGER, [OrganismID] INTEGER, [WardID] INTEGER, [SpecimenTypeID] INTEGER, [SpecimenNumber] TEXT, [SpecimenDate] DATETIME, [IsolateNumber] TEXT)",
                "CREATE TABLE IF NOT EXISTS [AnalysisTypes] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [AnalysisName] TEXT, [OrganismCodes] TEXT)",
                "CREATE TABLE IF NOT EXISTS [Signals] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [AnalysisTypeID] INTEGER, [SignalCode] TEXT, [InitialDetectionDate] DATETIME, [Active] INTEGER, [StartDate] DATETIME, [EndDate] DATETIME, [RecurrenceInterval] NUMERIC, [P_Value] NUMERIC, [ExpectedIsolates] NUMERIC, [TestStatistic] NUMERIC)",
                "CREATE TABLE IF NOT EXISTS [IsolatesInSignals] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [SignalID] INTEGER, [IsolateID] INTEGER)",
                "CREATE TABLE IF NOT EXISTS [SignalSeries] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [SignalSeriesName] TEXT, [ClusterID] INTEGER)",
                "CREATE TABLE IF NOT EXISTS [SignalsInSignalSeries] ([ID] INTEGER PRIMARY KEY AUTOINCREMENT, [SignalSeriesID] INTEGER, [SignalID] INTEGER)"
            };

            /// <summary>
            /// Runs the study with the input database and output file of the cluster detection options.
            /// </summary>
            /// <returns>If every signal and series was saved.</returns>
            internal static bool SynchronizeClusters()
            {
                return SynchronizeClusters(Globals.s_analysisClusterDetectionOptions.ClusterInputDatabase, Globals.s_analysisClusterDetectionOptions.ClusterOutputFile);
            }

            /// <summary>
            /// Saves the signals of the input database into the cluster store and groups them into series.
            /// A signal already stored with the same values is reused (Signal.Save), so a database
            /// synchronized twice adds nothing.
            /// </summary>
            internal static bool SynchronizeClusters(string inputDatabase, string outputDatabase)
            {
                if (string.IsNullOrEmpty(inputDatabase) || !File.Exists(inputDatabase) || string.IsNullOrEmpty(outputDatabase)) return false;

                using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(outputDatabase, false)))
                {
                    connection.Open();

                    foreach (string createTable in s_storeTables)
                    {
                        using (SQLiteCommand command = new SQLiteCommand(createTable, connection))
                        {
                            command.ExecuteNonQuery();
                        }
                    }

                    List<Signal> signals = Signal.GetSignals(inputDatabase, connection);

                    bool success = true;
                    using (SQLiteTransaction transaction = connection.BeginTransaction())
                    {
                        foreach (Signal signal in signals)
                        {
                            if (Globals.CancelAnalysis) break;
                            success = signal.Save() && success;
                        }
                        transaction.Commit();
                    }

                    if (Globals.CancelAnalysis) return false;

                    return SignalSeries.GroupSignals(connection) && success;
                }
            }
        }
    }
}
