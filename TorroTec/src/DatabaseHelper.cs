/*
 * Helpers for reading data through the Access OLE DB provider: building connection strings,
 * listing a database's tables and filtering them by name suffix, fetching the last autonumber, and
 * turning raw cell values into typed values. Each NullSafe converter maps null or DBNull to a
 * fixed default, returns the value when it already has exactly the expected type, and throws
 * otherwise; no numeric widening takes place, and only the date and boolean readers accept
 * strings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Data.OleDb;

namespace TorroTec
{
    public static class DatabaseHelper
    {
        /// <summary>
        /// OLE DB Services=-1 turns on all provider services, session pooling included; 0 turns
        /// them all off.
        /// </summary>
        private const string ConnectionStringTemplatePooling = 
            @"Provider=Microsoft.ACE.OLEDB.12.0;Data Source='{0}';OLE DB Services=-1;"; 
        private const string ConnectionStringTemplateNoServices = 
            @"Provider=Microsoft.ACE.OLEDB.12.0;Data Source='{0}';OLE DB Services=0;";

        public static readonly string IsolatesTableName = "Isolates";

        /// <summary>
        /// Column name used to index rows during editing of a memory table
        /// </summary>
        public static readonly string RowIndexColumnName = "ROW_IDX";

        /// <summary>
        /// Delay interval to write updates to MS Access tables.
        /// </summary>
        public const long AccessCacheWriteThroughDelay_ms = 5000;

        public static string GetConnectionString(string dbPath, bool pooling = false)
        {
            // Data Source sits in single quotes, so each quote in the path is doubled:
            // C:\It's\db.accdb becomes Data Source='C:\It''s\db.accdb'. A null path formats as an
            // empty Data Source.
            return pooling ? string.Format(ConnectionStringTemplatePooling, dbPath?.Replace("'", "''")) :
                string.Format(ConnectionStringTemplateNoServices, dbPath?.Replace("'", "''"));
        }

        public static DataTable GetTables(string accessFile)
        {
            using (OleDbConnection connection = new OleDbConnection(GetConnectionString(accessFile, false)))
            {
                // The schema rows are read before the connection is disposed and stay usable
                // afterwards, since a DataTable holds them in memory.
                connection.Open();
                return GetTables(connection);
            }
        }

        public static DataTable GetTables(OleDbConnection connection)
        {
            DataTable schemaTables = connection.GetSchema(OleDbMetaDataCollectionNames.Tables);

            return schemaTables;
        }

        public static List<string> GetTablesMatchingPattern(DataTable existingTables, string pattern)
        {
            // Builds a DataTable.Select filter for names ending in " - " plus the pattern, with
            // quotes doubled; pattern "Isolates" matches "Site A - Isolates" but not "Isolates"
            // itself.
            string sqlMatchString = string.Format("TABLE_NAME LIKE '% - {0}'", pattern?.Replace("'", "''"));
            // Column 2 of the OLE DB Tables schema is TABLE_NAME, after TABLE_CATALOG and
            // TABLE_SCHEMA.
            return (from DataRow matchingTable
                   in existingTables.Select(sqlMatchString)
                    select NullSafeString(matchingTable[2])).ToList();
        }

        public static int GetLastInsertID(OleDbConnection connection, int defaultID = -1)
        {
            // @@IDENTITY is kept per connection, so this must run on the connection that did the
            // insert, right after it.
            using (OleDbCommand cmd = new OleDbCommand("SELECT @@IDENTITY", connection))
            {
                try
                {
                    // The unboxing cast needs an int; a null or DBNull result or any other type
                    // throws and is caught below, as is any command failure.
                    return (int) cmd.ExecuteScalar();
                }
                catch (Exception)
                {
                    return defaultID;
                }
            }
        }
    
        public static string NullSafeString(Object value)
        {
            // DBNull.Value is handled like null because DataRows and data readers use it for empty
            // cells.
            if (value == null || value is System.DBNull)
            {
                return String.Empty;
            }
            else if (value is System.String)
            {
                return (System.String)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to string.");
            }
        }

        /// <summary>
        /// Default is -1 unless the caller passes another; an Int16 or Int64 cell throws here,
        /// since a boxed value only unboxes to its exact type.
        /// </summary>
        public static int NullSafeInt(Object value, int defaultIntValue = -1)
        {
            if (value == null || value is System.DBNull)
            {
                return defaultIntValue;
            }
            else if (value is int)
            {
                return (int)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to integer.");
            }
        }

        public static short NullSafeShort(Object value, short defaultShortValue = -1)
        {
            if (value == null || value is System.DBNull)
            {
                return defaultShortValue;
            }
            else if (value is short)
            {
                return (short)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to short.");
            }
        }

        /// <summary>
        /// Null and DBNull map to DateTime.MinValue, which callers can test for to detect an empty
        /// date.
        /// </summary>
        public static DateTime NullSafeDate(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                return DateTime.MinValue;
            }
            else if (value is DateTime)
            {
                return (DateTime)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to date.");
            }
        }

        /// <summary>
        /// Converts an object of type date or string (which is expected to be of a definable date format)
        /// </summary>
        public static DateTime NullSafeSQLiteDate(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                return DateTime.MinValue;
            }

            // A DateTime passes through as is and a string goes to the FromSQLiteDate extension;
            // any other type throws.
            if (value is DateTime time)
            {
                return time;
            }

            if (value is string s)
            {
                return s.FromSQLiteDate();
            }

            var typeOfObject = value.GetType();
            throw new System.Exception("Invalid cast to date.");
        }

        /// <summary>
        /// Only bool and string cells are read, so a numeric 1 throws. Strings are trimmed first: "
        /// X " and "1" are true, "true" or "TRUE" are true through bool.TryParse, which ignores
        /// case, and "x", "yes" and "0" are false.
        /// </summary>
        public static bool NullSafeBool(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                return false;
            }
            else if (value is bool)
            {
                return (bool)value;
            }
            else if (value is string text)
            {
                // code-table flags are text: "X" or "1" (or True) is set, an empty cell is not
                return text.Trim() == "X" || text.Trim() == "1" || (bool.TryParse(text.Trim(), out bool flag) && flag);
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to boolean.");
            }
        }

        /// <summary>
        /// A double cell throws here, since a boxed double does not unbox to float.
        /// </summary>
        public static float NullSafeSingle(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                return 0.0F; // this is the same as false.
            }
            else if (value is float)
            {
                return (float)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to single.");
            }
        }

        public static double NullSafeDouble(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                return 0.0; // this is the same as false.
            }
            else if (value is double)
            {
                return (double)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to Double.");
            }
        }

        /// <summary>
        /// Defaults to 0, unlike NullSafeInt's -1.
        /// </summary>
        public static long NullSafeLong(Object value, long defaultLongValue = 0)
        {
            if (value == null || value is System.DBNull)
            {
                return defaultLongValue;
            }
            else if (value is long)
            {
                return (long)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to long integer.");
            }
        }

        public static uint NullSafeUInt(Object value) // SQlite will return uintegers.
        {
            if (value == null || value is System.DBNull)
            {
                return (uint)0;
            }
            else if (value is uint)
            {
                return (uint)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to unsigned integer.");
            }
        }

        public static decimal NullSafeDecimal(Object value)
        {
            if (value == null || value is System.DBNull)
            {
                // With all three 32-bit parts at -1 (every bit set), sign negative and scale 0,
                // this is decimal.MinValue, -79228162514264337593543950335.
                return new Decimal(-1, -1, -1, true, 0);
            }
            else if (value is Decimal)
            {
                return (Decimal)value;
            }
            else
            {
                System.Type typeOfObject = value.GetType();
                throw new System.Exception("Invalid cast to Decimal.");
            }
        }
    }
}
