using System;
using System.Collections.Generic;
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
