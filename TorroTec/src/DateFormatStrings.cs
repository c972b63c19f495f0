using System.Data;

namespace TorroTec
{
    /// <summary>
    /// Date format strings shared by the programs.
    /// </summary>
    public static class DateFormatStrings
    {
        /// <summary>
        /// Dates kept in macro and configuration files; always written and read with the invariant culture.
        /// </summary>
        public const string MacroDateFormat = "yyyy-MM-dd";

        public const string YearMonthDayFormat = "yyyy-MM-dd";

        public const string ThreeLetterMonth = "d-MMM-yyyy";

        public const string g_DefaultDateFormatText = "dd/MM/yyyy";

        public const string DisplayColumnName = "Display";

        public const string ValueColumnName = "Value";

        /// <summary>
        /// The date display formats the user may choose, as a two-column table (display text, format).
        /// The formats carry a two-digit year ("yy"), which the four-digit-year option widens.
        /// </summary>
        public static DataTable CALNEVIO_AvailableDateFormats()
        {
            var table = new DataTable();
            table.Columns.Add(DisplayColumnName, typeof(string));
            table.Columns.Add(ValueColumnName, typeof(string));
            foreach (string format in new[] { "dd/MM/yy", "MM/dd/yy", "yy/MM/dd", "dd.MM.yy", "dd-MM-yy", "yy-MM-dd", "d-MMM-yy" })
            {
                table.Rows.Add(format.ToUpperInvariant(), format);
            }
            return table;
        }
    }
}
