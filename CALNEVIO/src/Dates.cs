/*
 * Builds a table of thirteen month-name pairs, each a full name and a short name. Index 0 holds
 * the "Unknown" entry and indexes 1–12 hold the months, so an index equals its month number.
 */
using System;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal class Dates
    {
        public static Tuple<string, string>[]  MonthNamesIncludingUnknown()
        {
            var months = new Tuple<string, string>[13];
            months[0] = new Tuple<string, string>(TorroTec.TorroTec_Resources.Resources.Unknown, 
                                                    Strings.Left(TorroTec.TorroTec_Resources.Resources.Unknown, 3));
            for (int i = 1; i <= 12; i++)
            {
                // Only the month of this date is used; the fixed year and day do not affect the
                // names.
                var thisMonth = new System.DateTime(2018, i, 1);
                // Both names follow the current culture's formatting. Dots are removed from the
                // short name, so an abbreviation written with a trailing dot is stored without it.
                months[i] = new Tuple<string, string>(thisMonth.ToString("MMMM"), thisMonth.ToString("MMM").Replace(".", string.Empty));
            }

            return months;
        }
    }
}
