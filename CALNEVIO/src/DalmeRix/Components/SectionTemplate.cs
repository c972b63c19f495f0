/*
 * Base for section types that each render their own text through ToString. It shares fixed padding
 * characters, an eight-character date format and a helper that forces any value to an exact field
 * width.
 */
using TorroTec;

namespace CALNEVIO.DalmeRix.Components
{
    public abstract class SectionTemplate
    {
        internal static Hashing DalmeRix_Hasher { get; private set; } = new Hashing(DateFormatString);
        protected const char PaddingCharacter       = ' ';
        protected const char PaddingZeroCharacter   = '0';
        protected const string DateFormatString     = "yyyyMMdd";
        protected const int DateStringLength        = 8; // Format is YMD with no spacers.

        public abstract override string ToString();

        /// <summary>
        /// Pads on the left or cuts from the right so the result is always exactly outputLength
        /// long. For example, "42" at width 5 gives "   42", and "ABCDEFG" at width 4 gives "ABCD".
        /// </summary>
        protected static string ClampString(string input, int outputLength, char paddingChar = PaddingCharacter)
        {
            if (string.IsNullOrEmpty(input)) { input = string.Empty; }

            if (input.Length < outputLength)
            {
                input = input.PadLeft(outputLength, paddingChar);
            }
            else if (input.Length > outputLength)
            {
                input = input.Substring(0, outputLength);
            }

            return input;
        }
    }
}
