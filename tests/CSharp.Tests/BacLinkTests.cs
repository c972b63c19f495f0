using System;
using System.IO;
using BacLink;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // BacLink keeps a conversion format in a .cfg file: what SaveConfigurationFile writes must come
    // back the same through ReadBaclinkConfigurationFile, or a saved format loses its mapping.
    public class BacLinkTests
    {
        [Fact]
        public void SavedConfigurationIsReadBack()
        {
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital (North)";
            config.LaboratoryCode = "LAB1";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.EUCAST_GuidelineCodes.Add("EUC");
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMPICILLIN", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };

            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            ImportRoutines.InitializeConfiguration();
            Globals.BaclinkConfig.ConfigurationFilePath = dir;
            Globals.BaclinkConfig.ConfigurationFileName = "lab.cfg";
            bool noMessages = true, versionAndNameOnly = false;
            Assert.True(ImportRoutines.ReadBaclinkConfigurationFile(ref noMessages, ref versionAndNameOnly), "read back");

            Assert.Equal("Hospital (North)", Globals.BaclinkConfig.LaboratoryName);
            Assert.Equal("\t", Globals.BaclinkConfig.ImportFile.FieldDelimiter);
            Assert.Contains("EUC", Globals.BaclinkConfig.EUCAST_GuidelineCodes);
            Assert.Equal("PATIENT", Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName);
            Assert.Equal("AMPICILLIN", Globals.ImportFileDrugs[1].DrugResultField);
            Assert.Equal("AMP", Globals.ImportFileDrugs[1].DrugCalnevioCode);
            Assert.Equal("10", Globals.ImportFileDrugs[1].DrugCalnevioPotency);
            Assert.Equal(0, Globals.ImportFileDrugs[1].DrugTestMethod);
        }

        // The program fills Globals.CountriesTable at its start (SetupDefaults); here an empty one
        // keyed as the code-page lookups expect (countries then take the machine's code pages).
        private static void UseNoCountryTable()
        {
            var countries = new System.Data.DataTable();
            countries.PrimaryKey = new[] { countries.Columns.Add("ISO3_97", typeof(string)) };
            Globals.CountriesTable = countries;
        }

        // A date format without delimiters is read by character position.
        [Fact]
        public void DateFormatWithoutDelimiterIsReadByPosition()
        {
            var date = new Type_ImportDate();
            ImportRoutines.DefineDateFormat("YYYYMMDD", ref date, false);
            Assert.Equal(string.Empty, date.DateDelimiter);
            Assert.Equal(1, date.YearPosition);
            Assert.Equal(5, date.MonthPosition);
            Assert.Equal(7, date.DayPosition);
            Assert.True(date.HasCentury);
        }
    }
}
