/*
 * The laboratory's species-specific breakpoint tables as the breakpoint screens use them: the
 * rows of one guideline and test, and turning a value typed into an R, I or S column into the
 * low/high pair that DisplayBreakpoints shows again.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {
        /// <summary>
        /// The breakpoint rows of Globals.s_speciesSpecificBreakpointLookup for one guideline key (e.g.
        /// CLSI25) and test code (e.g. AMP_ND10), ordered by organism code, host and site of infection.
        /// </summary>
        public static List<DataRow> GetSortedBreakpointList(string guidelineKey, string testCode)
        {
            return Globals.s_speciesSpecificBreakpointLookup[guidelineKey][testCode]
                .OrderBy(row => DatabaseHelper.NullSafeString(row[CodeLookup.BreakpointColumns.OrganismCode]))
                .ThenBy(row => DatabaseHelper.NullSafeString(row[CodeLookup.BreakpointColumns.Host]))
                .ThenBy(row => DatabaseHelper.NullSafeString(row[CodeLookup.BreakpointColumns.SiteOfInfection]))
                .ToList();
        }

        /// <summary>
        /// Takes the value typed into the column named by TheColumn into the low/high pair, the reverse of
        /// DisplayBreakpoints. Disk: R r gives low r + 1, S s gives high s - 1, I "a-b" (or "a") gives low a
        /// and high b (or a); an empty or zero R or S gives 0. MIC: S gives low, R gives high, as typed. A comma
        /// is read as the decimal point, so "0,5" gives 0.5.
        /// </summary>
        public static void CheckBreakpoints(Drug.TestCodes ZoneMicFlag, ref string TheColumn, ref string TheValue,
            ref float LowBreakPoint, ref float HighBreakPoint)
        {
            string text = (TheValue ?? string.Empty).Trim().Replace(',', '.');
            float value = (float)Conversion.Val(text);
            if (ZoneMicFlag == Drug.TestCodes.DiskDiffusion)
            {
                switch (TheColumn)
                {
                    case "R":
                        LowBreakPoint = value > 0f ? value + 1f : 0f;
                        break;
                    case "S":
                        HighBreakPoint = value > 0f ? value - 1f : 0f;
                        break;
                    case "I":
                        string[] range = text.Split('-');
                        LowBreakPoint = (float)Conversion.Val(range[0]);
                        HighBreakPoint = range.Length > 1 ? (float)Conversion.Val(range[1]) : LowBreakPoint;
                        break;
                }
            }
            else if (TheColumn == "S")
            {
                LowBreakPoint = value;
            }
            else if (TheColumn == "R")
            {
                HighBreakPoint = value;
            }
        }
    }
}
