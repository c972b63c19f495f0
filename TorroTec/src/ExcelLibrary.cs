/*
 * Reads Excel workbooks through ExcelDataReader in three ways: listing sheet names, reading one
 * header row from a chosen sheet, row and column, or loading a sheet into a DataTable with its
 * first row as column names. Each reader method opens the file read-only from folder plus name and
 * registers code-page encodings before creating the reader. It disposes both stream and reader
 * before returning. Column letters and one-based numbers convert both ways over the 26-letter
 * alphabet list, which GetFieldNames uses to turn a starting letter into a zero-based index.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.IO;
using System.Text.RegularExpressions;
using System.Text;
using ExcelDataReader;

namespace TorroTec
{
    // https://github.com/ExcelDataReader/ExcelDataReader
    public class ExcelLibrary
    {
        /// <summary>
        /// Gets the Excel column letter equivalent of a numeric value.
        /// </summary>
        /// <param name="oneBasedColumnNumber">Column number to convert to Excel column letter.</param>
        public static string GetExcelColumnName(int oneBasedColumnNumber)
        {
            string columnName = string.Empty;
            // Works in base 26 with no zero digit. The remainder of the zero-based number picks
            // the last letter, and the quotient is reduced until it fits one letter; letters are
            // gathered right to left and reversed at the end. For example, 28 gives 27 % 26 = 1
            // (B) and 27 / 26 = 1 (A), so AB. A number below 1 gives a negative remainder, and the
            // indexer throws.
            int dividend = (oneBasedColumnNumber - 1) % ExcelColumnAlphabet.Length;
            int quotient = (oneBasedColumnNumber - 1) / ExcelColumnAlphabet.Length;
            do
            {
                columnName += ExcelColumnAlphabet[dividend];
                if (quotient > ExcelColumnAlphabet.Length)
                {
                    dividend = (quotient - 1) % ExcelColumnAlphabet.Length;
                    quotient = (quotient - 1) / ExcelColumnAlphabet.Length;
                }
                else
                {
                    // A quotient from 1 to 26 is the final leading letter; zero means a
                    // single-letter name.
                    if (quotient > 0)
                        columnName += ExcelColumnAlphabet[quotient - 1];

                    break;
                }
            } while (true);
            columnName = new string(columnName.Reverse().ToArray());
            return columnName;
        }

        /// <summary>
        /// Gets the one-based column number of an Excel column name.
        /// </summary>
        /// <param name="columnName">The Excel column name to convert to a number.</param>
        public static int GetExcelColumnNumber(string columnName)
        {
            // Sums each letter's 1-based position times 26 raised to its place from the right, so
            // AB = 1 × 26 + 2 = 28. Matching is case-sensitive: a character not in the alphabet
            // list gets IndexOf −1 and adds zero.
            int result = 0;
            List<string> alphabet = ExcelColumnAlphabet.ToList();
            int columnNameLength = columnName.Length;
            for (int i = 0; i < columnNameLength; i++)
            {
                string value = columnName[i].ToString();
                result += (alphabet.IndexOf(value) + 1) * Convert.ToInt32(Math.Pow(ExcelColumnAlphabet.Length, columnNameLength - i - 1));
            }
            return result;
        }

        private static Regex XlsFileRegex { get; set; } = new Regex(@"\.xls$",
            RegexOptions.IgnoreCase | RegexOptions.Compiled);
        private static Regex XlsxFileRegex { get; set; } = new Regex(@"\.xlsx$",
            RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// True for a non-empty name ending in .xls or .xlsx, in any letter case.
        /// </summary>
        public static bool HasExcelExtension(string fileName)
        {
            return !string.IsNullOrEmpty(fileName)
                && (XlsFileRegex.IsMatch(fileName) || XlsxFileRegex.IsMatch(fileName));
        }

        public static string DefaultSheetName { get; private set; } = "Sheet1";
        public static string[] ExcelColumnAlphabet { get; private set; } = new string[] { "A", "B", "C", "D", "E",
            "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q",
            "R", "S", "T", "U", "V", "W", "X", "Y", "Z" };

        public static List<string> GetTableNames(string filePath, string fileName)
        {
            // ExcelDataReader needs the code-page encodings registered to decode text in legacy
            // binary workbooks; registering again on each call is allowed.
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            using (var stream = File.Open(Path.Combine(filePath, fileName), FileMode.Open, FileAccess.Read))
            {
                using (var reader = ExcelReaderFactory.CreateReader(stream))
                {
                    var table = new List<string>();

                    // Each sheet is one result set. The first sheet is current when the reader
                    // opens, so its name is taken before NextResult advances.
                    do
                    {
                        table.Add(reader.Name);
                    } while (reader.NextResult());

                    return table;
                }
            }
        }

        public static List<string> GetFieldNames(string filePath, string fileName, string sheetName, string startingColumn, int startingRow)
        {
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            using (var stream = File.Open(Path.Combine(filePath, fileName), FileMode.Open, FileAccess.Read))
            {
                using (var reader = ExcelReaderFactory.CreateReader(stream))
                {
                    var columns = new List<string>();

                    // Converts to zero-based positions: column A and row 1 both become 0.
                    int startingColumnNumber = ExcelLibrary.GetExcelColumnNumber(startingColumn) - 1;
                    int startingRowNumber = startingRow - 1;

                    bool sheetExists = false;
                    // Sheet names match ignoring case; an unknown sheet returns an empty list.
                    do
                    {
                        if (reader.Name.Equals(sheetName, StringComparison.OrdinalIgnoreCase))
                        {
                            sheetExists = true;
                            break;
                        }
                    } while (reader.NextResult());

                    if (!sheetExists)
                    {
                        return columns;
                    }

                    int headerRowsRead;
                    // Skips the rows above the header. A file shorter than that leaves the next
                    // Read false and the result empty.
                    for (headerRowsRead = 0; headerRowsRead < startingRowNumber; headerRowsRead++)
                    {
                        if (!reader.Read())
                        {
                            break;
                        }
                    }

                    if (reader.Read())
                    {
                        // Columns start at the chosen letter and run to the sheet's field count,
                        // so a start beyond the last column yields nothing.
                        for (int columnIndex = startingColumnNumber; columnIndex < reader.FieldCount; columnIndex++)
                        {
                            object value = reader.GetValue(columnIndex);
                            string columnName = string.Empty;

                            // Empty cells become empty strings. Numbers use invariant formatting,
                            // so 3.5 stays "3.5" under any culture, and dates become yyyyMMdd
                            // text.
                            if (value is string stringValue)
                            {
                                columnName = stringValue;
                            }
                            else if (value is int intValue)
                            {
                                columnName = intValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
                            }
                            else if (value is double doubleValue)
                            {
                                columnName = doubleValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
                            }
                            else if (value is DateTime dateValue)
                            {
                                columnName = dateValue.ToString("yyyyMMdd");
                            }
                            else if (value != null)
                            {
                                columnName = value.ToString();
                            }

                            columns.Add(columnName);
                        }
                    }

                    return columns;
                }
            }
        }

        public static DataTable GetDataTable(string filePath, string fileName, string sheetName = "")
        {
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            using (var stream = File.Open(Path.Combine(filePath, fileName), FileMode.Open, FileAccess.Read))
            {
                // Auto-detect format, supports:
                //  - Binary Excel files (2.0-2003 format; *.xls)
                //  - OpenXml Excel files (2007 format; *.xlsx, *.xlsb)
                using (var reader = ExcelReaderFactory.CreateReader(stream))
                {
                    // Every sheet is loaded into the DataSet, with its first row supplying column
                    // names.
                    var result = reader.AsDataSet(new ExcelDataSetConfiguration()
                    {
                        // Gets or sets a callback to obtain configuration options for a DataTable. 
                        ConfigureDataTable = (_) => new ExcelDataTableConfiguration()
                        {
                            // Gets or sets a value indicating whether to use a row from the 
                            // data as column names.
                            UseHeaderRow = true,
                        }
                    });

                    // A blank sheet name selects the first sheet. An empty workbook or an unknown
                    // name yields an empty DataTable rather than null.
                    if (string.IsNullOrWhiteSpace(sheetName))
                    {
                        if (result.Tables.Count <= 0)
                        {
                            return new DataTable();
                        }

                        return result.Tables[0];
                    }

                    if (result.Tables.Contains(sheetName))
                    {
                        return result.Tables[sheetName];
                    }

                    return new DataTable();
                }
            }
        }
    }
}
