/*
 * Decides whether a culture is positive from its organism code by lowercasing the code and
 * checking it against a fixed set of codes that count as negative.
 */
using System.Collections.Generic;

using TorroTec;

namespace CALNEVIO.DalmeRix.Library
{
    internal class BacterialCultureResult
    {
        private static HashSet<string> s_negativeOrganisms;

        public static void Initialize()
        {
            if (s_negativeOrganisms == null)
            {
                s_negativeOrganisms = GenerateNegativeOrganisms();
            }
        }

        public static bool DetermineCultureResult(string organism)
        {
            Initialize();
            organism = organism.NullSafeLowerInvariant();
            // A null or empty organism counts as a negative culture. Any non-empty code not in the
            // set counts as positive, including a code the set has never heard of.
            if (string.IsNullOrEmpty(organism))
            {
                return false;
            }
            else
            {
                return !s_negativeOrganisms.Contains(organism);
            }
        }

        private static HashSet<string> GenerateNegativeOrganisms()
        {
            return new HashSet<string>
            {
                "xxx", "xaf", "xab", "xcd", "xca", "xch", "xep", "xfu", "xia", "xib","xic", "xiv", "xle", "xmr", "xmy", "xgo", "xgc", "xop", "xpa", "xpl", "xsa","xsg"
                , "xvr"
            };
        }
    }
}
