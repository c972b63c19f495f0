using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    /// <summary>
    /// Static helpers over DocumentFormat.OpenXml; each public method that takes a path opens and
    /// disposes its own document, the overloads taking a SpreadsheetDocument leave disposal to the
    /// caller.
    /// </summary>
    public class NewExcelLibrary
    {
        /// <summary>
        /// This function relies on Misc.ParseDelimited Line which effectively removes the delimiter outside any double quotes. 
        /// That means the resulting excel file must have stripped the double quotes disabling possible references to say "2, 0.005" which would otherwise be parsed
        /// in the excel file as $2.
        /// </summary>
        /// <param name="textFile"></param>
        /// <param name="delimiter"></param>
        /// <param name="excelFile"></param>
        public static void ConvertTextFileToExcel(string textFile, char delimiter, string excelFile)
        {
            //http://msdn.microsoft.com/en-us/library/documentformat.openxml.spreadsheet.worksheet(v=office.14).aspx

            //based on this sample: http://msdn.microsoft.com/en-us/library/documentformat.openxml.spreadsheet.worksheet(v=office.14).aspx

            //Open excel file
            using (var sr = new StreamReader(textFile))
            using (var spreadSheetDocument = SpreadsheetDocument.Create(excelFile, SpreadsheetDocumentType.Workbook))
            {
                //Create first header row

                if (!sr.EndOfStream)
                {

                    // The first line becomes row one, so GetColumnNames and
                    // ReadExcelSheetIntoDataTable will later treat it as the header row.
                    var headerLine = sr.ReadLine();
                    var headerColumns = Array.Empty<string>();
                    var startingIndex = 0;
                    var delimitter = delimiter.ToString();
                    // ParseDelimitedLine fills headerColumns through the ref argument;
                    // startingIndex starts at zero so the whole line is parsed.
                    Misc.ParseDelimitedLine(headerLine, delimitter, true, ref startingIndex, ref headerColumns, 0, false);
                    var headerRow = new Row();
                    foreach (var column in headerColumns)
                    {
                        // Every value is written as an inline string, so numbers and dates from
                        // the text file stay text in the workbook and keep leading zeros.
                        headerRow.Append(CreateTextCell(column));
                    }
                    var sheetData = new SheetData();
                    sheetData.Append(headerRow);

                    //process the rest of the data
                    while (!sr.EndOfStream)
                    {
                        var dataLine = sr.ReadLine();
                        var dataColumns = Array.Empty<string>();
                        // The index is shared with the header parse and must be reset, otherwise
                        // each data line would be parsed from where the previous line stopped.
                        startingIndex = 0;
                        Misc.ParseDelimitedLine(dataLine, delimitter, true, ref startingIndex, ref dataColumns, 0, false);
                        var dataRow = new Row();
                        foreach (var column in dataColumns)
                        {
                            dataRow.Append(CreateTextCell(column));
                        }
                        // All rows are held in memory before the workbook part exists, so a large
                        // text file is fully buffered here.
                        sheetData.Append(dataRow);
                    }


                    // Add a WorkbookPart to the document.
                    var workbookpart = spreadSheetDocument.AddWorkbookPart();
                    // The workbook part is created only when the text file has at least one line;
                    // an empty text file leaves a package with no workbook part.
                    workbookpart.Workbook = new Workbook();

                    var worksheetPart = workbookpart.AddNewPart<WorksheetPart>();

                    worksheetPart.Worksheet = new Worksheet(sheetData);

                    // Sheets must be a child of Workbook before a Sheet can be listed, and the
                    // Sheet refers to the worksheet part through its relationship id.
                    var sheets = spreadSheetDocument.WorkbookPart.Workbook.AppendChild(new Sheets());

                    // SheetId 1 and the fixed name give a single-sheet workbook; callers reading
                    // it back must ask for this sheet name.
                    var sheet = new Sheet()
                    {
                        Id = spreadSheetDocument.WorkbookPart.GetIdOfPart(worksheetPart),
                        SheetId = (UInt32Value)1U,
                        Name = "ModelA"
                    };

                    sheets.Append(sheet);

                    // Only the workbook is saved explicitly; disposing the document at the end of
                    // the using block writes the package.
                    workbookpart.Workbook.Save();
                }
            }
        }
        
        public static Cell CreateTextCell(string cellText, bool bold = false, bool dateValue = false)
        {
            // Inline strings avoid needing a shared string table part, which this library never
            // creates.
            var cell = CreateCell(cellText, CellValues.InlineString, bold, dateValue);
            return cell;
        }

        /// <summary>
        /// Create a cell of the given data type. Only InlineString and Number cells receive a value.
        /// </summary>
        /// <param name="cellText"></param>
        /// <returns></returns>
        public static Cell CreateCell(string cellText, CellValues cellType, bool bold = false, bool dateValue = false)
        {
            // Cell types other than InlineString and Number get the data type but no content.
            var cell = new Cell() { DataType = cellType };


            if (cellType == CellValues.InlineString)
            {
                cell.InlineString = new InlineString
                {
                    Text = new Text(cellText)
                };
            }
            else if (cellType == CellValues.Number)
            {
                cell.CellValue = new CellValue
                {
                    Text = cellText,
                };
            }

            if (bold)
            {
                // Bold takes precedence over dateValue: a cell asked for both only gets style 1.
                // Both indexes assume the workbook's stylesheet defines them, and
                // ConvertTextFileToExcel adds no stylesheet.
                cell.StyleIndex = 1U; //this is specific to the excel file
            }
            else if (dateValue)
            {
                cell.StyleIndex = 2U; //another specific to the excel file
            }

            return cell;
        }

        /// <summary>
        /// Verifies that the file exists and that it is a valid excel document
        /// </summary>
        /// <param name="excelFile"></param>
        /// <returns></returns>
        public static bool IsValidExcelDocument(string excelFile)
        {
            // An invalid package, a missing file or a locked file all return false.
            try
            {
                using (var d = SpreadsheetDocument.Open(excelFile, false))
                {
                return true;
                }
            }
            catch (OpenXmlPackageException)
            {
                return false;
            }
            catch (IOException)
            {
                return false;
            }
        }

        public static List<string> GetSheetNames(string excelFile)
        {
            using (var excelDoc = SpreadsheetDocument.Open(excelFile, false))
            {
                var list = new List<string>();
                // Order follows the workbook's Sheets element, which is the tab order.
                foreach (Sheet s in excelDoc.WorkbookPart.Workbook.Sheets)
                {
                    // A workbook without a Sheets element would make this foreach fail on null.
                    list.Add(s.Name.InnerText);
                }
                return list;
            }
        }

        /// <summary>
        /// Figures out the column names based on the existing first row in the excel row.
        /// </summary>
        /// <param name="excelFile"></param>
        /// <param name="sheetName"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        /// <exception cref="NotImplementedException"></exception>
        public static List<Tuple<string, string>> GetColumnNames(string excelFile, string sheetName)
        {
            using (var excelDoc = SpreadsheetDocument.Open(excelFile, false))
            {
                return GetColumnNames(excelDoc, sheetName);
            }
        }

        /// <summary>
        /// Overload for column names that implements an already opened SpreadSheet documents
        /// </summary>
        /// <param name="excelDoc"></param>
        /// <param name="sheetName"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        /// <exception cref="NotImplementedException"></exception>
        public static List<Tuple<string, string>> GetColumnNames(SpreadsheetDocument excelDoc, string sheetName)
        {
            var colHeader = new List<Tuple<string, string>>();

            var wbPart = excelDoc.WorkbookPart;
            // Captures the column letters of a reference, e.g. "AB12" gives "AB".
            var rgx = new Regex("^[A-Z]+", RegexOptions.Compiled);

            // Matches by exact, case-sensitive sheet name; the first match wins.
            var theSheet = wbPart.Workbook.Descendants<Sheet>().Where(s => s.Name == sheetName).FirstOrDefault();

            if (theSheet != null)
            {
                using (OpenXmlReader reader = OpenXmlReader.Create((WorksheetPart)wbPart.GetPartById(theSheet.Id)))
                {
                    while (reader.Read())
                    {
                        // Is this the header row?
                        if (reader.ElementType == typeof(Row) && reader.IsStartElement)
                        {
                            // Only the first Row element met is read, whatever its row number; an
                            // empty first row yields no headers.
                            reader.ReadFirstChild();
                            int position = 0;
                            // Read the cells in the header row.
                            do
                            {
                                
                                // We only want cells
                                if (reader.ElementType == typeof(Cell) && reader.IsStartElement)
                                {
                                    // Loading just this cell keeps the reader streaming, so the
                                    // rest of the sheet is never loaded into memory.
                                    var c = (Cell)reader.LoadCurrentElement();

                                    // Item2 of each tuple is the column letters, used later to
                                    // place data cells under the right header. A cell written
                                    // without a reference, as ConvertTextFileToExcel writes
                                    // them, takes the letters of its position.
                                    position++;
                                    string cr = rgx.Match(c.CellReference?.Value ?? ExcelLibrary.GetExcelColumnName(position)).Value;

                                    // skip over blank cells
                                    if (c.CellValue != null || c.InlineString != null)
                                    {
                                        // The value type not specified? Silly Excel
                                        if (c.DataType == null)
                                        {
                                            // A cell without a data type is a number in the
                                            // spreadsheet format, so its raw text is taken as the
                                            // header.
                                            var header = c.InnerText;
                                            colHeader.Add(new Tuple<string, string>(header, cr));
                                        }
                                        else
                                        {
                                            var cellType = c.DataType.Value;

                                            // There are only string, number and date in the sample spreadsheet we read.
                                            if (cellType == CellValues.Date)
                                            {
                                                var date = c.InnerText;
                                                colHeader.Add(new Tuple<string, string>(date.ToString(), cr));
                                            }
                                            else if (cellType == CellValues.String || cellType == CellValues.SharedString || cellType == CellValues.InlineString)
                                            {
                                                // Inline strings carry their text in the
                                                // InlineString element rather than a CellValue.
                                                var value = GetCellValue(wbPart, c);
                                                colHeader.Add(new Tuple<string, string>(value, cr));
                                            }
                                            else if (cellType == CellValues.Number)
                                            {
                                                var num = c.InnerText;
                                                colHeader.Add(new Tuple<string, string>(num, cr));
                                            }
                                            else if (cellType == CellValues.Boolean)
                                            {
                                                var b = c.InnerText;
                                                colHeader.Add(new Tuple<string, string>(b, cr));
                                            }
                                            else
                                            {
                                                // Any other data type, such as Error, stops the
                                                // whole read.
                                                throw new NotImplementedException(cellType.ToString());
                                            }
                                        }
                                    }
                                }
                            }
                            while (reader.ReadNextSibling()); // Skip to the next row
                            // Stop after the first row so only headers are collected.
                            break;
                        }
                    }

                }
            }
            else
            {
                // The exception message comes from localized resources.
                throw new Exception(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile);
            }
            return colHeader;
        }

        /// <summary>
        /// Will read an excel file and sheet name and interpret all values as strings and headers as column names.
        /// </summary>
        /// <param name="excelFile"></param>
        /// <param name="sheetName"></param>
        /// <exception cref="Exception"></exception>
        /// <exception cref="NotImplementedException"></exception>
        public static DataTable ReadExcelSheetIntoDataTable(string excelFile, string sheetName)
        {
            using (var excelDoc = SpreadsheetDocument.Open(excelFile, false))
            {
                return ReadExcelSheetIntoDataTable(excelDoc, sheetName);
            }
        }

        /// <summary>
        /// Overload for Reading an excel sheet into a DataTable. This overload takes an open SpreadSheetDocument
        /// </summary>
        /// <param name="excelDoc"></param>
        /// <param name="sheetName"></param>
        /// <returns></returns>
        /// <exception cref="Exception"></exception>
        /// <exception cref="NotImplementedException"></exception>
        public static DataTable ReadExcelSheetIntoDataTable(SpreadsheetDocument excelDoc, string sheetName)
        {
            var excelData = new DataTable();

            //Build Columns

            //need to read column names first
            var colHeader = GetColumnNames(excelDoc, sheetName);

            foreach (var kvp in colHeader)
            {
                // DataTable rejects duplicate column names, so two headers with the same text
                // throw here.
                excelData.Columns.Add(new DataColumn(kvp.Item1, typeof(string)));
            }

            var wbPart = excelDoc.WorkbookPart;
            var theSheet = wbPart.Workbook.Descendants<Sheet>().Where(s => s.Name == sheetName).FirstOrDefault();

            var decimalRegex = new Regex(@"^\d+\.\d+$", RegexOptions.Compiled);
            var rgx = new Regex("^[A-Z]+", RegexOptions.Compiled);
            var match = new Dictionary<string, string>();
            
            foreach (var kvp in colHeader)
            {
                // Item2 already holds only letters; the regex keeps the key to that form.
                var key = rgx.Match(kvp.Item2).Value;

                if (!match.ContainsKey(key))
                {
                    // The first header seen for a column letter wins if letters ever repeat.
                    match.Add(key, kvp.Item1);
                }
            }

            if (theSheet != null)
            {

                var ws = (WorksheetPart)wbPart.GetPartById(theSheet.Id);

                var firstRow = true;

                // Reused output for TryToInvariantDecimal across all cells.
                decimal val = new decimal();
                // Which of the workbook's cell formats have a date number format (built-in 14-17
                // and 22, or a custom format with a day or year part), worked out once per sheet.
                var numberingFormats = wbPart.WorkbookStylesPart?.Stylesheet?.NumberingFormats?.Elements<NumberingFormat>().ToList() ?? new List<NumberingFormat>();
                var dateCellFormats = (wbPart.WorkbookStylesPart?.Stylesheet?.CellFormats?.Elements<CellFormat>() ?? Enumerable.Empty<CellFormat>()).Select(f =>
                {
                    var fmtId = f.NumberFormatId?.Value ?? 0U;
                    var fmtCode = numberingFormats.FirstOrDefault(n => n.NumberFormatId?.Value == fmtId)?.FormatCode?.Value ?? string.Empty;
                    return (fmtId >= 14 && fmtId <= 17) || fmtId == 22 || Regex.IsMatch(Regex.Replace(fmtCode, "\"[^\"]*\"|\\[[^\\]]*\\]", string.Empty), "[dy]", RegexOptions.IgnoreCase);
                }).ToList();

                // Unlike GetColumnNames this loads the whole worksheet DOM, so large sheets are
                // held fully in memory.
                foreach (var r in ws.Worksheet.Descendants<Row>())
                {
                    if (r != null)
                    {
                        //skip first row
                        if (firstRow)
                        {
                            firstRow = false;
                            continue;
                        }
                        var rw = excelData.NewRow();
                        // Count and ElementAt re-enumerate the row's cells each pass, so wide rows
                        // cost quadratic time.
                        for (int i = 0; i <= r.Elements<Cell>().Count() - 1; i++)
                        {
                            var c = r.Descendants<Cell>().ElementAt(i);
                            // A data cell in a column with no header has no entry in match and
                            // is skipped.
                            var cr = rgx.Match(c.CellReference?.Value ?? ExcelLibrary.GetExcelColumnName(i + 1)).Value;
                            if (!match.ContainsKey(cr))
                            {
                                continue;
                            }

                            // skip over blank cells
                            if (c.CellValue != null || c.InlineString != null)
                            {
                                // The value type not specified? Silly Excel
                                if (c.DataType == null)
                                {
                                    var val2 = c.InnerText;

                                    // Untyped values with a decimal point whose cell has a date
                                    // number format are read as OLE Automation dates, e.g. 44197.5
                                    // gives 2021-01-01. Other fractional numbers, such as prices,
                                    // and whole numbers such as 44197 stay as plain text.
                                    if (decimalRegex.IsMatch(val2))
                                    {
                                        var isDateFormat = c.StyleIndex != null && dateCellFormats.ElementAtOrDefault((int)c.StyleIndex.Value);
                                        if (isDateFormat && val2.TryToInvariantDecimal(ref val))
                                        {
                                            var dt = DateTime.FromOADate((double)val);
                                            rw[match[cr]] = dt.ToInvarientString("yyyy-MM-dd");
                                            // Skips the raw-text assignment below after writing
                                            // the date.
                                            continue;
                                        }
                                    }
                                    // Untyped values without a decimal point, or that failed to
                                    // parse, keep their raw text.
                                    rw[match[cr]] = val2;
                                }
                                else
                                {
                                    var cellType = c.DataType.Value;

                                    // There are only string, number and date in the sample spreadsheet we read.
                                    if (cellType == CellValues.Date)
                                    {
                                        var date = c.InnerText;
                                        // Date-typed cells keep their stored text; they are not
                                        // converted like decimal untyped cells.
                                        rw[match[cr]] = date.ToString();
                                    }
                                    else if (cellType == CellValues.String || cellType == CellValues.SharedString || cellType == CellValues.InlineString)
                                    {
                                        var value = GetCellValue(wbPart, c);
                                        rw[match[cr]] = value;
                                    }
                                    else if (cellType == CellValues.Number)
                                    {
                                        var num = c.InnerText;
                                        rw[match[cr]] = num.ToString();
                                    }
                                    else if (cellType == CellValues.Boolean)
                                    {
                                        var b = c.InnerText;
                                        rw[match[cr]] = b.ToString();
                                    }
                                    else
                                    {
                                        // Unsupported types stop the read, matching
                                        // GetColumnNames.
                                        throw new NotImplementedException(cellType.ToString());
                                    }
                                }
                            }
                        }
                        // Rows are added even when every cell was blank, so empty rows in the
                        // sheet become empty DataTable rows.
                        excelData.Rows.Add(rw);
                    }
                }

                
            }
            else
            {
                // Unreachable in practice, since GetColumnNames already throws for a missing
                // sheet.
                throw new Exception(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile);
            }


            return excelData;

        }

        /// <summary>
        /// Gets the text value from a cell
        /// </summary>
        /// <param name="wbPart">The Excel work book part. Needed to access shared strings</param>
        /// <param name="cell">The cell to get it's contents from</param>
        /// <returns>The cell contents</returns>
        public static string GetCellValue(WorkbookPart wbPart, Cell cell)
        {
            string value = cell.InnerText;
            if (cell.DataType != null)
            {
                if (cell.DataType.Value == CellValues.SharedString)
                {
                    // For shared strings, look up the value in the shared strings table.
                    var stringTable = wbPart.GetPartsOfType<SharedStringTablePart>().FirstOrDefault();

                    // If the shared string table is missing, something's wrong.
                    // Just return the index that is in the cell.
                    // Otherwise, look up the correct text in the table.
                    if (stringTable != null)
                    {
                        // The cell text is a zero-based index into the table; a non-numeric value
                        // throws FormatException and an out-of-range index throws.
                        value = stringTable.SharedStringTable.ElementAt(int.Parse(value)).InnerText;
                    }
                }
            }
            return value;
        }

        /// <summary>
        /// This will compare two Excel documents and check to see if their content is identical. 
        /// The first document is compared with each of the following ones.
        /// </summary>
        /// <param name="documentsToCompare"></param>
        /// <returns></returns>
        public static bool CompareDocuments(string[] documentsToCompare)
        {
            // Fewer than two paths always returns false, even for a single valid file.
            if (documentsToCompare.Length >= 2)
            {
                using(var doc1 = SpreadsheetDocument.Open(documentsToCompare[0], false))
                {

                    // Every later document is compared with the first; the first mismatch ends the
                    // whole comparison.
                    for(int i = 1; i <= documentsToCompare.Length-1; i++)
                    {
                        using(var doc2 = SpreadsheetDocument.Open(documentsToCompare[i], false))
                        {

                            //check sheet count
                            if (doc1.WorkbookPart.Workbook.Sheets.Count() != doc2.WorkbookPart.Workbook.Sheets.Count())
                            {
                                return false;
                            }


                            //check sheet names
                            for(int j = 0; j <= doc1.WorkbookPart.Workbook.Sheets.Count()-1; j++)
                            {
                                // Names are compared by position, so the same sheets in a
                                // different tab order are unequal.
                                if ((((Sheet)doc1.WorkbookPart.Workbook.Sheets.ElementAtOrDefault(j)).Name.InnerText ?? "") != (((Sheet)doc2.WorkbookPart.Workbook.Sheets.ElementAtOrDefault(j)).Name.InnerText ?? ""))
                                {
                                    return false;
                                }
                            }


                            // Worksheet parts are taken in part enumeration order, which need not
                            // match tab order.
                            var doc1Sheets = doc1.WorkbookPart.WorksheetParts.ToArray();
                            var doc2Sheets = doc2.WorkbookPart.WorksheetParts.ToArray();

                            //check individual sheets
                            foreach(var i2 in Enumerable.Range(0, doc1Sheets.Count()))
                            {
                                var s1 = doc1Sheets.ElementAtOrDefault(i2).Worksheet;
                                var s2 = doc2Sheets.ElementAtOrDefault(i2).Worksheet;

                                var rows1 = s1.GetFirstChild<SheetData>().Elements<Row>();
                                var rows2 = s2.GetFirstChild<SheetData>().Elements<Row>();


                                //check row count
                                if (rows1.Count() != rows2.Count())
                                {
                                    // Row count compares Row elements, so rows omitted as empty
                                    // affect the result.
                                    return false;
                                }


                                foreach (var r in Enumerable.Range(0, rows1.Count()))
                                {
                                    var c1 = rows1.ElementAtOrDefault(r).Elements<Cell>();
                                    var c2 = rows2.ElementAtOrDefault(r).Elements<Cell>();

                                    //check column count
                                    if (c1.Count() != c2.Count())
                                    {
                                        return false;
                                    }

                                    //check columns individually
                                    foreach (var c in Enumerable.Range(0, c1.Count()))
                                    {
                                        var col1 = c1.ElementAtOrDefault(c);
                                        var col2 = c2.ElementAtOrDefault(c);

                                        var col1Null = col1 == null;
                                        var col2Null = col2 == null;

                                        //one is checking null, the other isn't
                                        if (col1Null != col2Null)
                                        {
                                            return false;
                                        }

                                        //if both are not null
                                        if (!(col1Null && col2Null))
                                        {
                                            // Comparing the cell's inner XML also compares
                                            // formulas and raw values, with shared strings
                                            // compared by their text, but not the cell's
                                            // attributes such as reference, type or style.
                                            var col1XML = (col1.DataType != null && col1.DataType.Value == CellValues.SharedString) ? GetCellValue(doc1.WorkbookPart, col1) : (DatabaseHelper.NullSafeString(col1.InnerXml) ?? "");
                                            var col2XML = (col2.DataType != null && col2.DataType.Value == CellValues.SharedString) ? GetCellValue(doc2.WorkbookPart, col2) : (DatabaseHelper.NullSafeString(col2.InnerXml) ?? "");

                                            //check brute xml
                                            if (col1XML != col2XML)
                                            {
                                                return false;
                                            }
                                            
                                        }
                                    }
                                }
                            }

                        }
                    }
                    // True only after every later document matched the first.
                    return true;
                }
            }
            return false;
        }
    }
}
