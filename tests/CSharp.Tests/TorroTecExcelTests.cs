using System;
using System.IO;
using System.Linq;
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
                File.WriteAllLines(textFile, new[] { "ORGANISM;SPEC_NUM;REMARK", "eco;007;\"a;b\"", "sau;12;" });
                NewExcelLibrary.ConvertTextFileToExcel(textFile, ';', Path.Combine(folder, "model.xlsx"));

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
    }
}
