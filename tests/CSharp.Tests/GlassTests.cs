using System;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using CALNEVIO;
using CALNEVIO.GLASS.Validation;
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
    }
}
