using System;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Xunit;
using R = TorroTec.TorroTec_Resources.Resources;

namespace CSharp.Tests
{
    // The command-line modes of CALNEVIO_Main.Main, run as a user runs them: `mono CALNEVIO.exe
    // MODE args` on a laboratory configuration and a data file made here (given by full path, in
    // a folder that is not the configuration folder), with fresh user settings. Each run must end
    // with the program's own exit code and message.
    public class CommandLineTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "cl_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private readonly string _lab;
        private readonly string _data;

        public CommandLineTests()
        {
            Directory.CreateDirectory(_dir + "home");
            _lab = _dir + "LABGBR.TST";
            File.WriteAllLines(_lab, new[]
            {
                "[CALNEVIO Configuration File]", "Configuration Version = G", "Laboratory Name = Test lab",
                "Laboratory Types = Human", "", "[Antibiotics]", "AMP_ND10,Ampicillin,,,",
            });
            _data = _dir + "data.sqlite";
            File.WriteAllText(_data, string.Empty);
        }

        public void Dispose() => Directory.Delete(_dir, true);

        // (internal: GlassTests runs the GLASS jobs through it too)
        internal (int exitCode, string error) Run(params string[] args) => RunCalnevio(_dir + "home", args);

        // Also run by the macro and report tests (AnalysisTests), with their own user folder.
        internal static (int exitCode, string error) RunCalnevio(string home, params string[] args)
        {
            string program = Path.Combine(Path.GetDirectoryName(typeof(CALNEVIO.Globals).Assembly.Location), "CALNEVIO.exe");
            var start = new ProcessStartInfo("mono", "\"" + program + "\" " + string.Join(" ", Array.ConvertAll(args, a => "\"" + a + "\"")))
            {
                UseShellExecute = false,
                RedirectStandardError = true,
                RedirectStandardOutput = true,
                WorkingDirectory = Path.GetDirectoryName(program),
            };
            start.EnvironmentVariables["HOME"] = home;
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (var process = Process.Start(start))
            {
                process.StandardOutput.ReadToEndAsync();
                string error = process.StandardError.ReadToEnd();
                Assert.True(process.WaitForExit(60000), "the run ended");
                return (process.ExitCode, error);
            }
        }

        // EARS-NET: the laboratory (full path) loads and the data file is found, then a data year
        // before 2025 ends the run with its own message.
        [Fact]
        public void EarsNetRefusesADataYearBefore2025()
        {
            var (exitCode, error) = Run("EARS-NET", _lab, "X1", "2024", "true", _data, _dir + "out.txt");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.DataYear + " " + R.InvalidEntry, error);
        }

        // Writes a laboratory of the given country (its drug line as the program saves it: code, then
        // name_guideline_method_potency, then the disk breakpoints) and a data file holding a blood
        // and a urine E. coli isolate (hidden numeric specimen codes 1 and 2), both with ampicillin
        // zone 20 (S). Returns the laboratory file.
        private string WriteLabAndIsolates(string country)
        {
            string lab = _dir + "LAB" + country + ".TST";
            File.WriteAllLines(lab, new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "Laboratory Types = Human", "", "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden", "Country,COUNTRY_A,3,Text,Hidden", "Identification number,PATIENT_ID,12,Text,Origin",
                "Specimen number,SPEC_NUM,12,Text,Specimen", "Specimen date,SPEC_DATE,8,Date,Specimen", "Specimen type,SPEC_TYPE,15,Text,Specimen",
                "Specimen type (numeric),SPEC_CODE,3,Text,Hidden", "Organism,ORGANISM,3,Text,Microbiology", "", "[Antibiotics]",
                "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17",
            });
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, SPEC_CODE TEXT, ORGANISM TEXT, AMP_ND10 TEXT);" +
                    $"INSERT INTO Isolates VALUES ('TST', '{country}', 'P1', 'S1', '2025-02-05', 'bl', '1', 'eco', '20');" +
                    $"INSERT INTO Isolates VALUES ('TST', '{country}', 'P2', 'S2', '2025-02-06', 'ur', '2', 'eco', '20');", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            return lab;
        }

        // The value of one column of a written CSV line, found by its header.
        private static string Column(string[] lines, int line, string header) =>
            lines[line].Split(',')[Array.IndexOf(lines[0].Split(','), header)];

        // EARS-NET for an EARS-Net country runs the isolate listing through the analysis output
        // and writes one line per isolate and antibiotic of the protocol: the blood isolate's
        // ampicillin result is written, the urine isolate (outside the protocol) is not.
        [Fact]
        public void EarsNetWritesTheBloodIsolatesResult()
        {
            string lab = WriteLabAndIsolates("DEU");

            var (exitCode, error) = Run("EARS-NET", lab, "X1", "2025", "true", _data, _dir + "out.txt");

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.txt");
            Assert.Equal(2, lines.Length);
            Assert.Equal("ESCCOL", Column(lines, 1, "Pathogen"));
            Assert.Equal("BLOOD", Column(lines, 1, "Specimen"));
            Assert.Equal("AMP", Column(lines, 1, "AntimicrobialAgent"));
            Assert.Equal("20", Column(lines, 1, "ZoneValue"));
            Assert.Equal("S", Column(lines, 1, "SIR"));
        }

        // PAHO (ReLAVRA) takes every bacterial isolate, whatever the specimen, with the
        // laboratory's own organism and specimen codes.
        [Fact]
        public void PahoWritesEveryBacterialIsolate()
        {
            string lab = WriteLabAndIsolates("ARG");

            var (exitCode, error) = Run("PAHO", lab, "false", _data, _dir + "out.txt");

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.txt");
            Assert.Equal(3, lines.Length);
            Assert.Equal("S1", Column(lines, 1, "SpecimenNumber"));
            Assert.Equal("bl", Column(lines, 1, "Specimen"));
            Assert.Equal("eco", Column(lines, 1, "Organism"));
            Assert.Equal("20", Column(lines, 1, "ZoneValue"));
            Assert.Equal("S", Column(lines, 1, "SIR"));
            Assert.Equal("ur", Column(lines, 2, "Specimen"));
        }

        // DALMERIX reads the isolate listing table of the run itself and writes one fixed-width
        // record per sample, with its patient, specimen date and specimen number, and the isolate's
        // ampicillin result through the code tables of Codes/IXROVIO-Net.sqlite: agent 1 (AMP),
        // method 52 (disk), no MIC, zone 20, interpretation S.
        [Fact]
        public void DalmeRixWritesOneRecordPerSample()
        {
            string lab = WriteLabAndIsolates("GBR");

            var (exitCode, error) = Run("DALMERIX", lab, "false", "false", _data, _dir + "out.txt");

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.txt");
            Assert.Equal(2, lines.Length);
            Assert.StartsWith("6", lines[0]);
            Assert.Contains("P1", lines[0]);
            Assert.Contains("20250205", lines[0]);
            Assert.Contains("S1 GBR", lines[0]);
            Assert.Contains("   152 0000020S", lines[0]);
        }

        // DALMERIX with a laboratory that has no numeric specimen type field: two isolates of the
        // same patient, specimen date and specimen number join into one sample record (the
        // second row must find the first one's sample, not be added again under the same key).
        [Fact]
        public void DalmeRixJoinsTwoIsolatesOfOneSampleWithoutSpecimenTypeCode()
        {
            string lab = _dir + "LABGBR.TST";
            File.WriteAllLines(lab, new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "Laboratory Types = Human", "", "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden", "Country,COUNTRY_A,3,Text,Hidden", "Identification number,PATIENT_ID,12,Text,Origin",
                "Specimen number,SPEC_NUM,12,Text,Specimen", "Specimen date,SPEC_DATE,8,Date,Specimen", "Specimen type,SPEC_TYPE,15,Text,Specimen",
                "Organism,ORGANISM,3,Text,Microbiology", "", "[Antibiotics]", "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17",
            });
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, ORGANISM TEXT, AMP_ND10 TEXT);" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P1', 'S1', '2025-02-05', 'bl', 'eco', '20');" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P1', 'S1', '2025-02-05', 'bl', 'kpn', '20');", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            var (exitCode, error) = Run("DALMERIX", lab, "false", "false", _data, _dir + "out.txt");

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.txt");
            Assert.Single(lines);
            Assert.Contains("P1", lines[0]);
        }

        // A laboratory with one MIC antibiotic and a data file holding one E. coli isolate
        // (ampicillin MIC 16) for the exports that run the shipped macro templates; for a
        // programme's export, an isolate of the programme's organism (P1) and an E. coli (P2).
        private void WriteIsolate(string origin, string laboratoryType, string programmeOrganism = null)
        {
            File.WriteAllLines(_lab, new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "Laboratory Types = " + laboratoryType, "", "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden", "Country,COUNTRY_A,3,Text,Hidden", "Identification number,PATIENT_ID,12,Text,Origin",
                "Sex,SEX,1,Text,Origin", "Patient origin,ORIGIN,1,Text,Origin", "Age,AGE,3,Text,Origin", "Specimen number,SPEC_NUM,12,Text,Specimen",
                "Specimen date,SPEC_DATE,8,Date,Specimen", "Specimen type,SPEC_TYPE,15,Text,Specimen", "Organism,ORGANISM,3,Text,Microbiology",
                "Data year,DATA_YEAR,4,Text,Hidden", "", "[Antibiotics]", "AMP_NM,Ampicillin,,,",
            });
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SEX TEXT, ORIGIN TEXT, AGE TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, ORGANISM TEXT, DATA_YEAR TEXT, AMP_NM TEXT);" +
                    $"INSERT INTO Isolates VALUES ('TST', 'GBR', 'P1', 'm', '{origin}', '45', 'S1', '2025-02-05', 'bl', '{programmeOrganism ?? "eco"}', '2025', '16');" +
                    (programmeOrganism == null ? "" : $"INSERT INTO Isolates VALUES ('TST', 'GBR', 'P2', 'm', '{origin}', '45', 'S2', '2025-02-06', 'bl', 'eco', '2025', '16');"), connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
        }

        // INFECT-AMR runs its two macro templates (measurements, interpretations) into one SQLite
        // file and writes one row per antibiotic result of the isolate: its MIC and its
        // interpretation by the engine's CLSI breakpoints (16 mg/L is intermediate, "i").
        [Fact]
        public void InfectAmrWritesTheIsolatesResult()
        {
            WriteIsolate("h", "Human");

            var (exitCode, error) = Run("INFECT-AMR", _lab, "none", _dir + "out.csv", _data);

            Assert.True(exitCode == 0, error);
            Assert.Contains(",Escherichia coli,Ampicillin,i,16,,2025-02-05,45y,", File.ReadAllLines(_dir + "out.csv")[1]);
        }

        // INFECT-AMR: an isolate without patient identifier, name, birth date, sex and institution
        // gets no patient identifier (not one hash of the empty birth date shared by all such rows).
        [Fact]
        public void InfectAmrGivesAnUnknownPatientNoIdentifier()
        {
            WriteIsolate("h", "Human");
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("UPDATE Isolates SET PATIENT_ID = NULL, SEX = NULL", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            var (exitCode, error) = Run("INFECT-AMR", _lab, "none", _dir + "out.csv", _data);

            Assert.True(exitCode == 0, error);
            Assert.Equal("", Column(File.ReadAllLines(_dir + "out.csv"), 1, "patient-identifier"));
        }

        // GARRARIX fills its two templates' origin and specimen-date markers and writes the
        // delivery files: the isolate's MIC is in the resistance file.
        [Fact]
        public void GarrarixWritesTheIsolatesResistance()
        {
            WriteIsolate("h", "Human");
            Directory.CreateDirectory(_dir + "garrarix");

            var (exitCode, error) = Run("GARRARIX", _lab, "2025/03/31", "LAB1", "X", "true", "false", "1", "2025/01/01", "2025/12/31", _dir + "garrarix", _data);

            Assert.True(exitCode == 0, error);
            Assert.StartsWith("S1;eco;1;AMP;", File.ReadAllLines(_dir + "garrarix" + Path.DirectorySeparatorChar + "Resistance-2025-03-31.dat")[1]);
        }

        // GARRARIX: an isolate with an ESBL result names ESBL as its mechanism in the resistance
        // file, and the mechanism lookup file lists it.
        [Fact]
        public void GarrarixListsTheIsolatesMechanism()
        {
            WriteIsolate("h", "Human");
            File.WriteAllText(_lab, File.ReadAllText(_lab).Replace("[Data Fields]", "[Data Fields]" + Environment.NewLine + "ESBL,ESBL,1,Text,Microbiology"));
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("ALTER TABLE Isolates ADD COLUMN ESBL TEXT; UPDATE Isolates SET ESBL = '+'", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            Directory.CreateDirectory(_dir + "garrarix");

            var (exitCode, error) = Run("GARRARIX", _lab, "2025/03/31", "LAB1", "X", "true", "false", "1", "2025/01/01", "2025/12/31", _dir + "garrarix", _data);

            Assert.True(exitCode == 0, error);
            Assert.Equal(new[] { "MECH-id;MECH-name", "ESBL;ESBL" }, File.ReadAllLines(_dir + "garrarix" + Path.DirectorySeparatorChar + "ResMech-2025-03-31.dat"));
        }

        // AMRIS (human records) fills the templates' origin marker and writes the isolate's
        // antibiotic result; its field maps read Codes/AMRIS.sqlite: the sex "u" is "Unknown".
        [Fact]
        public void AmrisWritesTheIsolatesResult()
        {
            WriteIsolate("h", "Human");
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("UPDATE Isolates SET SEX = 'u'", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            var (exitCode, error) = Run("AMRIS", _lab, "HUMAN", "false", "LAB1", _dir + "out.txt", _data);

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.txt");
            string row = lines[1];
            Assert.StartsWith("LAB1\t", row);
            Assert.Contains("\tEscherichia coli\t", row);
            Assert.Contains("\tAmpicillin\t16\t", row);
            Assert.Equal("Unknown", row.Split('\t')[Array.IndexOf(lines[0].Split('\t'), "gender")]);
        }

        // EARS-VET fills the template's data-year marker and writes the isolate's measurement.
        [Fact]
        public void EarsVetWritesTheIsolatesMeasurement()
        {
            WriteIsolate("a", "Animal");

            var (exitCode, error) = Run("EARS-VET", _lab, "2025", "X", _dir + "out.csv", _data);

            Assert.True(exitCode == 0, error);
            string row = File.ReadAllLines(_dir + "out.csv")[1];
            Assert.StartsWith("S1,,X,2025,", row);
            Assert.Contains(",Ampicillin,16,", row);
        }

        // The value a delimited row holds under a header name.
        // PrilaLia model A (TELVIREN_A) runs its two templates with no filter and writes the
        // isolate's ampicillin value in its column.
        [Fact]
        public void PrilaLiaModelAWritesTheIsolatesValue()
        {
            WriteIsolate("a", "Animal");

            var (exitCode, error) = Run("TELVIREN_A", _lab, "2025", "false", "X", "false", "ANIMAH", "false", "false", "false", _dir + "out.csv", _data);

            Assert.True(exitCode == 0, error);
            Assert.Equal("\"16\"", Column(File.ReadAllLines(_dir + "out.csv"), 1, "\"VALUE_AMP\""));
        }

        // PrilaLia model B (TELVIREN_B) counts the isolate tested with ampicillin.
        [Fact]
        public void PrilaLiaModelBCountsTheIsolate()
        {
            WriteIsolate("a", "Animal");

            var (exitCode, error) = Run("TELVIREN_B", _lab, "2025", "false", "X", "false", "ANIMAH", "false", "false", "false", _dir + "out.csv", _data);

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.csv");
            Assert.Equal("\"AMP\"", Column(lines, 1, "\"ANTIBIOTIC\""));
            Assert.Equal("\"1\"", Column(lines, 1, "\"N_AST\""));
        }

        // An EGASP Excel template: a workbook with an empty "Data Entry" sheet.
        private string WriteEgaspTemplate()
        {
            string template = _dir + "template.xlsx";
            using (var document = SpreadsheetDocument.Create(template, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
            {
                var workbookPart = document.AddWorkbookPart();
                workbookPart.Workbook = new Workbook();
                var worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
                worksheetPart.Worksheet = new Worksheet(new SheetData(new Row { RowIndex = 1 }));
                workbookPart.Workbook.AppendChild(new Sheets(new Sheet { Id = workbookPart.GetIdOfPart(worksheetPart), SheetId = 1, Name = "Data Entry" }));
            }
            return template;
        }

        // The gonococcus's row (row 2) of the template's "Data Entry" sheet holds its patient ID;
        // the E. coli (P2) is no isolate of the programme and is not written.
        private static void AssertTemplateHoldsTheIsolate(string template)
        {
            using (var document = SpreadsheetDocument.Open(template, false))
            {
                var sheet = document.WorkbookPart.WorksheetParts.Single().Worksheet;
                Assert.Contains(sheet.Descendants<Row>().Single(r => r.RowIndex == 2).Descendants<Cell>(), c => c.InnerText == "P1");
                Assert.DoesNotContain(sheet.Descendants<Cell>(), c => c.InnerText == "P2");
            }
        }

        // CALTELIO (EGASP) runs the WHO-EGASP template, appends the isolate to the "Data Entry"
        // sheet of the user's Excel template and writes the data check report (which reads the
        // numeric columns of the EGASP table, e.g. the age, as text).
        [Fact]
        public void CaltelioAppendsTheIsolateToTheTemplateAndWritesTheReport()
        {
            WriteIsolate("h", "Human", "ngo");
            string template = WriteEgaspTemplate();

            var (exitCode, error) = Run("CALTELIO", _lab, template, _dir + "report.xlsx", "20250101", "20251231", _data);

            Assert.True(exitCode == 0, error);
            Assert.True(File.Exists(_dir + "report.xlsx"));
            AssertTemplateHoldsTheIsolate(template);
        }

        // CALTELIO over a data file without a gonococcus: the template stays as it was and no data
        // check report is written (there is no EGASP table to check).
        [Fact]
        public void CaltelioWithoutAGonococcusWritesNoReport()
        {
            WriteIsolate("h", "Human");
            string template = WriteEgaspTemplate();

            var (exitCode, error) = Run("CALTELIO", _lab, template, _dir + "report.xlsx", "20250101", "20251231", _data);

            Assert.True(exitCode == 0, error);
            Assert.False(File.Exists(_dir + "report.xlsx"));
        }

        // CALTELIO_NO_REPORT fills the template the same way but writes no data check report.
        [Fact]
        public void CaltelioNoReportFillsTheTemplateOnly()
        {
            WriteIsolate("h", "Human", "ngo");
            string template = WriteEgaspTemplate();

            var (exitCode, error) = Run("CALTELIO_NO_REPORT", _lab, template, _dir + "report.xlsx", "20250101", "20251231", _data);

            Assert.True(exitCode == 0, error);
            Assert.False(File.Exists(_dir + "report.xlsx"));
            AssertTemplateHoldsTheIsolate(template);
        }

        // GLASS-Fungi (WHO_FUNGAL) runs Fungal.rpt and writes a row for the Candida albicans
        // isolate only (not for the E. coli).
        [Fact]
        public void WhoFungalWritesTheIsolate()
        {
            WriteIsolate("h", "Human", "cal");

            var (exitCode, error) = Run("WHO_FUNGAL", _lab, "false", "2025", "20250101", "20251231", _data, _dir + "out.csv");

            Assert.True(exitCode == 0, error);
            string[] lines = File.ReadAllLines(_dir + "out.csv");
            Assert.Equal("2025-02-05", Column(lines, 1, "SAMPLE_DATE"));
            Assert.Equal("S1", Column(lines, 1, "ISOLATEID"));
            Assert.Equal(2, lines.Length);
        }

        // WHO_FUNGAL: an age in months written with an upper-case unit (30M) is exported in
        // whole years.
        [Fact]
        public void WhoFungalWritesAnAgeInUpperCaseMonthsInYears()
        {
            WriteIsolate("h", "Human", "cal");
            using (var connection = new SQLiteConnection($"Data Source={_data}"))
            {
                connection.Open();
                new SQLiteCommand("UPDATE Isolates SET AGE = '30M'", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            var (exitCode, error) = Run("WHO_FUNGAL", _lab, "false", "2025", "20250101", "20251231", _data, _dir + "out.csv");

            Assert.True(exitCode == 0, error);
            Assert.Equal("2", Column(File.ReadAllLines(_dir + "out.csv"), 1, "AGE"));
        }

        // A known mode with too few arguments is a configuration problem (INFECT-AMR needs 5).
        [Fact]
        public void TooFewArgumentsIsAConfigurationProblem()
        {
            var (exitCode, error) = Run("INFECT-AMR", _lab, "none", _dir + "out.csv");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.ConfigurationProblem, error);
            Assert.False(File.Exists(_dir + "out.csv"));
        }

        // WHO_FUNGAL finds its configuration file itself: a missing one is named in the message.
        [Fact]
        public void WhoFungalNamesAMissingConfigurationFile()
        {
            var (exitCode, error) = Run("WHO_FUNGAL", _dir + "LABXXX.TST", "true", "2024", "20240101", "20241231", _data, _dir + "out.txt");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.TheFileWasNotFound + " \"" + _dir + "LABXXX.TST\"", error);
        }

        // GLASS-Fungi: a start date after the end date is reported and the run fails.
        [Fact]
        public void WhoCandidaRefusesAStartAfterTheEnd()
        {
            var (exitCode, error) = Run("WHO_CANDIDA", _lab, "true", "2024", "20241231", "20240101", _data, _dir + "out.txt");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.TheEndDateCannotPrecedeTheStartDate, error);
        }

        // GARRARIX writes a set of files into an empty folder: a folder holding a file is refused.
        [Fact]
        public void GarrarixNeedsAnEmptyOutputFolder()
        {
            Directory.CreateDirectory(_dir + "garrarix");
            File.WriteAllText(_dir + "garrarix" + Path.DirectorySeparatorChar + "old.txt", "x");
            var (exitCode, error) = Run("GARRARIX", _lab, "2025/01/31", "LAB1", "X", "true", "false", "1", "2024/01/01", "2024/12/31", _dir + "garrarix", _data);
            Assert.Equal(1, exitCode);
            Assert.Contains(R.TheOutputDirectoryMustBeEmpty, error);
        }

        // DALMERIX (and its old name CALSAZA): a facility code must be 1000 to 99999.
        [Fact]
        public void CalsazaRefusesAFacilityCodeBelow1000()
        {
            var (exitCode, error) = Run("CALSAZA", _lab, "false", "false", _data, _dir + "out.txt", "999");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.ConfigurationProblem, error);
            Assert.False(File.Exists(_dir + "out.txt"));
        }

        // TELVIREN_A/B: an unknown surveillance programme ends the run naming it.
        [Fact]
        public void PrilaLiaRefusesAnUnknownSurveillanceProgramme()
        {
            var (exitCode, error) = Run("TELVIREN_A", _lab, "2024", "true", "X", "true", "NOPROGRAMME", "true", "true", "true", _dir + "out.txt", _data);
            Assert.Equal(1, exitCode);
            Assert.Contains(R.InvalidValues + " - " + R.SurveillanceProgram, error);
        }

        // CALTELIO (EGASP): the Excel template must exist; a missing one is named.
        [Fact]
        public void CaltelioNeedsAnEgaspTemplate()
        {
            var (exitCode, error) = Run("CALTELIO_NO_REPORT", _lab, _dir + "template.xlsx", _dir + "report.xlsx", "20240101", "20241231", _data);
            Assert.Equal(1, exitCode);
            Assert.Contains(R.YouMustChooseAnEgaspExcelTemplateFile, error);
        }

        // ENCRYPT with no output name writes <name>_ENC_1 beside the data file: the patient ID is
        // replaced by its protected value, the patient's name is deleted, the organism is kept.
        [Fact]
        public void EncryptWritesAProtectedCopyBesideTheDataFile()
        {
            string data = _dir + "isolates.sqlite";
            using (var connection = new SQLiteConnection($"Data Source={data}"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (PATIENT_ID TEXT, LAST_NAME TEXT, ORGANISM TEXT);" +
                    "INSERT INTO Isolates VALUES ('P123', 'Smith', 'eco');", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();

            var (exitCode, error) = Run("ENCRYPT", data);

            Assert.True(exitCode == 0, error);
            using (var connection = new SQLiteConnection($"Data Source={_dir}isolates_ENC_1.sqlite"))
            {
                connection.Open();
                using (var reader = new SQLiteCommand("SELECT PATIENT_ID, LAST_NAME, ORGANISM FROM Isolates", connection).ExecuteReader())
                {
                    Assert.True(reader.Read());
                    Assert.NotEqual("P123", reader.GetString(0));
                    Assert.False(string.IsNullOrEmpty(reader.GetString(0)));
                    Assert.True(reader.IsDBNull(1));
                    Assert.Equal("eco", reader.GetString(2));
                }
            }
            SQLiteConnection.ClearAllPools();
        }

        // ENCRYPT: a data file that is not there ends the run with "file not found".
        [Fact]
        public void EncryptNeedsItsDataFile()
        {
            var (exitCode, error) = Run("ENCRYPT", _dir + "missing.sqlite");
            Assert.Equal(1, exitCode);
            Assert.Contains(R.TheFileWasNotFound, error);
        }
    }
}
