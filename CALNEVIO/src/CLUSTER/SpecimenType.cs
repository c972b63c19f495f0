using System;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO.CLUSTER
{
    /// <summary>
    /// Stratifying property of specimen
    /// </summary>
    public class SpecimenType : CommonDatabaseOperations
    {
        /// <summary>
        /// Name of the SQLite table
        /// </summary>
        protected override string TableName => "SpecimenTypes";
        /// <summary>
        /// String attribute representing the CALNEVIO specimen type
        /// </summary>
        public string TextCode { get; set; } = string.Empty;
        /// <summary>
        /// Numeric attribute representing the CALNEVIO specimen type
        /// </summary>
        public int NumericCode { get; set; } = -1;
        /// <summary>
        /// String description of the CALNEVIO specimen type
        /// </summary>
        public string SpecimenTypeText { get; set; } = string.Empty;

        /// <summary>
        /// Initializes a new <see cref="SpecimenType"/> instance.
        /// </summary>
        /// <param name="conn">Active SQLite connection.</param>
        public SpecimenType(SQLiteConnection conn) : base(conn) { }

        /// <summary>
        /// Checks to see if record exists in the database.
        /// </summary>
        /// <returns>True if exists</returns>
        public override bool Save()
        {
            // If ID is set, the stored row is overwritten in place. Another type with the same
            // codes is not looked for.
            if (ID != -1)
            {
                return Update();
            }

            // The existing record is found only when all three fields match exactly. Changing any
            // one of them makes Save insert a new row.
            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [ID] FROM [{TableName}] WHERE [TextCode] = @textCode AND [NumericCode] = @numeric AND [SpecimenTypeText] = @specTypeText", Connection))
            {
                cmd.Parameters.AddWithValue("@textCode", TextCode);
                cmd.Parameters.AddWithValue("@numeric", NumericCode);
                cmd.Parameters.AddWithValue("@specTypeText", SpecimenTypeText);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ID = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["ID"], -1L));
                        // A matching row with a null ID gives -1 and returns false without trying
                        // to insert a new record.
                        return ID != -1;
                    }
                }
            }
            return Create();
        }

        /// <summary>
        /// Adds a new record to the database with attributes described by this object's properties
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        /// <remarks>
        /// Throws <see cref="SQLiteException"/> with database errors.
        /// </remarks>
        public override bool Create()
        {
            //no validation is performed to verify that the data being passed is legitimate before proceeding. 
            //  Make sure your objects contain correct data before performing actions on them.  
            //  This is a data encapsulation weakness, but it's a decision.  This in theory gives you the ability 
            //      to create child data and validate later.  In the event that a parent ID property is passed into 
            //      the object but doesn't exist in the database then an insert exception will be generated.  
            //      This exception is handled by the main create method and a -1 ID will be returned from the create 
            //      that will alert you to issues that may happen on creation of new records.

            using (SQLiteCommand cmd = new SQLiteCommand($"INSERT INTO [{TableName}] (TextCode, NumericCode, SpecimenTypeText) VALUES (@code, @numeric, @text)", Connection))
            {
                cmd.Parameters.AddWithValue("@code", TextCode);
                cmd.Parameters.AddWithValue("@numeric", NumericCode);
                cmd.Parameters.AddWithValue("@text", SpecimenTypeText);

                // A new ID is taken only after exactly one row was inserted. If the ID lookup
                // returns -1, the object keeps its unsaved state.
                if (cmd.ExecuteNonQuery() == 1)
                {
                    int newID = Convert.ToInt32(SQLite_Database.GetLastInsertID(Connection, -1));
                    if (newID != -1)
                    {
                        //the record created in the database and we're ready to allow before-save processes to happen
                        ID = newID;
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Load the current SpecimenType
        /// </summary>
        /// <param name="dbID">ID of specimen type</param>
        /// <returns>Boolean, true if successful</returns>
        public override bool Load(int dbID)
        {
            //no validation is performed to verify that the data being passed is legitimate before proceeding.

            using (SQLiteCommand cmd = new SQLiteCommand($"SELECT [TextCode], [NumericCode], [SpecimenTypeText] FROM [{TableName}] WHERE [ID] = @dbID", Connection))
            {
                cmd.Parameters.AddWithValue("@dbID", dbID);
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ID = dbID;
                        TextCode = DatabaseHelper.NullSafeString(rdr["TextCode"]);
                        // A null NumericCode loads as 0, not -1, so a loaded record never shows
                        // the unset default.
                        NumericCode = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdr["NumericCode"], 0L));
                        SpecimenTypeText = DatabaseHelper.NullSafeString(rdr["SpecimenTypeText"]);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Updates the record that matches the current ID property to match this object's properties
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        public override bool Update()
        {
            using (SQLiteCommand cmd = new SQLiteCommand($"UPDATE [{TableName}] SET [TextCode] = @tc, [NumericCode] = @nc, [SpecimenTypeText] = @stt WHERE [ID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@tc", TextCode);
                cmd.Parameters.AddWithValue("@nc", NumericCode);
                cmd.Parameters.AddWithValue("@stt", SpecimenTypeText);
                cmd.Parameters.AddWithValue("@id", ID);

                return cmd.ExecuteNonQuery() == 1;
            }
        }

        /// <summary>
        /// Deletes this object from the database
        /// </summary>
        /// <returns>Boolean, true if successful</returns>
        public override bool Delete()
        {
            using (SQLiteCommand cmd = new SQLiteCommand($"DELETE FROM [{TableName}] WHERE [ID] = @id", Connection))
            {
                cmd.Parameters.AddWithValue("@id", ID);
                // Exactly one row must be removed, so deleting a record that was never saved (ID
                // -1) returns false.
                return cmd.ExecuteNonQuery() == 1;
            }
        }

        /// <summary>
        /// Determines whether this instance of <see cref="SpecimenType"/>
        /// is equal in value with the specified object.
        /// </summary>
        /// <param name="obj">The object to compare to for equality.</param>
        /// <returns>True if values are equal.</returns>
        public override bool IsEqual(object obj)
        {
            if (obj is SpecimenType st)
            {
                // ID is part of the comparison, so an unsaved copy (ID -1) is never equal to its
                // stored twin even when every field matches.
                return ID == st.ID
                    && (TextCode ?? "") == (st.TextCode ?? "")
                    && NumericCode == st.NumericCode
                    && (SpecimenTypeText ?? "") == (st.SpecimenTypeText ?? "");
            }
            return false;
        }

        /// <summary>
        /// Creates an object for testing.
        /// </summary>
        /// <param name="testString">String to uniquely identify test object.</param>
        /// <param name="testTime">Date/time to use in test object.</param>
        /// <returns>True if successful.</returns>
        public override bool TestSetup(string testString, DateTime testTime)
        {
            TextCode = testString + Guid.NewGuid().ToString();
            // Next returns a non-negative value, so after negation in TestModification the code
            // differs from its original value unless it was 0.
            NumericCode = new Random().Next();
            SpecimenTypeText = "text" + testString;

            return true;
        }

        /// <summary>
        /// Creates a modified instance of the object and tests its values against the unmodified object
        /// </summary>
        /// <returns>True if successful</returns>
        public override bool TestModification()
        {
            TextCode = "TextCode";
            // Negating keeps the code inside int range because Next never returns int.MinValue. A
            // value of 0 stays the same, and then only the text fields show the change.
            NumericCode = -1 * NumericCode;
            SpecimenTypeText = "SpecimenTypeText";
            return true;
        }

        /// <summary>
        /// Deletes objects that were setup for testing
        /// </summary>
        /// <returns>True if successful</returns>
        public override bool TestCleanup()
        {
            return Delete();
        }
    }
}
