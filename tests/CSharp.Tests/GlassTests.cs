using System;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using CALNEVIO;
using CALNEVIO.GLASS.Validation;
using DocumentFormat.OpenXml.Packaging;
using TorroTec.DHIS2;
using Xunit;

namespace CSharp.Tests
{
    // The WHO GLASS statistics: the validation form's tables, the report's GLASS tables and SDG
    // figures, and the DHIS2 files made from the GLASS files.
    public class GlassTests
    {
        private const string RisHeader = "COUNTRY,YEAR,BATCH_ID,SPECIMEN,PATHOGEN,GENDER,ORIGIN,AGEGROUP,ANTIBIOTIC,RESISTANT,INTERMEDIATE,SUSCEPTIBLE,NONSUSCEPTIBLE,UNKNOWN_NO_BRKP,UNKNOWN_NO_AST";

        // Gives the test the report library's GLASS generator and file names.
        private sealed class GlassReport : EPI_DQ_ReportLibrary
        {
            public static void Generate() => GenerateGLASS_Tables();
            public static string SpecimenPathogenFile => GLASS_FilteredOutputFiles.SpecimenPathogenSummary.FileName;
            public static string OxacillinFile => GLASS_FilteredOutputFiles.RIS_sau_OXA.FileName;
            public static string CefoxitinFile => GLASS_FilteredOutputFiles.RIS_sau_FOX.FileName;
        }

        // The database holds a RIS table (it has an ANTIBIOTIC column) and a samples table. The
        // overall RIS row sums the strata; its % resistant is of the patients with AST only, the %
        // without AST of all infected. The samples are summed per specimen.
        [Fact]
        public void ValidationTablesSumTheStrataOfTheGlassDatabase()
        {
            string database = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".sqlite");
            try
            {
                using (var connection = new SQLiteConnection($"Data Source={database}"))
                {
                    connection.Open();
                    new SQLiteCommand(
                        "CREATE TABLE RIS_Blood (SPECIMEN TEXT, PATHOGEN TEXT, GENDER TEXT, ANTIBIOTIC TEXT, RESISTANT INTEGER, SUSCEPTIBLE INTEGER, UNKNOWN_NO_AST INTEGER);" +
                        "INSERT INTO RIS_Blood VALUES ('BLOOD', 'ESCCOL', 'M', 'CTX', 3, 2, 2), ('BLOOD', 'ESCCOL', 'F', 'CTX', 1, 4, 0);" +
                        "CREATE TABLE Samples_Blood (SPECIMEN TEXT, GENDER TEXT, NUMSAMPLEDPATIENTS INTEGER);" +
                        "INSERT INTO Samples_Blood VALUES ('BLOOD', 'M', 30), ('BLOOD', 'F', 12);", connection).ExecuteNonQuery();
                }
                SQLiteConnection.ClearAllPools();

                Assert.Equal("RIS_Blood", CommonRoutines.GetRisTableName(database));
                Assert.Equal("Samples_Blood", CommonRoutines.GetSamplesTable(database));

                DataRow ris = RIS.Overall(database).Rows.Cast<DataRow>().Single();
                Assert.Equal(12, ris["Number infected"]);
                Assert.Equal(10, ris["Number with AST"]);
                Assert.Equal(40.0m, ris["% Resistant"]);
                Assert.Equal(16.7m, ris["% without AST"]);

                DataRow samples = Samples.Overall(database).Rows.Cast<DataRow>().Single();
                Assert.Equal("BLOOD", samples["Specimen"]);
                Assert.Equal(42, samples["Number of patients"]);
            }
            finally
            {
                SQLiteConnection.ClearAllPools();
                File.Delete(database);
            }
        }

        // From the GLASS RIS file of the report run: the patients per specimen and pathogen are
        // the largest count over its antibiotics, the MRSA figure is the % resistant of those
        // tested with oxacillin, and cefoxitin, tested for no patient, gets no figure file.
        [Fact]
        public void ReportGlassTablesAndSdgFigureComeFromTheGlassRisFile()
        {
            string folder = Globals.TemporaryFilesPath;
            string risFile = folder + WordReportLibrary.GLASS_AnalysisOutputFiles.RIS.FileName;
            try
            {
                File.WriteAllLines(risFile, new[]
                {
                    RisHeader,
                    "XYZ,2024,DS1,BLOOD,STAAUR,M,HO,15<24,OXA,1,0,3,0,0,0",
                    "XYZ,2024,DS1,BLOOD,STAAUR,F,HO,15<24,OXA,1,0,2,0,0,1",
                    "XYZ,2024,DS1,BLOOD,STAAUR,M,HO,15<24,FOX,0,0,0,0,0,8",
                    "XYZ,2024,DS1,BLOOD,STAAUR,F,HO,15<24,FOX,0,0,0,0,0,1"
                });

                GlassReport.Generate();

                Assert.Equal(new[] { "Specimen type,Pathogen,Number of patients", "BLOOD,STAAUR,9" }, File.ReadAllLines(folder + GlassReport.SpecimenPathogenFile));
                Assert.Equal("28.6% (2/7)", File.ReadAllText(folder + GlassReport.OxacillinFile));
                Assert.False(File.Exists(folder + GlassReport.CefoxitinFile));
            }
            finally
            {
                foreach (string file in new[] { risFile, folder + GlassReport.SpecimenPathogenFile, folder + GlassReport.OxacillinFile,
                                                folder + new SessionFile("GLASS_RIS_Summary.txt").FileName })
                    File.Delete(file);
            }
        }

        // The DHIS2 files: a data value per element and year summed over the strata, for the
        // laboratory's org unit; the RIS and the sample export add to one metadata file, with the
        // org unit once and a data set each.
        [Fact]
        public void Dhis2GlassExportSumsTheStrataAndSharesOneMetadataFile()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            try
            {
                string risFile = Path.Combine(folder, "ris.txt");
                string samplesFile = Path.Combine(folder, "samples.txt");
                File.WriteAllLines(risFile, new[] { RisHeader, "XYZ,2024,DS1,URINE,ESCCOL,M,CO,<1,CIP,2,0,1,0,0,0", "XYZ,2024,DS1,URINE,ESCCOL,F,CO,<1,CIP,3,1,0,0,0,0" });
                File.WriteAllLines(samplesFile, new[] { "COUNTRY,YEAR,BATCH_ID,SPECIMEN,GENDER,ORIGIN,AGEGROUP,NUMSAMPLEDPATIENTS", "XYZ,2024,DS1,URINE,M,CO,<1,40" });
                var options = new Options();
                Options.Initailize(ref options);
                options.ParentOrgUnitID = "Abcdefghij1";
                options.OutputFileName1 = Path.Combine(folder, "ris.csv");
                options.OutputFileName2 = Path.Combine(folder, "samples.csv");
                options.MetadataFileName = Path.Combine(folder, "metadata.json");

                Library.GenerateGLASS_RIS_Export(risFile, options, null, null, null, "XYZ", "LAB1");
                Library.GenerateGLASS_SamplesExport(samplesFile, options, null, null, "XYZ", "LAB1");

                string orgUnit = Library.GenerateUid("OU:XYZ-LAB1");
                string resistant = Library.GenerateUid("DE:GLASS RIS - URINE - ESCCOL - CIP - RESISTANT");
                Assert.Contains($"{resistant},2024,{orgUnit},,,5", File.ReadAllLines(options.OutputFileName1));
                Assert.Equal(6 + 1, File.ReadAllLines(options.OutputFileName1).Length);
                Assert.Contains($"{Library.GenerateUid("DE:GLASS Samples - URINE - NUMSAMPLEDPATIENTS")},2024,{orgUnit},,,40", File.ReadAllLines(options.OutputFileName2));

                string metadata = File.ReadAllText(options.MetadataFileName);
                Assert.Single(metadata.Split(new[] { "\"level\":" }, StringSplitOptions.None).Skip(1));
                Assert.Contains("\"name\":\"CALNEVIO - GLASS RIS\"", metadata);
                Assert.Contains("\"name\":\"CALNEVIO - GLASS Samples\"", metadata);
                Assert.Contains("\"parent\":{\"id\":\"Abcdefghij1\"}", metadata);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        // A laboratory with sex, age (unless left out), location type, date of admission and both
        // specimen fields, and a data file of blood isolates (E. coli of a woman, ampicillin zone
        // 10 = R, and of a man, zone 20 = S, sampled on his second day in hospital; a no-growth
        // culture of a woman; an E. coli, zone 20, of a man at the emergency department, without
        // a date of admission) and a urine E. coli of a woman, all patients aged 45 and the
        // inpatients admitted on 1 February, run through CommandLineTests.Run. Ciprofloxacin has
        // no breakpoints by disk in the laboratory (the woman's blood E. coli: zone 10; by MIC 2 = R).
        private static (int exitCode, string error, string folder) RunJob(CommandLineTests commandLine, params string[] arguments) => RunJob(commandLine, true, arguments);

        private static (int exitCode, string error, string folder) RunJob(CommandLineTests commandLine, bool age, params string[] arguments)
        {
            string folder = Path.Combine(Path.GetTempPath(), "glass_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            File.WriteAllLines(folder + "LABGBR.TST", new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "Laboratory Types = Human", "", "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden", "Country,COUNTRY_A,3,Text,Hidden", "Identification number,PATIENT_ID,12,Text,Origin",
                "Sex,SEX,1,Text,Origin", age ? "Age,AGE,3,Text,Origin" : null, "Location type,WARD_TYPE,3,Text,Location", "Date of admission,DATE_ADMIS,8,Date,Location", "Specimen number,SPEC_NUM,12,Text,Specimen", "Specimen date,SPEC_DATE,8,Date,Specimen",
                "Specimen type,SPEC_TYPE,15,Text,Specimen", "Specimen type (numeric),SPEC_CODE,3,Text,Hidden", "Organism,ORGANISM,3,Text,Microbiology",
                "", "[Antibiotics]", "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17", "CIP_ND5,Ciprofloxacin_CLSI_Disk_5,,,", "CIP_NM,Ciprofloxacin_CLSI_MIC,0.25,1",
            }.Where(line => line != null));
            using (var connection = new SQLiteConnection($"Data Source={folder}data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SEX TEXT, AGE TEXT, WARD_TYPE TEXT, DATE_ADMIS DATE, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, SPEC_CODE TEXT, ORGANISM TEXT, AMP_ND10 TEXT, CIP_ND5 TEXT, CIP_NM TEXT);" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P1', 'f', '45', 'in', '2025-02-01', 'S1', '2025-02-05', 'bl', '1', 'eco', '10', '10', '2');" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P2', 'm', '45', 'in', '2025-02-01', 'S2', '2025-02-02', 'bl', '1', 'eco', '20', '', '');" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P3', 'f', '45', 'in', '2025-02-01', 'S3', '2025-02-07', 'bl', '1', 'xxx', '', '', '');" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P4', 'f', '45', 'in', '2025-02-01', 'S4', '2025-02-08', 'ur', '2', 'eco', '10', '', '');" +
                    "INSERT INTO Isolates VALUES ('TST', 'GBR', 'P5', 'm', '45', 'eme', NULL, 'S5', '2025-02-09', 'bl', '1', 'eco', '20', '', '');", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            var (exitCode, error) = commandLine.Run(arguments.Select(a => a.Replace("{folder}", folder)).ToArray());
            return (exitCode, error, folder);
        }

        // GLASS-AMR aggregated (GLASS mode): GLASS.rpt runs the RIS and samples macros of each
        // specimen, by sex, age group and origin; the RIS file counts the woman's resistant E. coli
        // from blood (45-54 years, of hospital origin: sampled on the fifth day in hospital), the
        // samples file (GLASS columns only: the analysis's own tables are not GLASS tables) both
        // women sampled for blood (the no-growth culture too).
        [Fact]
        public void GlassExportWritesTheRisAndSampleCounts()
        {
            using (var commandLine = new CommandLineTests())
            {
                var (exitCode, error, folder) = RunJob(commandLine, "GLASS", "{folder}LABGBR.TST", "2025", "3", "true", "{folder}data.sqlite", "{folder}ris.csv", "{folder}samples.csv");
                try
                {
                    Assert.True(exitCode == 0, error);
                    string[] ris = File.ReadAllLines(folder + "ris.csv");
                    Assert.Contains("GBR,2025,DS3,BLOOD,ESCCOL,F,HO,45<54,AMP,1,0,0,0,0,0", ris);
                    // ciprofloxacin by disk and by MIC: one row, the woman counted once (R by MIC)
                    Assert.Contains("GBR,2025,DS3,BLOOD,ESCCOL,F,HO,45<54,CIP,1,0,0,0,0,0", ris);
                    // the man at the emergency department without a date of admission is of community origin, as is the man on his second day
                    Assert.Contains("GBR,2025,DS3,BLOOD,ESCCOL,M,CO,45<54,AMP,0,0,2,0,0,0", ris);
                    string[] samples = File.ReadAllLines(folder + "samples.csv");
                    Assert.Equal("COUNTRY,YEAR,BATCH_ID,SPECIMEN,GENDER,ORIGIN,AGEGROUP,NUMSAMPLEDPATIENTS", samples[0]);
                    Assert.Contains("GBR,2025,DS3,BLOOD,F,HO,45<54,2", samples);
                }
                finally { Directory.Delete(folder, true); }
            }
        }

        // GLASS on a laboratory without AGE (rows by sex and origin): each row has the origin of
        // its patients and the age group UNK, the two men of community origin (one an
        // outpatient) in one row.
        [Fact]
        public void GlassExportWithoutAgeGivesEachRowItsOrigin()
        {
            using (var commandLine = new CommandLineTests())
            {
                var (exitCode, error, folder) = RunJob(commandLine, false, "GLASS", "{folder}LABGBR.TST", "2025", "3", "true", "{folder}data.sqlite", "{folder}ris.csv", "{folder}samples.csv");
                try
                {
                    Assert.True(exitCode == 0, error);
                    string[] ris = File.ReadAllLines(folder + "ris.csv");
                    Assert.Contains("GBR,2025,DS3,BLOOD,ESCCOL,F,HO,UNK,AMP,1,0,0,0,0,0", ris);
                    Assert.Single(ris, line => line.StartsWith("GBR,2025,DS3,BLOOD,ESCCOL,M,"));
                    Assert.Contains("GBR,2025,DS3,BLOOD,ESCCOL,M,CO,UNK,AMP,0,0,2,0,0,0", ris);
                    Assert.Contains("GBR,2025,DS3,BLOOD,M,CO,UNK,2", File.ReadAllLines(folder + "samples.csv"));
                }
                finally { Directory.Delete(folder, true); }
            }
        }

        // GLASS individual (WHO_INDIVIDUAL): the line listing maps the organism and the numeric
        // specimen type to their GLASS codes (WHO-LineListings ORGANISM_Map, SPEC_CODE_Map), which
        // pick the isolate's drug restrictions (ciprofloxacin, not ampicillin, for blood E. coli);
        // the interpretation listing takes the engine's breakpoints: zone 10 mm is R.
        [Fact]
        public void WhoIndividualWritesTheGlassPathogenAndSpecimen()
        {
            using (var commandLine = new CommandLineTests())
            {
                var (exitCode, error, folder) = RunJob(commandLine, "WHO_INDIVIDUAL", "{folder}LABGBR.TST", "x", "false", "2025", "{folder}data.sqlite", "{folder}out.csv");
                try
                {
                    Assert.True(exitCode == 0, error);
                    string[] lines = File.ReadAllLines(folder + "out.csv");
                    string[] header = lines[0].Split(',');
                    string[] first = lines[1].Split(',');
                    Assert.Equal("BLOOD", first[Array.IndexOf(header, "SPECIMEN")]);
                    Assert.Equal("ESCCOL", first[Array.IndexOf(header, "PATHOGEN")]);
                    Assert.Equal("CIP", first[Array.IndexOf(header, "ANTIBIOTIC")]);
                    Assert.Equal("R", first[Array.IndexOf(header, "RESULTZONESIR")]);
                }
                finally { Directory.Delete(folder, true); }
            }
        }

        // PNG (MIMETIA): with the laboratory given by full path the report runs the GLASS export and
        // its GLASS table counts the 4 patients sampled for blood.
        [Fact]
        public void MimetiaReportHoldsTheGlassPatientCount()
        {
            using (var commandLine = new CommandLineTests())
            {
                var (exitCode, error, folder) = RunJob(commandLine, "PNG", "{folder}LABGBR.TST", "{folder}png.docx", "{folder}data.sqlite");
                try
                {
                    Assert.True(exitCode == 0, error);
                    using (WordprocessingDocument document = WordprocessingDocument.Open(folder + "png.docx", false))
                    {
                        var table = document.MainDocumentPart.Document.Body.Descendants<DocumentFormat.OpenXml.Wordprocessing.Table>()
                            .First(t => t.InnerText.StartsWith("Specimen typeNumber of patients"));
                        Assert.Contains("BLOOD4", table.InnerText);
                    }
                }
                finally { Directory.Delete(folder, true); }
            }
        }
    }
}
