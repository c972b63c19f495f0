/*
 * Maps department codes to DalmeRix department codes with a case-insensitive lookup over a table
 * loaded once, on first use, into a static dictionary.
 */
using System.Collections.Generic;

using TorroTec;

namespace CALNEVIO.DalmeRix.Library
{
    internal class Departments
    {
        private static Dictionary<string, long> s_departmentDictionary;

        public const long DefaultDalmeRixCode = -1;
        private const string UnknownCALNEVIODepartment = "unk";

        private const string DepartmentTableName = "Departments_ForwardLookup";

        static private void Initialize()
        {
            if (s_departmentDictionary == null)
            {
                s_departmentDictionary = GenerateDepartmentDictionary();
            }
        }

        public static long MapDepartment(string CALNEVIO_Code)
        {
            Initialize();
            // The code is lowercased to match the lowercased keys. A code that is not in the table
            // maps to whatever the 'unk' entry holds, so callers see DefaultDalmeRixCode only if
            // that entry is -1.
            CALNEVIO_Code = CALNEVIO_Code.NullSafeLowerInvariant();
            if (s_departmentDictionary.ContainsKey(CALNEVIO_Code))
            {
                return s_departmentDictionary[CALNEVIO_Code];
            }
            // The table must contain an 'unk' row. Without one, this indexer throws
            // KeyNotFoundException.
            return s_departmentDictionary[UnknownCALNEVIODepartment];
        }

        private static Dictionary<string, long> GenerateDepartmentDictionary()
        {
            // Keys are stored lowercased, as MapDepartment lowercases the code it looks up; for
            // codes that differ only in case the first row wins.
            Dictionary<string, long> departments = new Dictionary<string, long>();
            foreach (KeyValuePair<string, long> entry in DalmeRixDictionary.Load(DepartmentTableName))
            {
                string key = entry.Key.ToLowerInvariant();
                if (!departments.ContainsKey(key))
                {
                    departments.Add(key, entry.Value);
                }
            }
            return departments;
        }
    }
}
