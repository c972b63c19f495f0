/*
 * Maps a country and lab code pair to a network facility code. On first use it loads a two-level
 * table from the bundled database and keeps it for the life of the process. Lookups uppercase both
 * inputs to match the keys uppercased at load time. A pair not found in the table gets a fixed
 * default code.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;

using TorroTec;
using TorroTec.DalmeRix_To_CALNEVIO;
using CodeLookup = TorroTec.DalmeRix_To_CALNEVIO.CodeLookup;

namespace CALNEVIO.DalmeRix.Library
{
    class FacilityCodes
    {
        /// <summary>
        /// Country code, then lab code, then network code. It stays null until the first
        /// MapFacilityCode call fills it.
        /// </summary>
        private static Dictionary<string, Dictionary<string, long>> s_facilityCodeDictionary = null;

        /// <summary>
        /// Returned whenever the country or the lab code has no row in the lookup table.
        /// </summary>
        public const long DefaultDalmeRixCode             = 1001;
        private const string FacilitiesTableForwardLookup   = "Facilities_ForwardLookup";

        #region Methods
        private static void Initialize()
        {
            // The table is loaded only once. If loading throws, the field stays null, so the next
            // call tries again and throws again while the file is missing.
            if (s_facilityCodeDictionary == null) { s_facilityCodeDictionary = GenerateFacilityCodeDictionary(); }
        }

        public static long MapFacilityCode(string CALNEVIO_CountryCode, string CALNEVIO_LabCode)
        {
            Initialize();

            // Inputs are uppercased because keys are stored uppercased. For example, "us" and
            // "lab7" match a row stored as "US" and "LAB7".
            CALNEVIO_CountryCode = CALNEVIO_CountryCode.NullSafeUpperInvariant();
            CALNEVIO_LabCode = CALNEVIO_LabCode.NullSafeUpperInvariant();

            // Both levels are checked before indexing, so a known country with an unknown lab
            // falls through to the default rather than throwing.
            if (s_facilityCodeDictionary.ContainsKey(CALNEVIO_CountryCode) && s_facilityCodeDictionary[CALNEVIO_CountryCode].ContainsKey(CALNEVIO_LabCode))
            {
                return s_facilityCodeDictionary[CALNEVIO_CountryCode][CALNEVIO_LabCode];
            }
            return DefaultDalmeRixCode;
        }

        /// <summary>
        /// Builds the whole nested table in one pass over the forward-lookup table. It throws if
        /// the database file is missing.
        /// </summary>
        private static Dictionary<string, Dictionary<string, long>> GenerateFacilityCodeDictionary()
        {
            const string L_ErrorMissingResource = "Missing DalmeRix resource.";
            string L_SourcePath                 = Globals.s_applicationCodePath + CodeLookup.CodesDatabase;

            if (File.Exists(L_SourcePath))
            {
                Dictionary<string, Dictionary<string, long>> L_FacilityCodeDictionary = new Dictionary<string, Dictionary<string, long>>();

                using (SQLiteConnection L_Con = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(L_SourcePath, true)))
                {
                    string L_ConRead            = string.Format("SELECT [{0}], [{1}], [{2}] FROM [{3}]",
                                                                        DalmeRix_Columns.CALNEVIO_Country, DalmeRix_Columns.CALNEVIO_Code, // Dictionary Key
                                                                        DalmeRix_Columns.DalmeRix_Code, FacilitiesTableForwardLookup); // Dictionary Value

                    using (SQLiteCommand L_Cmd  = new SQLiteCommand(L_ConRead, L_Con))
                    {
                        L_Cmd.Connection.Open();
                        using (SQLiteDataReader L_Read = L_Cmd.ExecuteReader())
                        {
                            while (L_Read.Read())
                            {
                                // Keys are uppercased here so lookups do not depend on the case of
                                // the stored data.
                                string L_CALNEVIO_Country = L_Read[DalmeRix_Columns.CALNEVIO_Country].NullSafeString().ToUpperInvariant();
                                string L_CALNEVIO_Code    = L_Read[DalmeRix_Columns.CALNEVIO_Code].NullSafeString().ToUpperInvariant();
                                long L_DalmeRixCode   = L_Read[DalmeRix_Columns.DalmeRix_Code].NullSafeLong(0L);

                                // Within one country, the first row for a given lab code wins and
                                // later duplicates are ignored.
                                if (L_FacilityCodeDictionary.ContainsKey(L_CALNEVIO_Country))
                                {
                                    if (!L_FacilityCodeDictionary[L_CALNEVIO_Country].ContainsKey(L_CALNEVIO_Code))
                                    {
                                        L_FacilityCodeDictionary[L_CALNEVIO_Country].Add(L_CALNEVIO_Code, L_DalmeRixCode);
                                    }
                                }
                                else
                                {
                                    // The first row for a new country creates its inner map and
                                    // stores that row straight away.
                                    L_FacilityCodeDictionary.Add(L_CALNEVIO_Country, new Dictionary<string, long>());
                                    L_FacilityCodeDictionary[L_CALNEVIO_Country].Add(L_CALNEVIO_Code, L_DalmeRixCode);
                                }
                            }
                        }
                    }
                }
                return L_FacilityCodeDictionary;
            }
            throw new Exception(L_ErrorMissingResource);
        }
        #endregion
    }
}
