/*
 * Converts dates for database storage and invariant text, shifts them by whole days, and coarsens
 * birth dates to January 1 under an age ceiling. DateTime.MinValue serves as the unset value: it
 * maps to DBNull and passes through a shift unchanged.
 */
using System;
using System.Globalization;

namespace TorroTec
{
    public static class DateTimeExtensions
    {
        public static int MaxHipaaAge { get; private set; } = 90;
        public static int MaxCapturaAge { get; private set; } = 70;
        public const string SaTScanTimeFormat = "yyyy/M/d";

        public static Object ConvertToDatabaseDate(this DateTime d)
        {
            if (d == DateTime.MinValue)
            {
                return DBNull.Value;
            }

            return d.RemoveDateTimeStyle();
        }

        // DateTime.Parse overrides any existing culture or style settings on the represented DateTime.
        public static DateTime RemoveDateTimeStyle(this DateTime d)
        {
            // The round trip keeps only what the current culture's default format prints, so
            // fractions of a second are dropped and Kind comes back Unspecified.
            return DateTime.Parse(d.ToString(), provider: null, styles: DateTimeStyles.None);
        }

        public static string ToInvarientString(this DateTime d, string format)
        {
            return d.ToString(format, CultureInfo.InvariantCulture);
        }

        public static string ToSaTScanString(this DateTime d)
        {
            return d.ToInvarientString(SaTScanTimeFormat);
        }

        public static DateTime ToHipaaDate(this DateTime d, DateTime AgeAsOfDate)
        {
            return d.CapAge(ageAsOfDate: AgeAsOfDate, maximumAge: MaxHipaaAge);
        }

        public static DateTime ToCapturaDate(this DateTime d, DateTime AgeAsOfDate)
        {
            return d.CapAge(ageAsOfDate: AgeAsOfDate, maximumAge: MaxCapturaAge);
        }

        /// <summary>
        /// Keeps only the birth year. When the span from that year's January 1 exceeds maximumAge
        /// years, it returns January 1 of the as-of year minus maximumAge. For example, a birth 100
        /// years back with maximumAge 90 exceeds 90 × 365.2422 ≈ 32,872 days.
        /// </summary>
        private static DateTime CapAge(this DateTime dob, DateTime ageAsOfDate, int maximumAge)
        {
            DateTime AgeCapDate = new DateTime(dob.Year, 1, 1);
            // An unset as-of date, or one earlier than the birth date, falls back to now.
            if (ageAsOfDate == DateTime.MinValue || dob > ageAsOfDate)
            {
                ageAsOfDate = DateTime.Now;
            }
            double TotalDays = ageAsOfDate.Subtract(AgeCapDate).TotalDays;
            if (TotalDays > maximumAge * 365.2422)
            {
                AgeCapDate = ageAsOfDate.AddYears(-maximumAge);
                AgeCapDate = new DateTime(AgeCapDate.Year, 1, 1);
            }
            return AgeCapDate;
        }

        public static DateTime ApplyDateShift(this DateTime d, bool addOrSubtractDays, bool addDays, int numberOfDays)
        {
            if (d == DateTime.MinValue)
            {
                return DateTime.MinValue;
            }
            if (addOrSubtractDays)
            {
                // For example, 5 days with addDays false becomes −5.
                if (!addDays)
                    numberOfDays *= -1;
                return d.AddDays(numberOfDays);
            }
            return d;
        }
    }
}
