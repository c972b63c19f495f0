/*
 * Two round trips: a semicolon-separated text file is turned into a workbook by NewExcelLibrary
 * and read back through ExcelLibrary.GetDataTable, and a workbook built directly with the OpenXml
 * SDK is read by NewExcelLibrary.ReadExcelSheetIntoDataTable. Every file is written under the temp
 * path and deleted in a finally block.
 */
using System;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Excel files written by the shared library (OpenXml) and read back through ExcelDataReader.
    public class TorroTecExcelTests
    {
        [Fact]
        public void TextFileConvertedToExcelReadsBackWithItsHeaderRow()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                string textFile = Path.Combine(folder, "model.txt");
                // "007" checks that a leading zero survives as text, "a;b" that a quoted delimiter
                // stays inside one field, and the last line shows an empty REMARK still makes a
                // row.
                File.WriteAllLines(textFile, new[] { "ORGANISM;SPEC_NUM;REMARK", "eco;007;\"a;b\"", "sau;12;" });
                NewExcelLibrary.ConvertTextFileToExcel(textFile, ';', Path.Combine(folder, "model.xlsx"));

                // The sheet named ModelA is read; asking for a sheet the workbook lacks gives an
                // empty table rather than an error.
                var table = ExcelLibrary.GetDataTable(folder, "model.xlsx", "ModelA");

                Assert.Equal(new[] { "ORGANISM", "SPEC_NUM", "REMARK" }, table.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
                Assert.Equal(2, table.Rows.Count);
                Assert.Equal(new object[] { "eco", "007", "a;b" }, table.Rows[0].ItemArray);
                Assert.Equal(0, ExcelLibrary.GetDataTable(folder, "model.xlsx", "Other").Rows.Count);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void UntypedFractionalNumberIsReadAsDateOnlyWhenItsCellHasADateFormat()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xlsx");
            try
            {
                using (var doc = SpreadsheetDocument.Create(file, SpreadsheetDocumentType.Workbook))
                {
                    var wb = doc.AddWorkbookPart();
                    wb.Workbook = new Workbook();
                    // Style 0 is the default (General), style 1 the built-in short date format 14.
                    wb.AddNewPart<WorkbookStylesPart>().Stylesheet = new Stylesheet(
                        new Fonts(new Font()) { Count = 1U }, new Fills(new Fill()) { Count = 1U }, new Borders(new Border()) { Count = 1U },
                        new CellFormats(new CellFormat(), new CellFormat { NumberFormatId = 14U, ApplyNumberFormat = true }) { Count = 2U });
                    var ws = wb.AddNewPart<WorksheetPart>();
                    // Neither data cell has a DataType, so both hold plain numbers; only the
                    // second one carries style 1.
                    ws.Worksheet = new Worksheet(new SheetData(
                        new Row(NewExcelLibrary.CreateTextCell("PRICE"), NewExcelLibrary.CreateTextCell("SPEC_DATE")),
                        new Row(new Cell { CellValue = new CellValue("12.5") }, new Cell { CellValue = new CellValue("44197.5"), StyleIndex = 1U })));
                    wb.Workbook.AppendChild(new Sheets(new Sheet { Id = wb.GetIdOfPart(ws), SheetId = 1U, Name = "Data" }));
                    wb.Workbook.Save();
                }

                var table = NewExcelLibrary.ReadExcelSheetIntoDataTable(file, "Data");

                // 12.5 under the General style comes back as text, while 44197.5 under date format
                // 14 comes back as 2021-01-01 with its half-day fraction dropped.
                Assert.Equal(new object[] { "12.5", "2021-01-01" }, table.Rows[0].ItemArray);
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
