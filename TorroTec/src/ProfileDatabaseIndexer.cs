/*
 * Adds single-column indexes to every table that GetTablesMatchingPattern returns for "[%]RIS",
 * using one open connection. Each table's schema is read first, so only listed columns the table
 * has get an index.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using TorroTec.DataManipulation;

namespace TorroTec
{
    public class ProfileDatabaseIndexer
    {
        /// <summary>
        /// {0} is the field and {1} the table, so DRUG_CODE on table T gives "CREATE INDEX IF NOT
        /// EXISTS [T_DRUG_CODE_IDX] ON [T] ([DRUG_CODE])", and reruns skip existing indexes.
        /// </summary>
        private static string IndividualIndexSql { get; set; } = "CREATE INDEX IF NOT EXISTS [{1}_{0}_IDX] ON [{1}] ([{0}])";
        private static List<string> IndexFields { get; set; } = new List<string>(new string[] { "CODE1", "ORGANISMS", "DRUG_CODE", "NUM_TESTED", "PERC_RES", "PERC_UNK", "PERC_INT" });

        public static void CreateProfileIndexes(string sqliteDatabase)
        {
            var antibiotic_result_tables = DatabaseHelper.GetTablesMatchingPattern(SQLite_Database.GetTables(sqliteDatabase), "[%]RIS");
            using (var sqliteConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(sqliteDatabase, false)))
            {
                sqliteConnection.Open();

                antibiotic_result_tables.ForEach(tableName =>
                {
                    var fields = SQLite_Database.GetTableSchema(sqliteConnection, tableName, true);
                    // Column names are matched exactly and case-sensitively.
                    IndexFields.Where(indexField => fields.Exists(tableField => (tableField.Key ?? "") == (indexField ?? ""))).ToList().ForEach(indexFieldName =>
                    {
                        using (var index = new SQLiteCommand(string.Format(IndividualIndexSql, indexFieldName, tableName), sqliteConnection))
                        {
                            index.ExecuteNonQuery();
                        }
                    });
                });
            }
        }
    }
}
