using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Manages operations involving signals and the database.
    /// </summary>
    public class Signal : CommonDatabaseOperations
    {
        /// <summary>
        /// The table used to store connections between isolates and the signal that links them.
        /// </summary>
        private const string IntermediateTable = "IsolatesInSignals";

        /// <summary>
        /// Initializes a new instance of the <see cref="Signal" /> class.
        /// </summary>
        /// <param name="conn">The connection the database with which the member should connect.</param>
        public Signal(SQLiteConnection conn) : base(conn)
        {
            AnalysisType = new AnalysisType(conn, "", "");
            SignalCode = string.Empty;
            InitialDetectionDate = DateTime.Now;
            Isolates = new List<Isolate>();
            TableName = "Signals";
        }

        /// <summary>
        /// Gets or sets the analysis type.
        /// </summary>
        /// <value>The analysis type.</value>
        public AnalysisType AnalysisType { get; set; }

        /// <summary>
        /// Gets or sets the signal code.
        /// </summary>
        /// <value>The signal code.</value>
        public string SignalCode { get; set; }

        /// <summary>
        /// Gets or sets the initial detection date.
        /// </summary>
        /// <value>The initial detection date.</value>
        public DateTime InitialDetectionDate { get; set; }

        /// <summary>
        /// Gets or sets the isolates.
        /// </summary>
        /// <value>The isolates.</value>
        public List<Isolate> Isolates { get; set; }

        /// <summary>
        /// Gets or sets if the cluster is active.
        /// </summary>
        /// <value>If the cluster is active.</value>
        public bool Active { get; set; }

        /// <summary>
        /// Gets or sets the cluster start date.
        /// </summary>
        /// <value>The cluster start date.</value>
        public DateTime StartDate { get; set; }

        /// <summary>
        /// Gets or sets the cluster end date.
        /// </summary>
        /// <value>The cluster end date.</value>
        public DateTime EndDate { get; set; }

        /// <summary>
        /// Gets or sets the recurrence interval.
        /// </summary>
        /// <value>The recurrence interval.</value>
        public decimal RecurrenceInterval { get; set; }

        /// <summary>
        /// Gets or sets the p-value.
        /// </summary>
        /// <value>The p-value.</value>
        public decimal P_Value { get; set; }

        /// <summary>
        /// Gets or sets the expected isolates.
        /// </summary>
        /// <value>The expected isolates.</value>
        public decimal ExpectedIsolates { get; set; }

        /// <summary>
        /// Gets or sets the test statistic.
        /// </summary>
        /// <value>The test statistic.</value>
        public decimal TestStatistic { get; set; }

        /// <summary>
        /// Gets the name of the table. Implements the abstract member CommonDatabaseOperations.TableName.
        /// </summary>
        /// <value>The name of the table.</value>
        protected override string TableName { get; }

        /// <summary>
        /// Creates a signal instance in the database.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool Create()
        {
            // The analysis type is saved first so that AnalysisType.ID holds a database ID before
            // it is written into the signal row.
            bool success = this.AnalysisType.Save();

            //Add Signal
            using (SQLiteCommand signalCommand = new SQLiteCommand(string.Format("INSERT INTO [{0}] ([AnalysisTypeID], [SignalCode], [InitialDetectionDate], [Active], [StartDate], [EndDate], [RecurrenceInterval], [P_Value], [ExpectedIsolates], [TestStatistic]) " +
                "VALUES (@analysisTypeID, @sigCode, @detectionDate, @active, @startDate, @endDate, @recInt, @pVal, @expIso, @testStat)", TableName), Connection))
            {
                SQLiteParameterCollection parameters = signalCommand.Parameters;
                parameters.AddWithValue("@analysisTypeID", AnalysisType.ID);
                parameters.AddWithValue("@sigCode", SignalCode);
                parameters.AddWithValue("@detectionDate", InitialDetectionDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@active", Active);
                parameters.AddWithValue("@startDate", StartDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@endDate", EndDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@recInt", RecurrenceInterval);
                parameters.AddWithValue("@pVal", P_Value);
                parameters.AddWithValue("@expIso", ExpectedIsolates);
                parameters.AddWithValue("@testStat", TestStatistic);

                // Exactly one inserted row counts as success; any other count leaves ID unchanged
                // and reports failure.
                if (signalCommand.ExecuteNonQuery() == 1)
                {
                    // The last insert ID is read from the same connection straight after the
                    // insert, so no other insert on this connection may run in between.
                    int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(Connection, -1));

                    if (id != -1) { ID = id; }
                    else { success = false; }
                } else { success = false; }
            }

            // Check and save isolates
            return success && SaveIsolates();
        }

        /// <summary>
        /// Loads the signal with the specified database ID.
        /// </summary>
        /// <param name="dbID">The database ID of the signal to load.</param>
        /// <returns>If the function was successful.</returns>
        public override bool Load(int dbID)
        {
            // Any failure from here on still lets the remaining loads run, so the caller gets as
            // much data as possible along with a false result.
            bool success = false;

            //Load signal information
            using (SQLiteCommand command = new SQLiteCommand(string.Format("SELECT [AnalysisTypeID], [SignalCode], [InitialDetectionDate], [Active], [StartDate], [EndDate], [RecurrenceInterval], [P_Value], [ExpectedIsolates], [TestStatistic] FROM [{0}] WHERE [ID] = @dbID", TableName), Connection))
            {
                command.Parameters.AddWithValue("@dbID", dbID);

                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    // If no row matches, the method returns false and leaves this instance
                    // unchanged, including its ID and isolates.
                    if (reader.Read())
                    {
                        ID = dbID;
                        // Only the ID is filled in here. The full analysis type is loaded at the
                        // end of this method, after the reader has been closed.
                        AnalysisType = new AnalysisType(Connection, "", "") { ID = Convert.ToInt32(reader["AnalysisTypeID"].NullSafeLong(-1)) };
                        SignalCode = reader["SignalCode"].NullSafeString();
                        InitialDetectionDate = reader["InitialDetectionDate"].NullSafeSQLiteDate();
                        // Active is stored as an integer, and only the value 1 counts as true. A
                        // null value reads as 0, which is false.
                        Active = reader["Active"].NullSafeLong(0) == 1L;
                        StartDate = reader["StartDate"].NullSafeSQLiteDate();
                        EndDate = reader["EndDate"].NullSafeSQLiteDate();
                        RecurrenceInterval = reader["RecurrenceInterval"].NullSafeDecimal();
                        P_Value = reader["P_Value"].NullSafeDecimal();
                        ExpectedIsolates = reader["ExpectedIsolates"].NullSafeDecimal();
                        TestStatistic = reader["TestStatistic"].NullSafeDecimal();
                    }
                    else
                    {
                        return false;
                    }
                }
            }

            success = true;

            // The list is cleared so that reloading an instance replaces its isolates instead of
            // appending to them.
            Isolates.Clear();

            //Load isolates
            using (SQLiteCommand command = new SQLiteCommand(string.Format("SELECT [IsolateID] FROM [{0}] WHERE [SignalID] = @signalID", IntermediateTable), Connection))
            {
                command.Parameters.AddWithValue("@signalID", dbID);

                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        Isolate iso = new Isolate(Connection) { ID = Convert.ToInt32(reader["IsolateID"].NullSafeLong(-1)) };

                        // A null IsolateID reads as -1. That link is skipped and the load reports
                        // failure, but the other links are still kept.
                        if (iso.ID != -1) { Isolates.Add(iso); }
                        else { success = false; }
                    }
                }
            }

            // Load isolates
            foreach (Isolate iso in Isolates)
            {
                // Each isolate is loaded only after the link reader has closed. Evaluating the
                // Load call first means every isolate is loaded even after an earlier failure.
                success = (iso.Load(iso.ID) && success);
            }

            success = (AnalysisType.Load(AnalysisType.ID) && success);

            return success;
        }

        /// <summary>
        /// Updates the database to match the current signal.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool Update()
        {
            // The analysis type and the isolate links are saved before the row update, so the new
            // AnalysisTypeID and the links exist even when the update itself fails.
            bool success = this.AnalysisType.Save();

            // Check and save isolates
            success = (SaveIsolates() && success);

            using (SQLiteCommand command = new SQLiteCommand(string.Format("UPDATE [{0}] SET [AnalysisTypeID] = @analysisTypeID, [SignalCode] = @sigCode, [InitialDetectionDate] = @detectionDate, [Active] = @active, [StartDate] = @start, [EndDate] = @end, [RecurrenceInterval] = @recInt, [P_Value] = @pVal, [ExpectedIsolates] = @expIso, [TestStatistic] = @testStat WHERE [ID] = @id", TableName), Connection))
            {
                SQLiteParameterCollection parameters = command.Parameters;
                parameters.AddWithValue("@analysisTypeID", AnalysisType.ID);
                parameters.AddWithValue("@sigCode", SignalCode);
                parameters.AddWithValue("@detectionDate", InitialDetectionDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@active", Active);
                parameters.AddWithValue("@start", StartDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@end", EndDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@recInt", RecurrenceInterval);
                parameters.AddWithValue("@pVal", P_Value);
                parameters.AddWithValue("@expIso", ExpectedIsolates);
                parameters.AddWithValue("@testStat", TestStatistic);
                parameters.AddWithValue("@id", ID);

                // Exactly one row must change. If ID does not match a stored row, the result is
                // false.
                bool successful = command.ExecuteNonQuery() == 1;

                return successful && success;
            }
        }

        /// <summary>
        /// Deletes this memers current state from the database.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool Delete()
        {
            bool success;

            // Link rows are deleted before the signal row, so no link is left pointing to a
            // missing signal.
            using (SQLiteCommand command = new SQLiteCommand(string.Format("DELETE FROM [{0}] WHERE [SignalID] = @signalID", IntermediateTable), Connection))
            {
                command.Parameters.AddWithValue("@signalID", ID);

                // This compares the number of deleted links with the in-memory list. If the list
                // no longer matches the stored links, the result is false even though the deletion
                // went ahead.
                success = command.ExecuteNonQuery() == this.Isolates.Count;
            }

            using (SQLiteCommand command = new SQLiteCommand(string.Format("DELETE FROM [{0}] WHERE [ID] = @id", TableName), Connection))
            {
                command.Parameters.AddWithValue("@id", ID);

                return command.ExecuteNonQuery() == 1 && success;
            }
        }

        /// <summary>
        /// Saves the current state of member.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool Save()
        {
            // ID is valid, so call the update method
            if (this.ID != -1) { return Update(); }

            // Try to find a matching signal, first by saving the analysis type
            bool success = AnalysisType.Save();

            // The search compares every stored field except InitialDetectionDate. Importing the
            // same signal again therefore reuses the existing row instead of creating a duplicate.
            // Only the first matching row is used.
            using (SQLiteCommand command = new SQLiteCommand(string.Format("SELECT [ID] FROM [{0}] WHERE [AnalysisTypeID] = @analysisTypeID AND [SignalCode] = @sigCode AND [Active] = @active AND [StartDate] = @start AND [EndDate] = @end AND [RecurrenceInterval] = @recInt AND [P_Value] = @pVal AND [ExpectedIsolates] = @expIso AND [TestStatistic] = @testStat", TableName), Connection))
            {
                SQLiteParameterCollection parameters = command.Parameters;
                parameters.AddWithValue("@analysisTypeID", AnalysisType.ID);
                parameters.AddWithValue("@sigCode", SignalCode);
                parameters.AddWithValue("@active", Active);
                parameters.AddWithValue("@start", StartDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@end", EndDate.ConvertToDatabaseDate());
                parameters.AddWithValue("@recInt", RecurrenceInterval);
                parameters.AddWithValue("@pVal", P_Value);
                parameters.AddWithValue("@expIso", ExpectedIsolates);
                parameters.AddWithValue("@testStat", TestStatistic);

                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        // A matched row with a null ID reads as -1. In that case Create runs
                        // below.
                        ID = Convert.ToInt32(reader["ID"].NullSafeLong(-1));
                        success = ID != -1 && success;
                    }
                }
            }

            //If still no id, call the create method
            if (ID == -1) { return Create() && success; }

            // Else check and save isolates
            return (SaveIsolates() && success);
        }

        /// <summary>
        /// Saves the isolates to the database.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        private bool SaveIsolates()
        {
            // Each isolate is saved first, so that every isolate has a database ID before the
            // links are compared.
            bool success = true;

            foreach (Isolate iso in Isolates)
            {
                success = (iso.Save() && success);
            }

            // Check the intermediate database for an isolate with this signal
            List<int> matchingIDs = new List<int>();
            using (SQLiteCommand command = new SQLiteCommand(string.Format("SELECT [IsolateID] FROM [{0}] WHERE [SignalID] = @signalID", IntermediateTable), Connection))
            {
                command.Parameters.AddWithValue("@signalID", ID);

                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        matchingIDs.Add(Convert.ToInt32(reader["IsolateID"].NullSafeLong(-1)));
                    }
                }
            }

            // Except is a set operation, so an isolate that appears twice in the list gets only
            // one link. Isolates whose ID is still -1 can end up in databaseAdd with -1.
            List<int> signalIsolateIDs = Isolates.Select(i => i.ID).ToList();
            // For example, stored links {1, 2, 3} and list {2, 3, 4} give databaseRemove = {1} and
            // databaseAdd = {4}. Links for 2 and 3 are left untouched.
            List<int> databaseRemove = matchingIDs.Except(signalIsolateIDs).ToList();
            List<int> databaseAdd = signalIsolateIDs.Except(matchingIDs).ToList();

            // Remove from intermediate database those that are not in the signal
            if (databaseRemove.Count > 0)
            {
                using (SQLiteCommand command = new SQLiteCommand(string.Format("DELETE FROM [{0}] WHERE [SignalID] = @signalID AND [IsolateID] = @isoID", IntermediateTable), Connection))
                {
                    foreach (int isoID in databaseRemove)
                    {
                        SQLiteParameterCollection parameters = command.Parameters;
                        // One command is reused for every ID, so its parameters are cleared before
                        // each execution.
                        parameters.Clear();
                        parameters.AddWithValue("@signalID", ID);
                        parameters.AddWithValue("@isoID", isoID);
                        // Each delete must remove exactly one link row for the result to count as
                        // success.
                        success = command.ExecuteNonQuery() == 1 && success;
                    }
                }
            }

            // Add new connections to the intermediate database
            if (databaseAdd.Count > 0)
            {
                using (SQLiteCommand command = new SQLiteCommand(string.Format("INSERT INTO [{0}] (SignalID, IsolateID) VALUES (@signalID, @isolateID)", IntermediateTable), Connection))
                {
                    foreach (int isoID in databaseAdd)
                    {
                        SQLiteParameterCollection parameters = command.Parameters;
                        // The parameters are cleared for the same reason as in the removal loop
                        // above.
                        parameters.Clear();
                        parameters.AddWithValue("@signalID", ID);
                        parameters.AddWithValue("@isolateID", isoID);
                        success = command.ExecuteNonQuery() == 1 && success;
                    }
                }
            }

            return success;
        }

        /// <summary>
        /// Determines whether this instance is equal to the provided object.
        /// </summary>
        /// <param name="obj">The object with which to comapre this instance.</param>
        /// <returns>If this instance is equal to the provided object.</returns>
        public override bool IsEqual(object obj)
        {
            if (obj is Signal signal)
            {
                // Isolates are compared with ListsAreEqual, and null and empty signal codes count
                // as equal. Dates are compared after RemoveDateTimeStyle, so that the way a date
                // was stored does not decide the outcome.
                return ID == signal.ID &&
                    AnalysisType.IsEqual(signal.AnalysisType) &&
                    (SignalCode ?? "") == (signal.SignalCode ?? "") &&
                    InitialDetectionDate.RemoveDateTimeStyle() == signal.InitialDetectionDate.RemoveDateTimeStyle() &&
                    ListsAreEqual(Isolates, signal.Isolates) &&
                    Active == signal.Active &&
                    StartDate.RemoveDateTimeStyle() == signal.StartDate.RemoveDateTimeStyle() &&
                    EndDate.RemoveDateTimeStyle() == signal.EndDate.RemoveDateTimeStyle() &&
                    RecurrenceInterval == signal.RecurrenceInterval &&
                    P_Value == signal.P_Value &&
                    ExpectedIsolates == signal.ExpectedIsolates &&
                    TestStatistic == signal.TestStatistic;
            }

            // Any object that is not a Signal, including null, is not equal to this instance.
            return false;
        }

        /// <summary>
        /// Setup the data members of this instance for a test along with any child data the instance uses.
        /// Implements the abstract member CommonDatabaseOperations.TestSetup(string, DateTime).
        /// </summary>
        /// <param name="testString">The string test value that can be used for distinct columns.</param>
        /// <param name="testTime">The DateTime test value that can be used for distinct columns.</param>
        /// <returns>If the function was successful.</returns>
        public override bool TestSetup(string testString, DateTime testTime)
        {
            bool success = true;

            // Create and add isolates
            for (int i = 1; i <= 10; i++)
            {
                Isolate iso = new Isolate(Connection);
                success = (iso.TestSetup(testString, testTime) && success);
                Isolates.Add(iso);
            }

            success = (AnalysisType.TestSetup(testString, testTime) && success);

            SignalCode = testString;
            // The detection date comes from the clock, not from testTime. Save does not use this
            // field when it searches for a match.
            InitialDetectionDate = DateTime.Now;
            Active = true;
            StartDate = testTime;
            EndDate = testTime;
            Random r = new Random();
            // Random.Next(-5, 5) returns a value from -5 to 4, so each field is a multiple such as
            // -5 × 3.14159 = -15.70795. A multiple of 0 is also possible, so two setups can
            // produce the same values.
            RecurrenceInterval = (r.Next(-5, 5) * 3.14159m);
            P_Value = (r.Next(-5, 5) * 2.9979m);
            ExpectedIsolates = (r.Next(-5, 5) * 2.71828m);
            TestStatistic = (r.Next(-5, 5) * 1.111m);

            return success;
        }

        /// <summary>
        /// Modified the data members of the instance with the intentions of testing an update to the database.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool TestModification()
        {
            bool success = AnalysisType.TestModification();

            foreach (Isolate iso in Isolates)
            {
                success = (iso.TestModification() && success);
            }

            Isolate toAdd = new Isolate(Connection);
            success = (toAdd.TestSetup("Added during modification step", System.DateTime.Now) && success);
            // The added isolate is not saved here. SaveIsolates below saves it and links it.
            Isolates.Add(toAdd);

            // This removes the first isolate that existed before the new one was added. The list
            // must not be empty at this point, which the Add above makes sure of.
            Isolate toRemove = Isolates[0];
            success = (Isolates.Remove(toRemove) && success);
            // The links are synced before the removed isolate is cleaned up, so the link row for
            // that isolate is deleted before the isolate itself.
            success = (SaveIsolates() && success);
            success = (toRemove.TestCleanup() && success);

            SignalCode = "SignalCode";
            InitialDetectionDate = DateTime.Now;
            // Active is flipped so that the update always changes at least this column.
            Active = !Active;
            StartDate = DateTime.Now;
            EndDate = DateTime.Now;
            Random r = new Random();
            RecurrenceInterval = (r.Next(-5, 5) * 3.14159m);
            P_Value = (r.Next(-5, 5) * 2.9979m);
            ExpectedIsolates = (r.Next(-5, 5) * 2.71828m);
            TestStatistic = (r.Next(-5, 5) * 1.111m);

            return success;
        }

        /// <summary>
        /// Removes test data members from the database.
        /// </summary>
        /// <returns>If the function was successful.</returns>
        public override bool TestCleanup()
        {
            // A non-short-circuit & is used so that the analysis type is cleaned up even when
            // Delete fails. Delete runs first, which removes the links before the isolates are
            // cleaned up.
            bool success = Delete() & AnalysisType.TestCleanup();

            foreach (Isolate iso in Isolates)
            {
                success = (iso.TestCleanup() && success);
            }

            return success;
        }

        /// <summary>
        /// Builds a list of new signal objects that represent signals in a CALNEVIO database. If given a database connection, connects all isolates to that database.
        /// </summary>
        /// <param name="inputDatabase">The CALNEVIO database from which to retrieve signals.</param>
        /// <param name="outputDatabaseConnection">If not null or none, the connection that will be used to connect all isolates from the input database.</param>
        /// <returns>The list of all signals found in the CALNEVIO database.</returns>
        public static List<Signal> GetSignals(String inputDatabase, SQLiteConnection outputDatabaseConnection)
        {
            // Each signal is stored together with its two cluster numbers, because the isolate
            // lookup below needs both of them.
            List<Tuple<long, long, Signal>> signalPairs = new List<Tuple<long, long, Signal>>();

            // The input database is opened only to read its cluster details. The signals and their
            // analysis types are bound to outputDatabaseConnection, and nothing is written here.
            using (SQLiteConnection connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(inputDatabase, false)))
            {
                using (SQLiteCommand command = new SQLiteCommand("SELECT"
                    + " [MACRONAME] AS [AnalysisName],"
                    + " [CLUSTNUM1] AS [InternalClusterNumber],"
                    + " [CLUSTNUM] AS [SignalNumberWithinCluster],"
                    + " [CLUSTCODE] AS [SignalCode],"
                    + " [STARTDATE] AS [SignalStart],"
                    + " [ENDDATE] AS [SignalEnd],"
                    + " [REC_INTERV] AS [RecurrenceInterval],"
                    + " [PVALUE] AS [PValue],"
                    + " [EXPCLUSTS] AS [ExpectedIsolates],"
                    + " [TESTSTATS] AS [TestStatistic],"
                    + " [ORGCODES] AS [OrganismCodes]"
                    + " FROM [1 - Cluster details]"
                    + " ORDER BY [CLUSTNUM1] ASC, [CLUSTNUM] ASC"
                    , connection))
                {
                    connection.Open();

                    using (SQLiteDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // A null cluster number reads as 0, so the isolate lookup below then
                            // runs with 0.
                            long internalClusterNumber = reader["InternalClusterNumber"].NullSafeLong(0);
                            long signalNumberWithinCluster = reader["SignalNumberWithinCluster"].NullSafeLong(0);

                            // Every imported signal is marked active. InitialDetectionDate keeps
                            // the time at which this object was built.
                            Signal signal = new Signal(outputDatabaseConnection)
                            {
                                Active = true,
                                AnalysisType = new AnalysisType(outputDatabaseConnection,
                                    reader["AnalysisName"].NullSafeString(),
                                    reader["OrganismCodes"].NullSafeString()),
                                SignalCode = reader["SignalCode"].NullSafeString(),
                                StartDate = reader["SignalStart"].NullSafeSQLiteDate(),
                                EndDate = reader["SignalEnd"].NullSafeSQLiteDate(),
                                RecurrenceInterval = Convert.ToDecimal(reader["RecurrenceInterval"].NullSafeDouble()),
                                P_Value = Convert.ToDecimal(reader["PValue"].NullSafeDouble()),
                                ExpectedIsolates = Convert.ToDecimal(reader["ExpectedIsolates"].NullSafeDouble()),
                                TestStatistic = Convert.ToDecimal(reader["TestStatistic"].NullSafeDouble())
                            };

                            signalPairs.Add(new Tuple<long, long, Signal>(internalClusterNumber, signalNumberWithinCluster, signal));
                        }
                    }
                }
            }

            // Isolates are fetched only after the input connection has been closed and the full
            // list has been read, so each lookup opens its own connection to inputDatabase.
            foreach (Tuple<long, long, Signal> signal in signalPairs)
            {
                signal.Item3.Isolates = Isolate.GetIsolates(inputDatabase, outputDatabaseConnection, signal.Item1, signal.Item2);
            }

            // The signals are returned in the query order, which is by internal cluster number and
            // then by signal number within the cluster. None of them is saved yet, so each still
            // has its initial ID.
            return signalPairs.Select(s => s.Item3).ToList();
        }
    }
}
