/*
 * Looks up a specimen type code in the laboratory's specimen list, and sorts the 1-based string
 * arrays the analyses build.
 */
using System.Linq;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        /// <summary>
        /// Finds TheSpecimenCode in Globals.s_specimens (ignoring case) and returns its name and its
        /// specimen type number. A code not in the list gives the code itself as the name and no number.
        /// </summary>
        public static void MatchSpecTypeCode(string TheSpecimenCode, ref string TheSpecimenName, ref string TheSpecimenTypeNumber)
        {
            TheSpecimenName = TheSpecimenCode;
            TheSpecimenTypeNumber = string.Empty;
            if (Globals.s_specimens == null)
                return;

            for (int i = 1; i <= Information.UBound(Globals.s_specimens, 1); i++)
            {
                if (string.Equals(Globals.s_specimens[i].SpecimenCode, TheSpecimenCode, System.StringComparison.OrdinalIgnoreCase))
                {
                    TheSpecimenName = Globals.s_specimens[i].SpecimenName;
                    TheSpecimenTypeNumber = Globals.s_specimens[i].SpecimenTypeNumber;
                    return;
                }
            }
        }

        /// <summary>A copy of a 1-based array with slot 0 kept and slots 1 to the end in sorted order.</summary>
        public static string[] SortOneBasedStringArray(string[] TheArray)
        {
            return TheArray.Take(1).Concat(TheArray.Skip(1).OrderBy(item => item)).ToArray();
        }
    }
}
