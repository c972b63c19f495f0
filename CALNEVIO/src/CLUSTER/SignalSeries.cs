using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// General grouping class for signals
    /// </summary>
    public class SignalSeries : CommonDatabaseOperations
    {
        /// <summary>
        /// Name of the table that communicates what signals are in SignalSeries
        /// </summary>
        const string SignalsInSignalSeries = "SignalsInSignalSeries";
        /// <summary>
        /// Name of the SQLite table
        /// </summary>
        protected override string TableName => "SignalSeries";
        /// <summary>
        /// String value to identify the series
        /// </summary>
        public string SignalSeriesName { get; set; } = string.Empty;
        /// <summary>
        /// ID of cluster
        /// </summary>
        /// <remarks>
        /// This is the control variable to delineate the series.
        /// </remarks>
        public int ClusterID { get; set; } = -1;
        /// <summary>
        /// Collection of Signal objects represented by this series
        /// </summary>
        public List<Signal> Signals { get; set; } = new List<Signal>();

        /// <summary>
        /// Initializes a new <see cref="SignalSeries"/> instance.
        /// </summary>
        /// <param name="conn">Active SQLite connection.</param>
        public SignalSeries(SQLiteConnection conn) : base(conn) { }

        /// <summary>
        /// Adds a new record to the SignalSeries tables with attributes described by this object's properties
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        /// <exception cref="Exception">
        /// Throws database error
        /// </exception>
        public override bool Create()
        {
            bool createSuccessful = false;

            //no validation is performed to verify that the data being passed is legitimate before proceeding. 
            //  Make sure your objects contain correct data before performing actions on them.  
            //  This is a data encapsulation weakness, but it's a decision.  This in theory gives you the ability 
            //      to create child data and validate later.  In the event that a parent ID property is passed into 
            //      the object but doesn't exist in the database then an insert exception will be generated.  
            //      This exception is handled by the main create method and a -1 ID will be returned from the create 
            //      that will alert you to issues that may happen on creation of new records.

            using (SQLiteCommand cmd = new SQLiteCommand($"INSERT INTO [{TableName}] ([SignalSeriesName], [ClusterID]) VALUES (@seriesName, @clusterID)", Connection))
            {
                cmd.Parameters.AddWithValue("@seriesName", SignalSeriesName);
                cmd.Parameters.AddWithValue("@clusterID", ClusterID);

                if (cmd.ExecuteNonQuery() == 1)
                {
                    int newID = Convert.ToInt32(SQLite_Database.GetLastInsertID(Connection, -1));
                    if (newID != -1)
                    {
                        //the record created in the database and we're ready to allow before-save processes to happen
                        ID = newID;
                        createSuccessful = true;
                    }
                }
            }

            // SaveSignals runs even when the insert failed, so with ID still -1 the link rows
            // would be read and written under SignalSeriesID -1. The single & makes sure it is not
            // skipped when createSuccessful is false.
            return SaveSignals() & createSuccessful;
        }

        /// <summary>
        /// Load the current Signal series
        /// </summary>
        /// <param name="dbID">ID of signal series</param>
        /// <returns>Boolean, true if successful</returns>
        public override bool Load(int dbID)
        {
            //no validation is performed to verify that the data being passed is legitimate before proceeding.  Make sure your objects contain correct data before performing actions on them.  This is a data encapsulation weakness, but it's a decision.

            bool loadSuccessful;

            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [SignalSeriesName], [ClusterID] FROM [{TableName}] WHERE [ID] = @dbID", Connection))
            {
                cmd.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ID = dbID;
                        SignalSeriesName = DatabaseHelper.NullSafeString(rdr["SignalSeriesName"]);
                        // A null ClusterID maps to -1, which is the same as the property's unset
                        // default.
                        ClusterID = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["ClusterID"], -1L));
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            loadSuccessful = true;

            Signals.Clear();
            // The link rows are read only after the header row was found, so a missing series
            // returns false early with Signals left untouched.
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [SignalID] FROM [{SignalsInSignalSeries}] WHERE [SignalSeriesID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@id", ID);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        // A null SignalID becomes -1 and marks the whole load as failed, but the
                        // remaining rows are still read.
                        Signal newSignal = new Signal(Connection) { ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["SignalID"], -1L)) };
                        if (newSignal.ID != -1)
                        {
                            Signals.Add(newSignal);
                        }
                        else
                        {
                            loadSuccessful = false;
                        }
                    }
                }
            }

            foreach (Signal s in Signals)
            {
                // Each signal is loaded after the reader above is disposed, so no two readers are
                // open on the connection at the same time.
                loadSuccessful &= s.Load(s.ID);
            }

            return loadSuccessful;
        }

        /// <summary>
        /// Updates the record to match this object's properties
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        public override bool Update()
        {
            // Signals are saved before the series row is updated, so new signals already have IDs
            // by the time their link rows are written. A failed signal save is carried into the
            // result but does not stop the update.
            bool updateSuccessful = SaveSignals();

            using (SQLiteCommand cmd = new SQLiteCommand($"UPDATE [{TableName}] SET [SignalSeriesName] = @seriesName, [ClusterID] = @clusterID WHERE [ID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@seriesName", SignalSeriesName);
                cmd.Parameters.AddWithValue("@clusterID", ClusterID);
                cmd.Parameters.AddWithValue("@id", ID);

                return (cmd.ExecuteNonQuery() == 1) && updateSuccessful;
            }
        }

        /// <summary>
        /// Deletes this object from the database
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        public override bool Delete()
        {
            //zero out the FK link, so the records can be deleted SignalsInSignalSeries
            bool deleteSignalsSuccess;
            using (SQLiteCommand cmd = new SQLiteCommand($"DELETE FROM [{SignalsInSignalSeries}] WHERE [SignalSeriesID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@id", ID);
                // This counts as a success only when the number of deleted link rows equals the
                // in-memory Signals count. If the list has drifted from the database, for example
                // after an unsaved Remove, this reports false even though every row was removed.
                deleteSignalsSuccess = cmd.ExecuteNonQuery() == Signals.Count;
            }

            using (SQLiteCommand cmd = new SQLiteCommand($"DELETE FROM [{TableName}] WHERE [ID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@id", ID);
                return (cmd.ExecuteNonQuery() == 1) && deleteSignalsSuccess;
            }
        }

        /// <summary>
        /// Checks to see if record exists in the database.
        /// </summary>
        /// <returns>Boolean, true if exists</returns>
        public override bool Save()
        {
            // An ID other than -1 is taken as proof that the row exists. No lookup is done in that
            // case.
            if (ID != -1)
            {
                return Update();
            }

            //the if block above isn't satisfied
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [ID] FROM [{TableName}] WHERE [SignalSeriesName] = @seriesName AND [ClusterID] = @clusterID", Connection))
            {
                cmd.Parameters.AddWithValue("@seriesName", SignalSeriesName);
                cmd.Parameters.AddWithValue("@clusterID", ClusterID);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["ID"], -1L));
                    }
                }
            }
            // When a row with the same name and ClusterID already exists, this object takes over
            // that ID and only its link rows are synced. Name and ClusterID are not rewritten
            // because they already match.
            return (ID == -1) ? Create() : SaveSignals();
        }

        /// <summary>
        /// Saves the Signals list to the many-to-one table SignalsInSignalSeries
        /// </summary>
        /// <returns>Boolean, true if success</returns>
        private bool SaveSignals()
        {
            bool saveSuccess = true;

            //save and add the signals
            foreach (Signal s in Signals)
            {
                // Each signal is saved first so that new signals have a real ID before they are
                // compared with the stored link rows. A signal whose ID stays -1 would be inserted
                // as link SignalID -1.
                saveSuccess &= s.Save();
            }

            //remove the signals database store that aren't in the list
            List<int> dbSeriesSignalIDs = new List<int>();
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [SignalID] FROM [{SignalsInSignalSeries}] WHERE [SignalSeriesID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@id", ID);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        dbSeriesSignalIDs.Add(Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["SignalID"], -1L)));
                    }
                }
            }

            //compare dbSeriesSignalIDs and Signals list
            List<int> seriesSignalIDs = Signals.Select(s => s.ID).ToList();
            // Except works on sets, so duplicate signal IDs in either list are collapsed. With
            // database {1,2,3} and list {2,3,4}, the remove set is {1} and the add set is {4}.
            List<int> removeSignalIDs = dbSeriesSignalIDs.Except(seriesSignalIDs).ToList();
            List<int> addSignalIDs = seriesSignalIDs.Except(dbSeriesSignalIDs).ToList();

            //remove the reference to any signal that is in the database but not in the series signal list
            if (removeSignalIDs.Count > 0)
            {
                using (SQLiteCommand cmd = new SQLiteCommand($"DELETE FROM [{SignalsInSignalSeries}] WHERE [SignalSeriesID] = @id AND [SignalID] = @signalID", Connection))
                {
                    foreach (int i in removeSignalIDs)
                    {
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@id", ID);
                        cmd.Parameters.AddWithValue("@signalID", i);
                        // Each delete must hit exactly one link row. A pair stored twice would
                        // delete two rows, return 2 and mark the save as failed.
                        saveSuccess &= cmd.ExecuteNonQuery() == 1;
                    }
                }
            }

            //add the reference to the signal that is in the series signal list but not in the database
            if (addSignalIDs.Count > 0)
            {
                using (SQLiteCommand cmd = new SQLiteCommand($"INSERT INTO [{SignalsInSignalSeries}] ([SignalSeriesID], [SignalID]) VALUES (@id, @signalID)", Connection))
                {
                    foreach (int i in addSignalIDs)
                    {
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@id", ID);
                        cmd.Parameters.AddWithValue("@signalID", i);
                        saveSuccess &= cmd.ExecuteNonQuery() == 1;
                    }
                }
            }

            return saveSuccess;
        }

        /// <summary>
        /// Loads all SignalSeries records from the database.
        /// </summary>
        /// <param name="connection">Named SQLite connection</param>
        /// <returns>List of SignalSeries</returns>
        /// <exception cref="Exception">Any SQlite errors</exception>
        private static List<SignalSeries> LoadAll(SQLiteConnection connection)
        {
            List<int> dbIDs = new List<int>();
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [ID] FROM [{nameof(SignalSeries)}]", connection))
            {
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        int nextID = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["ID"], -1L));
                        if (nextID != -1)
                        {
                            dbIDs.Add(nextID);
                        }
                    }
                }
            }

            // Series that fail to Load are dropped without any message, so the grouping step never
            // sees or extends them.
            List<SignalSeries> seriesList = [];
            dbIDs.ForEach(id =>
            {
                SignalSeries ss = new SignalSeries(connection);
                if (ss.Load(id))
                {
                    seriesList.Add(ss);
                }
            });

            return seriesList;
        }

        /// <summary>
        /// Determines whether this instance of <see cref="SignalSeries"/>
        /// is equal in value with the specified object.
        /// </summary>
        /// <param name="obj">The object to compare to for equality.</param>
        /// <returns>True if values are equal.</returns>
        public override bool IsEqual(object obj)
        {
            if (obj is SignalSeries ss)
            {
                // Signals are compared through ListsAreEqual, so two series with the same header
                // but different members are not equal.
                return ID == ss.ID
                    && ClusterID == ss.ClusterID
                    && (SignalSeriesName ?? "") == (ss.SignalSeriesName ?? "")
                    && ListsAreEqual(Signals, ss.Signals);
            }
            return false;
        }

        /// <summary>
        /// Creates a range of SignalSeries objects for testing.
        /// </summary>
        /// <param name="testString">String to uniquely identify test objects.</param>
        /// <param name="testTime">Date/time to use in test objects.</param>
        /// <returns>True if successful.</returns>
        public override bool TestSetup(string testString, DateTime testTime)
        {
            bool setupSuccessful = true;

            // Three child signals are created per series, and a GUID in each name keeps them
            // apart. The setup result is false if any child setup fails.
            for (int i = 1; i <= 3; i++)
            {
                Signal it = new Signal(Connection);
                setupSuccessful &= it.TestSetup($"{testString}_{i}_{Guid.NewGuid()}", testTime);
                Signals.Add(it);
            }

            SignalSeriesName = testString + System.Guid.NewGuid().ToString();

            return setupSuccessful;
        }

        /// <summary>
        /// Creates a modified instance of the SignalSeries object and tests its values against the unmodified object
        /// </summary>
        /// <returns>True if successful</returns>
        public override bool TestModification()
        {
            bool modificationSuccessful = true;

            foreach (Signal s in Signals)
            {
                modificationSuccessful &= s.TestModification();
            }

            Signal newSignal = new Signal(Connection);
            modificationSuccessful &= newSignal.TestSetup("Added during modification step", DateTime.Now);
            Signals.Add(newSignal);

            //verify that removing a signal from the list of signals is correctly saved.
            Signal toRemove = Signals[0];
            // The first signal is removed from the list and the links are synced right away, so
            // its link row is gone before that signal is cleaned up. Otherwise the cleanup could
            // be blocked by the link row that still refers to it.
            Signals.Remove(toRemove);
            modificationSuccessful &= SaveSignals();
            modificationSuccessful &= toRemove.TestCleanup();

            SignalSeriesName = "SignalSeriesName";

            return modificationSuccessful;
        }

        /// <summary>
        /// Deletes all objects that were setup for testing
        /// </summary>
        /// <returns>True if successful</returns>
        public override bool TestCleanup()
        {
            // The series and its link rows are deleted before each signal, so no link row still
            // points at a signal when that signal is removed.
            bool cleanupSuccessful = Delete();

            foreach (Signal s in Signals)
            {
                cleanupSuccessful &= s.TestCleanup();
            }

            return cleanupSuccessful;
        }

        /// <summary>
        /// Grouping method that identifies groups of signals
        /// </summary>
        /// <param name="connection">Named SQLite connection.</param>
        /// <returns>True if successful.</returns>
        public static bool GroupSignals(SQLiteConnection connection)
        {
            //load up all existing series
            List<SignalSeries> existingSeries = LoadAll(connection);

            //get set of orphaned signals
            List<Signal> orphanSignals = LoadOrphanedSignals(connection);

            //create ability to save just series that we modify or create
            List<SignalSeries> modifiedAndNewSeries = new List<SignalSeries>();

            //process the signals that have isolates
            (from orphan in orphanSignals
                where orphan.Isolates.Count > 0
                select orphan).ToList().ForEach(orphan =>
                {
                    //the first existing series with a signal of the same institution and analysis that shares an isolate with the orphan
                    SignalSeries eSeries = existingSeries.FirstOrDefault(
                        series => series.Signals.Any(
                            representativeSignal => representativeSignal.Isolates.Any(
                                representativeIsolate => orphan.Isolates.Any(
                                    oIso => oIso.Ward.Institution.IsEqual(representativeIsolate.Ward.Institution))
                                    && representativeSignal.AnalysisType.IsEqual(orphan.AnalysisType)
                                    && series.Signals.Any(
                                        eSeriesSignal => eSeriesSignal.Isolates.Any(
                                            seriesIsolate => orphan.Isolates.Any(
                                                orphanIsolate => seriesIsolate.IsEqual(orphanIsolate)))))));
                    //if there is one, then we add the signal to it and then remove the orphan from the orphanage
                    if (eSeries != null)
                    {
                        eSeries.Signals.Add(orphan);

                        // One existing series can take in several orphans, but it is queued for
                        // saving only once.
                        if (!modifiedAndNewSeries.Contains(eSeries))
                        {
                            modifiedAndNewSeries.Add(eSeries);
                        }

                        // Removing from orphanSignals is allowed here because the loop works on a
                        // separate list made by ToList, not on orphanSignals itself.
                        orphanSignals.Remove(orphan);
                    }
                });

            //group the remaining signals based on their evaluative criteria
            var signalSeriesGroups = (from orphan in orphanSignals
                                      where orphan.Isolates.Count > 0
                                      group orphan by new
                                      {
                                          // The group key uses only the first isolate's
                                          // institution. A signal whose isolates come from several
                                          // institutions is grouped under that first one alone.
                                          InstitutionCode = orphan.Isolates.First().Ward.Institution.InstitutionCode,
                                          AnalysisName = orphan.AnalysisType.AnalysisName,
                                          AnalysisOrgs = orphan.AnalysisType.OrganismCodes
                                      }).ToList();

            //create series for the remaining signals
            signalSeriesGroups.ForEach(g =>
            {
                // Within one key group, signals are split further into connected sets by shared
                // isolates, so a key group can give several series.
                List<SignalSeries> series = GenerateSeriesListFromGroupedSignals(
                    connection,
                    g.Key.InstitutionCode,
                    g.Key.AnalysisName,
                    g.Key.AnalysisOrgs,
                    g.ToList());

                modifiedAndNewSeries.AddRange(series);
            });

            bool success = true;
            // All saves share one transaction and the commit happens even when some saves returned
            // false. The false value is reported through the return value only. An exception skips
            // the commit and the transaction is rolled back when it is disposed.
            using (SQLiteTransaction transaction = connection.BeginTransaction())
            {
                modifiedAndNewSeries.ForEach(series => success &= series.Save());
                transaction.Commit();
            }
            return success;
        }

        /// <summary>
        /// Generates a list of SignalSeries based on list of grouped signals.
        /// </summary>
        /// <param name="connection">Optional--use to save</param>
        /// <param name="institutionCode">Institution code to associate with the signals</param>
        /// <param name="analysisName">Analysis name to associate with the signals</param>
        /// <param name="organisms">Organism set to associate with the signals</param>
        /// <param name="availableSignals">List of signals to act on</param>
        /// <returns>Signalseries list</returns>
        private static List<SignalSeries> GenerateSeriesListFromGroupedSignals(SQLiteConnection connection, string institutionCode, string analysisName, string organisms, List<Signal> availableSignals)
        {
            List<SignalSeries> returnSeries = [];

            //while we have signals to pick from
            while (availableSignals.Count > 0)
            {
                //select the first signal avaialble as a representative signal
                Signal representativeSignal = availableSignals.First();
                // The representative is taken off the pool first, so it can never be matched to
                // itself later.
                availableSignals.Remove(representativeSignal);

                //create a series to house the representative signal
                SignalSeries newSeries = new SignalSeries(connection)
                {
                    SignalSeriesName = string.Join("|", institutionCode, analysisName, organisms, Guid.NewGuid().ToString()),
                    Signals = [representativeSignal]
                };

                //set loop control variable
                int signalsLastCount = -1;

                //loop until we've tested all signals
                while (signalsLastCount != newSeries.Signals.Count)
                {
                    // The loop stops when a pass adds nothing. Each pass repeats the match against
                    // the grown series, so links that pass through several signals are found: if A
                    // shares with B and B shares with C, then C joins on the second pass.
                    signalsLastCount = newSeries.Signals.Count;

                    //for each available signal that shares an isolate with at least one signal in the series, add it to the series
                    List<Signal> matchingSignals = (from innerSignal in availableSignals
                                                    where newSeries.Signals.Any(
                                                        groupSignal => groupSignal.Isolates.Any(
                                                            groupIsolate => innerSignal.Isolates.Any(
                                                                innerIsolate => groupIsolate.IsEqual(innerIsolate))))
                                                    select innerSignal).ToList();

                    //remove the matching signals from the available list
                    matchingSignals.ForEach(s => availableSignals.Remove(s));

                    //now add the matching signals to the series
                    newSeries.Signals.AddRange(matchingSignals);
                }

                //add built series to the appropriate return list
                returnSeries.Add(newSeries);
            }

            return returnSeries;
        }

        /// <summary>
        /// Loads orphaned signals.
        /// </summary>
        /// <param name="connection">Named SQLite connection.</param>
        /// <returns>List of orphaned signals.</returns>
        private static List<Signal> LoadOrphanedSignals(SQLiteConnection connection)
        {
            List<int> sigIDs = new List<int>();
            // A signal counts as orphaned when no link row in SignalsInSignalSeries refers to it.
            // Signals that are already linked to any series are left out.
            using (SQLiteCommand c = new SQLiteCommand($@"SELECT sig.[ID] FROM 
                                                         [Signals] sig 
                                                         LEFT JOIN [{SignalsInSignalSeries}] ser 
                                                         ON ser.[SignalID] = sig.[ID] 
                                                         WHERE ser.[ID] IS NULL", connection))
            {
                using (SQLiteDataReader r = c.ExecuteReader())
                {
                    while (r.Read())
                    {
                        int nextID = Convert.ToInt32(DatabaseHelper.NullSafeLong(r["ID"], -1L));
                        if (nextID != -1)
                        {
                            sigIDs.Add(nextID);
                        }
                    }
                }
            }

            //now, this could have been done from the start, i.e., just populate the signals from the old set.
            //it would probably be faster
            //but, i want to build in safeguards to ensure that if a signal exists in the orphaned list, 
            //  but not in the database (something deleted a record it shouldn't, for example), we're not
            //  going to use it and ignore it and the data will go away.
            //  
            //we can keep track of that versus running any checks
            List<Signal> orphanedSignals = [];
            foreach (int i in sigIDs)
            {
                Signal os = new Signal(connection);
                // IDs that no longer load are skipped, so only signals that still exist in the
                // database take part in grouping.
                if (os.Load(i))
                {
                    orphanedSignals.Add(os);
                }
            }
            return orphanedSignals;
        }
    }
}
