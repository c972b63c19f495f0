/*
 * Converts numeric source codes into CALNEVIO text values. When the type is first used, four
 * single-value tables and one facility table are read from the codes SQLite file into in-memory
 * dictionaries, and each read opens its own connection. The table-backed Map methods parse the
 * incoming code as a long and look it up. An unmatched code that is not blank comes back wrapped
 * in underscores, and a blank code comes back empty. Hospital status, test method and MIC sign use
 * fixed rules in code rather than tables.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Security.Cryptography;
using static TorroTec.DatabaseHelper;

namespace TorroTec.DalmeRix_To_CALNEVIO
{
    /// <summary>
    /// Static lookups loaded once from Codes\IXROVIO-Net.sqlite beside the executable; a missing
    /// file or a duplicate code fails the type's initialisation.
    /// </summary>
    public class CodeLookup
    {
        public static readonly string CodesDatabase ="IXROVIO-Net.sqlite";

        /// <summary>
        /// These column names build each SELECT and also read row values by name, so they must
        /// match the table schema. Static initialisers run in textual order, so these lines must
        /// stay above the lookup dictionaries; if they were moved below, the names would still be
        /// null when LoadList runs.
        /// </summary>
        private static string DalmeRix_Code { get; set; } = "DalmeRix_Code";
        private static string CALNEVIO_Code { get; set; } = "CALNEVIO_Code";
        private static string CALNEVIO_Country { get; set; } = "CALNEVIO_Country";
        private static string CALNEVIO_Laboratory { get; set; } = "CALNEVIO_Laboratory";

        /// <summary>
        /// Each dictionary is filled once during static initialisation, so any database error
        /// surfaces as a type initialisation failure on the first call to any member.
        /// </summary>
        private static Dictionary<long, string> Antibiotics_ReverseLookup { get; set; } = LoadList(DalmeRix_ReverseLookupTables.Antibiotics);
        private static Dictionary<long, string> Departments_ReverseLookup { get; set; } = LoadList(DalmeRix_ReverseLookupTables.Departments);
        private static Dictionary<long, string> Organisms_ReverseLookup { get; set; } = LoadList(DalmeRix_ReverseLookupTables.Organisms);
        private static Dictionary<long, string> Specimens_ReverseLookup { get; set; } = LoadList(DalmeRix_ReverseLookupTables.Specimens);
        private static Dictionary<long, Tuple<string, string>> Facilities_ReverseLookup { get; set; } = LoadFacilities();

        private static Dictionary<long, string> LoadList(string tableName)
        {
            Dictionary<long, string> list = new Dictionary<long, string>();

            // The database path is the executable's base directory followed by the Codes folder
            // and the file name, joined by plain concatenation.
            using (SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString($@"{AppDomain.CurrentDomain.BaseDirectory}Codes\{CodesDatabase}", true)))
            {
                // The bracketed identifiers come only from the constant names above, so the SQL
                // text never contains record data.
                using (SQLiteCommand cmd = new SQLiteCommand($@"SELECT [{DalmeRix_Code}], [{CALNEVIO_Code}] FROM [{tableName}]", conn))
                {
                    conn.Open();
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            long key = NullSafeLong(reader[DalmeRix_Code]);
                            string value = NullSafeString(reader[CALNEVIO_Code]);
                            list.Add(key, value);
                        }
                    }
                }
            }

            return list;
        }

        private static Dictionary<long, Tuple<string,string>> LoadFacilities()
        {
            Dictionary<long, Tuple<string, string>> list = new Dictionary<long, Tuple<string, string>> ();

            // This uses the same file and connection pattern as LoadList, but reads two value
            // columns per row.
            using (SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString($@"{AppDomain.CurrentDomain.BaseDirectory}Codes\{CodesDatabase}", true)))
            {
                string sql = String.Format("SELECT [{0}], [{1}], [{2}] FROM [{3}]", DalmeRix_Code, CALNEVIO_Country, CALNEVIO_Laboratory, DalmeRix_ReverseLookupTables.Facilities);
                using (SQLiteCommand cmd = new SQLiteCommand(sql, conn))
                {
                    conn.Open();
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            long key = NullSafeLong(reader[DalmeRix_Code]);
                            string val1 = NullSafeString(reader[CALNEVIO_Country]);
                            string val2 = NullSafeString(reader[CALNEVIO_Laboratory]);
                            // The first tuple item holds the country and the second holds the
                            // laboratory, and MapFacility returns them in that order.
                            list.Add(key, new Tuple<string, string>(val1, val2));
                        }
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// For example, "12" with key 12 present returns the table value, "12" with no such key
        /// returns "_12_", "abc" returns "_abc_", and null or "  " returns empty.
        /// </summary>
        private static string MapCode(string code, Dictionary<long, string> codeDict)
        {
            if (long.TryParse(code, out long value) && codeDict.ContainsKey(value))
            {
                return codeDict[value];
            }
            else if (!string.IsNullOrWhiteSpace(code))
            {
                return $"_{code}_";
            }

            return string.Empty;
        }

        public static string MapDrug(string code)
        {
            return MapCode(code, Antibiotics_ReverseLookup);
        }

        public static string MapDepartment(string code)
        {
            return MapCode(code, Departments_ReverseLookup);
        }

        public static string MapOrganism(string code)
        {
            return MapCode(code, Organisms_ReverseLookup);
        }

        public static string MapSpecimen(string code)
        {
            return MapCode(code, Specimens_ReverseLookup);
        }

        public static Tuple<string,string> MapFacility(string code)
        {
            // An unmatched facility puts the underscore-wrapped code into both tuple items, so
            // callers always get a tuple and never null.
            if ((long.TryParse(code, out long value) && Facilities_ReverseLookup.ContainsKey(value)))
            {
                return Facilities_ReverseLookup[value];
            }
            else if (!string.IsNullOrWhiteSpace(code))
            {
                return new Tuple<string, string>($"_{code}_", $"_{code}_");
            }

            return new Tuple<string, string>(string.Empty, string.Empty);
        }

        public static string MapHospitalStatus(string code)
        {
            // Only "1" and "2" are translated; any other value, including null, is returned
            // unchanged.
            switch (code ?? "")
            {
                case "1":
                    return "out";
                case "2":
                    return "in";
            }

            // Catch unmapped codes
            return code;
        }

        public static string MapTestMethod(string code)
        {
            // A non-numeric code, including null, fails the parse and is returned unchanged. For
            // example, "45" gives MIC, "41" gives ETEST, "52" gives DISK, and "40" gives OTHER.
            if (int.TryParse(code, out int value))
            {
                // Codes 11-39, 45, 46, 70-72 = MIC
                if ((value >= 11 && value <= 39) || value == 45 || value == 46 || (value >= 70 && value <= 72))
                {
                    return TestMethods.MIC;
                }
                // Code 41 = E-Test
                else if (value == 41)
                {
                    return TestMethods.ETEST;
                }
                // Codes 51-52 = KB
                else if (value == 51 || value == 52)
                {
                    return TestMethods.DISK;
                }
                return TestMethods.OTHER;
            }

            // Catch unmapped codes
            return code;
        }

        public static string MapMicSign(string code)
        {
            // A single space means no sign. A non-numeric value or a number outside 1 to 4 also
            // yields empty, so the sign can be prefixed to a MIC value without adding stray text.
            if (code != " ")
            {
                if (int.TryParse(code, out int value))
                {
                    // These may not be exact, but the original code doesn't check and there's nothing in the CALNEVIO-IXROVIO mapping document to suggest
                    // that it's set properly. OTOH, setting them this way will produce less erroneous output.
                    switch (value)
                    {
                        case 1:
                            return "<";
                        case 2:
                            return ">";
                        case 3:
                            return "<=";
                        case 4:
                            return ">=";
                    }
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// These are the only values MapTestMethod returns for numeric codes.
        /// </summary>
        public class TestMethods
        {
            public const string MIC = "MIC";
            public const string ETEST = "ETEST";
            public const string DISK = "DISK";
            public const string OTHER = "OTHER";
        }
    }
}
