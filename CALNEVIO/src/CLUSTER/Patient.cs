using System;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Represents a patient in the CALNEVIO CLUSTER system.
    /// This class handles CRUD operations for patients in the database.
    /// </summary>
    public class Patient : CommonDatabaseOperations
    {
        /// <summary>
        /// Gets the name of the database table used for patients.
        /// </summary>
        protected override string TableName { get; } = "Patients";

        /// <summary>
        /// Gets or sets the patient ID.
        /// </summary>
        public string PatientID { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the patient's date of birth.
        /// </summary>
        public DateTime DOB { get; set; }

        /// <summary>
        /// Gets or sets the sex of the patient.
        /// </summary>
        public string Sex { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the first name of the patient.
        /// </summary>
        public string FirstName { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the last name of the patient.
        /// </summary>
        public string LastName { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the secondary patient ID.
        /// </summary>
        public string SecondaryPatientID { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="Patient"/> class.
        /// </summary>
        /// <param name="conn">The SQLite connection to use.</param>
        public Patient(SQLiteConnection conn) : base(conn)
        {
        }

        /// <summary>
        /// Creates a new patient record in the database.
        /// </summary>
        /// <returns>True if the creation was successful; otherwise, false.</returns>
        public override bool Create()
        {
            // DOB is written with ConvertToDatabaseDate, and Save's lookup must use the same
            // conversion or an identical patient would not be matched.
            string cmdText = $"INSERT INTO [{TableName}] ([PatientID], [Sex], [FirstName], [LastName], " +
                "[DOB], [SecondaryPatientID]) VALUES (@patientID, @sex, @fName, @lName, @dob, @secondaryPtID)";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@patientID", PatientID);
                query.Parameters.AddWithValue("@sex", Sex);
                query.Parameters.AddWithValue("@fName", FirstName);
                query.Parameters.AddWithValue("@lName", LastName);
                query.Parameters.AddWithValue("@dob", this.DOB.ConvertToDatabaseDate());
                query.Parameters.AddWithValue("@secondaryPtID", SecondaryPatientID);

                // Only a single inserted row followed by a valid last-insert ID on this connection
                // counts as success.
                if (query.ExecuteNonQuery() == 1)
                {
                    // Set the ID of this object to that of the last inserted record
                    int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(this.Connection, -1));
                    if (id != -1)
                    {
                        this.ID = id;
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Loads a patient from the database using its unique identifier.
        /// </summary>
        /// <param name="dbID">The unique identifier of the patient to load.</param>
        /// <returns>True if the load operation was successful; otherwise, false.</returns>
        public override bool Load(int dbID)
        {
            string cmdText = $"SELECT [PatientID], [Sex], [FirstName], [LastName], [DOB]," +
                $" [SecondaryPatientID] FROM [{TableName}] WHERE [ID] = @dbID";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader dr = query.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // DOB goes through NullSafeSQLiteDate, and Save treats DateTime.MinValue
                        // as "no date", so that value should stand for a NULL column.
                        this.ID = dbID;
                        this.PatientID = DatabaseHelper.NullSafeString(dr["PatientID"]);
                        this.Sex = DatabaseHelper.NullSafeString(dr["Sex"]);
                        this.FirstName = DatabaseHelper.NullSafeString(dr["FirstName"]);
                        this.LastName = DatabaseHelper.NullSafeString(dr["LastName"]);
                        this.DOB = DatabaseHelper.NullSafeSQLiteDate(dr["DOB"]);
                        this.SecondaryPatientID = DatabaseHelper.NullSafeString(dr["SecondaryPatientID"]);
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// Updates an existing patient record in the database.
        /// </summary>
        /// <returns>True if the update operation was successful; otherwise, false.</returns>
        public override bool Update()
        {
            // All columns are rewritten from the object, so fields that were never loaded
            // overwrite the stored values.
            string cmdText = $"UPDATE [{TableName}] SET [PatientID] = @patientID, [Sex] = @sex, [FirstName]" +
                $" = @fName, [LastName] = @lName, [DOB] = @dob, [SecondaryPatientID] = @secondaryPtId WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@patientID", PatientID);
                query.Parameters.AddWithValue("@sex", Sex);
                query.Parameters.AddWithValue("@fName", FirstName);
                query.Parameters.AddWithValue("@lName", LastName);
                query.Parameters.AddWithValue("@dob", this.DOB.ConvertToDatabaseDate());
                query.Parameters.AddWithValue("@secondaryPtId", SecondaryPatientID);
                query.Parameters.AddWithValue("@id", this.ID);
                // An ID of -1 or a deleted row matches nothing and returns false.
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Deletes the current patient record from the database.
        /// </summary>
        /// <returns>True if the deletion was successful; otherwise, false.</returns>
        public override bool Delete()
        {
            string cmdText = $"DELETE FROM [{TableName}] WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@id", this.ID);
                // The object keeps its ID after the row is removed.
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Saves the current patient to the database. 
        /// If the patient already exists, it updates the existing record; otherwise, it creates a new record.
        /// </summary>
        /// <returns>True if the save operation was successful; otherwise, false.</returns>
        public override bool Save()
        {
            // Any ID other than -1 skips the duplicate check and updates in place.
            if (ID != -1)
            {
                return Update();
            }
            else
            {
                // A patient counts as a match only if every stored field agrees, so a change in
                // any one field creates a new row.
                string query = $"SELECT [ID] FROM [{TableName}] WHERE [PatientID] = @patientID AND " +
                    $"[Sex] = @sex AND [FirstName] = @fName AND [LastName] = @lName AND [SecondaryPatientID] = @secondaryPtId";

                // In SQL, "= NULL" is never true, so a missing DOB needs IS NULL;
                // DateTime.MinValue is the "no date" marker.
                if (this.DOB == DateTime.MinValue)
                {
                    query += " AND [DOB] IS NULL";
                }
                else
                {
                    query += " AND [DOB] = @dob";
                }

                using (SQLiteCommand cmd = new SQLiteCommand(query, Connection))
                {
                    cmd.Parameters.AddWithValue("@patientID", PatientID);
                    cmd.Parameters.AddWithValue("@sex", Sex);
                    cmd.Parameters.AddWithValue("@fName", FirstName);
                    cmd.Parameters.AddWithValue("@lName", LastName);
                    cmd.Parameters.AddWithValue("@secondaryPtId", SecondaryPatientID);
                    // The @dob parameter is added only when the query text refers to it, matching
                    // the branch above.
                    if (this.DOB != DateTime.MinValue)
                    {
                        cmd.Parameters.AddWithValue("@dob", this.DOB.ConvertToDatabaseDate());
                    }

                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        // Only the first match is taken; NULL IDs map to -1, which makes Save
                        // fail.
                        if (dr.Read())
                        {
                            // Get the ID and update this object
                            this.ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["ID"], -1L));
                            return (this.ID != -1);
                        }
                    }
                }

                // Otherwise create the object
                return Create();
            }
        }

        /// <summary>
        /// Compares the current object with another object to determine if they are equal.
        /// </summary>
        /// <param name="obj">The object to compare against.</param>
        /// <returns>True if the objects are equal; otherwise, false.</returns>
        public override bool IsEqual(object obj)
        {
            if (obj is Patient cmp)
            {
                // DOB is compared after RemoveDateTimeStyle, so values that differ only in that
                // way still compare equal; strings treat null as empty.
                return (this.ID == cmp.ID &&
                        (this.PatientID ?? "") == (cmp.PatientID ?? "") &&
                        (this.Sex ?? "") == (cmp.Sex ?? "") &&
                        (this.FirstName ?? "") == (cmp.FirstName ?? "") &&
                        (this.LastName ?? "") == (cmp.LastName ?? "") &&
                        this.DOB.RemoveDateTimeStyle() == cmp.DOB.RemoveDateTimeStyle() &&
                        (this.SecondaryPatientID ?? "") == (cmp.SecondaryPatientID ?? ""));
            }

            return false;
        }

        /// <summary>
        /// Sets up test data for unit testing purposes.
        /// </summary>
        /// <param name="testString">A string to use for generating unique test data.</param>
        /// <param name="testTime">A DateTime value to use for time-related test data.</param>
        /// <returns>True always (for this implementation).</returns>
        public override bool TestSetup(string testString, DateTime testTime)
        {
            // Each field gets its own GUID, so Save's all-field lookup never matches an earlier
            // test row.
            PatientID = (testString + Guid.NewGuid().ToString());
            Sex = (testString + Guid.NewGuid().ToString());
            FirstName = (testString + Guid.NewGuid().ToString());
            LastName = (testString + Guid.NewGuid().ToString());
            // DOB comes from the caller so tests can control the stored date, including
            // DateTime.MinValue for the NULL path.
            DOB = testTime;
            SecondaryPatientID = (testString + Guid.NewGuid().ToString());
            return true;
        }

        /// <summary>
        /// Modifies test data for unit testing purposes.
        /// </summary>
        /// <returns>True always (for this implementation).</returns>
        public override bool TestModification()
        {
            PatientID = "PatientID";
            Sex = "Sex";
            FirstName = "FirstName";
            LastName = "LastName";
            // Now carries a time of day, so the equality check after a reload depends on how
            // ConvertToDatabaseDate and RemoveDateTimeStyle treat time.
            DOB = System.DateTime.Now;
            SecondaryPatientID = "SecondaryPatientID";
            return true;
        }

        /// <summary>
        /// Cleans up after unit tests by deleting the test data.
        /// </summary>
        /// <returns>True if the cleanup was successful; otherwise, false.</returns>
        public override bool TestCleanup()
        {
            return Delete();
        }
    }
}
