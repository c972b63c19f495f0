using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic.FileIO;
using TorroTec;

/*
 * What the GLASS validation form reads: the tables that the GLASS macros write into the SQLite
 * database of the analysis (GLASS.Library.MacroPreparation.AnalysisFiles.SQLiteDatabase) and the
 * two GLASS files that GLASS.Output writes from them. As in GLASS.Output, a table with an
 * ANTIBIOTIC column holds RIS statistics, any other table sample statistics. The columns are those
 * of the GLASS files (SPECIMEN, PATHOGEN, GENDER, ORIGIN, AGEGROUP, ANTIBIOTIC and the counts).
 */
namespace CALNEVIO.GLASS.Validation
{
    internal static class CommonRoutines
    {
        internal const string SpecimenColumn = "SPECIMEN";
        internal const string PathogenColumn = "PATHOGEN";
        internal const string AntibioticColumn = "ANTIBIOTIC";
        internal const string GenderColumn = "GENDER";
        internal const string OriginColumn = "ORIGIN";
        internal const string AgeGroupColumn = "AGEGROUP";

        /// <summary>
        /// The name of the (first) RIS table of the database, or an empty string when it has none.
        /// </summary>
        public static string GetRisTableName(string databaseFile)
        {
            return GetTableNames(databaseFile, true).FirstOrDefault() ?? string.Empty;
        }

        /// <summary>
        /// The name of the (first) sample statistics table of the database, or an empty string.
        /// </summary>
        public static string GetSamplesTable(string databaseFile)
        {
            return GetTableNames(databaseFile, false).FirstOrDefault() ?? string.Empty;
        }

        private static List<string> GetTableNames(string databaseFile, bool ris)
        {
            return ReadTables(databaseFile, ris).Select(t => t.TableName).ToList();
        }

        /// <summary>
        /// The RIS (or sample) tables of the database: those with a specimen column (the analysis's
        /// own tables have none).
        /// </summary>
        internal static List<DataTable> ReadTables(string databaseFile, bool ris)
        {
            return SelectTables(ReadAllTables(databaseFile), ris);
        }

        /// <summary>
        /// The RIS (or sample) tables of the ones given, by name.
        /// </summary>
        internal static List<DataTable> SelectTables(List<DataTable> tables, bool ris)
        {
            return tables.Where(table => table.Columns.Contains(SpecimenColumn) && table.Columns.Contains(AntibioticColumn) == ris)
                .OrderBy(table => table.TableName, StringComparer.Ordinal).ToList();
        }

        /// <summary>
        /// Every table of the database, in the order they were made.
        /// </summary>
        internal static List<DataTable> ReadAllTables(string databaseFile)
        {
            var tables = new List<DataTable>();
            using (var connection = new SQLiteConnection(string.Format(SQLite_Database.SQLiteConnectionStringTemplate_NonPooling, databaseFile)))
            {
                connection.Open();
                var tableNames = new List<string>();
                using (var command = new SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table'", connection))
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read()) tableNames.Add(reader.GetString(0));
                }

                foreach (string tableName in tableNames)
                {
                    var table = new DataTable(tableName);
                    using (var adapter = new SQLiteDataAdapter($"SELECT * FROM [{tableName}]", connection))
                    {
                        adapter.Fill(table);
                    }
                    tables.Add(table);
                }
            }
            return tables;
        }

        /// <summary>
        /// The rows of all RIS (or sample) tables of the database in one table.
        /// </summary>
        internal static DataTable ReadStatistics(string databaseFile, bool ris)
        {
            var all = new DataTable();
            foreach (DataTable table in ReadTables(databaseFile, ris))
                all.Merge(table, false, MissingSchemaAction.Add);
            return all;
        }

        /// <summary>
        /// A GLASS file (comma separated, names in the first line) as a table of text columns.
        /// </summary>
        internal static DataTable ReadFile(string glassFile)
        {
            var table = new DataTable();
            using (var parser = new TextFieldParser(glassFile))
            {
                parser.SetDelimiters(",");
                parser.HasFieldsEnclosedInQuotes = true;
                if (parser.EndOfData) return table;
                foreach (string name in parser.ReadFields()) table.Columns.Add(name);
                while (!parser.EndOfData)
                {
                    string[] fields = parser.ReadFields();
                    table.Rows.Add(fields.Take(table.Columns.Count).ToArray<object>());
                }
            }
            return table;
        }

        /// <summary>
        /// Sums the count columns of the rows per value of the grouping columns: one entry (group
        /// values, sums) per group, in the order met. A missing or empty count counts as 0; a
        /// grouping column the rows lack groups as empty.
        /// </summary>
        internal static List<KeyValuePair<string[], decimal[]>> Sum(DataTable rows, string[] groupColumns, string[] countColumns)
        {
            var groups = new Dictionary<string, KeyValuePair<string[], decimal[]>>();
            var order = new List<string>();
            foreach (DataRow row in rows.Rows)
            {
                string[] key = groupColumns.Select(c => rows.Columns.Contains(c) ? DatabaseHelper.NullSafeString(row[c]) : string.Empty).ToArray();
                string joined = string.Join("\u0001", key);
                if (!groups.TryGetValue(joined, out var group))
                {
                    group = new KeyValuePair<string[], decimal[]>(key, new decimal[countColumns.Length]);
                    groups.Add(joined, group);
                    order.Add(joined);
                }
                for (int i = 0; i < countColumns.Length; i++)
                    group.Value[i] += rows.Columns.Contains(countColumns[i]) ? Count(row[countColumns[i]]) : 0;
            }
            return order.Select(k => groups[k]).ToList();
        }

        private static decimal Count(object value)
        {
            decimal.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Number, CultureInfo.InvariantCulture, out decimal count);
            return count;
        }

        /// <summary>
        /// A percentage with one decimal, or DBNull when the total is 0.
        /// </summary>
        internal static object Percent(decimal part, decimal total)
        {
            return total == 0 ? (object)DBNull.Value : Math.Round(100m * part / total, 1);
        }

        /// <summary>
        /// The heading the validation form shows for a stratifier column.
        /// </summary>
        internal static string StratifierHeading(string column)
        {
            switch (column)
            {
                case GenderColumn: return "Sex";
                case OriginColumn: return "Infection origin";
                case AgeGroupColumn: return "Age group";
                default: throw new ArgumentException(column);
            }
        }
    }
}
