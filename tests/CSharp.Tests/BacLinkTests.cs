/*
 * Tests of the BacLink conversion. Most tests point every path in the static Globals at a fresh
 * temporary folder, build a format in Globals.BaclinkConfig and save it with
 * SaveConfigurationFile. They then write a small input file and dictionary beside it, run
 * ImportRoutines.BeginImport, and read the Isolates table of the output SQLite file back through
 * ReadIsolates. The setup order matters: paths and the empty country table first, then the
 * antibiotic table, then InitializeConfiguration and the field definitions, then the laboratory's
 * own names, then the save. Four tests instead call single routines: the configuration round trip,
 * the date-format parser, the dictionary reader, and the private header reader, which is reached
 * through reflection.
 */
using System;
using System.IO;
using System.Linq;
using BacLink;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // BacLink keeps a conversion format in a .cfg file: what SaveConfigurationFile writes must come
    // back the same through ReadBaclinkConfigurationFile, or a saved format loses its mapping.
    [CollectionDefinition("BacLink", DisableParallelization = true)]
    public class BacLinkCollection
    {
    }

    // BacLink keeps its whole state in static Globals: its tests do not run beside the others.
    [Collection("BacLink")]
    public class BacLinkTests
    {
        /// <summary>
        /// The format is built in memory, saved, wiped by a second InitializeConfiguration, then
        /// read back. Every assert below can only pass if its value made the trip through lab.cfg.
        /// </summary>
        [Fact]
        public void SavedConfigurationIsReadBack()
        {
            // The "N" format gives the GUID as 32 hex digits without hyphens, so each run gets its
            // own folder name. The trailing separator is needed because the code joins folders and
            // file names with plain string concatenation, as in dir + "lab.cfg".
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            // The folder must exist before the save and the import write into it.
            Directory.CreateDirectory(dir);
            // A chained assignment gives all four paths the same folder, so every file the
            // routines look for or write stays inside this test's folder.
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            // BatchMode is set on every test that saves or converts. The conversions here run with
            // a null sender and no form.
            Globals.BatchMode = true;
            // This must come before InitializeConfiguration and the import, which look up code
            // pages in Globals.CountriesTable.
            UseNoCountryTable();

            // This call gives the format its starting values. Every field set below overrides one
            // of them, so it must run before them.
            ImportRoutines.InitializeConfiguration();
            // A ref local is an alias of the static field itself, so each assignment below changes
            // Globals.BaclinkConfig and not a copy. The save and the later read both work on that
            // field.
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital (North)";
            config.LaboratoryCode = "LAB1";
            config.CountryCode = "FRA";
            // FileFormat, FieldDelimiter and Header together describe the input as a tab-separated
            // file whose first line names the columns.
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            // MethodTested index 0 matches DrugTestMethod = 0 on the drug below. A drug's method
            // number indexes into this array.
            config.ImportFile.MethodTested[0] = true;
            config.EUCAST_GuidelineCodes.Add("EUC");
            // DefineStandardImportFields fills Globals.BacLinkFields, so the LocalFieldName on
            // PatientNumber can only be set after it. FindStandardExportFields follows it, as in
            // every test that saves a format.
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            // LocalFieldName maps the standard PatientNumber field to the column headed "PATIENT"
            // in the laboratory's file.
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            // The drug array counts from 1, so a length of 2 holds exactly one drug, at index 1,
            // and slot 0 stays empty. The Criteria arrays later in this file follow the same
            // pattern.
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            // DrugResultField names the input column. DrugCalnevioCode, DrugCalnevioPotency and
            // DrugTestMethod name the drug in the output.
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMPICILLIN", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };

            // The save takes the configuration, fields, criteria and drugs as separate arguments,
            // plus a file in the temporary folder for the valid entries. It returns false when it
            // cannot write. The message "saved" shows which of the two steps failed.
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // Resetting before the read means a value that the reader never restored would show up
            // as a default, not as the value set above.
            ImportRoutines.InitializeConfiguration();
            // The file's folder and name are set again after the reset so that
            // ReadBaclinkConfigurationFile finds the lab.cfg just written.
            Globals.BaclinkConfig.ConfigurationFilePath = dir;
            Globals.BaclinkConfig.ConfigurationFileName = "lab.cfg";
            // Both flags are passed by ref, as the reader's signature requires. versionAndNameOnly
            // is false here, so the whole file is read.
            bool noMessages = true, versionAndNameOnly = false;
            Assert.True(ImportRoutines.ReadBaclinkConfigurationFile(ref noMessages, ref versionAndNameOnly), "read back");

            // A name with spaces and parentheses, a tab as the delimiter value and an added
            // guideline code cover text that a line-based file could mangle on the way back.
            Assert.Equal("Hospital (North)", Globals.BaclinkConfig.LaboratoryName);
            Assert.Equal("\t", Globals.BaclinkConfig.ImportFile.FieldDelimiter);
            Assert.Contains("EUC", Globals.BaclinkConfig.EUCAST_GuidelineCodes);
            // This assert checks that the field mapping was read back into Globals.BacLinkFields,
            // which the reader fills itself.
            Assert.Equal("PATIENT", Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName);
            // The drug is read back into slot 1 of the new Globals.ImportFileDrugs. All four of
            // its parts must survive, since the output column name depends on them.
            Assert.Equal("AMPICILLIN", Globals.ImportFileDrugs[1].DrugResultField);
            Assert.Equal("AMP", Globals.ImportFileDrugs[1].DrugCalnevioCode);
            Assert.Equal("10", Globals.ImportFileDrugs[1].DrugCalnevioPotency);
            Assert.Equal(0, Globals.ImportFileDrugs[1].DrugTestMethod);
        }

        // Converting a small tab-delimited file gives an output SQLite file with one isolate per
        // line, the organism translated through the laboratory's dictionary (or, for CALNEVIO's
        // own code, the shipped master dictionary), the disk result kept and the laboratory's
        // resistant code written as R; a code no dictionary holds is listed as unrecognised, and
        // once the user defines it the next conversion recognises it.
        [Fact]
        public void DelimitedFileIsConvertedToSQLite()
        {
            // Same fresh-folder setup as the first test; this test also converts, so it needs the
            // antibiotic table.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            // the program's code folder, where the master dictionaries ship (MainModule.SetupDefaults)
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            // LoadAntibiotics is given the temporary folder, so the breakpoint file it reads has
            // to be copied there first.
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            // The table is filled through the ref argument. A false result here means the copied
            // file was not found or not read.
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            // The input dates are day first, then month, then a four-digit year, separated by
            // slashes.
            config.SpecimenDate.DateFormat = "DD/MM/YYYY";
            // The input file and the dictionary files are given the same code page.
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            // A result equal to "RES" in the input is written as "R". Row P3 below checks this.
            config.ResistantCodes = "RES";
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            // Three of the input's four columns are mapped to standard fields. The fourth, "AMP",
            // is the drug's result column, set through ImportFileDrugs.
            Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.LocalFieldName = "DATE";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            // The output column that the asserts read for this drug is AMP_ND10.
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            // The dictionary's folder and file name are part of the format and go into lab.cfg
            // with the save.
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            // The laboratory dictionary has a header line and one code: E.COLI translates to eco.
            // KLEB is in no dictionary here, while "sau" is expected to pass as a code from the
            // shipped master dictionary.
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            // The format is saved after the dictionary is named, so lab.cfg records where the
            // dictionary is. The import then reads the format from this file.
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // The input has four data lines: E.COLI with 25, KLEB with 12, E.COLI with the
            // resistant code, and sau with 25.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tDATE\tORG\tAMP\r\nP1\t03/02/2024\tE.COLI\t25\r\nP2\t04/02/2024\tKLEB\t12\r\nP3\t05/02/2024\tE.COLI\tRES\r\nP4\t06/02/2024\tsau\t25\r\n");

            // BeginImport has the signature of a DoWork handler. The input path, output path and
            // other options travel in the event's Argument, and the outcome comes back in
            // args.Result.
            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            // The sender is null because there is no worker to report progress to.
            ImportRoutines.BeginImport(null, args);

            // The result is a Tuple<bool, long>. Item1 is true here because KLEB went
            // unrecognised, and Item2 is expected to be 4, one for each data line.
            Assert.True(((Tuple<bool, long>)args.Result).Item1, "unrecognised codes");
            Assert.Equal(4L, ((Tuple<bool, long>)args.Result).Item2);
            // ReadIsolates orders the rows by PATIENT_ID, so P1 to P4 are rows 0 to 3.
            var isolates = ReadIsolates(dir + "out.sqlite");
            Assert.Equal("eco", isolates.Rows[0]["ORGANISM"]);
            Assert.Equal("25", isolates.Rows[0]["AMP_ND10"]);
            Assert.Equal("P2", isolates.Rows[1]["PATIENT_ID"]);
            // An unrecognised code still produces an isolate, and LOCAL_ORG keeps the laboratory's
            // own code.
            Assert.Equal("KLEB", isolates.Rows[1]["LOCAL_ORG"]);
            Assert.Equal("R", isolates.Rows[2]["AMP_ND10"]);
            Assert.Equal("sau", isolates.Rows[3]["ORGANISM"]);
            // The list of new codes goes beside the output, named "out_" plus BaclinkNewCodeFile.
            // Its line holds the dictionary ("Organism"), the code, its count of 1 and the patient
            // P2, ending in a tab. Trim removes only the line ending.
            Assert.Equal("Organism\tKLEB\t1\tP2\t", File.ReadAllText(dir + "out_" + Globals.BaclinkNewCodeFile).Trim('\r', '\n'));

            // The user defines the new code; the next conversion recognises it.
            var entry = new DictionaryInfoEntry { DictLocalCode = "KLEB", DictCalnevioCode = "kpn", DictFullText = "Klebsiella pneumoniae" };
            // Both arguments are passed by ref, and the entry is written into the organism
            // dictionary that the format names. The next conversion then reads the dictionary with
            // KLEB mapped to kpn.
            ImportRoutines.SaveCodeToDictionary(ref Globals.BaclinkConfig.OrganismDictionary, ref entry);
            args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);
            // With KLEB now in the dictionary, Item1 turns false.
            Assert.False(((Tuple<bool, long>)args.Result).Item1, "all codes recognised");
            // The same output path is written again, and row 1 (P2) now carries the translated
            // code.
            Assert.Equal("kpn", ReadIsolates(dir + "out.sqlite").Rows[1]["ORGANISM"]);

            // An isolate criterion of the format's data filter leaves the other isolates out.
            Globals.Criteria = new Criteria[2];
            // TextValues holds its items between tabs. The filter matches the translated code kpn,
            // not the input's KLEB.
            Globals.Criteria[1] = new Criteria { VariableFieldNumber = Globals.FieldNumber.Organism, TextValues = "\tkpn\t", DisplayText = "kpn" };
            // The criterion reaches the conversion only through lab.cfg, so the format is saved
            // again with it.
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile));
            // Replacing the in-memory criteria with an array holding only the unused slot 0 leaves
            // the saved file as the only source of the filter. This setting also carries over to
            // the tests that follow.
            Globals.Criteria = new Criteria[1];
            args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);
            // Single() fails unless exactly one isolate is left, and that isolate must be P2, the
            // only kpn.
            Assert.Equal("P2", ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Single()["PATIENT_ID"]);
        }

        // A data filter on the age in plain years ("18-65") keeps the isolates of those ages.
        [Fact]
        public void AgeCriterionInYearsKeepsTheIsolatesOfThoseAges()
        {
            // Same fresh-folder setup and antibiotic table as the conversion test above.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            // Age replaces the specimen date of the earlier test. This format maps no date column,
            // so no date format is set.
            Globals.BacLinkFields[Globals.FieldNumber.Age].ImportField.LocalFieldName = "AGE";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            Globals.Criteria = new Criteria[2];
            // StartAge and EndAge are strings, and DisplayText is the text of the range ("18-65").
            Globals.Criteria[1] = new Criteria { VariableFieldNumber = Globals.FieldNumber.Age, StartAge = "18", EndAge = "65", DisplayText = "18-65" };
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // Emptied after the save so that only the saved criterion filters the run.
            Globals.Criteria = new Criteria[1];
            // The ages are 30, 70 and 5. Only 30 lies in 18 to 65, so P1 is the only isolate kept.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tAGE\tORG\tAMP\r\nP1\t30\tE.COLI\t25\r\nP2\t70\tE.COLI\t25\r\nP3\t5\tE.COLI\t25\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);

            // Assert.Equal compares the sequences item by item, so any extra isolate or a
            // different order fails the test.
            Assert.Equal(new[] { "P1" }, ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Select(r => (string)r["PATIENT_ID"]));
        }

        // Senegal (laboratory FAN), text delimited: ages written with year, month or day words
        // reach the output as years, months ("m") and days ("d").
        [Fact]
        public void SenegalAgeWordsBecomeYearsMonthsAndDays()
        {
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            // This format differs from the age test in its laboratory and country codes and in the
            // dictionary file name, which carries the laboratory code.
            config.LaboratoryCode = "FAN";
            config.CountryCode = "SEN";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            Globals.BacLinkFields[Globals.FieldNumber.Age].ImportField.LocalFieldName = "AGE";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            config.OrganismDictionary.DictFilePath = dir;
            // The dictionary file name follows the "CodeDict_Organism_" plus laboratory code
            // pattern used by the other tests.
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_FAN.txt";
            File.WriteAllText(dir + "CodeDict_Organism_FAN.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // The ages are written with the French words "ans", "mois" and "jours" after the
            // number.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tAGE\tORG\tAMP\r\nP1\t12 ans\tE.COLI\t25\r\nP2\t3 mois\tE.COLI\t25\r\nP3\t15 jours\tE.COLI\t25\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);

            // Years come out as the plain number, while months and days take the suffixes "m" and
            // "d".
            Assert.Equal(new[] { "12", "3m", "15d" }, ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Select(r => (string)r["AGE"]));
        }

        // A Sensititre interface format whose organism and antibiotic dictionaries name E.COLI
        // and AMP.
        private static string SensititreFormat()
        {
            // This helper builds the format on the same fresh folder and then returns the folder.
            // Each caller writes its own lab.txt there and runs the conversion.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            // In this format each record is one line of fields separated by "|", with no header
            // line. No local field names are set, unlike the delimited tests.
            config.ImportFile.FileFormat = BacLinkInputFileFormats.SensititreInterface;
            config.ImportFile.FieldDelimiter = "|";
            // MethodTested index 1 marks the results in this format. The test reads them from an
            // AMP_NM column.
            config.ImportFile.MethodTested[1] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            // The order line's date is written with no delimiters, year first.
            config.SpecimenDate.DateFormat = "YYYYMMDD";
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            // Each result line names its drug, which the antibiotic dictionary translates.
            config.ImportFile.VariableSequence = true;
            // Because VariableSequence is on, AMP on a result line is translated through this
            // dictionary rather than matched against a fixed column.
            config.AntibioticDictionary.DictFilePath = dir;
            config.AntibioticDictionary.DictFileName = "CodeDict_Antibiotic_LAB.txt";
            File.WriteAllText(dir + "CodeDict_Antibiotic_LAB.txt", "LOCAL ANTIBIOTIC CODE\tCALNEVIO ANTIBIOTIC CODE\tANTIBIOTIC NAME\r\nAMP\tAMP\tAmpicillin\r\n");
            // Both dictionaries are named before the save, so lab.cfg holds their locations.
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            return dir;
        }

        // A Sensititre interface file closed by its terminator line "L|1|N": the terminator
        // carries nothing, so the isolate of the file comes out with its MIC result.
        [Fact]
        public void SensititreTerminatorLineKeepsTheIsolate()
        {
            // The format and folder come from the helper. Only the input file differs from one
            // test to the next.
            string dir = SensititreFormat();
            // The order line holds the date in part 7 of field 5, the specimen type, location
            // and department in fields 16, 28 and 30.
            File.WriteAllText(dir + "lab.txt", "H|\\^&|||SENSITITRE\r\nP|1|P1|||DOE^JOHN|||M\r\n"
                + "O|1|S1||^^^^^^20240305|||||||||||URINE||||||||||||W1||MED\r\n"
                + "C|1|I|PRELIMID^^E.COLI|G\r\nR|1|^^^^AMP^^MIC|8|ug/ml\r\nL|1|N\r\n");

            // The conversion reads lab.cfg from the helper's folder, because Globals.BaclinkConfig
            // still names it.
            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);

            // Single() fails if the closing line creates a second, empty isolate or if no isolate
            // is written.
            var isolate = ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Single();
            Assert.Equal("P1", isolate["PATIENT_ID"]);
            Assert.Equal("eco", isolate["ORGANISM"]);
            // The value 8 from the result line is the MIC.
            Assert.Equal("8", isolate["AMP_NM"]);
        }

        // A Sensititre interface file of two patients, each with one order, its organism and one
        // MIC result: the records of the second patient belong to one isolate, so the file gives
        // two isolates and no third one without organism or result.
        [Fact]
        public void SensititreSecondPatientGivesOneIsolate()
        {
            // Same format as above; this input adds a second block for a second patient.
            string dir = SensititreFormat();
            // Each patient line is followed by one order, one organism line and one result line.
            // The second patient has 16 as its result.
            File.WriteAllText(dir + "lab.txt", "H|\\^&|||SENSITITRE\r\nP|1|P1|||DOE^JOHN|||M\r\n"
                + "O|1|S1||^^^^^^20240305|||||||||||URINE||||||||||||W1||MED\r\n"
                + "C|1|I|PRELIMID^^E.COLI|G\r\nR|1|^^^^AMP^^MIC|8|ug/ml\r\n"
                + "P|2|P2|||ROE^JANE|||F\r\n"
                + "O|1|S2||^^^^^^20240306|||||||||||BLOOD||||||||||||W2||MED\r\n"
                + "C|1|I|PRELIMID^^E.COLI|G\r\nR|1|^^^^AMP^^MIC|16|ug/ml\r\nL|1|N\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);

            // ToList materialises the rows once so that the three selects below read the same
            // list.
            var isolates = ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().ToList();
            // Exactly two patients must appear, in PATIENT_ID order. The `as string` cast gives
            // null for a DBNull value, which would fail the comparison.
            Assert.Equal(new[] { "P1", "P2" }, isolates.Select(r => r["PATIENT_ID"] as string));
            Assert.Equal(new[] { "eco", "eco" }, isolates.Select(r => r["ORGANISM"] as string));
            // Each isolate keeps its own result: 8 for P1 and 16 for P2.
            Assert.Equal(new[] { "8", "16" }, isolates.Select(r => r["AMP_NM"] as string));
        }

        // A data filter on the organism whose item holds asterisks: a lone "*" keeps every
        // isolate, and "e*o", with the asterisk in the middle, keeps the isolates whose whole
        // organism code matches it.
        [Theory]
        [InlineData("*", new[] { "P1", "P2", "P3" })]
        [InlineData("e*o", new[] { "P1", "P3" })]
        public void WildcardOrganismCriterionKeepsTheMatchingIsolates(string item, string[] kept)
        {
            // Same fresh-folder setup and antibiotic table as the conversion test above; it runs
            // once for each InlineData row.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            Globals.Criteria = new Criteria[2];
            // The item is wrapped in tabs, as TextValues expects, and DisplayText shows the bare
            // item.
            Globals.Criteria[1] = new Criteria { VariableFieldNumber = Globals.FieldNumber.Organism, TextValues = "\t" + item + "\t", DisplayText = item };
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            // This dictionary translates both codes, so the filter sees eco for P1 and P3 and kpn
            // for P2.
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\nKLEB\tkpn\tKlebsiella pneumoniae\r\n");
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // Emptied after the save so that only the saved criterion filters the run.
            Globals.Criteria = new Criteria[1];
            // The input has two E.COLI lines and one KLEB line.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tORG\tAMP\r\nP1\tE.COLI\t25\r\nP2\tKLEB\t25\r\nP3\tE.COLI\t25\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);

            // With "*" all three isolates are kept. With "e*o", eco matches from its first to its
            // last letter, but kpn does not.
            Assert.Equal(kept, ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Select(r => (string)r["PATIENT_ID"]));
        }

        // A data filter criterion marked Exclude is saved with "(Exclude)" and, read back, leaves
        // out the isolates it matches.
        [Fact]
        public void ExcludeCriterionLineLeavesOutTheMatchingIsolates()
        {
            // Same fresh-folder setup and antibiotic table as the conversion test above.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            // Slot 0 holds a default Criteria so that the exclude criterion sits in slot 1.
            // ExcludeIsolate turns a match into leaving the isolate out.
            Globals.Criteria = new[] { new Criteria(), new Criteria { VariableFieldNumber = Globals.FieldNumber.Organism, ExcludeIsolate = true, TextValues = "\teco\t" } };
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            // Both codes are in the dictionary, so each isolate is filtered by its translated
            // code.
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\nKLEB\tkpn\tKlebsiella pneumoniae\r\n");
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // Emptied after the save so that only the saved criterion filters the run.
            Globals.Criteria = new Criteria[1];
            // P1 and P3 are E.COLI (eco) and P2 is KLEB (kpn).
            File.WriteAllText(dir + "lab.txt", "PATIENT\tORG\tAMP\r\nP1\tE.COLI\t25\r\nP2\tKLEB\t25\r\nP3\tE.COLI\t25\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);
            // Emptied again after the run, so the exclude criterion is not left in Globals for the
            // next test.
            Globals.Criteria = new Criteria[1];

            // Only P2, the one isolate that is not eco, is left.
            Assert.Equal(new[] { "P2" }, ReadIsolates(dir + "out.sqlite").Rows.Cast<System.Data.DataRow>().Select(r => (string)r["PATIENT_ID"]));
        }

        // A file read one antibiotic per row, where one configured drug's result column is
        // missing: the other drug keeps its own name and result columns together.
        [Fact]
        public void VariableSequenceHeaderKeepsEachDrugsColumnsTogether()
        {
            // This test needs no folder or saved format. It calls the header reader straight on
            // the in-memory configuration.
            ImportRoutines.InitializeConfiguration();
            Globals.BaclinkConfig.ImportFile.FieldDelimiter = "\t";
            Globals.BaclinkConfig.ImportFile.VariableSequence = true;
            Globals.BaclinkConfig.UseAntibioticDictionary = true;
            // Two drugs sit in slots 1 and 2, each naming a column for the drug's name and a
            // column for its result.
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[3];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugNameField = "DISK NAME", DrugResultField = "ZONE" };
            Globals.ImportFileDrugs[2] = new Type_ImportAntibioticFields { DrugNameField = "MIC NAME", DrugResultField = "MIC" };

            // GetMethod returns null if the private static method is renamed or its binding
            // changes, and the Invoke below then throws NullReferenceException.
            var openHeader = typeof(ImportRoutines).GetMethod("OpenDelimitedHeader", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);
            // The header has no ZONE column, so drug 1 lacks its result column. The two null
            // arguments fill the method's remaining parameters.
            openHeader.Invoke(null, new object[] { "PATIENT\tDISK NAME\tMIC NAME\tMIC", null, null });

            // Skip(1) passes over slot 0. Single() proves the drug missing its result column was
            // dropped, and the one left is the MIC drug.
            Assert.Equal("MIC NAME", Globals.ImportFileDrugs.Skip(1).Single().DrugNameField);
            // The remaining drug moves to slot 1 and keeps its own result column, MIC, not the
            // disk drug's.
            Assert.Equal("MIC", Globals.ImportFileDrugs[1].DrugResultField);
        }

        /// <summary>
        /// Reads the whole Isolates table of an output file, ordered by PATIENT_ID so that the
        /// tests can index rows by position.
        /// </summary>
        private static System.Data.DataTable ReadIsolates(string file)
        {
            // The using block closes the connection when it ends. The returned DataTable holds its
            // own copy of the rows, so it stays readable afterwards.
            using (var conn = new System.Data.SQLite.SQLiteConnection("Data Source=" + file))
            {
                conn.Open();
                var isolates = new System.Data.DataTable();
                // Fill runs the query and loads every column and row into the table. Its column
                // names are those of the output, such as PATIENT_ID, ORGANISM and AMP_ND10.
                new System.Data.SQLite.SQLiteDataAdapter("SELECT * FROM Isolates ORDER BY PATIENT_ID", conn).Fill(isolates);
                return isolates;
            }
        }

        // The program fills Globals.CountriesTable at its start (SetupDefaults); here an empty one
        // keyed as the code-page lookups expect (countries then take the machine's code pages).
        private static void UseNoCountryTable()
        {
            // The table has no rows, so a lookup by country code finds nothing.
            var countries = new System.Data.DataTable();
            // Columns.Add returns the new column, so the column is added and made the primary key
            // in one statement. A key is needed for DataTable.Rows.Find to work.
            countries.PrimaryKey = new[] { countries.Columns.Add("ISO3_97", typeof(string)) };
            Globals.CountriesTable = countries;
        }

        // A date format without delimiters is read by character position.
        [Fact]
        public void DateFormatWithoutDelimiterIsReadByPosition()
        {
            // The date parser fills the struct through the ref argument. A new one starts with no
            // positions set.
            var date = new Type_ImportDate();
            // The third argument is false for this call.
            ImportRoutines.DefineDateFormat("YYYYMMDD", ref date, false);
            Assert.Equal(string.Empty, date.DateDelimiter);
            // Positions count from 1: the year occupies characters 1 to 4, the month 5 and 6, and
            // the day 7 and 8.
            Assert.Equal(1, date.YearPosition);
            Assert.Equal(5, date.MonthPosition);
            Assert.Equal(7, date.DayPosition);
            // Four Y letters mean a four-digit year, so HasCentury is true.
            Assert.True(date.HasCentury);
        }

        // A conversion that stops because its format file is gone lists none of the previous
        // conversion's unrecognised codes as its own.
        [Fact]
        public void StoppedConversionListsNoCodesOfThePreviousOne()
        {
            // Same fresh-folder setup and antibiotic table as the conversion test above.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            Globals.BatchMode = true;
            UseNoCountryTable();
            Globals.ApplicationMachinePath = Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
            File.Copy(Globals.ApplicationMachinePath + "LEGACY_GENERAL_BREAKPOINTS.txt", dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));

            ImportRoutines.InitializeConfiguration();
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = "lab.cfg";
            config.LaboratoryName = "Hospital";
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            config.ImportFile.MethodTested[0] = true;
            config.ImportFile.CodePage = config.DictionaryFileCodePage = 65001;
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
            Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
            Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            config.OrganismDictionary.DictFilePath = dir;
            config.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile), "saved");
            // The input has one known code (E.COLI) and one unknown code (KLEB), so the first run
            // lists KLEB.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tORG\tAMP\r\nP1\tE.COLI\t25\r\nP2\tKLEB\t12\r\n");

            var args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "out.sqlite", null));
            ImportRoutines.BeginImport(null, args);
            // The list's name comes from the output file, so this one starts with "out_".
            Assert.Contains("KLEB", File.ReadAllText(dir + "out_" + Globals.BaclinkNewCodeFile));

            // With lab.cfg gone, the second run cannot read its format and stops.
            File.Delete(dir + "lab.cfg");
            // A new output name gives the second run its own list file, "again_" plus
            // BaclinkNewCodeFile, apart from the first run's list.
            args = new System.ComponentModel.DoWorkEventArgs(new AnalysisLaunchOptions(dir + "lab.txt", string.Empty, dir + "again.sqlite", null));
            ImportRoutines.BeginImport(null, args);
            string listed = dir + "again_" + Globals.BaclinkNewCodeFile;
            // The stopped run may write no list at all, so a missing file counts as an empty list.
            // A list that carries over KLEB fails the test.
            Assert.DoesNotContain("KLEB", File.Exists(listed) ? File.ReadAllText(listed) : string.Empty);
        }

        // An empty text dictionary is read as a dictionary without codes; it does not throw.
        [Fact]
        public void EmptyTextDictionaryIsReadWithoutCodes()
        {
            // This test needs only a folder and a code page, not the full conversion setup.
            string dir = Path.Combine(Path.GetTempPath(), "baclink" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            ImportRoutines.InitializeConfiguration();
            // The dictionary is read with the configuration's dictionary code page, so this must
            // be set after the reset.
            Globals.BaclinkConfig.DictionaryFileCodePage = 65001;
            // A file of zero bytes has no header line and no codes.
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", string.Empty);
            // DictFieldName ties the dictionary to the organism field, as the organism dictionary
            // in the conversion tests is.
            var dictionary = new DictionaryInfo { DictFilePath = dir, DictFileName = "CodeDict_Organism_LAB.txt", DictFieldName = CommonFields.Microbiology.Organism };
            string[] headers = new string[1];
            // codes starts null and the reader fills it through the ref argument, together with
            // headers, maxCodes and the two flags.
            DictionaryInfoEntry[] codes = null;
            int maxCodes = 0;
            bool validCheck = false, update = false;

            // The mode is CodeDictionary. A true result shows the empty file was accepted rather
            // than reported as a failure.
            Assert.True(ImportRoutines.ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, ref dictionary, ref headers, ref codes, ref maxCodes, ref validCheck, ref update));
            // The reader returns an array with exactly one element rather than null.
            Assert.Single(codes);
        }
    }
}
