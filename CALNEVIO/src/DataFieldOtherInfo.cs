/*
 * What an output file or screen needs to know about a data field beyond its definition: whether it
 * is shown, printed and exported, its alignment and decimals, and the value being entered.
 */
using System;

namespace CALNEVIO
{
    internal struct DataFieldOtherInfo
    {
        public bool FieldFoundInFile;
        public string ColumnScreenStatus;
        public string ColumnPrintStatus;
        public string ColumnExportStatus;
        public string DataAlignment;
        public int DecimalPoint;
        public bool ExcludeEmptyColumn;
        public bool PadPrintField;
        public bool FetchCellStyle;
        public string CurrentText;
        public DateTime CurrentDate;
    }
}
