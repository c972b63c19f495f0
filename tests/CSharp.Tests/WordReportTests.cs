using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using CALNEVIO;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Drug = TorroTec.Drug;
using Xunit;

namespace CSharp.Tests
{
    [Collection("WordLibrary")]
    public class WordReportTests
    {
        // Gives the test the report library's protected table writer.
        private sealed class ReportDocument : WordReportLibrary
        {
            public static void AddTable(WordprocessingDocument wordDoc, TableInfo tableInfo) => AddTableFromFile(wordDoc, tableInfo, string.Empty);
        }

        // A stratified %Susceptible summary becomes an antibiogram table in the document: the
        // antibiotic without results is left out, the number tested gets thousands separators, a
        // blank stratum reads "(Blank)" while a blank %S stays empty, and the legend names the
        // antibiotic from the laboratory's drugs.
        [Fact]
        public void StratifiedAntibiogramTableAndLegendAreWrittenFromThePercentSusceptibleSummary()
        {
            string folder = Globals.TemporaryFilesPath;
            var antibiogram = new SessionFile(Guid.NewGuid() + "_antibiogram.txt");
            var legend = new SessionFile(Guid.NewGuid() + "_legend.txt");
            string summaryPath = Path.Combine(folder, Guid.NewGuid() + "_susc.txt");
            string documentName = Guid.NewGuid() + ".docx";
            Drug[] labDrugs = Globals.s_labDrugs;
            WordprocessingDocument doc = null;
            try
            {
                File.WriteAllLines(summaryPath, new[]
                {
                    "Macro,Lab,File,Org,Organism,Code,Sex,Code,Description,Number,AMP %S,CIP %S,TCY %S,AMP N,CIP N,TCY N",
                    ",,,eco,Escherichia coli,f,Female,,,1250,62.5,,,1250,,",
                    ",,,eco,Escherichia coli,,,,,3,,100,,,3,"
                });
                Globals.s_labDrugs = new[] { new Drug(), new Drug { DrugCodeDisplay = "AMP", DrugNameComplete = "Ampicillin" } };

                WordReportLibrary.GenerateAntibiogramFile(summaryPath, folder + antibiogram.FileName, folder + legend.FileName, true);
                Assert.True(WordLibrary.CreateDocument(ref doc, folder, documentName));
                ReportDocument.AddTable(doc, new TableInfo(antibiogram, new[] { 0, -1 }, new[] { 0, 1 }));
                ReportDocument.AddTable(doc, new TableInfo(legend, new[] { 0, -1 }, new[] { 1, 3, 5 }));
                WordLibrary.CleanupWord();

                using (WordprocessingDocument written = WordprocessingDocument.Open(Path.Combine(folder, documentName), false))
                {
                    List<Table> tables = written.MainDocumentPart.Document.Body.Elements<Table>().ToList();
                    string[] header = tables[0].Elements<TableRow>().First().Elements<TableCell>().Select(cell => cell.InnerText).ToArray();
                    string[][] rows = tables[0].Elements<TableRow>().Skip(1).Select(r => r.Elements<TableCell>().Select(cell => cell.InnerText).ToArray()).ToArray();
                    Assert.Equal(new[] { "Organism", "Sex", "Number", "AMP", "CIP" }, header);
                    Assert.Equal(new[] { "Escherichia coli", "Female", "1,250", "62.5", "" }, rows[0]);
                    Assert.Equal(new[] { "Escherichia coli", "(Blank)", "3", "", "100" }, rows[1]);
                    Assert.Equal("Ampicillin", tables[1].Elements<TableRow>().ElementAt(1).Elements<TableCell>().ElementAt(1).InnerText);
                }
            }
            finally
            {
                Globals.s_labDrugs = labDrugs;
                WordLibrary.CleanupWord();
                foreach (string file in new[] { summaryPath, folder + antibiogram.FileName, folder + legend.FileName, Path.Combine(folder, documentName) })
                    File.Delete(file);
            }
        }

        // A table whose open column range (0, then 1 onward) meets a data line with fewer fields
        // than the header is written: the column empty in every line is left out, and the short
        // line fills only the cells it has.
        [Fact]
        public void ShortDataLineUnderAnOpenColumnRangeIsWritten()
        {
            string folder = Globals.TemporaryFilesPath;
            var table = new SessionFile(Guid.NewGuid() + "_table.txt");
            string documentName = Guid.NewGuid() + ".docx";
            WordprocessingDocument doc = null;
            try
            {
                File.WriteAllLines(folder + table.FileName, new[] { "Organism,Number,Other", "Escherichia coli,3,", "Klebsiella pneumoniae" });
                Assert.True(WordLibrary.CreateDocument(ref doc, folder, documentName));
                ReportDocument.AddTable(doc, new TableInfo(table, new[] { 0, -1 }, new[] { 0 }));
                WordLibrary.CleanupWord();

                using (WordprocessingDocument written = WordprocessingDocument.Open(Path.Combine(folder, documentName), false))
                {
                    Table writtenTable = written.MainDocumentPart.Document.Body.Elements<Table>().Single();
                    string[][] rows = writtenTable.Elements<TableRow>().Select(r => r.Elements<TableCell>().Select(cell => cell.InnerText).ToArray()).ToArray();
                    Assert.Equal(new[] { "Organism", "Number" }, rows[0]);
                    Assert.Equal(new[] { "Escherichia coli", "3" }, rows[1]);
                    Assert.Equal("Klebsiella pneumoniae", rows[2][0]);
                }
            }
            finally
            {
                WordLibrary.CleanupWord();
                File.Delete(folder + table.FileName);
                File.Delete(Path.Combine(folder, documentName));
            }
        }

        // The text output of an analysis, which the Word reports read: comma-separated (a value with
        // a comma in quotes), headed by the field descriptions with a two-line heading on one line,
        // numbers as written, and without the columns that are not exported (NO_EXPORT) or that
        // may be exported but hold no data (EXPORTABLE).
        [Fact]
        public void TextOutputHoldsTheExportedColumnsUnderTheirDescriptions()
        {
            string folder = Globals.TemporaryFilesPath, file = Guid.NewGuid() + ".txt";
            var fields = new TorroTec.DataField[5];
            var otherInfo = new DataFieldOtherInfo[5];
            var columns = new[] { ("MACRO", "Macro Name", "EXPORT", true), ("COUNTRY_A", "Country", "NO_EXPORT", true), ("SAMP", "AMP\r%S", "EXPORTABLE", true), ("NAMP", "AMP\rNumber", "EXPORTABLE", false) };
            for (int i = 1; i <= 4; i++)
            {
                fields[i].dbName = columns[i - 1].Item1;
                fields[i].Description = columns[i - 1].Item2;
                otherInfo[i].ColumnExportStatus = columns[i - 1].Item3;
            }
            try
            {
                using (var connection = new SQLiteConnection("Data Source=:memory:"))
                {
                    connection.Open();
                    new SQLiteCommand("CREATE TABLE SUSC (MACRO TEXT, COUNTRY_A TEXT, SAMP DOUBLE, NAMP INTEGER); INSERT INTO SUSC VALUES ('Gram negative, by sex', 'XYZ', 70.8, NULL)", connection).ExecuteNonQuery();
                    using (SQLiteDataReader reader = new SQLiteCommand("SELECT * FROM SUSC", connection).ExecuteReader())
                        modDatabaseTools.SaveRecordsetToTextFile(folder, file, fields, otherInfo, new[] { false, true, true, true, false }, "", "", "", "", TorroTec.DataFileFormats.Text, reader, false);
                }
                Assert.Equal(new[] { "Macro Name,AMP %S", "\"Gram negative, by sex\",70.8" }, File.ReadAllLines(folder + file));
            }
            finally
            {
                File.Delete(folder + file);
            }
        }

        // Sparse quarters are trimmed only at the ends, and the positions come last first so that
        // the caller can remove them one after another.
        [Fact]
        public void TrimColumnsRemovesSparseLeadingAndTrailingColumnsLastFirst()
        {
            List<int> removed = WordReportLibrary.TrimColumns(new List<long> { 0, 1, 40, 3, 50, 0 }, 0.5);
            Assert.Equal(new[] { 5, 1, 0 }, removed);
        }
    }
}
