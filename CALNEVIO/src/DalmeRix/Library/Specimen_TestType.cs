/*
 * Translates codes between two numbering schemes. Specimen codes are looked up in a table of an
 * SQLite resource file, read into a dictionary on first use and kept for the life of the process;
 * codes with no row map to -1. Test methods are mapped by a fixed switch onto an enum whose
 * numeric values are the codes handed back.
 */
namespace CALNEVIO.DalmeRix.Library
{
    internal class SpecimenCodes
    {
        /// <summary>
        /// Stays null until the first MapSpecimenCode call; Initialize fills it once and never
        /// reloads it, so later edits to the resource file are not picked up.
        /// </summary>
        static System.Collections.Generic.Dictionary<long, long> s_specimenCodeDictionary;
        public const long DefaultDalmeRixCode = -1L;
        private const string SpecimenTableName = "Specimens_ForwardLookup";

        static void Initialize()
        {
            if (null == SpecimenCodes.s_specimenCodeDictionary)
                SpecimenCodes.s_specimenCodeDictionary = GenerateSpecimenDictionary();
        }

        /// <summary>
        /// Codes with no row in the lookup table map to DefaultDalmeRixCode (-1) instead of
        /// throwing.
        /// </summary>
        public static long MapSpecimenCode(long CALNEVIO_Code)
        {
            SpecimenCodes.Initialize();

            return (SpecimenCodes.s_specimenCodeDictionary.ContainsKey(CALNEVIO_Code) ? SpecimenCodes.s_specimenCodeDictionary[CALNEVIO_Code] : SpecimenCodes.DefaultDalmeRixCode);
        }

        private static System.Collections.Generic.Dictionary<long, long> GenerateSpecimenDictionary()
        {
            System.Collections.Generic.Dictionary<long, long> specimen_code_dictionary = new System.Collections.Generic.Dictionary<long, long>();

            string resource_db_filepath = Globals.s_applicationCodePath + TorroTec.DalmeRix_To_CALNEVIO.CodeLookup.CodesDatabase;
            // This throws before the dictionary is assigned, so the cache stays null and the next
            // lookup tries to load it again.
            if (!System.IO.File.Exists(resource_db_filepath))
                throw new System.Exception("Missing DalmeRix resource.");

            using (System.Data.SQLite.SQLiteConnection code_connection = new System.Data.SQLite.SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(resource_db_filepath, true)))
            {
                using (System.Data.SQLite.SQLiteCommand cmd = new System.Data.SQLite.SQLiteCommand($"SELECT [{DalmeRix_Columns.CALNEVIO_Code}], [{DalmeRix_Columns.DalmeRix_Code}] FROM [{SpecimenCodes.SpecimenTableName}]", code_connection))
                {
                    code_connection.Open();

                    using (System.Data.SQLite.SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Both columns are read through NullSafeLong, with 0 passed as the
                            // fallback value.
                            var calnevio_code = TorroTec.DatabaseHelper.NullSafeLong(reader[DalmeRix_Columns.CALNEVIO_Code], 0);
                            var dalmerix_code = TorroTec.DatabaseHelper.NullSafeLong(reader[DalmeRix_Columns.DalmeRix_Code], 0);

                            // When a CALNEVIO code appears more than once, the first row read wins
                            // and later rows are ignored.
                            if (!specimen_code_dictionary.ContainsKey(calnevio_code))
                                specimen_code_dictionary.Add(calnevio_code, dalmerix_code);
                        }
                    }
                }
            }

            return specimen_code_dictionary;
        }
    }

    internal class TestMethods
    {
        public enum TestMethodCode
        {
            DiskDiffusion = 52,
            MIC = 39,
            Etest = 41,
            Other = 99
        }

        /// <summary>
        /// Only the three listed test codes have their own value; every other Drug.TestCodes value
        /// maps to Other.
        /// </summary>
        public static TestMethodCode MapTestMethod(TorroTec.Drug.TestCodes CALNEVIO_Code)
        {
            switch (CALNEVIO_Code)
            {
                case TorroTec.Drug.TestCodes.NCCLS_Disk:
                    return TestMethodCode.DiskDiffusion;

                case TorroTec.Drug.TestCodes.NCCLS_MIC:
                    return TestMethodCode.MIC;

                case TorroTec.Drug.TestCodes.Etest:
                    return TestMethodCode.Etest;

                default:
                    return TestMethodCode.Other;
            }
        }
    }
}
