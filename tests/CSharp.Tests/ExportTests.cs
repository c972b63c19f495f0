using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using CALNEVIO.CALSAZA.Components;
using CALNEVIO.QUARIVAN_AnimalHealth;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // The export record writers and the programme-laboratory dialogs that are in the build.
    public class ExportTests
    {
        // DalmeRix (CALSAZA) record: a sample with one isolate read still writes the fixed
        // 4680-character layout (five isolate slots), and the run settings apply: the facility
        // code override replaces the sample's own, and an unhashed patient ID is written as read.
        [Fact]
        public void DalmeRixRecordKeepsItsLayoutAndAppliesTheRunSettings()
        {
            bool savedHash = Sample.HashPatientID;
            int savedOverride = Sample.FacilityCodeOverride;
            try
            {
                Sample.HashPatientID = false;
                Sample.FacilityCodeOverride = 7;
                var sample = new Sample();
                sample.BasicPatientData.SetFacilityCode(3);
                sample.BasicPatientData.PatientID = "P123";
                var isolate = new Sample.BacterialTestDataSection.Isolate();
                isolate.SetIsolatedBacterium(123);
                sample.BacterialTestData.Isolates.Add(isolate);

                string record = sample.ToString();

                Assert.Equal(4680, record.Length);
                Assert.Equal("00007", record.Substring(1, 5));
                Assert.Equal("P123".PadLeft(30), record.Substring(6, 30));
            }
            finally
            {
                Sample.HashPatientID = savedHash;
                Sample.FacilityCodeOverride = savedOverride;
            }
        }

        // AMRIS drug result: the column texts it writes. A blank interpretation is "no
        // interpretation", an unknown code "invalid" (kept apart); a MIC result is named broth
        // microdilution, a test code without an AMRIS name gives an empty column; any guideline
        // other than CLSI/EUCAST is "Other", a blank one empty.
        [Fact]
        public void AmrisDrugResultWritesItsColumnTexts()
        {
            var mic = new CALNEVIO.AMRIS.DrugResult("Ampicillin", "X", TorroTec.Drug.TestCodes.MIC, "8", AMRIE.Library.Constants.InterpretationCodes.NonSusceptible);
            var blank = new CALNEVIO.AMRIS.DrugResult("Ampicillin", " ", TorroTec.Drug.TestCodes.None, null, "");
            var unknown = new CALNEVIO.AMRIS.DrugResult("Ampicillin", null, TorroTec.Drug.TestCodes.Zone, "20", "Q");

            Assert.Equal("non-susceptible", mic.Interpretation);
            Assert.Equal("no interpretation", blank.Interpretation);
            Assert.Equal("invalid", unknown.Interpretation);
            Assert.Equal("Broth microdilution (Sensititre, MicroScan)", mic.TestMethod);
            Assert.Equal("Disk diffusion", unknown.TestMethod);
            Assert.Equal(string.Empty, blank.TestMethod);
            Assert.Equal("Other", mic.Guideline);
            Assert.Equal(string.Empty, blank.Guideline);
            Assert.Equal(string.Empty, blank.Measurement);
        }

        // AMRIS drug result: an interpretation code read first in lower case (an unknown code,
        // "invalid") does not make the same code in its own case invalid afterwards.
        [Fact]
        public void AmrisDrugResultReadsACodeAfterItsLowerCaseForm()
        {
            var lowerCase = new CALNEVIO.AMRIS.DrugResult("Ampicillin", "X", TorroTec.Drug.TestCodes.MIC, "8", "nwt");
            var code = new CALNEVIO.AMRIS.DrugResult("Ampicillin", "X", TorroTec.Drug.TestCodes.MIC, "8", AMRIE.Library.Constants.InterpretationCodes.NonWildType);

            Assert.Equal("invalid", lowerCase.Interpretation);
            Assert.Equal("non-wild-type", code.Interpretation);
        }

        // A sample holds at most five isolates: the sixth finds no space.
        [Fact]
        public void DalmeRixSampleTakesFiveIsolates()
        {
            var sample = new Sample();
            for (int i = 0; i < 5; i++)
            {
                Assert.True(sample.BacterialTestData.IsolateSpaceAvailable);
                sample.BacterialTestData.Isolates.Add(new Sample.BacterialTestDataSection.Isolate());
            }
            Assert.False(sample.BacterialTestData.IsolateSpaceAvailable);
        }

        // DalmeRix isolate: a bacterial amount between 100 and 1000 is written as the lowest
        // amount code, not as the code of no amount.
        [Fact]
        public void DalmeRixAmountBelow1000IsTheLowestCode()
        {
            var isolate = new Sample.BacterialTestDataSection.Isolate();
            isolate.SetAmountOfBacterium(500);
            Assert.Equal("1", isolate.AmountOfBacterium);
        }

        // QUARIVAN: a laboratory of diseased aquatic animals only is offered the aquatic panel
        // alone, and all offered panels start ticked.
        [Fact]
        public void QuarivanAquaticModuleOffersOnlyTheAquaticPanel()
        {
            using (var form = new QUARIVAN_PanelConfiguration(new List<string> { DataFieldModules.QUARIVAN_DiseasedAquaticAnimals }))
            {
                Assert.Equal(new[] { "ASAq_GramNegative" }, form.RetrieveFormOptions());
            }
        }

        // EARS-Vet antibiotic line: a disk test is "disk diffusion" with its disk load, a MIC
        // "broth microdilution" without one, and a result of the lab's third (agar) method gets
        // no technique name; a guideline outside CLSI/EUCAST/SFM is "Other", SFM is the vet name.
        [Fact]
        public void EarsVetAntibioticNamesItsTechniqueAndStandard()
        {
            var disk = new TorroTec.Drug { DrugNameEnglish = "Ampicillin", DrugGuideline = "SFM", TestMethod = TorroTec.Drug.TestCodes.Disk, DiskPotency = "10" };
            var mic = new TorroTec.Drug { DrugNameEnglish = "Ampicillin", DrugGuideline = "DIN", TestMethod = TorroTec.Drug.TestCodes.Dilution, DiskPotency = "10" };
            var agar = new TorroTec.Drug { DrugNameEnglish = "Ampicillin", DrugGuideline = "CLSI", TestMethod = TorroTec.Drug.TestCodes.Agar };

            var diskLine = new CALNEVIO.EARS_Vet.Antibiotic(disk, "18", "").Export();
            var micLine = new CALNEVIO.EARS_Vet.Antibiotic(mic, "4", "").Export();
            var agarLine = new CALNEVIO.EARS_Vet.Antibiotic(agar, "2", "").Export();

            Assert.Equal("disk diffusion", diskLine.Item1);
            Assert.Equal(new[] { "CA-SFM Vet", "", "Ampicillin", "18", "10" }, diskLine.Item2);
            Assert.Equal("broth microdilution", micLine.Item1);
            Assert.Equal(new[] { "Other", "", "Ampicillin", "4", "" }, micLine.Item2);
            Assert.Equal(string.Empty, agarLine.Item1);
            Assert.Equal("CLSI", agarLine.Item2[0]);
        }

        // INFECT-AMR result columns: a ">" MIC is the next doubling dilution, "<=" is dropped and a
        // bare "<" gives no value; a zone is clamped to 6..60 and fills only the disk column;
        // NS is written "r", SDD "i", an unknown interpretation nothing.
        [Fact]
        public void InfectAmrResultWritesItsMeasurementAndInterpretationColumns()
        {
            var above = new CALNEVIO.INFECT_AMR.INFECT_AMR_Record.DrugResult("Ampicillin", TorroTec.Drug.TestCodes.MIC, ">32", "NS");
            var atMost = new CALNEVIO.INFECT_AMR.INFECT_AMR_Record.DrugResult("Ampicillin", TorroTec.Drug.TestCodes.ETest, "<=0.5", "SDD");
            var below = new CALNEVIO.INFECT_AMR.INFECT_AMR_Record.DrugResult("Ampicillin", TorroTec.Drug.TestCodes.MIC, "<0.5", "Q");
            var zone = new CALNEVIO.INFECT_AMR.INFECT_AMR_Record.DrugResult("Ampicillin", TorroTec.Drug.TestCodes.Zone, "75", "");

            Assert.Equal("64", above.resistance_quantitative_mic);
            Assert.Equal("0.5", atMost.resistance_quantitative_mic);
            Assert.Equal(string.Empty, below.resistance_quantitative_mic);
            Assert.Equal("60", zone.resistance_quantitative_disc_diffusion);
            Assert.Equal(string.Empty, zone.resistance_quantitative_mic);
            Assert.Equal(string.Empty, above.resistance_quantitative_disc_diffusion);
            Assert.Equal("r", above.resistance_qualitative);
            Assert.Equal("i", atMost.resistance_qualitative);
            Assert.Equal(string.Empty, below.resistance_qualitative);
        }

        // Opens the combine/export form as the menu does, over a laboratory with no fields, with
        // the code databases beside the program.
        private static void WithExportForm(System.Action<ExportCALNEVIO_Data> use)
        {
            string savedCodePath = Globals.s_applicationCodePath;
            var savedFields = Globals.s_labDataFields;
            var savedLaboratory = Globals.Laboratory;
            try
            {
                Globals.s_applicationCodePath = Path.Combine(Path.GetDirectoryName(typeof(Globals).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
                Globals.s_labDataFields = new TorroTec.DataField[1];
                Globals.Laboratory = new LaboratoryInfo();
                using (var form = new ExportCALNEVIO_Data())
                {
                    form.Show();
                    use(form);
                    form.Close();
                }
            }
            finally
            {
                Globals.s_applicationCodePath = savedCodePath;
                Globals.s_labDataFields = savedFields;
                Globals.Laboratory = savedLaboratory;
            }
        }

        // The combine/export form (Data entry > Combine or export data files): its Load reads the
        // EARS-Vet partner list from the code database beside the program and offers every
        // export target.
        [Fact]
        public void ExportFormOpensWithEveryExportTarget()
        {
            List<string> formats = null;
            WithExportForm(form => formats = ((KeyValuePair<string, string>[])form.CombineFileFormatComboBox.DataSource).Select(p => p.Value).ToList());

            Assert.Equal(new[]
            {
                TorroTec.DataFileFormats.CALNEVIO, TorroTec.DataFileFormats.EARSNetCAESAR, TorroTec.DataFileFormats.EARSVet, TorroTec.DataFileFormats.GLASS,
                TorroTec.DataFileFormats.WHO_IndividualStudy, TorroTec.DataFileFormats.GLASS_Fungi, TorroTec.DataFileFormats.CALTELIO_Study,
                TorroTec.DataFileFormats.PAHO_ReLAVRA, TorroTec.DataFileFormats.TelviRen_Model_A, TorroTec.DataFileFormats.TelviRen_Model_B,
                TorroTec.DataFileFormats.CAPTURA, TorroTec.DataFileFormats.AMRIS, TorroTec.DataFileFormats.GARRARIX, TorroTec.DataFileFormats.DalmeRix,
                TorroTec.DataFileFormats.INFECT_AMR, TorroTec.DataFileFormats.DHIS2, TorroTec.DataFileFormats.Text,
            }.OrderBy(f => f), formats.OrderBy(f => f));
        }

        // The form's run for "CALNEVIO (combine or encrypt)" with protection off: the records of
        // both data files go into the one new file as they were.
        [Fact]
        public void ExportFormCombinesTwoDataFilesIntoOne()
        {
            string dir = Path.Combine(Path.GetTempPath(), "combine_" + System.Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            try
            {
                foreach (var file in new[] { "a", "b" })
                {
                    using (var connection = new SQLiteConnection($"Data Source={dir}{file}.sqlite"))
                    {
                        connection.Open();
                        new SQLiteCommand($"CREATE TABLE Isolates (PATIENT_ID TEXT, ORGANISM TEXT); INSERT INTO Isolates VALUES ('P-{file}', 'eco');", connection).ExecuteNonQuery();
                    }
                }
                WithExportForm(form =>
                {
                    void Set(string name, object value) => typeof(ExportCALNEVIO_Data).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, value);
                    Set("_combineFileFormat", TorroTec.DataFileFormats.CALNEVIO);
                    Set("_combineDataFiles", new[] { null, new TorroTec.FileNameInfo("a.sqlite", dir), new TorroTec.FileNameInfo("b.sqlite", dir) });
                    Set("_outputFilePath", dir);
                    Set("_outputFileName", "all.sqlite");
                    typeof(ExportCALNEVIO_Data).GetProperty("EncryptPatientInformation", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, false);

                    typeof(ExportCALNEVIO_Data).GetMethod("RunProcess", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, new DoWorkEventArgs(CultureInfo.InvariantCulture) });
                });
                SQLiteConnection.ClearAllPools();

                using (var connection = new SQLiteConnection($"Data Source={dir}all.sqlite"))
                {
                    connection.Open();
                    using (var reader = new SQLiteCommand("SELECT PATIENT_ID FROM Isolates ORDER BY PATIENT_ID", connection).ExecuteReader())
                    {
                        var ids = new List<string>();
                        while (reader.Read()) ids.Add(reader.GetString(0));
                        Assert.Equal(new[] { "P-a", "P-b" }, ids);
                    }
                }
            }
            finally
            {
                SQLiteConnection.ClearAllPools();
                Directory.Delete(dir, true);
            }
        }

        // Runs a test over a laboratory (ampicillin disk with its CLSI breakpoints) and a data file of
        // one blood E. coli isolate of Germany (zone 20 mm: S; aged 45, born 2015-07-01), opened
        // (WithOpenLaboratory); given the folder.
        private static void WithLaboratoryAndIsolate(System.Action<string> test)
        {
            string dir = Path.Combine(Path.GetTempPath(), "exportform_" + System.Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            File.WriteAllLines(dir + "LABTST.TST", new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test lab", "Laboratory Types = Human", "", "[Data Fields]",
                "Laboratory,LABORATORY,10,Text,Hidden", "Country,COUNTRY_A,3,Text,Hidden", "Identification number,PATIENT_ID,12,Text,Origin",
                "Sex,SEX,1,Text,Origin", "Age,AGE,3,Text,Origin", "Date of birth,DATE_BIRTH,8,Date,Origin", "Specimen number,SPEC_NUM,12,Text,Specimen", "Specimen date,SPEC_DATE,8,Date,Specimen",
                "Specimen type,SPEC_TYPE,15,Text,Specimen", "Specimen type (numeric),SPEC_CODE,3,Text,Hidden", "Organism,ORGANISM,3,Text,Microbiology", "",
                "[Antibiotics]", "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17",
            });
            using (var connection = new SQLiteConnection($"Data Source={dir}data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, PATIENT_ID TEXT, SEX TEXT, AGE TEXT, DATE_BIRTH DATE, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, SPEC_CODE TEXT, ORGANISM TEXT, AMP_ND10 TEXT);" +
                    "INSERT INTO Isolates VALUES ('TST', 'DEU', 'P1', 'f', '45', '2015-07-01', 'S1', '2025-02-05', 'bl', '1', 'eco', '20');", connection).ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            try
            {
                WithOpenLaboratory(dir, "LABTST.TST", dir, () => test(dir));
            }
            finally
            {
                SQLiteConnection.ClearAllPools();
                Directory.Delete(dir, true);
            }
        }

        // Opens the laboratory configuration file of the given folder as "Open laboratory" does,
        // data, output and temporary files in dir, with the session database the program makes on
        // start; runs the test, then puts back the shared settings it changed.
        internal static void WithOpenLaboratory(string configurationFolder, string configurationFile, string dir, System.Action test)
        {
            string savedTemporaryPath = Globals.TemporaryFilesPath, savedConfigPath = Globals.s_applicationConfigPath;
            string savedDataPath = Globals.s_applicationDataPathCurrent, savedOutputPath = Globals.s_applicationOutputPathCurrent;
            bool savedBatchMode = Globals.s_batchMode;
            var savedLaboratory = Globals.Laboratory;
            Globals.s_batchMode = false;
            Globals.Laboratory = new LaboratoryInfo();
            CalnevioCodeTables.Read();
            typeof(CALNEVIO_Main).GetMethod("SetGlobalVariables", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
            Globals.s_applicationConfigPath = configurationFolder;
            Globals.s_applicationDataPathCurrent = dir;
            Globals.s_applicationOutputPathCurrent = dir;
            Globals.SetTemporaryFilesPath(dir);
            TorroTec.SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
            Globals.Laboratory.ConfigurationFile = configurationFile;
            try
            {
                Assert.True(modConfigurationRoutines.ReadConfigurationFile());
                test();
            }
            finally
            {
                Globals.SetTemporaryFilesPath(savedTemporaryPath);
                Globals.s_applicationConfigPath = savedConfigPath;
                Globals.s_applicationDataPathCurrent = savedDataPath;
                Globals.s_applicationOutputPathCurrent = savedOutputPath;
                Globals.s_batchMode = savedBatchMode;
                Globals.Laboratory = savedLaboratory;
                SQLiteConnection.ClearAllPools();
            }
        }

        // Data entry > Combine or export data files, as a user runs an export: the target chosen in
        // the format list, the data file, the output file typed, the export's own options set, then
        // the run button; the messages the form shows are answered with the given answers in turn,
        // then OK, or No to "open the file now?". Returns the captions of the messages shown.
        private static List<string> RunExportFromForm(string dir, string format, string outputFile, System.Action<ExportCALNEVIO_Data> setOptions = null,
            System.Action<System.Windows.Forms.Form> fillDialog = null, params string[] answers)
        {
            var filled = new HashSet<System.Windows.Forms.Form>();
            var answerQueue = new Queue<string>(answers);
            // The program's folder (its macro templates) is the one beside the program, not the test runner's.
            var applicationPath = typeof(Globals).GetField("<ApplicationPath>k__BackingField", BindingFlags.Static | BindingFlags.NonPublic);
            object savedApplicationPath = applicationPath.GetValue(null);
            applicationPath.SetValue(null, Path.GetDirectoryName(typeof(Globals).Assembly.Location) + Path.DirectorySeparatorChar);
            var messages = new List<string>();
            // the program runs its windows under Application's context, so a worker reports back on the window thread
            System.Threading.SynchronizationContext.SetSynchronizationContext(new System.Windows.Forms.WindowsFormsSynchronizationContext());
            using (var form = new ExportCALNEVIO_Data())
            {
                form.Show();
                form.CombineFileFormatComboBox.SelectedValue = format;
                typeof(ExportCALNEVIO_Data).GetField("_combineDataFiles", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, new[] { null, new TorroTec.FileNameInfo("data.sqlite", dir) });
                form.OutputFile1TextBox.Text = outputFile;
                setOptions?.Invoke(form);
                var timer = new System.Windows.Forms.Timer { Interval = 100 };
                timer.Tick += (s, e) =>
                {
                    var dialog = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().FirstOrDefault(f => f.Visible && f.Modal && f.GetType().Name != "MessageBoxForm");
                    if (dialog != null && fillDialog != null && filled.Add(dialog)) fillDialog(dialog);
                    else if (dialog != null)
                    {
                        // any other window (an error report): noted and closed
                        messages.Add(dialog.GetType().Name + ": " + string.Join(" ", dialog.Controls.Cast<System.Windows.Forms.Control>().Select(c => c.Text)));
                        dialog.Close();
                    }
                    var box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                    var buttons = box?.Controls.OfType<System.Windows.Forms.Button>().ToList() ?? new List<System.Windows.Forms.Button>();
                    var button = buttons.FirstOrDefault(b => answerQueue.Count > 0 && b.Text.Replace("&", "") == answerQueue.Peek()) ?? buttons.FirstOrDefault(b => new[] { "OK", "No" }.Contains(b.Text.Replace("&", "")));
                    if (button == null) return;
                    if (answerQueue.Count > 0 && button.Text.Replace("&", "") == answerQueue.Peek()) answerQueue.Dequeue();
                    messages.Add(box.Text);
                    button.PerformClick();
                };
                timer.Start();
                try
                {
                    typeof(ExportCALNEVIO_Data).GetMethod("MergeDataFilesButton_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { form, System.EventArgs.Empty });
                    var waited = System.Diagnostics.Stopwatch.StartNew();
                    while (!form.MainOpitonsGroupBox.Enabled && waited.Elapsed.TotalSeconds < 60)
                    {
                        System.Windows.Forms.Application.DoEvents();
                        System.Threading.Thread.Sleep(20);
                    }
                }
                finally
                {
                    timer.Stop();
                    form.Close();
                    applicationPath.SetValue(null, savedApplicationPath);
                }
            }
            SQLiteConnection.ClearAllPools();
            Assert.DoesNotContain(messages, m => m.StartsWith("ErrorDialog"));
            return messages;
        }

        // Plain text export (form only), with test interpretations: the isolate listing is written
        // as a comma-separated file headed by the field descriptions, the ampicillin column holding
        // the interpretation of the zone; with vertical antimicrobial results, one line per isolate
        // and antibiotic, the antibiotic and its interpretation in the last two columns.
        [Fact]
        public void ExportFormWritesTheTextExportWithInterpretations()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                RunExportFromForm(dir, TorroTec.DataFileFormats.Text, dir + "out.txt", form => form.ExportOptions_TestInterpretationsRadioButton.Checked = true);

                string[] lines = File.ReadAllLines(dir + "out.txt");
                Assert.Equal(2, lines.Length);
                string[] header = lines[0].Split(',');
                Assert.Equal("S", lines[1].Split(',')[System.Array.FindIndex(header, h => h == "AMP")]);

                RunExportFromForm(dir, TorroTec.DataFileFormats.Text, dir + "vertical.txt", form =>
                {
                    form.ExportOptions_TestInterpretationsRadioButton.Checked = true;
                    form.ExportOptions_VerticalAntimicrobialsRadioButton.Checked = true;
                });
                lines = File.ReadAllLines(dir + "vertical.txt");
                Assert.Equal(2, lines.Length);
                Assert.EndsWith(",Antibiotic,Results", lines[0]);
                Assert.EndsWith(",AMP,S", lines[1]);
            });
        }

        // DHIS2 (form only): the run asks for the DHIS2 options (parent organisation unit, events and
        // metadata files) and writes the isolate listing as DHIS2 events: the isolate's organism
        // and, with test interpretations chosen, its ampicillin interpretation (S), not its zone.
        [Fact]
        public void ExportFormWritesTheDhis2Events()
        {
            // The options dialog starts from no saved parent organisation unit (the user settings are shared).
            string savedParentUid = CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID;
            int savedParentLevel = CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel;
            CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID = string.Empty;
            try
            {
                WithLaboratoryAndIsolate(dir =>
                {
                    RunExportFromForm(dir, TorroTec.DataFileFormats.DHIS2, "", form => form.ExportOptions_TestInterpretationsRadioButton.Checked = true, dialog =>
                    {
                        var options = (TorroTec.DHIS2AdditionalInputDialog)dialog;
                        options.ParentOrgUnitUIDTextBox.Text = "ImspTQPwCqd";
                        options.OutputFile1TextBox.Text = dir + "events.csv";
                        options.MetadataOutputFileTextBox.Text = dir + "metadata.json";
                        options.OkButton.PerformClick();
                    });

                    string[] lines = File.ReadAllLines(dir + "events.csv");
                    Assert.Contains(lines, l => l.EndsWith(",eco"));
                    Assert.Contains(lines, l => l.EndsWith(",S"));
                    Assert.DoesNotContain(lines, l => l.EndsWith(",20"));
                    Assert.Contains("\"name\":\"TST\"", File.ReadAllText(dir + "metadata.json"));
                });
            }
            finally
            {
                CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID = savedParentUid;
                CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel = savedParentLevel;
                CALNEVIO.Properties.Settings.Default.Save();
            }
        }

        // PrilaLia model A from the form, with the feedback report and "suppress invalid records"
        // (confirmed; the form's own path): the export holds the isolate with its ampicillin zone and
        // interpretation, the data check report is written, and the isolate, lacking the
        // programme's mandatory data (origin, species...), is suppressed: no sanitized
        // <name>_VALID.csv is written. (The report reads the surveillance-programme columns of the
        // code maps in Codes/QUARIVAN-PrilaLia.sqlite, whose guideline map holds the CLSI the export
        // writes: the report names no invalid GUIDELINE.)
        [Fact]
        public void ExportFormSuppressesInvalidPrilaLiaRecords()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                RunExportFromForm(dir, TorroTec.DataFileFormats.TelviRen_Model_A, dir + "prilalia.csv", form =>
                {
                    form.PrilaLia_GenerateFeedbackReportCheckbox.Checked = true;
                    form.PrilaLia_SuppressInvalidDataCheckbox.Checked = true;
                }, null, "Yes");

                string[] lines = File.ReadAllLines(dir + "prilalia.csv");
                Assert.Equal(2, lines.Length);
                string[] header = lines[0].Split(',');
                Assert.Equal("\"20\"", lines[1].Split(',')[System.Array.IndexOf(header, "\"VALUE_AMP\"")]);
                Assert.Equal("\"S\"", lines[1].Split(',')[System.Array.IndexOf(header, "\"INT_AMP\"")]);
                string report = Assert.Single(Directory.GetFiles(dir, "*.xlsx"));
                using (var document = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(report, false))
                    Assert.DoesNotContain(document.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements(), s => s.InnerText == "GUIDELINE");
                Assert.False(File.Exists(dir + "prilalia_VALID.csv"));
            });
        }

        // EARS-Net from the form: the data year chosen (EUCAST 2025), the file is written with the
        // blood isolate's ampicillin result and, with no age typed, the whole years from the date of
        // birth to the specimen date (9 years and 7 months: 9), and the form then shows its scan of
        // the file (the EARS-Net data file report).
        [Fact]
        public void ExportFormWritesTheEarsNetFileAndShowsItsReport()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                using (var connection = new SQLiteConnection($"Data Source={dir}data.sqlite"))
                {
                    connection.Open();
                    new SQLiteCommand("UPDATE Isolates SET AGE = ''", connection).ExecuteNonQuery();
                }
                SQLiteConnection.ClearAllPools();
                var messages = RunExportFromForm(dir, TorroTec.DataFileFormats.EARSNetCAESAR, dir + "earsnet.csv",
                    form => form.EARSNetDataYearComboBox.SelectedValue = 2025);

                string[] lines = File.ReadAllLines(dir + "earsnet.csv");
                Assert.Equal(2, lines.Length);
                string[] header = lines[0].Split(',');
                Assert.Equal("AMP", lines[1].Split(',')[System.Array.IndexOf(header, "AntimicrobialAgent")]);
                Assert.Equal("S", lines[1].Split(',')[System.Array.IndexOf(header, "SIR")]);
                Assert.Equal("9", lines[1].Split(',')[System.Array.IndexOf(header, "Age")]);
                Assert.Contains(messages, m => m.StartsWith(nameof(StandardReportOutput)));
            });
        }

        // DalmeRix from the form: the facility code override must be four or five digits (the
        // command line checks a number from 1000 instead): three digits are refused before
        // anything runs.
        [Fact]
        public void ExportFormRefusesAThreeDigitDalmeRixFacilityCode()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                var messages = RunExportFromForm(dir, TorroTec.DataFileFormats.DalmeRix, dir + "dalmerix.txt", form => form.DalmeRixFacilityCodeOverrideTextBox.Text = "123");

                Assert.Single(messages);
                Assert.False(File.Exists(dir + "dalmerix.txt"));
            });
        }

        // EARS-Vet from the form: the partner is chosen from the list of Codes/EARS-Vet.sqlite and
        // the data year from the form's list; the file holds the isolate, its partner and its zone.
        [Fact]
        public void ExportFormWritesTheEarsVetFileForTheChosenPartner()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                RunExportFromForm(dir, TorroTec.DataFileFormats.EARSVet, dir + "earsvet.csv", form =>
                {
                    form.EV_PartnerComboBox.SelectedValue = "DEU";
                    form.EV_DataYearComboBox.SelectedItem = 2025;
                });

                string row = File.ReadAllLines(dir + "earsvet.csv")[1];
                Assert.StartsWith("S1,,DEU,", row);
                Assert.Contains(",Ampicillin,20,", row);
            });
        }

        // GLASS-Fungi from the form (the command line writes the isolate file only): the isolate
        // file, of her Candida albicans isolate only (not the E. coli), then beside it the sample
        // statistics of the GLASS-Fungi blood samples template, the woman (45: age group 45<54)
        // sampled for blood in the data year.
        [Fact]
        public void ExportFormWritesTheGlassFungiIsolatesAndBloodSamples()
        {
            WithLaboratoryAndIsolate(dir =>
            {
                using (var connection = new SQLiteConnection($"Data Source={dir}data.sqlite"))
                {
                    connection.Open();
                    new SQLiteCommand("INSERT INTO Isolates VALUES ('TST', 'DEU', 'P1', 'f', '45', '2015-07-01', 'S2', '2025-02-06', 'bl', '1', 'cal', '');", connection).ExecuteNonQuery();
                }
                RunExportFromForm(dir, TorroTec.DataFileFormats.GLASS_Fungi, dir + "fungi.csv", form =>
                {
                    form.WelveTecs_DataYearSelection.SelectedItem = 2025;
                    form.ExportDates_ReportPeriodStartDatePicker.Value = new System.DateTime(2025, 1, 1);
                    form.ExportDates_ReportPeriodEndDatePicker.Value = new System.DateTime(2025, 12, 31);
                });

                string[] isolates = File.ReadAllLines(dir + "fungi.csv");
                Assert.Equal(2, isolates.Length);
                Assert.Equal("2025-02-06", isolates[1].Split(',')[System.Array.IndexOf(isolates[0].Split(','), "SAMPLE_DATE")]);
                Assert.Equal(new[] { "COUNTRY,YEAR,BATCH_ID,SPECIMEN,GENDER,ORIGIN,AGEGROUP,NUMSAMPLEDPATIENTS", "TST,2025,DS1,BLOOD,F,UNK,45<54,1" },
                    File.ReadAllLines(dir + "fungi_" + TorroTec.TorroTec_Resources.Resources.SampleStatistics + ".csv"));
            });
        }

        // GLASS individual record: its gender comes through the WHO line-listing code map beside
        // the program: a mapped code is written as mapped, an unmapped one as "O", a blank "UNK".
        [Fact]
        public void GlassIndividualRecordMapsTheGenderThroughTheCodeDatabase()
        {
            string savedCodePath = Globals.s_applicationCodePath;
            try
            {
                Globals.s_applicationCodePath = Path.Combine(Path.GetDirectoryName(typeof(Globals).Assembly.Location), "Codes") + Path.DirectorySeparatorChar;
                var female = new CALNEVIO.WelveTecExports.IndividualExportType { GENDER = "f" };
                var other = new CALNEVIO.WelveTecExports.IndividualExportType { GENDER = "x" };
                var blank = new CALNEVIO.WelveTecExports.IndividualExportType { GENDER = " " };

                Assert.Equal("F", female.GENDER);
                Assert.Equal("O", other.GENDER);
                Assert.Equal("UNK", blank.GENDER);
            }
            finally
            {
                Globals.s_applicationCodePath = savedCodePath;
            }
        }

        // GLASS line-listing drug result of a drug with Etest and MIC columns, of an isolate tested
        // by MIC only (Etest column empty): the MIC interpretation is the result's, and it is
        // exported.
        [Fact]
        public void GlassDrugResultOfAnIsolateWithoutEtestKeepsItsMicInterpretation()
        {
            var measurements = new System.Data.DataTable();
            measurements.Columns.Add("CIP_NE");
            measurements.Columns.Add("CIP_NM");
            measurements.Rows.Add("", "2");
            var interpretations = measurements.Clone();
            interpretations.Rows.Add("", "R");
            var lookup = new Dictionary<string, Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>>
            {
                ["CLSI"] = new Dictionary<string, Dictionary<TorroTec.Drug.TestCodes, List<string>>>
                {
                    ["CIP"] = new Dictionary<TorroTec.Drug.TestCodes, List<string>>
                    {
                        [TorroTec.Drug.TestCodes.ETest] = new List<string> { "CIP_NE" },
                        [TorroTec.Drug.TestCodes.MIC] = new List<string> { "CIP_NM" },
                    },
                },
            };
            var measurementReader = measurements.CreateDataReader();
            var interpretationReader = interpretations.CreateDataReader();
            measurementReader.Read();
            interpretationReader.Read();

            var resultType = typeof(CALNEVIO.WelveTecExports.IndividualExportType).BaseType.GetNestedType("LineListingDrugResult", BindingFlags.NonPublic);
            object result = System.Activator.CreateInstance(resultType, measurementReader, interpretationReader, "CIP", "CLSI", false, "eco", lookup);

            Assert.Null(resultType.GetProperty("RESULTETESTSIR").GetValue(result));
            Assert.Equal("R", resultType.GetProperty("SIR").GetValue(result));
            Assert.True((bool)resultType.GetMethod("IsExportable").Invoke(result, null));
        }

        // GARRARIX quantities: a comma decimal separator; a ">" value is raised by one unit past
        // its last decimal, a "<=" value written as its number, a bare "<" or a zero dropped.
        [Fact]
        public void GarrarixQuantityUsesACommaAndRaisesAGreaterThanValue()
        {
            Assert.Equal("2,5", CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue("2.50"));
            Assert.Equal("32,1", CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue(">32"));
            Assert.Equal("0,251", CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue(">0.25"));
            Assert.Equal("0,5", CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue("<=0.5"));
            Assert.Equal(string.Empty, CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue("<0.5"));
            Assert.Equal(string.Empty, CALNEVIO.GARRARIX.OutputValueTypes.QuantityValue("<=0"));
        }
    }
}
