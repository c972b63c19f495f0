// Stand-in for the product maker's AMR interpretation engine (not to be had): interprets a result against a breakpoint.
using System.Globalization;
using System.Text.RegularExpressions;
using static AMR_Engine.Constants.InterpretationCodes;

namespace AMR_Engine
{
    public static class InterpretationLibrary
    {
        /// <summary>A numeric test result: an optional sign (&lt;, &lt;=, =, &gt;=, &gt;) and a number, e.g. "&lt;=0.5", "22".</summary>
        public static Regex NumericAntibioticResultRegex { get; } = new Regex(@"^\s*(<=|>=|<|>|=)?\s*(\d+(?:\.\d*)?|\.\d+)\s*$");

        /// <summary>
        /// Interprets an MIC (mg/L, with its sign) or a disk zone (mm) against one breakpoint:
        /// S, I or SDD, R (NS where the breakpoint gives only S), WT or NWT for an ECOFF, R for an
        /// intrinsic resistance. A sign that leaves the category open gives the category the sign points
        /// to with "?" (e.g. "&lt;=4" against S &lt;= 2 is "S?"). An empty result gives "", a non-numeric
        /// result or a missing breakpoint "?".
        /// </summary>
        public static string Interpret(Breakpoint breakpoint, string result)
        {
            if (string.IsNullOrWhiteSpace(result)) return string.Empty;
            var match = NumericAntibioticResultRegex.Match(result);
            if (breakpoint == null || !match.Success) return QuestionMark;
            if (breakpoint.BREAKPOINT_TYPE == "Intrinsic") return Resistant;

            bool ecoff = breakpoint.BREAKPOINT_TYPE == "ECOFF";
            decimal s = ecoff ? breakpoint.ECV_ECOFF : breakpoint.S;
            decimal r = ecoff ? 0 : breakpoint.R;
            if (s == 0) return QuestionMark;

            string sign = match.Groups[1].Value;
            decimal value = decimal.Parse(match.Groups[2].Value, CultureInfo.InvariantCulture);

            // Work on a scale where a lower value is more susceptible: zones are turned round.
            if (breakpoint.TEST_METHOD == "DISK")
            {
                value = -value; s = -s; r = -r;
                sign = sign.Replace('<', '#').Replace('>', '<').Replace('#', '>');
            }

            string bottom = ecoff ? WildType : Susceptible;
            string top = ecoff ? NonWildType : r == 0 ? NonSusceptible : Resistant;
            string middle = breakpoint.SDD.Length > 0 ? SusceptibleDoseDependent : breakpoint.I.Length > 0 ? Intermediate : null;

            // Category of a value, and of the values just above it.
            string Category(decimal v) => v <= s ? bottom : r != 0 && v < r && middle != null ? middle : top;
            string Above(decimal v) => v < s ? bottom : r != 0 && v < r && middle != null ? middle : top;

            switch (sign)
            {
                case "<=":
                case "<": return value <= s ? bottom : bottom + QuestionMark;
                case ">=": return Category(value) == top ? top : top + QuestionMark;
                case ">": return Above(value) == top ? top : top + QuestionMark;
                default: return Category(value);
            }
        }
    }
}
