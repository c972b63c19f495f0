/*
 * Shared read-only values: a table, database file and field name, a comma delimiter, two text
 * length limits, digit strings, two organism codes, a date pattern and two string sets used for
 * membership checks.
 */
using System.Collections.Generic;

namespace CALNEVIO.CALTELIO
{
    public class Constants
    {
        internal static readonly string s_tableName = "EGASP_Data";
        internal static readonly string s_egaspCodeDatabase = "WHO-EGASP.sqlite";
        internal static readonly string s_codeFieldName = "CALNEVIO Code";
        internal static readonly string s_delimiter = ",";
        internal static readonly int s_textMaxLength20 = 20;
        internal static readonly int s_textMaxLength25 = 25;
        internal static readonly string s_zero = "0";
        internal static readonly string s_one = "1";
        internal static readonly string s_two = "2";
        internal static readonly string s_three = "3";
        internal static readonly string s_four = "4";
        internal static readonly string s_five = "5";
        internal static readonly string s_six = "6";
        internal static readonly string s_seven = "7";
        internal static readonly string s_eight = "8";
        internal static readonly string s_nine = "9";
        internal static readonly string s_nineNineNine = "999";
        internal static readonly string s_nineNineNineNine = "9999";
        /// <summary>
        /// Integer counterpart of s_nineNineNineNine, so the two must be changed together to stay
        /// equal.
        /// </summary>
        internal static readonly int s_nineNineNineNineInt = 9999;
        internal static readonly string s_ngoOrganismCode = "ngo";
        internal static readonly string s_xgoOrganismCode = "xgo";
        /// <summary>
        /// Static fields initialize in textual order, so this set must stay below s_zero and s_one;
        /// placed above them it would hold nulls.
        /// </summary>
        internal static readonly HashSet<string> s_zeroOrOne = new HashSet<string> { s_zero, s_one };
        /// <summary>
        /// Custom .NET format where MM means month, while mm would mean minutes.
        /// </summary>
        internal static readonly string s_dateFormatString = "yyyy-MM-dd";
        /// <summary>
        /// Entries are strings, so membership is exact text: "0.50" or "1.0" is not found, although
        /// equal in value to "0.5" and "1".
        /// </summary>
        internal static readonly HashSet<string> s_micValues = new HashSet<string>()
        {
            "0.001", "0.002", "0.004", "0.008", "0.016", "0.032", "0.064", "0.125",
            "0.25", "0.5", "1", "2", "4", "8", "16",
            "32", "64", "128", "256", "512", "1024",
        };
    } // class Constants
} // namespace CALNEVIO.CALTELIO
