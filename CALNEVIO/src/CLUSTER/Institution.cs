using System;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Represents an institution in the CALNEVIO CLUSTER system.
    /// This class handles CRUD operations for institutions in the database.
    /// </summary>
    public class Institution : CommonDatabaseOperations
    {
        /// <summary>
        /// Gets the name of the database table used for institutions.
        /// </summary>
        protected override string TableName { get; } = "Institutions";

        /// <summary>
        /// Gets or sets the institution code.
        /// </summary>
        public string InstitutionCode { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the institution text.
        /// </summary>
        public string InstitutionText { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="Institution"/> class.
        /// </summary>
        /// <param name="conn">The SQLite connection to use.</param>
        public Institution(SQLiteConnection conn) : base(conn)
        {
        }

        /// <summary>
        /// Saves the current institution to the database. 
        /// If the institution already exists, it updates the existing record; otherwise, it creates a new record.
        /// </summary>
        /// <returns>True if the save operation was successful; otherwise, false.</returns>
        public override bool Save()
        {
            // ID -1 marks an object that has not been stored or loaded yet; any other value sends
            // Save straight to Update, so the match lookup below runs only for unsaved objects.
            if (ID != -1)
            {
                return Update();
            }
            else
            {
                // Check if a record with the same InstitutionCode and InstitutionText already exists
                string query = $"SELECT [ID] FROM [{TableName}] WHERE " +
                    " [InstitutionCode] = @code AND [InstitutionText] = @text";
                // The match uses both code and text, so the same code with different text is
                // treated as a separate institution and gets its own row.
                using (SQLiteCommand cmd = new SQLiteCommand(query, Connection))
                {
                    cmd.Parameters.AddWithValue("@code", InstitutionCode);
                    cmd.Parameters.AddWithValue("@text", InstitutionText);

                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        // Only the first matching row is read; if the table already holds
                        // duplicates, whichever row SQLite returns first supplies the ID.
                        if (dr.Read())
                        {
                            // Found a matching record, use its ID
                            this.ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["ID"], -1L));
                            // A NULL ID is mapped to -1, so a row without an ID makes Save fail
                            // rather than adopt an invalid key.
                            return (this.ID != -1);
                        }
                    }
                }

                // No matching record found, create a new one
                return Create();
            }
        }

        /// <summary>
        /// Creates a new institution record in the database.
        /// </summary>
        /// <returns>True if the creation was successful; otherwise, false.</returns>
        public override bool Create()
        {
            // The ID column is not inserted; the new key is read back afterwards.
            string cmdText = $"INSERT INTO [{TableName}] ([InstitutionCode], " +
                "[InstitutionText]) VALUES (@code, @text)";

            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@code", InstitutionCode);
                query.Parameters.AddWithValue("@text", InstitutionText);

                // Any affected-row count other than one is a failure, and the object's ID stays
                // unchanged.
                if (query.ExecuteNonQuery() == 1)
                {
                    // Set the ID of this object to that of the last inserted record
                    int id = Convert.ToInt32(SQLite_Database.GetLastInsertID(
                        this.Connection, -1));
                    // The last-insert ID is connection-wide, so it must be read on this same
                    // connection right after the insert, before any other insert runs on it.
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
        /// Loads an institution from the database using its unique identifier.
        /// </summary>
        /// <param name="dbID">The unique identifier of the institution to load.</param>
        /// <returns>True if the load operation was successful; otherwise, false.</returns>
        public override bool Load(int dbID)
        {
            string cmdText = $"SELECT [InstitutionCode], [InstitutionText] FROM " +
                $"[{TableName}] WHERE [ID] = @dbID";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader dr = query.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // The ID is set only when a row is found; on a miss the object keeps its
                        // previous field values.
                        this.ID = dbID;
                        this.InstitutionCode = DatabaseHelper.NullSafeString(dr["InstitutionCode"]);
                        this.InstitutionText = DatabaseHelper.NullSafeString(dr["InstitutionText"]);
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
        /// Updates an existing institution record in the database.
        /// </summary>
        /// <returns>True if the update operation was successful; otherwise, false.</returns>
        public override bool Update()
        {
            string cmdText = $"UPDATE [{TableName}] SET [InstitutionCode] = @code, " +
                "[InstitutionText] = @text WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@code", InstitutionCode);
                query.Parameters.AddWithValue("@text", InstitutionText);
                query.Parameters.AddWithValue("@id", this.ID);
                // Exactly one changed row counts as success, so an ID of -1 or one whose row is
                // gone returns false.
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Deletes the current institution record from the database.
        /// </summary>
        /// <returns>True if the deletion was successful; otherwise, false.</returns>
        public override bool Delete()
        {
            string cmdText = $"DELETE FROM [{TableName}] WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@id", this.ID);
                // Deleting does not reset ID to -1, so a later Save on this object goes to Update
                // and fails, because the row no longer exists.
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Compares the current object with another object to determine if they are equal.
        /// </summary>
        /// <param name="obj">The object to compare against.</param>
        /// <returns>True if the objects are equal; otherwise, false.</returns>
        public override bool IsEqual(object obj)
        {
            if (obj is Institution cmp)
            {
                // Equality includes ID, so an unsaved copy never equals a stored record with the
                // same values; null and empty strings compare as equal.
                return (this.ID == cmp.ID &&
                        (this.InstitutionCode ?? "") == (cmp.InstitutionCode ?? "") &&
                        (this.InstitutionText ?? "") == (cmp.InstitutionText ?? ""));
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
            // The GUID makes the code unique each run, so Save's code-and-text lookup cannot match
            // a leftover row and always creates a new one.
            InstitutionCode = (testString + Guid.NewGuid().ToString());
            InstitutionText = "text" + testString;
            return true;
        }

        /// <summary>
        /// Modifies test data for unit testing purposes.
        /// </summary>
        /// <returns>True always (for this implementation).</returns>
        public override bool TestModification()
        {
            // The fixed values differ from anything TestSetup produces, so a round trip through
            // Update then Load can show that the change was stored.
            InstitutionCode = "InstitutionCode";
            InstitutionText = "InstitutionText";
            return true;
        }

        /// <summary>
        /// Cleans up after unit tests by deleting the test data.
        /// </summary>
        /// <returns>True if the cleanup was successful; otherwise, false.</returns>
        public override bool TestCleanup()
        {
            return this.Delete();
        }
    }
}
