using System;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using CALNEVIO;
using DocumentFormat.OpenXml.Packaging;
using Xunit;

namespace CSharp.Tests
{
    // The Word reports of the command line (EPI, DQ, ANTIBIOGRAM, QUARIVAN, PNG, CYRETIX), each run
    // as a user runs it: CALNEVIO.exe with the job name, a laboratory configuration and a small data
    // file made here, the saved report from the standard reports folder beside the program.
    [Collection("WordLibrary")]
    public class ReportTests : IDisposable
    {
        private static readonly string s_programFolder = Path.GetDirectoryName(typeof(CALNEVIO_Main).Assembly.Location) + Path.DirectorySeparatorChar;
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "rep-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        // a fresh user profile leaves the configuration folder at the program folder
        private readonly string _configurationFile = "LABXYZ.R" + Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant();

        public ReportTests()
        {
            Directory.CreateDirectory(_folder);
            File.WriteAllLines(s_programFolder + _configurationFile, new[]
            {
                "[CALNEVIO Configuration File]",
                "Laboratory Name = Test Hospital",
                "Laboratory Types = Human",
                "",
                "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden",
                "Country,COUNTRY_A,3,Text,Hidden",
                "Identification number,PATIENT_ID,12,Text,Origin",
                "Sex,SEX,1,Text,Origin",
                "Age,AGE,3,Text,Origin",
                "Location,WARD,20,Text,Location",
                "Specimen date,SPEC_DATE,8,Date,Specimen",
                "Specimen type,SPEC_TYPE,15,Text,Specimen",
                "Organism,ORGANISM,3,Text,Microbiology",
                "",
                "[Antibiotics]",
                "Default Breakpoints = CLSI",
                "AMP_ND10,Ampicillin,13,14-16,17",
            });
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                using (var command = new SQLiteCommand("CREATE TABLE Isolates (ROW_IDX INTEGER, LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SEX TEXT, AGE TEXT, WARD TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, ORGANISM TEXT, AMP_ND10 TEXT);" +
                    "INSERT INTO Isolates VALUES (1, 'TST', 'XYZ', 'P1', 'f', '30', 'W1', '2026-01-05', 'ur', 'eco', '6');" +
                    "INSERT INTO Isolates VALUES (2, 'TST', 'XYZ', 'P2', 'm', '40', 'W1', '2026-02-05', 'bl', 'eco', '20');" +
                    "INSERT INTO Isolates VALUES (3, 'TST', 'XYZ', 'P3', 'f', '', 'W2', '2026-03-05', 'ur', 'sau', '');", connection))
                    command.ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
        }

        public void Dispose()
        {
            File.Delete(s_programFolder + _configurationFile);
            try { Directory.Delete(_folder, true); } catch (IOException) { }
        }

        // Runs the job, asserts its exit code and returns the text of the document it wrote.
        private string Run(string mode, int expectedExitCode = 0, bool documentExpected = true)
        {
            string document = _folder + mode + ".docx";
            var start = new ProcessStartInfo("mono", string.Format("--debug \"{0}CALNEVIO.exe\" {1} {2} \"{3}\" \"{4}data.sqlite\"", s_programFolder, mode, _configurationFile, document, _folder))
            {
                UseShellExecute = false,
                RedirectStandardError = true,
                WorkingDirectory = _folder
            };
            start.EnvironmentVariables["HOME"] = _folder;
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process program = Process.Start(start))
            {
                string errors = program.StandardError.ReadToEnd();
                Assert.True(program.WaitForExit(60000), mode + " did not end");
                Assert.True(expectedExitCode == program.ExitCode, mode + " ended with " + program.ExitCode + ": " + errors);
            }
            Assert.True(documentExpected == File.Exists(document), mode + (documentExpected ? " wrote no document" : " wrote a document"));
            if (!documentExpected)
                return null;
            using (WordprocessingDocument written = WordprocessingDocument.Open(document, false))
                return written.MainDocumentPart.Document.Body.InnerText;
        }

        // EPI: the human wording, and the location table by sex (the laboratory has location and
        // sex fields) stands in section 2, with its caption.
        [Fact]
        public void EpidemiologyReportWritesTheHumanReport()
        {
            string text = Run("EPI");
            Assert.Contains("Epidemiology Report", text);
            Assert.Contains("the number of isolate records and the number of patients over time", text);
            Assert.Contains("The distribution of isolates and patients by location.", text);
        }

        // EPI with a specimen code field (SPEC_CODE): the specimen category pie charts are drawn
        // (the charts stand-in under Mono) from the category totals file and put in the document.
        [Fact]
        public void EpidemiologyReportDrawsTheSpecimenCategoryPies()
        {
            var lines = new System.Collections.Generic.List<string>(File.ReadAllLines(s_programFolder + _configurationFile));
            lines.Insert(lines.IndexOf("Organism,ORGANISM,3,Text,Microbiology"), "Specimen code,SPEC_CODE,15,Text,Specimen");
            File.WriteAllLines(s_programFolder + _configurationFile, lines);
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                using (var command = new SQLiteCommand("ALTER TABLE Isolates ADD COLUMN SPEC_CODE TEXT", connection))
                    command.ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            Assert.Contains("The figure shows the percentage of isolates stratified by specimen category.", Run("EPI"));
            using (WordprocessingDocument written = WordprocessingDocument.Open(_folder + "EPI.docx", false))
                Assert.NotEmpty(written.MainDocumentPart.ImageParts);
        }

        // QUARIVAN: the same sections under its own title, in the wording for animals.
        [Fact]
        public void QuarivanReportWritesTheAnimalWording()
        {
            string text = Run("QUARIVAN");
            Assert.Contains("QUARIVAN Animal Health", text);
            Assert.Contains("the number of isolate records and the number of animals over time", text);
            Assert.DoesNotContain("number of patients over time", text);
        }

        // CYRETIX: the human epidemiology report of its own saved report; the job ends with exit code 0.
        [Fact]
        public void CyretixReportWritesTheEpidemiologySections()
        {
            string text = Run("CYRETIX");
            Assert.Contains("Cluster detection by organism", text);
            Assert.Contains("Appendix A. Antibiograms", text);
        }

        // ANTIBIOGRAM: one numbered table per Gram group and stratification, each with its legend.
        [Fact]
        public void AntibiogramReportNumbersItsTables()
        {
            string text = Run("ANTIBIOGRAM");
            Assert.Contains("Antibiogram Report", text);
            // the caption number is a sequence field; its shown value is the table's place
            Assert.Matches("Table[^:]*3: Gram-negative antibiogram", text);
        }

        // DQ publishes its document only after Microsoft Word has updated its fields
        // (WordFieldFinalizer); where Word cannot be had, as here, the job ends with the error exit
        // and leaves neither the document nor the temporary one it was built in.
        [Fact]
        public void DataQualityReportWithoutWordPublishesNothing()
        {
            Assert.Null(Run("DQ", 1, false));
            Assert.Empty(Directory.GetFiles(_folder, "*.docx"));
        }
    }
}
