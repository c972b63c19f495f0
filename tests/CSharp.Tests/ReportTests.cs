using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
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
                "Location type,WARD_TYPE,10,Text,Location",
                "Specimen number,SPEC_NUM,12,Text,Specimen",
                "Specimen date,SPEC_DATE,8,Date,Specimen",
                "Specimen type,SPEC_TYPE,15,Text,Specimen",
                "Specimen code,SPEC_CODE,15,Text,Specimen",
                "Organism,ORGANISM,3,Text,Microbiology",
                "",
                "[Antibiotics]",
                "Default Breakpoints = CLSI",
                "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17",
            });
            // 20 E. coli of 20 patients, ten women (all susceptible to ampicillin, zone 25) and ten
            // men (five resistant, zone 8): 75 %S, 100 %S in women, 50 %S in men; and 5 S. aureus of
            // women, untested. 15 women of 25 isolates: 60 %; 13 isolates from ward W1. The women are
            // 30 years old, the men 70; all isolates are urine (specimen code 2), all from 2026.
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (ROW_IDX INTEGER, LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SEX TEXT, AGE TEXT, WARD TEXT, WARD_TYPE TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, SPEC_CODE TEXT, ORGANISM TEXT, AMP_ND10 TEXT)", connection).ExecuteNonQuery();
                for (int i = 1; i <= 25; i++)
                {
                    var command = new SQLiteCommand("INSERT INTO Isolates VALUES (@i, 'TST', 'XYZ', @p, @sex, @age, @ward, 'in', @n, @d, 'ur', '2', @org, @amp)", connection);
                    command.Parameters.AddWithValue("@i", i);
                    command.Parameters.AddWithValue("@p", "P" + i);
                    command.Parameters.AddWithValue("@sex", i <= 10 || i > 20 ? "f" : "m");
                    command.Parameters.AddWithValue("@age", i <= 10 || i > 20 ? "30" : "70");
                    command.Parameters.AddWithValue("@ward", i <= 13 ? "W1" : "W2");
                    command.Parameters.AddWithValue("@n", "S" + i);
                    command.Parameters.AddWithValue("@d", new DateTime(2026, 1 + i % 12, 10));
                    command.Parameters.AddWithValue("@org", i <= 20 ? "eco" : "sau");
                    command.Parameters.AddWithValue("@amp", i > 20 ? "" : i > 15 ? "8" : "25");
                    command.ExecuteNonQuery();
                }
            }
            SQLiteConnection.ClearAllPools();
        }

        public void Dispose()
        {
            File.Delete(s_programFolder + _configurationFile);
            try { Directory.Delete(_folder, true); } catch (IOException) { }
        }

        // Runs the job, asserts its exit code and returns the text of the document it wrote.
        private string Run(string mode, int expectedExitCode = 0, bool documentExpected = true, string laboratory = null)
        {
            string document = _folder + mode + ".docx";
            var (exitCode, errors) = CommandLineTests.RunCalnevio(_folder, mode, laboratory ?? _configurationFile, document, _folder + "data.sqlite");
            Assert.True(expectedExitCode == exitCode, mode + " ended with " + exitCode + ": " + errors);
            Assert.True(documentExpected == File.Exists(document), mode + (documentExpected ? " wrote no document" : " wrote a document"));
            if (!documentExpected)
                return null;
            using (WordprocessingDocument written = WordprocessingDocument.Open(document, false))
                return written.MainDocumentPart.Document.Body.InnerText;
        }

        // EPI: the human wording, and the location table by sex (the laboratory has location and
        // sex fields) stands in section 2, with its caption; the figures are those the saved
        // report's analyses computed from the data: the share of each sex (from the listing
        // summary by sex) and the E. coli row of the organism table (isolates, %, patients); the
        // median age group of each sex (from the age group summaries of women and of men); and the
        // laboratory's row by year (isolates, patients, isolates per patient, none of unknown year,
        // 25 in 2026); the GLASS table of section 5.2 (the report's GLASS export): urine E. coli
        // with ampicillin, 20 patients tested, 25 % resistant, 75 % susceptible.
        [Fact]
        public void EpidemiologyReportWritesTheHumanReport()
        {
            string text = Run("EPI");
            Assert.Contains("Epidemiology Report", text);
            Assert.Contains("the number of isolate records and the number of patients over time", text);
            Assert.Contains("The distribution of isolates and patients by location.", text);
            Assert.Contains("Sex: Male - 40%, Female - 60%", text);
            Assert.Contains("Escherichia coli2080201", text);
            Assert.Contains("Median Age Group: Male = 65<74, Female = 25<34", text);
            Assert.Contains("Unknown2026OtherTST2525125", text);
            Assert.Contains("URINEESCCOLAMP20202575", text);
        }

        // The laboratory given by its full path, in a folder that is not the configuration folder:
        // EPI and ANTIBIOGRAM read it from there (the E. coli of the organism table, the antibiogram)
        [Fact]
        public void ReportsTakeTheLaboratoryByItsFullPath()
        {
            File.Move(s_programFolder + _configurationFile, _folder + _configurationFile);
            Assert.Contains("Escherichia coli2080201", Run("EPI", laboratory: _folder + _configurationFile));
            Assert.Contains("Escherichia coli2075", Run("ANTIBIOGRAM", laboratory: _folder + _configurationFile));
        }

        // EPI on a laboratory without the age field: the report's GLASS export runs without the
        // age rows (age group UNK), and section 5.2 holds the same GLASS table; without sex too, the
        // report is written without its GLASS tables.
        [Fact]
        public void EpidemiologyReportWithoutAgeOrSexFieldIsWritten()
        {
            File.WriteAllLines(s_programFolder + _configurationFile, File.ReadAllLines(s_programFolder + _configurationFile).Where(line => !line.StartsWith("Age,")));
            Assert.Contains("URINEESCCOLAMP20202575", Run("EPI"));
            // without SEX the GLASS tables (stratified by sex) are left out and the rest of the report is written
            File.WriteAllLines(s_programFolder + _configurationFile, File.ReadAllLines(s_programFolder + _configurationFile).Where(line => !line.StartsWith("Sex,")));
            Assert.DoesNotContain("URINEESCCOLAMP", Run("EPI"));
        }

        // EPI (the laboratory has a specimen code field, SPEC_CODE): the specimen category pie charts are drawn
        // (the charts stand-in under Mono) from the category totals file and put in the document; the
        // most frequent organism of the urine category: the 20 E. coli.
        [Fact]
        public void EpidemiologyReportDrawsTheSpecimenCategoryPies()
        {
            string text = Run("EPI");
            Assert.Contains("The figure shows the percentage of isolates stratified by specimen category.", text);
            using (WordprocessingDocument written = WordprocessingDocument.Open(_folder + "EPI.docx", false))
                Assert.NotEmpty(written.MainDocumentPart.ImageParts);
            Assert.Contains("UrineEscherichia coli (20)", text);
        }

        // EPI, sections 4.3 and 6 from the saved report's resistance profile and cluster alert macros: with
        // ciprofloxacin and gentamicin beside ampicillin, ten more E. coli of ward W3 on the last three
        // days, each resistant to all three (three classes: MDR), make 10 of the 30 E. coli MDR (33 %),
        // and the space-time permutation scan finds them as a cluster of their resistance profile.
        [Fact]
        public void EpidemiologyReportCountsMultidrugResistanceAndFindsTheBurst()
        {
            File.AppendAllLines(s_programFolder + _configurationFile, new[] { "CIP_ND5,Ciprofloxacin_CLSI_Disk_5,21,22-25,26", "GEN_ND10,Gentamicin_CLSI_Disk_10,12,13-14,15" });
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("ALTER TABLE Isolates ADD COLUMN CIP_ND5 TEXT; ALTER TABLE Isolates ADD COLUMN GEN_ND10 TEXT", connection).ExecuteNonQuery();
                for (int i = 26; i <= 35; i++)
                {
                    var command = new SQLiteCommand("INSERT INTO Isolates VALUES (@i, 'TST', 'XYZ', @p, 'f', '30', 'W3', 'in', @n, @d, 'ur', '2', 'eco', '8', '10', '8')", connection);
                    command.Parameters.AddWithValue("@i", i);
                    command.Parameters.AddWithValue("@p", "P" + i);
                    command.Parameters.AddWithValue("@n", "S" + i);
                    command.Parameters.AddWithValue("@d", new DateTime(2026, 12, 28 + i % 3));
                    command.ExecuteNonQuery();
                }
            }
            SQLiteConnection.ClearAllPools();
            string text = Run("EPI");
            Assert.Contains("Escherichia coli3010 (33 %)", text);
            Assert.Matches("28-Dec-2026:30-Dec-20262026-12-280\\.0\\d+102Table[^:]*: Cluster detection by resistance profile: Escherichia coli", text);
        }

        // QUARIVAN: the same sections under its own title, in the wording for animals.
        [Fact]
        public void QuarivanReportWritesTheAnimalWording()
        {
            string text = Run("QUARIVAN");
            Assert.Contains("QUARIVAN Animal Health", text);
            Assert.Contains("the number of isolate records and the number of animals over time", text);
            Assert.DoesNotContain("number of patients over time", text);
            // the location table: ward W1, 13 of the 25 isolates
            Assert.Contains("W11352131", text);
        }

        // CYRETIX: the human epidemiology report of its own saved report; the job ends with exit code 0.
        [Fact]
        public void CyretixReportWritesTheEpidemiologySections()
        {
            string text = Run("CYRETIX");
            Assert.Contains("Cluster detection by organism", text);
            Assert.Contains("Appendix A. Antibiograms", text);
            // the Gram-negative antibiogram: 20 E. coli patients, 75 % susceptible to ampicillin
            Assert.Contains("Escherichia coli2075", text);
        }

        // ANTIBIOGRAM: one numbered table per Gram group and stratification, each with its legend;
        // the five S. aureus here S. pneumoniae, susceptible to ampicillin (zone 25).
        [Fact]
        public void AntibiogramReportNumbersItsTables()
        {
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("UPDATE Isolates SET ORGANISM = 'spn', AMP_ND10 = '25' WHERE ORGANISM = 'sau'", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            string text = Run("ANTIBIOGRAM");
            Assert.Contains("Antibiogram Report", text);
            // the Gram-positive antibiogram names S. pneumoniae: 5 patients, 100 % susceptible
            Assert.Matches("Streptococcus pneumoniae5100Table[^:]*1: Gram-positive antibiogram", text);
            // the caption number is a sequence field; its shown value is the table's place
            Assert.Matches("Table[^:]*3: Gram-negative antibiogram", text);
            // by sex: the ten women all susceptible, five of the ten men resistant
            Assert.Contains("Escherichia colif10100Escherichia colim1050", text);
            // by age group: the women (30 years) all susceptible, five of the men (70 years) resistant
            Assert.Contains("Escherichia coli25<3410100Escherichia coli65<741050", text);
            // table 26, the %RIS of E. coli: ampicillin, its breakpoints (intermediate zones), 20 tested, 25 % resistant
            Assert.Matches("AMP_ND10Ampicillin[^T]*AMP14 - 162025[^T]*Table[^:]*26: %RIS for E. coli", text);
        }

        // The quick analysis window's Word tab, as a user runs it on the laboratory opened: the
        // epidemiology report chosen, the data file, the output file typed, then Begin analysis; the
        // form runs the same report as EPI, and its one message, "open the file now?", is answered
        // No. The document holds the share of each sex computed from the data. (The program folder
        // is the test's build folder, where the standard reports are.)
        [Fact]
        public void QuickAnalysisWordTabWritesTheEpidemiologyReport()
        {
            var applicationPath = typeof(Globals).GetField("<ApplicationPath>k__BackingField", BindingFlags.Static | BindingFlags.NonPublic);
            object savedApplicationPath = applicationPath.GetValue(null);
            string savedMacroPath = Globals.s_applicationMacroPathDefault;
            bool savedQuickAnalysisRunning = Globals.s_quickAnalysisRunning;
            applicationPath.SetValue(null, s_programFolder);
            Globals.s_applicationMacroPathDefault = _folder;
            var messages = new List<string>();
            try
            {
                ExportTests.WithOpenLaboratory(s_programFolder, _configurationFile, _folder, () =>
                {
                    // the program runs its windows under Application's context, so a worker reports back on the window thread
                    System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
                    using (var form = new QuickAnalysisSelection())
                    {
                        form.Show();
                        form.MainTabControl.SelectedTab = form.WordAndPdfReportsTab;
                        form.WordReportsListView.Items[0].Selected = true;
                        // the default output file is named after the report, all its words kept
                        Assert.Contains("Epidemiology report (Word)-", form.txtOutputFilename.Text);
                        typeof(QuickAnalysisSelection).GetField("_quickAnalysisFiles", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, new[] { null, new TorroTec.FileNameInfo("data.sqlite", _folder) });
                        form.txtOutputFilename.Text = _folder + "quick.docx";
                        var timer = new Timer { Interval = 100 };
                        timer.Tick += (s, e) =>
                        {
                            var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                            var button = box?.Controls.OfType<Button>().FirstOrDefault(b => new[] { "OK", "No" }.Contains(b.Text.Replace("&", "")));
                            if (button == null) return;
                            messages.Add(box.Text);
                            button.PerformClick();
                        };
                        timer.Start();
                        try
                        {
                            typeof(QuickAnalysisSelection).GetMethod("cmdBeginAnalysis_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { form, EventArgs.Empty });
                            var waited = Stopwatch.StartNew();
                            while (!form.cmdBeginAnalysis.Visible && waited.Elapsed.TotalSeconds < 60)
                            {
                                Application.DoEvents();
                                System.Threading.Thread.Sleep(20);
                            }
                        }
                        finally
                        {
                            timer.Stop();
                            form.Close();
                        }
                    }
                });
            }
            finally
            {
                applicationPath.SetValue(null, savedApplicationPath);
                Globals.s_applicationMacroPathDefault = savedMacroPath;
                Globals.s_quickAnalysisRunning = savedQuickAnalysisRunning;
            }
            Assert.Single(messages);
            using (WordprocessingDocument written = WordprocessingDocument.Open(_folder + "quick.docx", false))
                Assert.Contains("Sex: Male - 40%, Female - 60%", written.MainDocumentPart.Document.Body.InnerText);
        }

        // DQ publishes its document once Word (under Mono its stand-in, found beside the program)
        // has updated its fields; it holds the figures of the data (the share of each sex; the
        // quantitative testing table: the 20 ampicillin and 5 cefoxitin zones, disk diffusion; table 8:
        // cefoxitin, which the laboratory gave no breakpoints, tested in the 5 S. aureus), and no
        // temporary document is left beside it.
        [Fact]
        public void DataQualityReportPublishesTheFiguresOfTheData()
        {
            File.AppendAllLines(s_programFolder + _configurationFile, new[] { "FOX_ND30,Cefoxitin_CLSI_Disk_30,,," });
            using (var connection = new SQLiteConnection("Data Source=" + _folder + "data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("ALTER TABLE Isolates ADD COLUMN FOX_ND30 TEXT; UPDATE Isolates SET FOX_ND30 = '20' WHERE ORGANISM = 'sau'", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            string text = Run("DQ");
            Assert.Contains("Sex: Male - 40%, Female - 60%", text);
            Assert.Contains("Disk DiffusionNumber of Test Results25Number of Quantitative Test Results25", text);
            Assert.Matches("Disk DiffusionCefoxitin5[^:]*8: Staphylococcus aureus: antibiotics tested that have no breakpoints", text);
            Assert.Single(Directory.GetFiles(_folder, "*.docx"));
        }
    }
}
