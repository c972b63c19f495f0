using TorroTec;
using static CALNEVIO.GARRARIX.Constants;

namespace CALNEVIO.GARRARIX
{
    /// <summary>
    /// Public enums shared by the GARRARIX export and its callers.
    /// </summary>
    public class PublicConstants
    {
        /// <summary>
        /// GARRARIX Export types
        /// </summary>
        public enum ExportTypes
        {
            Human = 0,
            Animal
        }

        public enum ReturnCodes
        {
            Success = 0,
            OutputDirectoryDoesNotExist = 1,
            OutputDirectoryIsNotEmpty = 2,
            NoIsolatesFound = 3,
            UnableToGenerateOutputFiles = 4,
            /// <summary>
            /// 99 is kept apart from the ordinary failure codes.
            /// </summary>
            AnalysisCancelled = 99,
        }
    }

    internal class Constants
    {
        /// <summary>
        /// Format and delimiter settings used by every GARRARIX lookup file.
        /// </summary>
        public static string DateFormatString { get; private set; } = "yyyy-MM-dd";
        public static char FieldDelimiter { get; private set; } = ';';
        /// <summary>
        /// A backslash followed by a quote is the escape used for quotes inside fields.
        /// </summary>
        public static string QuoteEscapeSequence { get; private set; } = $"{TextConstants.Backslash}\"";

        public enum FieldLengths : int
        {
            One = 1,
            Two = 2,
            Three = 3,
            Ten = 10,
            Twenty = 20,
            Thirty = 30,
            Forty = 40,
            Fifty = 50,
            Eighty = 80,
            TwoFiftyFive = 255
        }
    }
}
