/*
 * Describes how one internal field becomes one export column, with a maximum length and optional
 * code translation. When a code-map database file is given, the constructor reads that field's
 * "_Map" table from SQLite into a case-insensitive dictionary, and optionally into a second
 * dictionary from an extra column. MapToExportCode and MapToSecondaryExportCode then translate
 * codes through these dictionaries. Blank input falls back to one default string and codes not in
 * the map fall back to another.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using TorroTec;

namespace CALNEVIO
{
    public class ExportDataFieldMap
    {
        /// <summary>
        /// maxLength_ defaults to 1. With an empty codeMapDatabase, no query runs and no dictionary
        /// is built.
        /// </summary>
        public ExportDataFieldMap(string calnevio_Name_, string exportName_, int maxLength_ = 1, string codeMapDatabase = "", string otherCodeDefault_ = "", string unknownOrBlankCodeDefault_ = "", string secondaryCodeMapField_ = "")
        {
            CALNEVIO_Name = calnevio_Name_;
            Export_Name = exportName_;
            MaxLength = maxLength_;
            OtherCodeDefault = otherCodeDefault_;
            UnknownOrBlankCodeDefault = unknownOrBlankCodeDefault_;

            if (!string.IsNullOrEmpty(codeMapDatabase))
            {
                // Keys ignore case, so a map row for "abc" also matches "ABC".
                CodeMap = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);

                string mapToStandardCodesSql;
                if (string.IsNullOrWhiteSpace(secondaryCodeMapField_))
                {
                    // The table name is the field name plus "_Map". Rows arrive in descending code
                    // order, which decides which row wins when expanded organism codes overlap.
                    mapToStandardCodesSql = string.Format("SELECT [CALNEVIO_Code], [Exported_Code] FROM [{0}_Map] ORDER BY [CALNEVIO_Code] DESC", CALNEVIO_Name);
                }
                else
                {
                    mapToStandardCodesSql = string.Format("SELECT [CALNEVIO_Code], [Exported_Code], [{0}] FROM [{1}_Map] ORDER BY [CALNEVIO_Code] DESC",
                                                          secondaryCodeMapField_, CALNEVIO_Name);
                    // The secondary dictionary exists only when a secondary column is named, and
                    // it is filled only for rows that go through the non-organism branch.
                    CodeMapWithAdditionalValue = new Dictionary<string, string>(StringComparer.InvariantCultureIgnoreCase);
                }
                // The database path is formed by concatenating the application code path and the
                // given file name.
                using (SQLiteConnection sqliteConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.s_applicationCodePath + codeMapDatabase, true)))
                using (SQLiteCommand sqliteCommand = new SQLiteCommand(mapToStandardCodesSql, sqliteConnection))
                {
                    sqliteConnection.Open();
                    using (SQLiteDataReader sqliteDataReader = sqliteCommand.ExecuteReader())
                    {
                        while (sqliteDataReader.Read())
                        {
                            string calnevioCode = DatabaseHelper.NullSafeString(sqliteDataReader["CALNEVIO_Code"]);
                            string exportCode = DatabaseHelper.NullSafeString(sqliteDataReader["Exported_Code"]);
                            string secondaryExportCode = string.Empty;
                            if (!string.IsNullOrWhiteSpace(secondaryCodeMapField_))
                            {
                                secondaryExportCode = DatabaseHelper.NullSafeString(sqliteDataReader[secondaryCodeMapField_]);
                            }

                            // For the organism field, a code with no lower-case letters is treated
                            // as a wildcard and expanded into many keys, all sharing that row's
                            // export code.
                            if (calnevio_Name_ == CommonFields.Microbiology.Organism && calnevioCode == calnevioCode.ToUpperInvariant())
                            {
                                Organism[] wildcardOrganisms = new Organism[2];
                                wildcardOrganisms[1] = new Organism() { Code = calnevioCode };
                                foreach (string expandedOrganism in modAnalysisRoutines.ExpandOrganisms(wildcardOrganisms))
                                {
                                    // The first row to produce an expanded code keeps it, and
                                    // later rows are skipped instead of throwing.
                                    if (!CodeMap.ContainsKey(expandedOrganism))
                                    {
                                        CodeMap.Add(expandedOrganism, exportCode);
                                    }
                                }
                            }
                            else
                            {
                                // Dictionary.Add throws ArgumentException if the same code,
                                // ignoring case, appears twice in the map table.
                                CodeMap.Add(calnevioCode, exportCode);
                                if (!string.IsNullOrWhiteSpace(secondaryCodeMapField_))
                                {
                                    CodeMapWithAdditionalValue.Add(calnevioCode, secondaryExportCode);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Null, empty or whitespace input returns UnknownOrBlankCodeDefault. Otherwise the trimmed
        /// code is looked up ignoring case, so " abc " finds key "ABC", and a missing key returns
        /// OtherCodeDefault.
        /// </summary>
        public string MapToExportCode(string calnevioCode)
        {
            if (string.IsNullOrWhiteSpace(calnevioCode))
            {
                return UnknownOrBlankCodeDefault;
            }

            if (CodeMap.ContainsKey(calnevioCode.Trim()))
            {
                return CodeMap[calnevioCode.Trim()];
            }
            else
            {
                return OtherCodeDefault;
            }
        }

        /// <summary>
        /// Works the same way as MapToExportCode but reads the secondary column's values, using the
        /// same two defaults.
        /// </summary>
        public string MapToSecondaryExportCode(string calnevioCode)
        {
            if (string.IsNullOrWhiteSpace(calnevioCode))
            {
                return UnknownOrBlankCodeDefault;
            }

            if (CodeMapWithAdditionalValue.ContainsKey(calnevioCode.Trim()))
            {
                return CodeMapWithAdditionalValue[calnevioCode.Trim()];
            }
            else
            {
                return OtherCodeDefault;
            }
        }

        /// <summary>
        /// Field widths of the WHO line-listing exports (LorneRia_DataFields): ISO country code,
        /// four-digit year, identifiers (up to 20), coded categories (up to 5), age, sex and ISO
        /// dates (yyyy-MM-dd).
        /// </summary>
        public static class WHO_FieldSize
        {
            public const int Country = 3;
            public const int Year = 4;
            public const int ID_10_12_15_20 = 20;
            public const int Category_Less_5 = 5;
            public const int Age = 3;
            public const int Sex_1 = 1;
            public const int Date = 10;
        }

        public string CALNEVIO_Name { get; private set; }
        public string Export_Name { get; private set; }
        /// <summary>
        /// Width limit for the exported value, 1 unless the constructor is given another value.
        /// </summary>
        public int MaxLength { get; private set; }
        public string OtherCodeDefault { get; private set; }
        public string UnknownOrBlankCodeDefault { get; private set; }
        /// <summary>
        /// Holds the map codes, or the codes expanded from organism wildcards, as keys, with the
        /// exported codes as values.
        /// </summary>
        private Dictionary<string, string> CodeMap { set; get; }

        private Dictionary<string, string> CodeMapWithAdditionalValue { set; get; }
    }
}
