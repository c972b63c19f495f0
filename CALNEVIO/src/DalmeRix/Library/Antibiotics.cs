/*
 * Maps codes to DalmeRix antibiotic codes through a table that DalmeRixDictionary loads on first
 * use and that then stays in a static dictionary for the rest of the process.
 */
using System.Collections.Generic;

namespace CALNEVIO.DalmeRix.Library
{
    internal class Antibiotics
    {
        private static Dictionary<string, long> s_antibioticDictionary;

        public const int DefaultDalmeRixCode = -1;
        private const string AntibioticsTableName = "Antibiotics_ForwardLookup";

        static private void Initialize()
        {
            if (s_antibioticDictionary == null)
            {
                s_antibioticDictionary = GenerateAntibioticDictionary();
            }
        }

        public static long MapAntibioticCode(string CALNEVIO_Code)
        {
            Initialize();
            // The lookup is exact and case-sensitive. Any code not in the table gives
            // DefaultDalmeRixCode (-1), which callers treat as an antibiotic that is not exported.
            if (s_antibioticDictionary.ContainsKey(CALNEVIO_Code))
            {
                return s_antibioticDictionary[CALNEVIO_Code];
            }
            return DefaultDalmeRixCode;
        }

        private static Dictionary<string, long> GenerateAntibioticDictionary()
        {
            return DalmeRixDictionary.Load(AntibioticsTableName);
        }
    }
}
