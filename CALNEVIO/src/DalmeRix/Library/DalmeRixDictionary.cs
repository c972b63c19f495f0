/*
 * Reads one named table from the bundled code database into a flat map from CALNEVIO code to
 * network code. It resolves the file path from the application code path and opens a connection
 * only when the file exists. Every call queries the database again, because nothing is cached
 * here.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;

using TorroTec;
using TorroTec.DalmeRix_To_CALNEVIO;
using CodeLookup = TorroTec.DalmeRix_To_CALNEVIO.CodeLookup;

namespace CALNEVIO.DalmeRix.Library
{
    /// <summary>
    /// Loads a flat CALNEVIO code to network code table from the bundled database.
    /// </summary>
    public class DalmeRixDictionary
    {
        public static Dictionary<string, long> Load(string tableName)
        {
            const string L_ErrorMissingResource = "Missing DalmeRix resource.";
            Dictionary<string, long> L_Dictionary = new Dictionary<string, long>();
            // The database path is built by plain string concatenation, so the code path must
            // already end with the right separator.
            string L_FilePath = Globals.s_applicationCodePath + CodeLookup.CodesDatabase;

            if (File.Exists(L_FilePath))
            {
                using (SQLiteConnection L_Con = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(L_FilePath, true)))
                {
                    // The table name is wrapped in brackets, with any "]" doubled, so a name that
                    // contains it stays one identifier. A null name becomes an empty bracketed
                    // name.
                    string L_Query = string.Format("SELECT [{0}], [{1}] FROM [{2}]", DalmeRix_Columns.CALNEVIO_Code, // Key
                                                                                        DalmeRix_Columns.DalmeRix_Code, // Value
                                                                                        (tableName ?? string.Empty).Replace("]", "]]"));
                    using (SQLiteCommand L_Cmd = new SQLiteCommand(L_Query, L_Con))
                    {
                        L_Cmd.Connection.Open();
                        using (SQLiteDataReader L_Read = L_Cmd.ExecuteReader())
                        {
                            while (L_Read.Read())
                            {
                                string L_Key    = L_Read[DalmeRix_Columns.CALNEVIO_Code].NullSafeString();
                                // When the code column cannot be read as a number, the value falls
                                // back to 0.
                                long L_Value    = L_Read[DalmeRix_Columns.DalmeRix_Code].NullSafeLong(0L);

                                // When a CALNEVIO code appears more than once, the first row read
                                // wins and later rows are skipped, so Add never throws on
                                // duplicates.
                                if (!L_Dictionary.ContainsKey(L_Key))
                                {
                                    L_Dictionary.Add(L_Key, L_Value);
                                }
                            }
                        }
                    }
                }
                return L_Dictionary;
            }
            // Only reached when the database file is absent, so callers get an exception rather
            // than an empty map.
            throw new System.Exception(L_ErrorMissingResource);
        }
    }
}
