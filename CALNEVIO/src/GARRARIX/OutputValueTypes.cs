/*
 * Converts values into output strings that use a comma as the decimal separator, at most four
 * decimal places, and "1"/"0" for booleans. QuantityValue parses plain integers, plain decimals,
 * and values prefixed with "<=" or ">", and returns an empty string for anything it cannot
 * convert.
 */
namespace CALNEVIO.GARRARIX
{
    using System;
    using System.Text.RegularExpressions;
    using System.Globalization;
    using TorroTec;

    internal class OutputValueTypes
    {
        private static readonly NumberFormatInfo s_formatProvider = new NumberFormatInfo() { NumberDecimalSeparator = "," };
        /// <summary>
        /// The format keeps up to four decimals and drops trailing zeros, so 2.50m becomes "2,5"
        /// and an integer prints with no separators.
        /// </summary>
        private const string NumericFormatString = "0.####";
        private static readonly Regex s_integerRegex = new Regex(@"^\d+$", RegexOptions.Compiled | RegexOptions.CultureInvariant);
        private static readonly Regex s_decimalRegex = new Regex(@"^\d+\.\d+$", RegexOptions.Compiled | RegexOptions.CultureInvariant);
        private const char TrueValue = '1';
        private const char FalseValue = '0';

        public static string IntegerValue(int value) => value.ToString(NumericFormatString, s_formatProvider);

        public static string DecimalValue(decimal value) => value.ToString(NumericFormatString, s_formatProvider);

        public static string QuantityValue(string value)
        {
            if (string.IsNullOrWhiteSpace(value))
                return string.Empty;

            // A sign or any other character sends the value to the last branch. If conversion
            // fails in either of the first two branches, the method falls through to the empty
            // result.
            if (s_integerRegex.IsMatch(value))
            {
                int converted = 0;
                if (NumericExtensions.TryToInvariantInt(value, ref converted))
                    return IntegerValue(converted);
            }
            else if (s_decimalRegex.IsMatch(value))
            {
                decimal converted = 0.0m;
                if (NumericExtensions.TryToInvariantDecimal(value, ref converted))
                    return DecimalValue(converted);
            }
            else
            {
                decimal converted = 0.0m;
                // Both prefixes are removed wherever they occur, and only results above zero are
                // kept, so "<=0" returns empty.
                string cleaned = value.Replace("<=", string.Empty).Replace(">", string.Empty);
                if (NumericExtensions.TryToInvariantDecimal(cleaned, ref converted) && converted > 0.0m)
                {
                    if (value.StartsWith(">"))
                    {
                        string convertedString = converted.ToInvariant(NumericFormatString);
                        // The increment is one unit past the last shown decimal place. For
                        // example, ">2" gives 0.1 and returns "2,1", while ">0.25" has two
                        // decimals, gives 0.001 and returns "0,251".
                        int decimalOffset = 1;
                        if (convertedString.Contains(CultureInfo.InvariantCulture.NumberFormat.NumberDecimalSeparator))
                            decimalOffset += convertedString.Remove(0, convertedString.IndexOf(CultureInfo.InvariantCulture.NumberFormat.NumberDecimalSeparator) + 1).Length;
                        decimal increment = Convert.ToDecimal(Math.Pow(10, -decimalOffset));
                        return DecimalValue(converted + increment);
                    }
                    else
                    {
                        // A "<=" value is output as its bound, so "<=0.5" becomes "0,5".
                        return DecimalValue(converted);
                    }
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// DateTime.MinValue counts as no date and returns an empty string.
        /// </summary>
        public static string DateValue(DateTime value) => (value.NullSafeDate() == DateTime.MinValue) ? string.Empty : value.ToInvarientString(Constants.DateFormatString);

        public static string BooleanValue(bool value) => (value) ? TrueValue.ToString() : FalseValue.ToString();
    }
}
