using System.Data.SQLite;
using System.Security.Cryptography;
using static TorroTec.DatabaseHelper;

namespace TorroTec.DalmeRix_To_CALNEVIO
{
    /// <summary>
    /// Table names in the codes database; each table maps a numeric source code to a CALNEVIO value.
    /// </summary>
    public class DalmeRix_ReverseLookupTables
    {
        // From old SQLite database
        public const string Antibiotics =           "Antibiotics_ReverseLookup";
        public const string Departments =           "Departments_ReverseLookup";
        public const string Organisms =             "Organisms_ReverseLookup";
        public const string Specimens =             "Specimens_ReverseLookup";
        public const string Facilities =            "Facilities_ReverseLookup";
    }
}
