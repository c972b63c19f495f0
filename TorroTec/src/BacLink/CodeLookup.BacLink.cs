using System;
using System.Collections.Generic;

namespace TorroTec
{
    /// <summary>
    /// The code lookups BacLink's conversion uses to find a laboratory's local code in its code
    /// dictionaries (DictionaryInfoEntry arrays, read from index 1 upward).
    /// </summary>
    public static partial class CodeLookup
    {
        // One lookup per dictionary kind, built on the first Map call and kept until Reset.
        private static readonly Dictionary<string, Dictionary<string, int>> s_localLookups = new Dictionary<string, Dictionary<string, int>>();

        /// <summary>Forgets the lookups built from the dictionaries of an earlier conversion.</summary>
        public static void Reset()
        {
            s_localLookups.Clear();
        }

        /// <summary>
        /// The form in which a local code is matched: trimmed; for organisms, the code inside
        /// square brackets where there is one (e.g. "Escherichia coli [eco]" gives "eco").
        /// </summary>
        public static string FormatCode(string theCode, bool isOrganism)
        {
            string code = (theCode ?? string.Empty).Trim();
            if (isOrganism)
            {
                int open = code.IndexOf('[');
                int close = open >= 0 ? code.IndexOf(']', open + 1) : -1;
                if (close > open + 1)
                {
                    code = code.Substring(open + 1, close - open - 1).Trim();
                }
            }
            return code;
        }

        /// <summary>
        /// Maps each formatted local code of the dictionary to its index (case ignored); where a
        /// code stands twice, the first entry wins.
        /// </summary>
        public static Dictionary<string, int> GenerateLookupDictionary(ref DictionaryInfoEntry[] theDictionaryCodes, bool isOrganism)
        {
            var lookup = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase);
            if (theDictionaryCodes == null)
            {
                return lookup;
            }
            for (int i = 1; i < theDictionaryCodes.Length; i++)
            {
                string code = FormatCode(theDictionaryCodes[i].DictLocalCode, isOrganism);
                if (code.Length > 0 && !lookup.ContainsKey(code))
                {
                    lookup.Add(code, i);
                }
            }
            return lookup;
        }

        public static int MapWard(string theCode, ref DictionaryInfoEntry[] theDictionaryCodes)
        {
            return MapCode("WARD", theCode, ref theDictionaryCodes, false);
        }

        public static int MapOrganism(string theCode, ref DictionaryInfoEntry[] theDictionaryCodes)
        {
            return MapCode("ORGANISM", theCode, ref theDictionaryCodes, true);
        }

        public static int MapAntibiotic(string theCode, ref DictionaryInfoEntry[] theDictionaryCodes)
        {
            return MapCode("ANTIBIOTIC", theCode, ref theDictionaryCodes, false);
        }

        public static int MapSpecType(string theCode, ref DictionaryInfoEntry[] theDictionaryCodes)
        {
            return MapCode("SPEC_TYPE", theCode, ref theDictionaryCodes, false);
        }

        /// <summary>The index of the code in the dictionary, or -1.</summary>
        private static int MapCode(string kind, string theCode, ref DictionaryInfoEntry[] theDictionaryCodes, bool isOrganism)
        {
            Dictionary<string, int> lookup;
            if (!s_localLookups.TryGetValue(kind, out lookup))
            {
                lookup = GenerateLookupDictionary(ref theDictionaryCodes, isOrganism);
                s_localLookups[kind] = lookup;
            }
            int index;
            return lookup.TryGetValue(theCode ?? string.Empty, out index) ? index : -1;
        }
    }
}
