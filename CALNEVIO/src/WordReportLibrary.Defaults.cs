/*
 * Sizes and formats shared by the Word reports: the graph sizes in pixels (two default graphs
 * side by side, or one wide graph, fit the 6.5 inch text width at 96 dpi), the column cap of a
 * Word table, the cover page date format, the value formatting of table cells, the trimming of
 * sparse leading and trailing columns, and the check that the data fields a section needs are
 * configured.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using TorroTec;

namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        public const int DefaultGraphHeight = 300;
        public const int DefaultGraphWidth = 300;
        public const int WideGraphWidth = 600;
        public const float DefaultGraphTitleFontSize = 10f;

        /// <summary>
        /// Word does not allow more columns in a table.
        /// </summary>
        protected const int MaximumWordTableColumns = 63;

        /// <summary>
        /// The long date pattern of the current culture.
        /// </summary>
        protected const string LongDateFormat = "D";

        private static uint s_nextDrawingDocPrId = 1U;

        /// <summary>
        /// A blank value of a left-justified (text) column becomes "(Blank)" unless substitution is
        /// suppressed; other blanks stay empty. A whole number gets thousands separators, and a
        /// zero is shown as an empty cell unless retained. Other values of left-justified columns
        /// and other values are returned as they are.
        /// </summary>
        protected internal static string FormatWordTableValue(string value, bool leftJustified, bool suppressBlankValueSubstitution, bool retainZeroIntegerValues = false)
        {
            if (string.IsNullOrWhiteSpace(value))
                return leftJustified && !suppressBlankValueSubstitution ? string.Format("({0})", TorroTec.TorroTec_Resources.Resources.Blank) : string.Empty;
            if (leftJustified)
                return value;
            if (long.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out long number))
            {
                if (number == 0L && !retainZeroIntegerValues)
                    return string.Empty;
                return number.ToString("#,##0");
            }
            return value;
        }

        /// <summary>
        /// The positions of the leading and trailing columns whose total is below the given
        /// fraction of the average column total. They are returned from last to first, so that
        /// removing them one after another from a list leaves the other positions valid.
        /// </summary>
        protected internal static List<int> TrimColumns(List<long> columnTotals, double minimumFractionOfAverage)
        {
            var removeColumns = new List<int>();
            if (columnTotals.Count == 0)
                return removeColumns;
            double threshold = columnTotals.Average() * minimumFractionOfAverage;
            int first = 0;
            while (first < columnTotals.Count && columnTotals[first] < threshold)
                first++;
            int last = columnTotals.Count - 1;
            while (last >= first && columnTotals[last] < threshold)
                last--;
            for (int column = columnTotals.Count - 1; column >= 0; column--)
            {
                if (column < first || column > last)
                    removeColumns.Add(column);
            }
            return removeColumns;
        }

        /// <summary>
        /// True when every named data field is among the laboratory's data fields.
        /// </summary>
        protected internal static bool MinimumFieldsPresent(WordprocessingDocument wordDoc, params string[] fieldNames)
        {
            DataField[] labDataFields = Globals.s_labDataFields ?? Array.Empty<DataField>();
            return fieldNames.All(fieldName => labDataFields.Any(field => string.Equals(field.dbName, fieldName, StringComparison.OrdinalIgnoreCase)));
        }
    }
}
