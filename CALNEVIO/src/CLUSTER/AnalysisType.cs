using System;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Represents the analysis (macro name and organism codes) that produced a signal.
    /// This class handles CRUD operations for analysis types in the database.
    /// </summary>
    public class AnalysisType : CommonDatabaseOperations
    {
        /// <summary>
        /// Gets the name of the database table used for analysis types.
        /// </summary>
        protected override string TableName { get; } = "AnalysisTypes";

        /// <summary>
        /// Gets or sets the analysis (macro) name.
        /// </summary>
        public string AnalysisName { get; set; } = string.Empty;

        /// <summary>
        /// Gets or sets the organism codes of the analysis.
        /// </summary>
        public string OrganismCodes { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="AnalysisType"/> class.
        /// </summary>
        /// <param name="conn">The SQLite connection to use.</param>
        /// <param name="analysisName">The analysis name.</param>
        /// <param name="organismCodes">The organism codes of the analysis.</param>
        public AnalysisType(SQLiteConnection conn, string analysisName, string organismCodes) : base(conn)
        {
            AnalysisName = analysisName;
            OrganismCodes = organismCodes;
        }

        /// <summary>
        /// Saves the current analysis type; an existing row with the same name and organisms is reused.
        /// </summary>
        /// <returns>True if the save operation was successful; otherwise, false.</returns>
        public override bool Save()
        {
            if (ID != -1)
            {
                return Update();
            }

            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [ID] FROM [{TableName}] WHERE [AnalysisName] = @name AND [OrganismCodes] = @orgs", Connection))
            {
                cmd.Parameters.AddWithValue("@name", AnalysisName);
                cmd.Parameters.AddWithValue("@orgs", OrganismCodes);

                using (SQLiteDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        this.ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(dr["ID"], -1L));
                        return (this.ID != -1);
                    }
                }
            }

            return Create();
        }

        /// <summary>
        /// Creates a new analysis type record in the database.
        /// </summary>
        /// <returns>True if the creation was successful; otherwise, false.</returns>
        public override bool Create()
        {
            using (SQLiteCommand query = new SQLiteCommand($"INSERT INTO [{TableName}] ([AnalysisName], [OrganismCodes]) VALUES (@name, @orgs)", Connection))
            {
                query.Parameters.AddWithValue("@name", AnalysisName);
                query.Parameters.AddWithValue("@orgs", OrganismCodes);

                if (query.ExecuteNonQuery() == 1)
                {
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
        /// Loads an analysis type from the database using its unique identifier.
        /// </summary>
        /// <param name="dbID">The unique identifier of the analysis type to load.</param>
        /// <returns>True if the load operation was successful; otherwise, false.</returns>
        public override bool Load(int dbID)
        {
            using (SQLiteCommand query = new SQLiteCommand($"SELECT [AnalysisName], [OrganismCodes] FROM [{TableName}] WHERE [ID] = @dbID", Connection))
            {
                query.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader dr = query.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        this.ID = dbID;
                        this.AnalysisName = DatabaseHelper.NullSafeString(dr["AnalysisName"]);
                        this.OrganismCodes = DatabaseHelper.NullSafeString(dr["OrganismCodes"]);
                        return true;
                    }
                    return false;
                }
            }
        }

        /// <summary>
        /// Updates an existing analysis type record in the database.
        /// </summary>
        /// <returns>True if the update operation was successful; otherwise, false.</returns>
        public override bool Update()
        {
            using (SQLiteCommand query = new SQLiteCommand($"UPDATE [{TableName}] SET [AnalysisName] = @name, [OrganismCodes] = @orgs WHERE [ID] = @id", Connection))
            {
                query.Parameters.AddWithValue("@name", AnalysisName);
                query.Parameters.AddWithValue("@orgs", OrganismCodes);
                query.Parameters.AddWithValue("@id", this.ID);
                return (query.ExecuteNonQuery() == 1);
            }
        }

        /// <summary>
        /// Deletes the current analysis type record from the database.
        /// </summary>
        /// <returns>True if the deletion was successful; otherwise, false.</returns>
        public override bool Delete()
        {
            using (SQLiteCommand query = new SQLiteCommand($"DELETE FROM [{TableName}] WHERE [ID] = @id", Connection))
            {
                query.Parameters.AddWithValue("@id", this.ID);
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
            if (obj is AnalysisType cmp)
            {
                return (this.ID == cmp.ID &&
                        (this.AnalysisName ?? "") == (cmp.AnalysisName ?? "") &&
                        (this.OrganismCodes ?? "") == (cmp.OrganismCodes ?? ""));
            }
            return false;
        }

        /// <summary>
        /// Sets up test data for unit testing purposes.
        /// </summary>
        public override bool TestSetup(string testString, DateTime testTime)
        {
            AnalysisName = testString + Guid.NewGuid();
            OrganismCodes = "orgs" + testString;
            return true;
        }

        /// <summary>
        /// Modifies test data for unit testing purposes.
        /// </summary>
        public override bool TestModification()
        {
            AnalysisName = "AnalysisName";
            OrganismCodes = "OrganismCodes";
            return true;
        }

        /// <summary>
        /// Cleans up after unit tests by deleting the test data.
        /// </summary>
        public override bool TestCleanup()
        {
            return this.Delete();
        }
    }
}
