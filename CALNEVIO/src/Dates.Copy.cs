/*
 * Builds month names for the current culture, with an Unknown entry at slot 0 so months 1 to 12
 * keep their numbers.
 */
using System;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal class Dates
    {
        public static Tuple<string, /*long*/string /*short*/>[] MonthNamesIncludingUnknown()
        {
            var ret = new Tuple<string, /*long*/string /*short*/>[13];
            ret[0] = new Tuple<string, /*long*/string /*short*/>(TorroTec.TorroTec_Resources.Resources.Unknown, Strings.Left(TorroTec.TorroTec_Resources.Resources.Unknown, 3));

            for (int m = 1; m <= 12; m++)
            {
                var d = new DateTime(2018, m, 1);
                // Any year works, as only the month is formatted; dots are removed so an
                // abbreviation like "janv." becomes "janv".
                ret[m] = new Tuple<string, string>(d.ToString("MMMM"), d.ToString("MMM").Replace(".", string.Empty));
            }
            return ret;
        }
    }
}
