/*
 * Holds the fixed settings the AMRIS export shares: lookup database and macro file names, date and
 * delimiter formats, a field width, export and result kinds, and the organism code lists that pick
 * which isolates each export type includes.
 */
namespace CALNEVIO.AMRIS
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Text.RegularExpressions;

    public class Constants
    {
        public enum ExportTypes
        {
            Human,
            Animal,
            Environmental
        }

        public enum ReturnCodes
        {
            Success,
            NoIsolatesFound,
            UnableToGenerateOutputFile
        }

        #region Properties - Internal

        internal static string AMRIS_CodeDatabase { get; private set; } = "AMRIS.sqlite";
        internal static string AMRIS_MacroName_Measurements { get; private set; } = "AMRIS-Measurements.mcr";
        internal static string AMRIS_MacroName_Interpretations { get; private set; } = "AMRIS-Interpretations.mcr";
        internal static string DateFormatString { get; private set; } = "yyyy-MM-dd";
        /// <summary>
        /// The single tab character that separates columns in the output.
        /// </summary>
        internal static char Delimiter { get; private set; } = "\t".First();
        internal static string AMRIS_Origin_MacroKey { get; private set; } = "//AMRIS origin filter";
        /// <summary>
        /// Matches a whole value of digits followed by one unit letter d, w, m or y, ignoring case:
        /// "12m" and "3Y" match, "12 m" and "m12" do not.
        /// </summary>
        internal static Regex AgeRegex { get; private set; } = new Regex(@"^\d+(d|w|m|y)$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
        internal static int TwelveCharacterField { get; private set; } = 12;
        internal static string UnknownCode { get; private set; } = "Unknown";

        #endregion Properties - Internal

        #region Properties - Public

        public static List<string> HumanOrganismList { get; private set; } = new List<string>() { "AC-", "ECO", "HIN", "kpn", "ngo", "pae", "SAL", "SHI", "sau", "spn", "CAN", "cnp", "clu", "cgu", "cps", "kma", "ckr", "tca" };
        /// <summary>
        /// A single "ALL" entry rather than a set of organism codes.
        /// </summary>
        public static List<string> AnimalOrganismList { get; private set; } = new List<string>() { "ALL" };
        /// <summary>
        /// The same ten codes that open the human list, without the eight that follow them there.
        /// </summary>
        public static List<string> EnvironmentalOrganismList { get; private set; } = new List<string>() { "AC-", "ECO", "HIN", "kpn", "ngo", "pae", "SAL", "SHI", "sau", "spn" };

        #endregion Properties - Public

    }
}
