using System;
using System.Data;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Members of ImportRoutines that only the VB module modImportRoutines held (its events and
    /// helpers), brought into the C# class its callers use.
    /// </summary>
    static partial class ImportRoutines
    {
        // Events of a conversion; the main window shows them in its progress and sample windows.
        public static event ConversionShowWaitCursorEventHandler ConversionShowWaitCursor;
        public static event ConversionInitialIsolateDisplayEventHandler ConversionInitialIsolateDisplay;
        public static event ConversionMessageEventHandler ConversionMessage;
        public static event ConversionProgressUpdateEventHandler ConversionProgressUpdate;
        public static event ConversionRowCountUpdateEventHandler ConversionRowCountUpdate;
        public static event NewCodeEventHandler NewCode;
        public static event ShowConversionProgressFormEventEventHandler ShowConversionProgressFormEvent;

        /// <summary>Adds one to the counter and returns the new value (VB's inline ++i).</summary>
        private static int PlusPlus(ref int counter)
        {
            return ++counter;
        }

        /// <summary>
        /// The Japanese column header of a standard field in a MIC 2000 export, built from its
        /// Shift-JIS bytes (element 0 unused). An unknown field gives an empty byte list.
        /// </summary>
        public static string GetJapaneseStringsMic2000(ref string l_FieldName)
        {
            int[] nChar = Array.Empty<int>();
            if (l_FieldName == CommonFields.Specimen.SpecimenDate)
                nChar = new[] { 0, 141, 204, 142, 230, 147, 250 };
            else if (l_FieldName == CommonFields.Origin.FullName)
                nChar = new[] { 0, 142, 129, 150, 188 };
            else if (l_FieldName == CommonFields.Specimen.SpecimenNumber)
                nChar = new[] { 0, 140, 159, 145, 204, 148, 212, 141, 134 };
            else if (l_FieldName == CommonFields.Specimen.SpecimenType)
                nChar = new[] { 0, 140, 159, 141, 184, 141, 222, 151, 191 };
            else if (l_FieldName == CommonFields.Microbiology.Organism)
                nChar = new[] { 0, 139, 219, 150, 188 };
            else if (l_FieldName == CommonFields.Location.Ward)
                nChar = new[] { 0, 144, 102, 151, 195 };
            return MakeDoubleByteString("PRINTBYTES", string.Empty, nChar, null);
        }

        /// <summary>
        /// The Japanese column header of a standard field in a MicroScan MAE export. The MAE
        /// export uses the headers of the MIC 2000 export (same instrument family); a field the
        /// MIC 2000 table does not name (e.g. the department) gives an empty header.
        /// </summary>
        public static string GetJapaneseStringsMAE(string l_FieldName)
        {
            return GetJapaneseStringsMic2000(ref l_FieldName);
        }

        /// <summary>
        /// Reads a Vitek REAL export up to its header line, the first non-empty line, and returns
        /// it. lineNumber counts the lines read.
        /// </summary>
        public static string GetVitekREAL_Header(Microsoft.VisualBasic.FileIO.TextFieldParser reader, System.Text.Encoding encoding, ref long lineNumber)
        {
            while (!reader.EndOfData)
            {
                string line = reader.ReadLine();
                lineNumber++;
                if (!string.IsNullOrWhiteSpace(line))
                    return line;
            }
            return string.Empty;
        }

        /// <summary>
        /// Reads a Vitek Observa export past the lines before its heading and returns the heading
        /// line, the first non-empty line, which is also kept in firstNonEmptyLine. lineNumber
        /// counts the lines read.
        /// </summary>
        public static string GetVitekObservaHeading(Microsoft.VisualBasic.FileIO.TextFieldParser reader, System.Text.Encoding encoding, ref string firstNonEmptyLine, ref long lineNumber)
        {
            firstNonEmptyLine = GetVitekREAL_Header(reader, encoding, ref lineNumber);
            return firstNonEmptyLine;
        }
    }
}
