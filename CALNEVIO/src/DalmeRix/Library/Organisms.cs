/*
 * Maps organism codes to DalmeRix codes and copies the same mapping into a DalmeRix_ORGS table in
 * a SQLite database. Both paths use one static dictionary loaded from the lookup table on first
 * use, so a freshly created table holds the same pairs that MapOrganismCode uses.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.Data;
using TorroTec;

namespace CALNEVIO.DalmeRix.Library
{
    internal class Organisms
    {
        private static Dictionary<string, long> s_organismDictionary;

        public const long DefaultDalmeRixCode = -1;
        private const string OrganismTableName = "Organisms_ForwardLookup";

        static private void Initialize()
        {
            if (s_organismDictionary == null)
            {
                s_organismDictionary = GenerateOrganismDictionary();
            }
        }

        public static long MapOrganismCode(string CALNEVIO_Code)
        {
            Initialize();
            // The exact code is tried first and then its lowercase form. A code found by neither
            // gives DefaultDalmeRixCode (-1).
            if (s_organismDictionary.ContainsKey(CALNEVIO_Code))
            {
                return s_organismDictionary[CALNEVIO_Code];
            }
            if (s_organismDictionary.ContainsKey(CALNEVIO_Code.NullSafeLowerInvariant()))
            {
                return s_organismDictionary[CALNEVIO_Code.NullSafeLowerInvariant()];
            }
            return DefaultDalmeRixCode;
        }

        private static Dictionary<string, long> GenerateOrganismDictionary()
        {
            return DalmeRixDictionary.Load(OrganismTableName);
        }

        public static void CreateDalmeRixOrganismTable(SQLiteConnection connection)
        {
            // Do not do this if the table already exists
            using (DataTable newTables = TorroTec.SQLite_Database.GetTables(connection))
            using (DataView checkTable = new DataView(newTables) { RowFilter = string.Format("[TABLE_NAME] = 'DalmeRix_ORGS'") })
            {
                // An existing DalmeRix_ORGS table is kept unchanged and is not refilled.
                if (checkTable.Count == 1)
                {
                    return;
                }
            }

            // Create the table - NO PRIMARY KEY
            using (SQLiteCommand cmd = new SQLiteCommand("CREATE TABLE [DalmeRix_ORGS] ([CALNEVIO_Code] VARCHAR(3), [DalmeRix_Code] INTEGER)", connection))
            {
                cmd.ExecuteNonQuery();
            }

            // Loads the dictionary here if no mapping call has loaded it yet.
            Initialize();
            using (SQLiteCommand cmd = new SQLiteCommand("INSERT INTO [DalmeRix_ORGS] ([CALNEVIO_Code], [DalmeRix_Code]) VALUES (@who, @jan)", connection))
            {
                cmd.Parameters.Add(new SQLiteParameter("@who"));
                cmd.Parameters.Add(new SQLiteParameter("@jan"));
                // One prepared command is reused for every row, with only its two parameter values
                // changed. All inserts run in a single transaction committed at the end, so if an
                // insert throws, the transaction is disposed without a commit and none of the rows
                // are kept.
                cmd.Prepare();
                using (SQLiteTransaction er = connection.BeginTransaction())
                {
                    foreach (KeyValuePair<string, long> item in s_organismDictionary)
                    {
                        cmd.Parameters[0].Value = item.Key;
                        cmd.Parameters[1].Value = item.Value;
                        cmd.ExecuteNonQuery();
                    }
                    er.Commit();
                }
            }
        }
    }
}
