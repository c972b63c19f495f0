using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using CALNEVIO;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // The analysis jobs: a laboratory and a data file of twelve isolates made here, analysed
    // the way the program runs its macros, reports and analyses.
    public class AnalysisTests
    {
        static readonly string Folder = Path.Combine(Path.GetTempPath(), "analysis-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        static bool s_started;
        static string Root
        {
            get
            {
                string root = Path.GetDirectoryName(typeof(AnalysisTests).Assembly.Location);
                while (!File.Exists(Path.Combine(root, "CALNEVIO.sln"))) root = Path.GetDirectoryName(root);
                return root;
            }
        }

        // What CALNEVIO_Main.Main does before a batch job: settings, code tables, globals, translations;
        // the code tables and translation tables are the ones the program ships.
        static void StartProgram()
        {
            if (s_started) return;
            string root = Root;
            string language = Folder + "Language" + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(language);
            foreach (string file in Directory.GetFiles(Path.Combine(root, "CALNEVIO", "Language"))) File.Copy(file, language + Path.GetFileName(file), true);
            File.Copy(Path.Combine(root, "BacLink", "Language", "Specimens.txt"), language + "Specimens.txt", true);

            Globals.Laboratory = new LaboratoryInfo();
            modMiscellaneous.LoadApplicationSettings();
            Globals.s_applicationCodePath = Path.Combine(root, "CALNEVIO", "Codes") + Path.DirectorySeparatorChar;
            Globals.s_applicationLanguagePath = language;
            Globals.SetTemporaryFilesPath(Folder);
            // The tables of countries, expert rules and MIC panels share their columns: a process
            // makes them once (TorroTecCodeTableTests may have made them, in Globals).
            try { Main("ReadCodeFiles"); } catch (TargetInvocationException e) when (e.InnerException is AggregateException && Globals.s_countryTable != null) { }
            Main("SetGlobalVariables");
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
            DynamicTranslator.LoadAllDynamicTranslations(Globals.s_applicationLanguagePath);
            Globals.s_batchMode = true;

            File.WriteAllLines(Folder + "labTST.T1", new[]
            {
                "[CALNEVIO Configuration File]", "Laboratory Name = Test laboratory", "",
                "[Antibiotics]", "AMP_ND10,Ampicillin_CLSI_Disk_10,13,14-16,17", "CIP_NM,Ciprofloxacin_CLSI_MIC,0.25,1", "FOX_ND30,Cefoxitin_CLSI_Disk_30,,,", "",
                "[Data Fields]", "Country,COUNTRY_A,3,TEXT,HIDDEN", "Laboratory,LABORATORY,10,TEXT,HIDDEN", "Identification number,PATIENT_ID,12,TEXT,ORIGIN", "Location,WARD,20,TEXT,LOCATION",
                "Sex,SEX,1,TEXT,ORIGIN", "Age,AGE,4,TEXT,ORIGIN",
                "Specimen number,SPEC_NUM,12,TEXT,SPECIMEN", "Specimen date,SPEC_DATE,8,DATE,SPECIMEN",
                "Specimen type,SPEC_TYPE,15,TEXT,SPECIMEN", "Organism,ORGANISM,3,TEXT,MICROBIOLOGY", "Organism type,ORG_TYPE,1,TEXT,HIDDEN",
            });
            // Twelve isolates: E. coli (eco) of six patients, one of them twice, S. aureus (sau) and K. pneumoniae (kpn);
            // the E. coli patients P2 and P5 are men, the others women; the ages fall in the groups 25-34 (P1, P6),
            // 1-4 (P2, P3: 30 months) and 65-74 (P4, P5).
            // Ampicillin disk zones: S >= 17, R <= 13; the S. aureus zones serve for cefoxitin too (which
            // the laboratory gave no breakpoints).
            var isolates = new[]
            {
                ("P1", "eco", "6", "0.12"), ("P2", "eco", "20", "0.12"), ("P3", "eco", "15", "2"), ("P4", "eco", "10", "4"),
                ("P5", "eco", "18", "0.5"), ("P6", "eco", "25", "0.06"), ("P1", "eco", "22", "0.12"), ("P7", "sau", "12", "1"),
                ("P8", "sau", "22", "0.25"), ("P9", "sau", "17", "8"), ("P10", "kpn", "6", "0.12"), ("P11", "kpn", "6", "2"),
            };
            using (var connection = new SQLiteConnection("Data Source=" + Folder + "data.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (COUNTRY_A TEXT, LABORATORY TEXT, PATIENT_ID TEXT, SEX TEXT, AGE TEXT, WARD TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, SPEC_TYPE TEXT, ORGANISM TEXT, ORG_TYPE TEXT, AMP_ND10 TEXT, CIP_NM TEXT, FOX_ND30 TEXT)", connection).ExecuteNonQuery();
                for (int i = 0; i < isolates.Length; i++)
                {
                    var command = new SQLiteCommand("INSERT INTO Isolates VALUES ('TST', 'T1', @p, @sex, @age, 'W1', @n, @d, 'bl', @o, @t, @amp, @cip, @fox)", connection);
                    command.Parameters.AddWithValue("@p", isolates[i].Item1);
                    command.Parameters.AddWithValue("@sex", isolates[i].Item1 == "P2" || isolates[i].Item1 == "P5" || isolates[i].Item1 == "P7" ? "m" : "f");
                    command.Parameters.AddWithValue("@age", new[] { "30", "2", "30m", "70", "65", "25", "31", "40", "50", "60", "70", "80" }[i]);
                    command.Parameters.AddWithValue("@n", "S" + i);
                    command.Parameters.AddWithValue("@d", new DateTime(2024, 1, 1).AddDays(i * 3));
                    command.Parameters.AddWithValue("@o", isolates[i].Item2);
                    command.Parameters.AddWithValue("@t", isolates[i].Item2 == "sau" ? "+" : "-");
                    command.Parameters.AddWithValue("@amp", isolates[i].Item3);
                    command.Parameters.AddWithValue("@cip", isolates[i].Item4);
                    command.Parameters.AddWithValue("@fox", isolates[i].Item2 == "sau" ? isolates[i].Item3 : null);
                    command.ExecuteNonQuery();
                }
            }
            s_started = true;
        }

        static object Main(string method) => typeof(Globals).Assembly.GetType("CALNEVIO.CALNEVIO_Main").GetMethod(method, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);

        // The analysis screen loads a macro ("DATA_ANALYSIS": its settings, no run) and begins the
        // analysis; the study's tables are read from the session database.
        static System.Data.DataTable Analyse(string study, params string[] macroLines)
        {
            StartProgram();
            File.WriteAllLines(Folder + "analysis.mcr", new[] { "Data file = " + Folder + "data.sqlite" }.Concat(macroLines));
            LoadMacro("analysis.mcr");
            int count = 0;
            bool messages = false, error = false, keep = false, close = true, first = true, generated = false;
            // Its output, the AnalysisOutput window, holds a chart, which Mono does not implement
            try { modAnalysisRoutines.BeginAnalysis(ref count, ref messages, ref error, ref keep, ref close, ref first, ref generated); }
            catch (NotImplementedException) { }
            Assert.False(Globals.s_errorEncounteredDuringAnalysis);
            using (var connection = new SQLiteConnection("Data Source=" + Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite))
            {
                var result = new System.Data.DataTable();
                new SQLiteDataAdapter("SELECT * FROM [" + (study == modAnalysisRoutines.ScatterplotTable ? study : Table(study)) + "]", connection).Fill(result);
                return result;
            }
        }

        // The analysis screen's Macros button: the laboratory is the one selected, the macro's
        // settings are loaded and its antibiotic criteria expanded.
        static void LoadMacro(string macroFile)
        {
            StartProgram();
            Globals.s_applicationConfigPath = Folder;
            Globals.Laboratory.ConfigurationFile = "labTST.T1";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Globals.s_analysisFiles = new FileNameInfo[1];
            string path = Folder, file = macroFile, caller = "DATA_ANALYSIS", macroName = "";
            bool nameOnly = false, keep = false, first = true;
            FileNameInfo[] files = Array.Empty<FileNameInfo>();
            Criteria[] criteria = Array.Empty<Criteria>();
            OutputModes outputMode = OutputModes.NotSet;
            AnalysisExportFiles exportFiles = default;
            Assert.True(modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref caller, ref path, ref file, ref nameOnly, ref macroName, ref keep, ref first, ref files, ref criteria, ref outputMode, ref exportFiles));
            modAnalysisRoutines.ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);
        }

        // NewMacroCreationForm's Save: the current settings written with all sections chosen
        static void SaveMacro(string macroName, string macroFile)
        {
            string saveType = "MACROS", name = macroName;
            var selections = new MacroSaveSelections { Laboratory = true, AnalysisType = true, Organisms = true, Isolates = true, DataFiles = true, Output = true, IsolateAlerts = true };
            var rules = new ExpertRule[1];
            using (var macro = new StreamWriter(Folder + macroFile))
                modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref saveType, macro, ref name, ref selections, ref rules);
        }

        // Runs `CALNEVIO.exe <file>` with fresh user settings; the run must end without error.
        static void RunFromCommandLine(string file)
        {
            Directory.CreateDirectory(Folder + "home");
            var (exitCode, error) = CommandLineTests.RunCalnevio(Folder + "home", Folder + file);
            Assert.True(exitCode == 0, file + " ended with " + exitCode + ": " + error);
        }

        // The first row of a written text output (comma-separated, field descriptions in the first line) whose column
        // holds the value, by description (the first of two columns of one description)
        static Dictionary<string, string> TextRow(string file, string column, string value)
        {
            string[][] lines = File.ReadAllLines(Folder + file).Select(line => line.Split(',')).ToArray();
            string[] row = lines.Skip(1).First(line => line[Array.IndexOf(lines[0], column)] == value);
            return lines[0].Select((name, i) => (name, i)).GroupBy(field => field.name).ToDictionary(field => field.Key, field => row[field.First().i]);
        }

        // The row of a written Excel sheet whose cell under the heading holds the value, by heading
        // (the first of two columns of one heading)
        static Dictionary<string, string> SheetRow(System.Data.DataTable sheet, string heading, string value)
        {
            var rows = sheet.Rows.Cast<System.Data.DataRow>().Select(r => r.ItemArray.Select(cell => cell.ToString()).ToList()).ToList();
            var headings = rows.First(r => r.Contains(heading));
            var row = rows.Single(r => r[headings.IndexOf(heading)] == value);
            return headings.Select((name, i) => (name, i)).Where(field => field.name != "").GroupBy(field => field.name).ToDictionary(g => g.Key, g => row[g.First().i]);
        }

        // Macros of the %RIS of one organism each, with a text file output named after the macro,
        // and a report of them (its first lines given)
        static void WriteReport(string report, string[] reportLines, params string[] organisms)
        {
            foreach (string organism in organisms)
            {
                File.WriteAllLines(Folder + report + "-" + organism + ".mcr", new[] { "Macro name = " + organism, "Laboratory = " + Folder + "labTST.T1", "Study = %RIS",
                    "Organisms = " + organism, "Data file = " + Folder + "data.sqlite", "Output = Text File (" + Folder + report + "-" + organism + ".txt)" });
                File.Delete(Folder + report + "-" + organism + ".txt");
            }
            File.WriteAllLines(Folder + report + ".rpt", reportLines.Concat(organisms.Select(organism => report + "-" + organism + ".mcr")));
        }

        // The study's table of the first file and organism iteration, named as the analysis names it
        static string Table(string study)
        {
            int file = 1, organism = 1;
            return modAnalysisRoutines.AdjustOutputRecordsetName(ref study, ref file, ref organism);
        }

        static System.Data.DataRow Row(System.Data.DataTable table, string column, string value) => table.Rows.Cast<System.Data.DataRow>().Single(r => r[column].ToString() == value);

        // %RIS of the E. coli, first isolate per patient: ampicillin (disk, the laboratory's breakpoints
        // S >= 17, R <= 13) R 2, I 1, S 3 of 6 patients; P1's second isolate (S) is not counted. The
        // breakpoints column: ampicillin's intermediate zones, ciprofloxacin's MIC breakpoints. The test
        // measurements: one of the 6 zones is 6 mm; the MICs 0.06, 0.12, 0.12, 0.5, 2, 4 reach half at .125.
        [Fact]
        public void RisAnalysisCountsTheFirstIsolateOfEachPatient()
        {
            var ris = Analyse("RIS", "Study = %RIS", "Organisms = eco", "One per patient, unit = By patient, First isolate");
            var ampicillin = Row(ris, "DRUG_CODE", "AMP_ND10");
            Assert.Equal(("14 - 16", "S <= 0.25 R >= 1"), (ampicillin["BREAKPOINT"].ToString(), Row(ris, "DRUG_CODE", "CIP_NM")["BREAKPOINT"].ToString()));
            Assert.Equal((16.7, ".125"), (Math.Round(Convert.ToDouble(ampicillin["ZONE_6"]), 1), Row(ris, "DRUG_CODE", "CIP_NM")["MIC50"].ToString()));
            Assert.Equal(6, Convert.ToInt32(ampicillin["NUM_TESTED"]));
            Assert.Equal(33.3, Convert.ToDouble(ampicillin["PERC_RES"]), 1);
            Assert.Equal(16.7, Convert.ToDouble(ampicillin["PERC_INT"]), 1);
            Assert.Equal(50.0, Convert.ToDouble(ampicillin["PERC_SUSC"]), 1);
        }

        // %RIS with the option "Number of isolates" (counts mode): the count columns hold the isolates of
        // each category, ampicillin R 5, I 1, S 5 of the first isolates of the 11 patients (6 E. coli, 3 S. aureus,
        // 2 K. pneumoniae); and cefoxitin, tested only in the 3 S. aureus (no breakpoints: ?), was not tested
        // in the other 8.
        [Fact]
        public void RisAnalysisInCountsModeWritesTheNumbersOfIsolates()
        {
            var ris = Analyse("RIS", "Study = %RIS", "Organisms = ALL", "One per patient, unit = By patient, First isolate", "Options, %RIS and test measurements: Number of isolates = True");
            var ampicillin = Row(ris, "DRUG_CODE", "AMP_ND10");
            Assert.Equal((5, 1, 5), (Convert.ToInt32(ampicillin["NUM_RES"]), Convert.ToInt32(ampicillin["NUM_INT"]), Convert.ToInt32(ampicillin["NUM_SUSC"])));
            var cefoxitin = Row(ris, "DRUG_CODE", "FOX_ND30");
            Assert.Equal((3, 3, 8), (Convert.ToInt32(cefoxitin["NUM_TESTED"]), Convert.ToInt32(cefoxitin["NUM_UNK"]), Convert.ToInt32(cefoxitin["NUM_NT"])));
        }

        // %RIS of the S. aureus in counts mode with the most resistant result of each patient: cefoxitin
        // (no breakpoints: ?) gives each of the 3 patients an unknown result, counted as unknown.
        [Fact]
        public void RisWithTheMostResistantResultCountsAPatientWithOnlyUnknownResults()
        {
            var ris = Analyse("RIS", "Study = %RIS", "Organisms = sau", "One per patient, unit = By patient, Most resistant result by antibiotic", "Options, %RIS and test measurements: Number of isolates = True");
            var cefoxitin = Row(ris, "DRUG_CODE", "FOX_ND30");
            Assert.Equal((3, 3), (Convert.ToInt32(cefoxitin["NUM_TESTED"]), Convert.ToInt32(cefoxitin["NUM_UNK"])));
        }

        // The analysis-type screen on a fresh analysis (the analysis screen's start): it shows the starting
        // values (time intervals by month) and OK on the %RIS tab sets the study the analysis runs.
        [Fact]
        public void AnalysisTypeScreenOpensOnAFreshAnalysisAndSetsTheStudy()
        {
            StartProgram();
            File.WriteAllLines(Folder + "fresh.mcr", new[] { "Organisms = eco" });
            LoadMacro("fresh.mcr");
            modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
            using (var form = new AnalysisSelection())
            {
                BindingFlags instance = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
                typeof(AnalysisSelection).GetMethod("LoadFormSettings", instance).Invoke(form, new object[] { form, EventArgs.Empty });
                Assert.Equal("m", ((System.Windows.Forms.ComboBox)form.Controls.Find("IsolateListing_RF_Row1Date", true).Single()).SelectedValue);
                var tabs = (System.Windows.Forms.TabControl)form.Controls.Find("TabContainer", true).Single();
                tabs.SelectedTab = tabs.TabPages.Cast<System.Windows.Forms.TabPage>().Single(tab => tab.Name == "RisTab");
                typeof(AnalysisSelection).GetMethod("OkButton_Click", instance).Invoke(form, new object[] { form, EventArgs.Empty });
            }
            Assert.Equal(AnalysisStudyTypes.RIS, Globals.Analysis.Study);
            Assert.Equal(41, Globals.s_analysisOptions.HighDiskValue);
        }

        // Isolate listing of the E. coli resistant to ampicillin: the patients P1 (first isolate, 6 mm)
        // and P4 (10 mm), one row each.
        [Fact]
        public void IsolateListingListsTheIsolatesMatchingTheAntibioticCriterion()
        {
            var listing = Analyse("IsolateListing", "Study = Isolate listing", "Organisms = eco", "Antibiotics: AMP_ND10 =R");
            Assert.Equal(new[] { "P1/S0", "P4/S3" }, listing.Rows.Cast<System.Data.DataRow>().Select(r => r["PATIENT_ID"] + "/" + r["SPEC_NUM"]).OrderBy(x => x));
        }

        // An alert rule of a rules text file with a single age (no range): the rule is read, from and to that age.
        [Fact]
        public void AlertRuleWithASingleAgeIsRead()
        {
            StartProgram();
            File.WriteAllLines(Folder + "rules.mcr", new[] { "Study = %RIS" });
            LoadMacro("rules.mcr");
            File.WriteAllLines(Folder + "age-rules.txt", new[] { "[Expert Rules:  Alerts]", "Expert rule description = Age 65", "Organisms = eco", "Isolates: AGE = 65" });
            string path = Folder, file = "age-rules.txt", type = DataFileFormats.Text, ruleType = "USER-DEFINED ALERTS", ruleSet = "";
            var rules = new ExpertRule[1];
            bool reinitialize = true;
            modAnalysisRoutines.ExpertRules.ReadExpertRules(ref path, ref file, ref type, ref ruleType, ref rules, ref ruleSet, ref reinitialize);
            var age = rules.Last().Criteria.Last();
            Assert.Equal(("65", "65"), (age.StartAge, age.EndAge));
        }

        // Resistance profiles of the E. coli (first isolate per patient): one letter per antibiotic the
        // isolate is resistant to (A ampicillin, C ciprofloxacin), blank when susceptible or intermediate,
        // "-" when not tested (cefoxitin), and the number of resistant antibiotics.
        [Fact]
        public void ResistanceProfileListingGivesEachIsolateItsResistantAntibiotics()
        {
            var profiles = Analyse("ProfileListing", "Study = Resistance profiles listing", "Organisms = eco", "One per patient, unit = By patient, First isolate");
            Assert.Equal(new[] { "P1:A -:1", "P2:  -:0", "P3:AC-:2", "P4:AC-:2", "P5: C-:1", "P6:  -:0" },
                profiles.Rows.Cast<System.Data.DataRow>().Select(r => r["PATIENT_ID"] + ":" + r["PROFILE"] + ":" + r["NUM_RES"]).OrderBy(x => x));
        }

        // Cefoxitin has no breakpoints in the laboratory: with dynamic breakpoints the engine's CLSI
        // S. aureus breakpoints (R <= 21, S >= 22) interpret the zones 12, 22 and 17 mm: 2 of 3 resistant,
        // in the one cefoxitin row (the engine's, in place of the laboratory's own, with its breakpoints).
        [Fact]
        public void DynamicBreakpointsInterpretThroughTheEngine()
        {
            var ris = Analyse("RIS", "Study = %RIS", "Organisms = sau", "Options, Overall: Use dynamic breakpoints = True");
            var cefoxitin = Row(ris, "DRUG_CODE", "FOX_ND30");
            Assert.Equal(("Human", "S >= 22"), (cefoxitin["BP_TYPE"].ToString(), cefoxitin["BREAKPOINT"].ToString()));
            Assert.Equal(3, Convert.ToInt32(cefoxitin["NUM_TESTED"]));
            Assert.Equal(66.7, Convert.ToDouble(cefoxitin["PERC_RES"]), 1);
        }

        // Save macro (NewMacroCreationForm's Save writes the current settings with all sections
        // chosen): loaded again, the macro gives the same analysis.
        [Fact]
        public void SavedMacroLoadsTheSameAnalysis()
        {
            StartProgram();
            File.WriteAllLines(Folder + "first.mcr", new[] { "Data file = " + Folder + "data.sqlite", "Study = Isolate listing", "Organisms = eco",
                "Antibiotics: AMP_ND10 =R", "One per patient, unit = By patient, First isolate" });
            LoadMacro("first.mcr");
            SaveMacro("Resistant E. coli", "saved.mcr");

            modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
            LoadMacro("saved.mcr");
            Assert.Equal(AnalysisStudyTypes.IsolateListing, Globals.Analysis.Study);
            Assert.Equal("eco", Globals.s_analysisOrganisms[1].Code);
            Assert.Equal(AnalysisOptions.OnePerPatientOptions.FirstIsolate, Globals.s_analysisOptions.OnePerPatientOption);
            Assert.Equal("data.sqlite", Globals.s_analysisFiles[1].FileName);
            Assert.Equal((int)AntibioticComparisonType.Resistant, Globals.s_drugCriteria[1].AntibioticComparisonType);
        }

        // Edit report (CreateReport): the report's components are listed with the names read from
        // them: its macro's name, its sub-report's name, and a macro that is not there; the macros
        // of its folder it may add are listed by their names too. Delete with none of them selected
        // deletes no file.
        [Fact]
        public void ReportEditorListsTheComponentsByTheirNames()
        {
            StartProgram();
            File.WriteAllLines(Folder + "resistant.mcr", new[] { "Macro name = Resistant E. coli", "Study = Isolate listing" });
            File.WriteAllLines(Folder + "monthly.rpt", new[] { "Report name=Monthly" });
            File.WriteAllLines(Folder + "weekly.rpt", new[] { "Report name=Weekly", "resistant.mcr", "monthly.rpt", "missing.mcr" });
            using (var editor = new CreateReport())
            {
                editor.LoadForm("EDIT", Folder, "weekly.rpt");
                editor.Show();
                Assert.Equal(new[] { "Macro: Resistant E. coli", "Report: Monthly", "(missing.mcr) - " + TorroTec.TorroTec_Resources.Resources.ThisIsNotAValidMacroFile },
                    editor.lstReportComponentsSelected.Items.Cast<object>().Select(item => item.ToString()));
                Assert.Contains("Resistant E. coli", editor.lstReportComponents.Items.Cast<object>().Select(item => item.ToString()));

                editor.lstReportComponents.ClearSelected();
                // a question asked is answered OK
                var timer = new System.Windows.Forms.Timer { Interval = 100 };
                timer.Tick += (s, e) => System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm")?
                    .Controls.OfType<System.Windows.Forms.Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "OK")?.PerformClick();
                timer.Start();
                editor.DeleteButton.PerformClick();
                timer.Stop();
                Assert.True(File.Exists(Folder + "resistant.mcr"));
            }
        }

        // Edit report (CreateReport): a macro added, the report name box cleared, and Exit
        // answered Yes to saving: the report is written, named after its file.
        [Fact]
        public void ReportEditorSavesOnExitWithTheNameBoxCleared()
        {
            StartProgram();
            Globals.s_applicationConfigPath = Folder;
            Globals.Laboratory.ConfigurationFile = "labTST.T1";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            File.WriteAllLines(Folder + "daily.mcr", new[] { "Macro name = Daily listing", "Study = Isolate listing" });
            File.WriteAllLines(Folder + "daily.rpt", new[] { "Report name=Daily" });
            using (var editor = new CreateReport())
            {
                editor.LoadForm("EDIT", Folder, "daily.rpt");
                editor.Show();
                editor.lstReportComponents.SetSelected(editor.lstReportComponents.Items.Cast<object>().ToList().FindIndex(i => i.ToString() == "Daily listing"), true);
                editor.MoveRightArrowButton.PerformClick();
                editor.ReportNameTextBox.Text = "";
                // the message box asking to save the changes, answered Yes
                var timer = new System.Windows.Forms.Timer { Interval = 100 };
                timer.Tick += (s, e) =>
                {
                    var box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>()
                        .FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                    var yes = box?.Controls.OfType<System.Windows.Forms.Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "Yes");
                    if (yes == null) return;
                    timer.Stop();
                    yes.PerformClick();
                };
                timer.Start();
                editor.ExitButton.PerformClick();
                timer.Stop();
            }
            var lines = File.ReadAllLines(Folder + "daily.rpt");
            Assert.Equal("Report name=daily", lines[0]);
            Assert.EndsWith("daily.mcr", lines.Last());
        }

        // The quick analysis window's standard report (as shipped beside the program) over the data file chosen on
        // the screen, for the laboratory opened, to the output files given
        static void RunStandardReport(string report, AnalysisExportFiles outputFiles)
        {
            StartProgram();
            Globals.s_applicationConfigPath = Folder;
            Globals.Laboratory.ConfigurationFile = "labTST.T1";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            string reports = Path.Combine(Root, "CALNEVIO", "MacroTemplates", "StandardReports") + Path.DirectorySeparatorChar;
            var output = OutputModes.File;
            int rowHeight = 10;
            FileNameInfo[] files = { null, new FileNameInfo(Folder + "data.sqlite") };
            Criteria[] criteria = new Criteria[1];
            modAnalysisRoutines.QuickAnalysis.QuickAnalysisReport(ref output, ref outputFiles, ref rowHeight, ref files, ref criteria, ref reports, ref report, 20, 20, false);
        }

        // Quick analysis, standard report "Organism and antibiotic statistics" (as shipped beside the
        // program) over the data file chosen on the screen: the %RIS of all organisms together, first
        // isolate of each of the 11 patients: ampicillin R 5 of 11, its row named for all organisms
        // (not for the organism of the last isolate). (Its output, the AnalysisOutput
        // form, holds a chart, which Mono cannot build: the report logs that error.)
        [Fact]
        public void QuickAnalysisRunsTheStandardReportOverTheChosenFile()
        {
            RunStandardReport("2. Organism and antibiotic statistics (Excel).rpt", new AnalysisExportFiles { OutputFileFormat = DataFileFormats.Text, NumExportFiles = 1, FirstExportFilePath = Folder, FirstExportFileName = "quick.txt" });
            using (var connection = new SQLiteConnection("Data Source=" + Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite))
            {
                var result = new System.Data.DataTable();
                new SQLiteDataAdapter("SELECT * FROM [" + Table("RIS") + "]", connection).Fill(result);
                var ampicillin = Row(result, "DRUG_CODE", "AMP_ND10");
                Assert.Equal("Organism and antibiotic statistics", ampicillin["MACRONAME"]);
                Assert.Equal("All Organisms", ampicillin["ORGANISMS"]);
                Assert.Equal("data.sqlite", ampicillin["FILENAME"]);
                Assert.Equal(11, Convert.ToInt32(ampicillin["NUM_TESTED"]));
                Assert.Equal(45.5, Convert.ToDouble(ampicillin["PERC_RES"]), 1);
            }
        }

        // The interpretation the counts rest on (breakpoints as the laboratory stores them: zone 14-16
        // intermediate, MIC S <= 0.25, R >= 1): a zone on the S or R breakpoint takes that category;
        // an MIC between two dilutions is read as the next dilution up (0.3 as 0.5: I); a "<=" result
        // on the S breakpoint is S.
        [Fact]
        public void InterpretationTakesTheBreakpointEdgesAndTheNextDilution()
        {
            StartProgram();
            string Interpret(string result, TorroTec.Drug.TestCodes method, float low, float high)
            {
                float value = modAnalysisRoutines.GetDrugResultValue(ref result, method);
                return modAnalysisRoutines.GetRawInterpretation(ref value, ref result, method, ref low, ref high, "", false);
            }
            Assert.Equal("S", Interpret("17", TorroTec.Drug.TestCodes.Zone, 14, 16));
            Assert.Equal("I", Interpret("16", TorroTec.Drug.TestCodes.Zone, 14, 16));
            Assert.Equal("R", Interpret("13", TorroTec.Drug.TestCodes.Zone, 14, 16));
            Assert.Equal("I", Interpret("0.3", TorroTec.Drug.TestCodes.MIC, 0.25f, 1));
            Assert.Equal("S", Interpret("<=0.25", TorroTec.Drug.TestCodes.MIC, 0.25f, 1));
            Assert.Equal("R", Interpret("1", TorroTec.Drug.TestCodes.MIC, 0.25f, 1));
        }

        // Multi-file %RIS of two data files (the second a copy of the first): one group of rows per
        // file, each counting its own 6 E. coli patients.
        [Fact]
        public void MultiFileRisGivesEachFileItsRows()
        {
            StartProgram();
            File.Copy(Folder + "data.sqlite", Folder + "copy.sqlite", true);
            var ris = Analyse("MRIS", "Data file = " + Folder + "copy.sqlite", "Study = Multi-file %RIS and distributions", "Organisms = eco", "One per patient, unit = By patient, First isolate");
            var ampicillin = ris.Rows.Cast<System.Data.DataRow>().Where(r => r["DRUG_CODE"].ToString() == "AMP_ND10").ToList();
            Assert.Equal(new[] { "copy.sqlite", "data.sqlite" }, ampicillin.Select(r => r["FILENAME"].ToString()).OrderBy(x => x));
            Assert.All(ampicillin, r => Assert.Equal(6, Convert.ToInt32(r["NUM_TESTED"])));
        }

        // %RIS of the E. coli written to an Excel file (the macro's Output line): the ampicillin row
        // under the sheet's headings holds the counts of the analysis (6 patients, R 33.3 %, I 16.7 %,
        // S 50 %, the zones of 6 mm 16.7 %) and the drug's WHO AWaRe group in its own column (the hidden
        // antibiotic numbers are left out of the sheet).
        [Fact]
        public void RisAnalysisWritesItsCountsAndPercentagesToExcel()
        {
            File.Delete(Folder + "ris.xlsx");
            Analyse("RIS", "Study = %RIS", "Organisms = eco", "One per patient, unit = By patient, First isolate", "Output = Excel File (" + Folder + "ris.xlsx)");
            var ampicillin = SheetRow(ExcelLibrary.GetDataTable(Folder, "ris.xlsx"), "Antibiotic Name", "Ampicillin");
            Assert.Equal("Access", ampicillin["WHO AWaRe"]);
            Assert.Equal(6, Convert.ToInt32(ampicillin["Number"]));
            Assert.Equal(33.3, Convert.ToDouble(ampicillin["%R"]), 1);
            Assert.Equal(16.7, Convert.ToDouble(ampicillin["%I"]), 1);
            Assert.Equal(50.0, Convert.ToDouble(ampicillin["%S-"]), 1);
            Assert.Equal(16.7, Convert.ToDouble(ampicillin["6"]), 1);
        }

        // %RIS to the screen, begun as Begin Analysis begins it, on a worker beside the open main window: the
        // output window is shown on the main window's thread (under Mono one shown on the worker hung at its
        // first scroll), has its columns under their descriptions and hides those the study hides (the macro name)
        [Fact]
        public void RisAnalysisOnTheScreenShowsItsColumnsUnderTheirHeadings()
        {
            var shown = new List<string>();
            bool onMainThread = false;
            string copied = null;
            var mode = Globals.Analysis.OutputMode;
            StartProgram();
            using (var main = new CALNEVIO_MainForm())
            using (var timer = new System.Windows.Forms.Timer { Interval = 200 })
            {
                timer.Tick += (s, e) =>
                {
                    // the main window opens the laboratory selection first
                    System.Windows.Forms.Application.OpenForms.OfType<SelectLaboratory>().FirstOrDefault()?.Close();
                    var output = System.Windows.Forms.Application.OpenForms.OfType<AnalysisOutput>().FirstOrDefault();
                    if (output == null) return;
                    timer.Stop();
                    onMainThread = !output.InvokeRequired;
                    var grid = (System.Windows.Forms.DataGridView)output.Controls.Find("dataGrid", true).Single();
                    shown.AddRange(grid.Columns.Cast<System.Windows.Forms.DataGridViewColumn>().Where(c => c.Visible).Select(c => c.HeaderText));
                    output.CopyTableMenuItem.PerformClick();
                    copied = System.Windows.Forms.Clipboard.GetText();
                    output.BeginInvoke((Action)output.Close);
                };
                timer.Start();
                main.Show();
                var worker = System.Threading.Tasks.Task.Run(() => Analyse("RIS", "Study = %RIS", "Organisms = eco", "Output = Screen"));
                try { while (!worker.Wait(50)) System.Windows.Forms.Application.DoEvents(); }
                finally { Globals.Analysis.OutputMode = mode; }
            }
            Assert.True(onMainThread);
            Assert.Contains("Antibiotic Name", shown);
            Assert.DoesNotContain("MACRONAME", shown);
            // Edit > Copy table: the headings and rows shown, tab-separated
            Assert.StartsWith(string.Join("\t", shown), copied);
            Assert.Contains("\tAmpicillin\t", copied);
        }

        // Scatterplot of the ampicillin zones (x) against the ciprofloxacin MICs (y) of the first
        // E. coli isolate of each patient, with its regression line: the totals its output reads
        // count the 6 isolates, 5 of them in the regression (a 6 mm zone, no inhibition, is left
        // out of it), and the line falls: the larger zones go with the lower MICs. Its text file
        // holds the 6 pairs (zone, MIC as the analysis groups it, number of isolates).
        [Fact]
        public void ScatterplotGivesItsTotalsAndRegressionLine()
        {
            var totals = Analyse(modAnalysisRoutines.ScatterplotTable, "Study = Scatterplot (X = AMP_ND10, Y = CIP_NM)", "Organisms = eco",
                "One per patient, unit = By patient, First isolate", "Options, Scatterplot: Regression line = True", "Output = Text File (" + Folder + "scatter.txt)").Rows.Cast<System.Data.DataRow>().Single();
            Assert.Equal(6, Convert.ToInt32(totals["GRAPH_TOT"]));
            Assert.Equal(5, Convert.ToInt32(totals["REG_TOT"]));
            Assert.True(Convert.ToDouble(totals["REG_BETA1"]) < 0);
            Assert.Equal(new[] { "10,4,1", "15,2,1", "18,.5,1", "20,.125,1", "25,.064,1", "6,.125,1" }, File.ReadAllLines(Folder + "scatter.txt").Skip(1).OrderBy(line => line, StringComparer.Ordinal));
        }

        // Cluster alerts of all organisms (rows by organism, no column named: by specimen date) with the
        // space-time permutation method: the study reaches SaTScan (here its stand-in) and ends with its cluster
        // list written to the text file, headings first.
        [Fact]
        public void SpaceTimePermutationClusterStudyRunsSaTScan()
        {
            var progress = new List<string>();
            modAnalysisRoutines.ReportProgressEventHandler saTScanRun = (analyzing, message, count) => progress.Add(message);
            modAnalysisRoutines.ReportProgress += saTScanRun;
            // SaTScan is run from the program's folder
            var applicationPath = typeof(Globals).GetField("<ApplicationPath>k__BackingField", BindingFlags.Static | BindingFlags.NonPublic);
            object savedApplicationPath = applicationPath.GetValue(null);
            applicationPath.SetValue(null, Path.GetDirectoryName(typeof(Globals).Assembly.Location) + Path.DirectorySeparatorChar);
            try
            {
                Analyse("ClusterAlertDetails", "Study = Cluster alerts (Rows = ORGANISM)", "Organisms = ALL", "Cluster alerts: Analysis method = Space-Time Permutation",
                    "Output = Text File (" + Folder + "cluster.txt)");
            }
            finally
            {
                modAnalysisRoutines.ReportProgress -= saTScanRun;
                applicationPath.SetValue(null, savedApplicationPath);
            }
            Assert.Contains(TorroTec.Properties.Resources.NonTranslatedResources.SaTScan, progress);
            Assert.StartsWith("Report Name,Macro Name", File.ReadAllLines(Folder + "cluster.txt")[0]);
        }

        // A macro saved from the macro screen, with a text file output, run as `CALNEVIO.exe
        // <file>.mcr`: the file holds the %RIS of the E. coli, first isolate per patient
        // (ampicillin: 6 tested, R 33.3 %, written at the one decimal place of its field).
        [Fact]
        public void SavedMacroRunsFromTheCommandLine()
        {
            StartProgram();
            File.WriteAllLines(Folder + "cli.mcr", new[] { "Data file = " + Folder + "data.sqlite", "Study = %RIS", "Organisms = eco",
                "One per patient, unit = By patient, First isolate", "Output = Text File (" + Folder + "cli.txt)" });
            LoadMacro("cli.mcr");
            SaveMacro("E. coli %RIS", "saved-cli.mcr");
            File.Delete(Folder + "cli.txt");
            RunFromCommandLine("saved-cli.mcr");
            var ampicillin = TextRow("cli.txt", "Code", "AMP_ND10");
            Assert.Equal("E. coli %RIS", ampicillin["Macro Name"]);
            Assert.Equal("6", ampicillin["Number"]);
            Assert.Equal("33.3", ampicillin["%R"]);
        }

        // An isolate listing with patient information protected, run as `CALNEVIO.exe <file>.mcr`: the laboratory
        // shifts dates by 30 days and keeps month and year of birth; a birth date of 10 January 2000 is listed as
        // February 2000 (shifted once).
        [Fact]
        public void ProtectedListingShiftsTheBirthDateOnce()
        {
            StartProgram();
            File.WriteAllLines(Folder + "labDOB.T1", File.ReadAllLines(Folder + "labTST.T1").Select(line => line.StartsWith("Age,") ? line + "\nDate of birth,DATE_BIRTH,8,DATE,ORIGIN" : line)
                .Concat(new[] { "", "[Encryption Settings]", "Date of birth protection = Month/Year", "Add or subtract days = True", "Add days = True", "Shift days = 30" }));
            File.Delete(Folder + "dob.sqlite");
            using (var connection = new SQLiteConnection("Data Source=" + Folder + "dob.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("CREATE TABLE Isolates (COUNTRY_A TEXT, LABORATORY TEXT, PATIENT_ID TEXT, DATE_BIRTH DATE, SPEC_NUM TEXT, SPEC_DATE DATE, ORGANISM TEXT, AMP_ND10 TEXT)", connection).ExecuteNonQuery();
                var command = new SQLiteCommand("INSERT INTO Isolates VALUES ('TST', 'T1', 'P1', @b, 'S1', @d, 'eco', '6')", connection);
                command.Parameters.AddWithValue("@b", new DateTime(2000, 1, 10));
                command.Parameters.AddWithValue("@d", new DateTime(2024, 1, 1));
                command.ExecuteNonQuery();
            }
            SQLiteConnection.ClearAllPools();
            File.WriteAllLines(Folder + "dob.mcr", new[] { "Macro name = Birth", "Laboratory = " + Folder + "labDOB.T1", "Data file = " + Folder + "dob.sqlite",
                "Study = Isolate listing", "Organisms = eco", "Options, Isolate listing: Encrypt patient information = True", "Output = Text File (" + Folder + "dob.txt)" });
            File.Delete(Folder + "dob.txt");
            RunFromCommandLine("dob.mcr");
            Assert.Equal("2000-02-01", TextRow("dob.txt", "Organism", "eco")["Date of birth"]);
        }

        // An isolate listing of a dBASE file with patient information protected, run as `CALNEVIO.exe <file>.mcr`:
        // a record with no identification number gets one made from its last name, and that number is listed
        // (protected), not left empty.
        [Fact]
        public void ProtectedListingOfADbaseFileKeepsTheNumberMadeFromTheName()
        {
            StartProgram();
            File.WriteAllLines(Folder + "labNAM.T1", File.ReadAllLines(Folder + "labTST.T1").Select(line => line.StartsWith("Age,") ? line + "\nLast name,LAST_NAME,20,TEXT,ORIGIN" : line));
            File.Delete(Folder + "name.dbf");
            var fields = new[] { "COUNTRY_A", "LABORATORY", "PATIENT_ID", "LAST_NAME", "SPEC_NUM", "ORGANISM", "AMP_ND10" }
                .Select(name => new KeyValuePair<string, TorroTec.DataManipulation.dBASE_Field>(name, new TorroTec.DataManipulation.dBASE_Field(typeof(string), 20, 0, 0))).ToList();
            using (var writer = new dBASE_Library.Writer(Folder + "name.dbf", fields, System.Text.Encoding.GetEncoding(28591)))
                writer.UpdateOrAppendRecord(true, new Dictionary<string, object> { { "COUNTRY_A", "TST" }, { "LABORATORY", "T1" }, { "PATIENT_ID", "" },
                    { "LAST_NAME", "SMITH" }, { "SPEC_NUM", "S1" }, { "ORGANISM", "eco" }, { "AMP_ND10", "6" } });
            File.WriteAllLines(Folder + "name.mcr", new[] { "Macro name = Name", "Laboratory = " + Folder + "labNAM.T1", "Data file = " + Folder + "name.dbf",
                "Study = Isolate listing", "Organisms = eco", "Options, Isolate listing: Encrypt patient information = True", "Output = Text File (" + Folder + "name.txt)" });
            File.Delete(Folder + "name.txt");
            RunFromCommandLine("name.mcr");
            Assert.NotEqual("", TextRow("name.txt", "Organism", "eco")["Identification number"]);
        }

        // A %RIS macro with study antibiotics run as `CALNEVIO.exe <file>.mcr`: the file holds the rows of the
        // chosen antibiotic only (ciprofloxacin; not ampicillin, which the E. coli were tested with too)
        [Fact]
        public void RisMacroFromTheCommandLineWritesOnlyItsStudyAntibiotics()
        {
            StartProgram();
            File.WriteAllLines(Folder + "cip.mcr", new[] { "Macro name = Ciprofloxacin", "Laboratory = " + Folder + "labTST.T1", "Data file = " + Folder + "data.sqlite",
                "Study = %RIS", "Organisms = eco", "Study antibiotics = CIP_NM", "Output = Text File (" + Folder + "cip.txt)" });
            RunFromCommandLine("cip.mcr");
            string[][] lines = File.ReadAllLines(Folder + "cip.txt").Select(line => line.Split(',')).ToArray();
            Assert.Equal(new[] { "CIP_NM" }, lines.Skip(1).Select(line => line[Array.IndexOf(lines[0], "Code")]));
        }

        // %RIS over several organisms, macros run as `CALNEVIO.exe <file>.rpt`, with the engine's breakpoints: all
        // organisms together keep each antibiotic under its own row (cefoxitin: the 3 S. aureus, 2 resistant, not the
        // other organisms' drugs at the positions of the engine's breakpoints; no laboratory breakpoints beside the
        // engine's figures), ciprofloxacin by MIC and (the K.
        // pneumoniae) by disk combined in one row of 12; S. aureus and K. pneumoniae one by one to one text file: the
        // rows of both under the one heading line.
        [Fact]
        public void RisOfSeveralOrganismsKeepsEachAntibioticAndOrganismInItsRows()
        {
            StartProgram();
            File.WriteAllLines(Folder + "labCIP.T1", File.ReadAllLines(Folder + "labTST.T1").Select(line => line.StartsWith("CIP_NM") ? line + "\nCIP_ND5,Ciprofloxacin_CLSI_Disk_5,21,22-25,26" : line));
            File.Copy(Folder + "data.sqlite", Folder + "cip.sqlite", true);
            using (var connection = new SQLiteConnection("Data Source=" + Folder + "cip.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("ALTER TABLE Isolates ADD CIP_ND5 TEXT; UPDATE Isolates SET CIP_ND5 = CASE CIP_NM WHEN '2' THEN '18' ELSE '30' END, CIP_NM = NULL WHERE ORGANISM = 'kpn'", connection).ExecuteNonQuery();
            }
            string[] macro = { "Laboratory = " + Folder + "labCIP.T1", "Data file = " + Folder + "cip.sqlite", "Study = %RIS", "Options, Overall: Use dynamic breakpoints = True" };
            File.WriteAllLines(Folder + "all.mcr", macro.Concat(new[] { "Organisms = ALL", "Options, %RIS and test measurements: Combine test methods = True", "Output = Text File (" + Folder + "all.txt)" }));
            File.WriteAllLines(Folder + "each.mcr", macro.Concat(new[] { "Organisms = sau, kpn", "Output = Text File (" + Folder + "each.txt)" }));
            File.WriteAllLines(Folder + "several.rpt", new[] { "Report name = Several", "all.mcr", "each.mcr" });
            RunFromCommandLine("several.rpt");
            var cefoxitin = TextRow("all.txt", "Code", "FOX_ND30");
            Assert.Equal(("3", "66.7", ""), (cefoxitin["Number"], cefoxitin["%R"], cefoxitin["Breakpoints"]));
            string[][] all = File.ReadAllLines(Folder + "all.txt").Select(line => line.Split(',')).ToArray(), each = File.ReadAllLines(Folder + "each.txt").Select(line => line.Split(',')).ToArray();
            Assert.Equal(new[] { "12" }, all.Where(line => line[Array.IndexOf(all[0], "Code")].StartsWith("CIP")).Select(line => line[Array.IndexOf(all[0], "Number")]));
            Assert.Equal(new[] { "Organisms", "sau", "kpn" }, each.Select(line => line[Array.IndexOf(each[0], "Organisms")]).Distinct());
            Assert.Single(each, line => line[0] == each[0][0]);
        }

        // Resistance profiles (listing and summary) of two organisms to one text file: each organism's
        // summary rows with its own figures; S. aureus, at another ward than E. coli, under a heading of its own
        [Fact]
        public void ProfilesOfSeveralOrganismsKeepEachOrganismsRowsUnderItsHeading()
        {
            StartProgram();
            File.Copy(Folder + "data.sqlite", Folder + "wards.sqlite", true);
            using (var connection = new SQLiteConnection("Data Source=" + Folder + "wards.sqlite"))
            {
                connection.Open();
                new SQLiteCommand("UPDATE Isolates SET WARD = 'W2' WHERE ORGANISM = 'sau'", connection).ExecuteNonQuery();
            }
            File.WriteAllLines(Folder + "profiles.mcr", new[] { "Laboratory = " + Folder + "labTST.T1", "Data file = " + Folder + "wards.sqlite", "Organisms = eco, sau",
                "Study = Resistance profiles listing and summary (Rows = Resistance profile, Columns = WARD)", "Output = Text File (" + Folder + "profiles.txt)" });
            RunFromCommandLine("profiles.mcr");
            // fields split at the commas outside quotes ("Fluoroquinolones, Penicillins"); each organism's isolates at its ward
            var rows = File.ReadAllLines(Folder + "profiles.txt").Select(line => System.Text.RegularExpressions.Regex.Split(line, ",(?=(?:[^\"]*\"[^\"]*\")*[^\"]*$)")).ToList();
            var headings = rows.Where(row => row[1] == "Organisms").ToList();
            int AtWard(string organism, string[] heading, string ward) => rows.Where(row => row[1] == organism).Sum(row => int.Parse(row[Array.IndexOf(heading, ward)]));
            Assert.Equal(new[] { "Organisms", "eco", "Organisms", "sau" }, rows.Select(row => row[1]).Where((organism, i) => i == 0 || organism != rows[i - 1][1]));
            Assert.Equal((6, 3), (AtWard("eco", headings[0], "w1"), AtWard("sau", headings[1], "w2")));
        }

        // `CALNEVIO.exe <file>.rpt` runs the report's macros one after the other, each on its own
        // data file list: 7 E. coli, then 3 S. aureus isolates tested with ampicillin (not the
        // first macro's file counted again).
        [Fact]
        public void ReportRunsEachOfItsMacrosFromTheCommandLine()
        {
            StartProgram();
            WriteReport("serial", new[] { "Report name = Serial" }, "eco", "sau");
            RunFromCommandLine("serial.rpt");
            Assert.Equal("7", TextRow("serial-eco.txt", "Code", "AMP_ND10")["Number"]);
            Assert.Equal("3", TextRow("serial-sau.txt", "Code", "AMP_ND10")["Number"]);
        }

        // A report declaring parallel processes runs each macro in a worker process of the program
        // (CALNEVIO_MACRO_WORKER), which the report takes the outputs from: both files are written
        // where the macros name them, with their counts. (The program's data, output, macro and
        // document folders, which the workers are given, are there.)
        [Fact]
        public void ParallelReportRunsItsMacrosInWorkerProcesses()
        {
            StartProgram();
            foreach (string folder in new[] { "Data", "Output", "Macros", "Documents" })
                Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(typeof(Globals).Assembly.Location), folder));
            WriteReport("parallel", new[] { "Report name = Parallel", "Execution mode = Parallel processes", "Maximum workers = 2" }, "eco", "sau");
            RunFromCommandLine("parallel.rpt");
            Assert.Equal("7", TextRow("parallel-eco.txt", "Code", "AMP_ND10")["Number"]);
            Assert.Equal("3", TextRow("parallel-sau.txt", "Code", "AMP_ND10")["Number"]);
        }
    

        // Quick analysis, AMASS report (PDF) of the standard reports beside the program: the isolate
        // listing of all organisms goes to the AMASS folder as microbiology_data.xlsx with the
        // dictionary of the code tables, AMASS runs there (here its stand-in, stubs/AMASS, which a
        // script keeps the data sheet of) and its report becomes the chosen PDF file; the folder is left
        // as it was. Each row of the data sheet carries the fields of its heading.
        [Fact]
        public void QuickAnalysisAmassReportRunsAmassAndTakesItsReport()
        {
            string amassFolder = Folder + "AMASS3.1" + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(amassFolder);
            File.Copy(Path.Combine(Path.GetDirectoryName(typeof(Globals).Assembly.Location), "AMASS3.1", "AMASS.bat"), amassFolder + "AMASS.sh", true);
            File.WriteAllText(amassFolder + "AMASS.bat", "#!/bin/sh\ncd \"$(dirname \"$0\")\" && cp microbiology_data.xlsx ../amass-data.xlsx && exec sh AMASS.sh\n");
            System.Diagnostics.Process.Start("chmod", "+x " + amassFolder + "AMASS.bat").WaitForExit();
            string savedAmassFolder = CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path;
            CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path = amassFolder;
            try
            {
                RunStandardReport("5. AMASS report (PDF).rpt", new AnalysisExportFiles { OutputFileFormat = DataFileFormats.PDF, NumExportFiles = 1, FirstExportFilePath = Folder, FirstExportFileName = "amass.pdf", AMASS_Export = true });
                Assert.StartsWith("%PDF", File.ReadAllText(Folder + "amass.pdf"));
                Assert.Equal(new[] { "AMASS.bat", "AMASS.sh" }, Directory.GetFiles(amassFolder).Select(Path.GetFileName).OrderBy(name => name));
                var sheet = ExcelLibrary.GetDataTable(Folder, "amass-data.xlsx");
                Assert.Equal(new[] { "PATIENT_ID", "SPEC_DATE", "ORGANISM", "AMP_N", "CIP_N", "FOX_N" }, sheet.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
                var patient = Row(sheet, "PATIENT_ID", "P10");
                Assert.Equal(("kpn", "6", "0.12"), (patient["ORGANISM"].ToString(), patient["AMP_N"].ToString(), patient["CIP_N"].ToString()));
            }
            finally
            {
                CALNEVIO.Properties.Settings.Default.AMASS_3_1_Path = savedAmassFolder;
            }
        }

        // Quick analysis, "Patient and sample statistics" (Excel) of the standard reports: the patients by
        // specimen type (rows read through the hidden numeric specimen code, which this data file lacks):
        // the 11 patients' first isolates, all blood.
        [Fact]
        public void QuickAnalysisPatientAndSampleStatisticsCountsThePatientsBySpecimenType()
        {
            File.Delete(Folder + "pss.xlsx");
            RunStandardReport("1. Patient and sample statistics (Excel).rpt", new AnalysisExportFiles { OutputFileFormat = DataFileFormats.Excel, NumExportFiles = 1, FirstExportFilePath = Folder, FirstExportFileName = "pss.xlsx" });
            Assert.Equal(11, Convert.ToInt32(SheetRow(ExcelLibrary.GetDataTable(Folder, "pss.xlsx"), "Specimen type", "Blood")["Number of Patients"]));
        }

        // Resistance profiles summary of the E. coli (first isolate per patient), by ward: one row per
        // profile with the number and share of the 6 isolates that have it (the profiles of the
        // listing above).
        [Fact]
        public void ResistanceProfileSummaryCountsTheIsolatesOfEachProfile()
        {
            var summary = Analyse("ProfileSummary", "Study = Resistance profiles summary (Rows = Resistance profile, Columns = WARD)", "Organisms = eco", "One per patient, unit = By patient, First isolate");
            Assert.Equal(new[] { "  -:2", " C-:1", "A -:1", "AC-:2" }, summary.Rows.Cast<System.Data.DataRow>().Select(r => r["PROFILE"] + ":" + r["NUMISOLATE"]).OrderBy(x => x));
            Assert.Equal(33.3, Convert.ToDouble(Row(summary, "PROFILE", "AC-")["PERC_ISOL"]), 1);
        }
    

        // Susceptibility summaries by ward (%R and %S columns, as the macro names them), one after
        // the other as the analysis screen runs them: the E. coli row gives ampicillin R 33.3 %,
        // S 50 % of 6 tested; then the S. aureus row, R 33.3 %, S 66.7 % of 3.
        [Fact]
        public void SusceptibilitySummaryGivesTheRatesOfEachRow()
        {
            foreach (var (organism, resistant, susceptible, tested) in new[] { ("eco", 33.3, 50.0, 6), ("sau", 33.3, 66.7, 3) })
            {
                var ward = Row(Analyse("SUSC", "Study = Susceptibility summary (Rows = WARD, Columns = %Resistant+%Susceptible)", "Study antibiotics = All",
                    "Organisms = " + organism, "One per patient, unit = By patient, First isolate"), "CODE1", "W1");
                Assert.Equal(resistant, Convert.ToDouble(ward["RAMP_ND10"]), 1);
                Assert.Equal(susceptible, Convert.ToDouble(ward["SAMP_ND10"]), 1);
                Assert.Equal(tested, Convert.ToInt32(ward["NAMP_ND10"]));
            }
        }

        // The same summary with the macro's keywords in capitals (ROWS, COLUMNS): the E. coli row by ward.
        [Fact]
        public void SusceptibilitySummaryReadsItsRowsInCapitals()
        {
            var ward = Row(Analyse("SUSC", "Study = Susceptibility summary (ROWS = WARD, COLUMNS = %Resistant+%Susceptible)", "Study antibiotics = All",
                "Organisms = eco", "One per patient, unit = By patient, First isolate"), "CODE1", "W1");
            Assert.Equal(33.3, Convert.ToDouble(ward["RAMP_ND10"]), 1);
        }

        // Microbiological alerts to an Excel file when no alert is found (no alert rules): the sheet
        // is written with the study's headings and no row.
        [Fact]
        public void AlertsWithoutAnAlertWriteTheirEmptySheetToExcel()
        {
            File.Delete(Folder + "alerts.xlsx");
            Assert.Empty(Analyse("AlertSummary", "Study = Isolate alerts", "Organisms = eco", "Output = Excel File (" + Folder + "alerts.xlsx)").Rows);
            var sheet = ExcelLibrary.GetDataTable(Folder, "alerts.xlsx").Rows.Cast<System.Data.DataRow>().Select(r => r.ItemArray.Select(cell => cell.ToString()).ToList()).ToList();
            Assert.Contains("Alert", sheet.Last());
        }
    
        // Isolate listing summary of the E. coli by ward (all W1) with a column per sex, to a text file: the
        // patients of each column, f 4 (P1, with two isolates, P3, P4, P6) and m 2 (P2, P5), with all isolates
        // (no one-per-patient line) and with the first isolate of each patient.
        [Fact]
        public void ListingSummaryCountsThePatientsOfEachColumn()
        {
            foreach (string option in new[] { "", "One per patient, unit = By patient, First isolate" })
            {
                File.Delete(Folder + "bysex.txt");
                Analyse("ListingSummary", "Study = Isolate listing summary (Rows = WARD, Columns = SEX)", "Organisms = eco", option,
                    "Output = Text File (" + Folder + "bysex.txt)");
                var ward = TextRow("bysex.txt", "Code", "W1");
                Assert.Equal(("4", "2"), (ward["f"], ward["m"]));
            }
        }

        // Isolate listing summary of the E. coli by age: one row per age group (an age in months
        // counted in years), with the first isolate of each patient: 2 each in 1-4, 25-34 and 65-74.
        [Fact]
        public void ListingSummaryByAgeCountsEachAgeGroup()
        {
            var summary = Analyse("ListingSummary", "Study = Isolate listing summary (Rows = AGE)", "Organisms = eco", "One per patient, unit = By patient, First isolate");
            Assert.Equal(new[] { AgeGroups._01_04 + ":2", AgeGroups._25_34 + ":2", AgeGroups._65_74 + ":2" },
                summary.Rows.Cast<System.Data.DataRow>().Select(r => r["CODE1"] + ":" + r["NUMISOLATE"]).OrderBy(x => x));
        }
    }
}
