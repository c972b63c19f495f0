using System;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Represents an organism in the CALNEVIO CLUSTER system.
    /// This class handles CRUD operations for organisms in the database.
    /// </summary>
    public class Organism : CommonDatabaseOperations
    {
        /// <summary>
        /// Gets the name of the database table used for organisms.
        /// </summary>
        protected override string TableName { get; } = "Organisms";

        /// <summary>
        /// Gets or sets the organism code.
        /// </summary>
        public string OrgCode { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the organism text.
        /// </summary>
        public string OrgText { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="Organism"/> class.
        /// </summary>
        /// <param name="conn">The SQLite connection to use.</param>
        public Organism(SQLiteConnection conn) : base(conn)
        {
        }

        /// <summary>
        /// Saves the current organism to the database. 
        /// If the organism already exists, it updates the existing record; otherwise, it creates a new record.
        /// </summary>
        /// <returns>True if the save operation was successful; otherwise, false.</returns>
        public override bool Save()
        {
            // ID -1 means the object has not been saved yet; any other ID goes straight to Update
            // without a duplicate check.
            if (ID != -1)
            {
                return Update();
            }
            else
            {
                // Code and text together identify an organism here; an identical pair reuses the
                // existing row instead of inserting another.
                string query = $"SELECT [ID] FROM [{TableName}] WHERE [OrgCode] = @code AND [OrgText] = @text";
                using (SQLiteCommand cmd = new SQLiteCommand(query, Connection))
                {
                    cmd.Parameters.AddWithValue("@code", OrgCode);
                    cmd.Parameters.AddWithValue("@text", OrgText);

                    using (SQLiteDataReader dr = cmd.ExecuteReader())
                    {
                        // Only the first matching row is used, so existing duplicates resolve to
                        // whichever row SQLite returns first.
                        if (dr.Read())
                        {
                            // Get the ID and update this object
                            this.ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["ID"], -1L));
                            // A NULL ID becomes -1, which makes Save return false.
                            return (this.ID != -1);
                        }
                    }
                }

                // Otherwise create the object
                return Create();
            }
        }

        /// <summary>
        /// Creates a new organism record in the database.
        /// </summary>
        /// <returns>True if the creation was successful; otherwise, false.</returns>
        public override bool Create()
        {
            string cmdText = $"INSERT INTO [{TableName}] (OrgCode, OrgText) VALUES (@code, @text)";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                // No need to set the ID, it should be autoincrement field
                query.Parameters.AddWithValue("@code", OrgCode);
                query.Parameters.AddWithValue("@text", OrgText);

                // The ID is taken from the connection's last insert, so nothing else may insert on
                // this connection between these two steps.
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
        /// Loads an organism from the database using its unique identifier.
        /// </summary>
        /// <param name="dbID">The unique identifier of the organism to load.</param>
        /// <returns>True if the load operation was successful; otherwise, false.</returns>
        public override bool Load(int dbID)
        {
            string cmdText = $"SELECT [OrgCode], [OrgText] FROM [{TableName}] WHERE [ID] = @dbID";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader dr = query.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // On a miss the object is left untouched, including its ID.
                        this.ID = dbID;
                        this.OrgCode = DatabaseHelper.NullSafeString(dr["OrgCode"]);
                        this.OrgText = DatabaseHelper.NullSafeString(dr["OrgText"]);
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
        /// Updates an existing organism record in the database.
        /// </summary>
        /// <returns>True if the update operation was successful; otherwise, false.</returns>
        public override bool Update()
        {
            string cmdText = $"UPDATE [{TableName}] SET [OrgCode] = @code, [OrgText] = @text WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@code", OrgCode);
                query.Parameters.AddWithValue("@text", OrgText);
                query.Parameters.AddWithValue("@id", this.ID);
                // Success means exactly one row changed, which fails for an unsaved ID of -1.
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Deletes the current organism record from the database.
        /// </summary>
        /// <returns>True if the deletion was successful; otherwise, false.</returns>
        public override bool Delete()
        {
            string cmdText = $"DELETE FROM [{TableName}] WHERE [ID] = @id";
            using (SQLiteCommand query = new SQLiteCommand(cmdText, Connection))
            {
                query.Parameters.AddWithValue("@id", this.ID);
                // ID keeps its value after deletion, so a later Save would try Update on a missing
                // row and return false.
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
            if (obj is Organism cmp)
            {
                // Null and empty text compare equal, but a differing ID makes two records unequal
                // even when all values match.
                return (this.ID == cmp.ID &&
                        (this.OrgCode ?? "") == (cmp.OrgCode ?? "") &&
                        (this.OrgText ?? "") == (cmp.OrgText ?? ""));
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
            // The appended GUID keeps each test row distinct, so Save always reaches Create.
            OrgCode = testString + Guid.NewGuid();
            OrgText = "text" + testString;
            return true;
        }

        /// <summary>
        /// Modifies test data for unit testing purposes.
        /// </summary>
        /// <returns>True always (for this implementation).</returns>
        public override bool TestModification()
        {
            // These constants never equal TestSetup's output, so the update can be seen after a
            // reload.
            OrgCode = "OrgCode";
            OrgText = "OrgText";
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
