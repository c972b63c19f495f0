/*
 * Culture-invariant conversions between numbers and text, so the period is the decimal separator
 * whatever the user's locale, plus a standard deviation over long values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace TorroTec
{
    public static class NumericExtensions
    {
        public static string ToInvariant(this int n)
        {
            return n.ToString(CultureInfo.InvariantCulture);
        }

        public static string ToInvariant(this long n)
        {
            return n.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The Parse methods throw FormatException on bad text and ArgumentNullException on null.
        /// </summary>
        public static int ToInvariantInt(this string n)
        {
            return int.Parse(n, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// ref rather than out means the caller must initialise result; on failure TryParse still
        /// overwrites it with zero.
        /// </summary>
        public static bool TryToInvariantInt(this string n, ref int result)
        {
            return int.TryParse(n, NumberStyles.Integer, CultureInfo.InvariantCulture, out result);
        }

        public static long ToInvariantLong(this string n)
        {
            return long.Parse(n, CultureInfo.InvariantCulture);
        }

        public static bool TryToInvariantLong(this string n, ref long result)
        {
            return long.TryParse(n, NumberStyles.Integer, CultureInfo.InvariantCulture, out result);
        }

        public static string ToInvariant(this float n)
        {
            return n.ToString(CultureInfo.InvariantCulture);
        }

        public static float ToInvariantSingle(this string n)
        {
            return float.Parse(n, CultureInfo.InvariantCulture);
        }

        public static bool TryToInvariantSingle(this string n, ref float result)
        {
            // NumberStyles.Number accepts thousands separators and a leading or trailing sign but
            // not exponents, so "1,234.5" parses and "1e3" does not.
            return float.TryParse(n, NumberStyles.Number, CultureInfo.InvariantCulture, out result);
        }

        public static string ToInvariant(this double n, string formatString = "")
        {
            if (string.IsNullOrEmpty(formatString))
            {
                return n.ToString(CultureInfo.InvariantCulture);
            }

            return n.ToString(formatString, CultureInfo.InvariantCulture);
        }

        public static double ToInvariantDouble(this string n)
        {
            return double.Parse(n, CultureInfo.InvariantCulture);
        }

        public static string ToInvariant(this decimal n, string formatString = "")
        {
            if (string.IsNullOrEmpty(formatString))
            {
                return n.ToString(CultureInfo.InvariantCulture);
            }

            return n.ToString(formatString, CultureInfo.InvariantCulture);
        }

        public static decimal ToInvariantDecimal(this string n)
        {
            return decimal.Parse(n, CultureInfo.InvariantCulture);
        }

        public static bool TryToInvariantDecimal(this string n, ref decimal result)
        {
            return decimal.TryParse(n, NumberStyles.Number, CultureInfo.InvariantCulture, out result);
        }

        public static double StandardDeviation(this IEnumerable<long> values, bool samplePopulation)
        {
            // The sequence is enumerated three times, so a lazy query runs three times.
            long count = values.LongCount();
            if (count > 0)
            {
                // Sample mode divides by n − 1, except for a single value, where it divides by 1
                // and returns 0. An empty sequence returns 0.
                if (samplePopulation && count > 1)
                {
                    count--;
                }

                double mean = values.Average();
                // For example, 2, 4, 4, 4, 5, 5, 7, 9 has mean 5 and squared deviations summing to
                // 32, so population gives √(32/8) = 2 and sample gives √(32/7) ≈ 2.14.
                return Math.Sqrt(values.Sum(rc => (rc - mean) * (rc - mean)) / count);
            }

            return 0d;
        }
    }
}
