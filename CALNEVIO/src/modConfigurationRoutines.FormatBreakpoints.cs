/*
 * The breakpoints of one drug as one line of text, for the antibiotic lists, the analysis
 * headings and the data entry screen.
 */
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    static partial class modConfigurationRoutines
    {
        /// <summary>
        /// The breakpoints of one drug as one line of text for lists and reports, from the texts that
        /// DisplayBreakpoints shows: disk "R<=13, I=14-16, S>=17", MIC "S<=8, R>=32", blank parts left out;
        /// with an SDD range the middle part is SDD instead of I. ECOFF breakpoints give the wild-type
        /// limit: disk "WT>=" high + 1, MIC "WT<=" low.
        /// </summary>
        public static string FormatBreakpoints(float LowBreakPoint, float HighBreakPoint, Drug.TestCodes ZoneMicFlag, string BreakpointType, bool HasSDD)
        {
            bool disk = ZoneMicFlag == Drug.TestCodes.DiskDiffusion;
            if (BreakpointType == "ECOFF")
                return disk ? "WT>=" + (HighBreakPoint + 1f) : "WT<=" + LowBreakPoint;

            string rText = string.Empty, iText = string.Empty, sText = string.Empty;
            DisplayBreakpoints(ZoneMicFlag, ref LowBreakPoint, ref HighBreakPoint, ref rText, ref iText, ref sText);
            var parts = disk
                ? new[] { rText.Length > 0 ? "R<=" + rText : "", iText.Length > 0 ? (HasSDD ? "SDD=" : "I=") + iText : "", sText.Length > 0 ? "S>=" + sText : "" }
                : new[] { sText.Length > 0 ? "S<=" + sText : "", rText.Length > 0 ? "R>=" + rText : "" };
            return string.Join(", ", parts.Where(part => part.Length > 0));
        }
    }
}
