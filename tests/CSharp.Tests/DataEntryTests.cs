using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CALNEVIO;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Data entry screens, through the routines behind them (forms are built under Xvfb).
    public class DataEntryTests
    {
        // A laboratory as the program has it after "Open laboratory": the code tables read once, the
        // language globals set, and a configuration (core fields, two antibiotics) saved and read back.
        static string OpenLaboratory()
        {
            string bin = Path.GetDirectoryName(typeof(DataEntryTests).Assembly.Location) + Path.DirectorySeparatorChar;
            string dir = Path.Combine(Path.GetTempPath(), "de-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            Globals.s_batchMode = false;
            Globals.s_applicationLanguagePath = bin + "Language" + Path.DirectorySeparatorChar;
            Globals.s_applicationConfigPath = dir;
            Globals.s_applicationDataPathCurrent = dir;
            Globals.Laboratory = new LaboratoryInfo { CountryCode = "USA" };
            CalnevioCodeTables.Read();
            typeof(CALNEVIO_Main).GetMethod("SetGlobalVariables", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.LaboratoryCode = "TST";
            Globals.Laboratory.CountryCode = "USA";
            Globals.Laboratory.LaboratoryName = "Test lab";
            modConfigurationRoutines.SaveConfigurationFile();
            string config = dir + Globals.Laboratory.ConfigurationFile;
            File.WriteAllText(config, File.ReadAllText(config).Replace("Default Test Method = Disk diffusion", "Default Test Method = Disk diffusion\r\nAMP_ND10,Ampicillin_CLSI_Disk_10,,,\r\nCIP_NM,Ciprofloxacin_CLSI_MIC,,"));
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            return dir;
        }

        // Data entry > New data file (the empty dBASE file the menu writes; for a SQLite name, that
        // file updated to SQLite), then opened in the data entry form.
        static DataEntryForm NewDataFile(string file)
        {
            string dbf = Path.ChangeExtension(file, ".TST");
            CALNEVIO_MainForm.CreateDataEntryFile(dbf);
            if (file != dbf) dBASE_Library.ConvertToSQLite(dbf, file, true, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode));
            Globals.s_dataEntryFileInfo = new FileNameInfo(file);
            var form = new DataEntryForm(false, false, true);
            form.Show();
            Application.DoEvents();
            return form;
        }

        static string[] ReadIsolates(string file, params string[] fields)
        {
            using (var connection = new System.Data.SQLite.SQLiteConnection("Data Source=" + file))
            using (var command = new System.Data.SQLite.SQLiteCommand("SELECT * FROM " + DatabaseHelper.IsolatesTableName, connection))
            {
                connection.Open();
                var table = new System.Data.DataTable();
                using (var reader = command.ExecuteReader()) table.Load(reader);
                return table.Rows.Cast<System.Data.DataRow>().Select(r => string.Join(" ", fields.Select(f => r[f]))).ToArray();
            }
        }

        static object Call(object target, string method, params object[] args)
        {
            return target.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(target, args);
        }

        static T Get<T>(object target, string name)
        {
            var type = target.GetType();
            var field = type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
            return (T)(field != null ? field.GetValue(target) : type.GetProperty(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(target));
        }

        // Types into the text box of a field and leaves it, as the user does.
        // Saves P1 (eco, with the ciprofloxacin MIC given) and P2 (sau) and selects the first in the list.
        static void SaveTwoIsolatesAndSelectTheFirst(DataEntryForm form, string ciprofloxacin = "")
        {
            Enter(form, "PATIENT_ID", "P1");
            Enter(form, "ORGANISM", "eco");
            var antibiotic = Get<System.Collections.Generic.List<TextBox>>(form, "_antibioticTextBoxes")[1];
            antibiotic.Text = ciprofloxacin;
            Call(form, "AntibioticsTextBox_Leave", antibiotic, EventArgs.Empty);
            Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.ClearAll));
            Enter(form, "PATIENT_ID", "P2");
            Enter(form, "ORGANISM", "sau");
            Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.ClearAll));
            var grid = Get<DataGridView>(form, "IsolateDisplayGrid");
            grid.ClearSelection();
            grid.Rows[0].Selected = true;
        }

        static TextBox Box(DataEntryForm form, string field)
        {
            var fields = Get<DataField[]>(form, "DataEntryFields");
            return Get<System.Collections.Generic.List<TextBox>>(form, "DataEntryFieldList").First(b => fields[Convert.ToInt32(b.Tag)].dbName == field);
        }

        static void Enter(DataEntryForm form, string field, string text)
        {
            var box = Box(form, field);
            box.Text = text;
            Call(form, "DataEntryTextBox_Leave", box, EventArgs.Empty);
        }

        // Data entry: two isolates saved into a new (dBASE) data file are in the file when it is read back;
        // the age is worked out from the date of birth and the specimen date as they are entered.
        [Fact]
        public void NewDataFileKeepsTheIsolatesSaved()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.TST";
            using (var form = NewDataFile(file))
            {
                Enter(form, "PATIENT_ID", "P1");
                Enter(form, "DATE_BIRTH", new DateTime(1960, 2, 1).ToShortDateString());
                Enter(form, "SPEC_DATE", new DateTime(2026, 3, 10).ToShortDateString());
                Assert.Equal("66", Box(form, "AGE").Text);
                Enter(form, "SPEC_NUM", "S1");
                Enter(form, "ORGANISM", "eco");
                Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.ClearAll));
                Enter(form, "PATIENT_ID", "P2");
                Enter(form, "SPEC_NUM", "S2");
                Enter(form, "ORGANISM", "sau");
                Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.ClearAll));
            }
            using (var reader = new dBASE_Library.Reader(file, CALNEVIO_Main.WindowsSystemDefaultOemEncoding("USA")))
            {
                var rows = new System.Collections.Generic.List<string>();
                for (var r = reader.GetNextRecord(); r != null; r = reader.GetNextRecord()) rows.Add(r["PATIENT_ID"] + " " + r["SPEC_NUM"] + " " + r["ORGANISM"] + " " + r["AGE"]);
                Assert.Equal(new[] { "P1 S1 eco 66", "P2 S2 sau " }, rows);
            }
        }

        // Edit isolate: the isolate selected in the list (with an MIC result, ciprofloxacin having no
        // breakpoints of the laboratory's own) comes back into the form with no error, each value in
        // its own box, and saving it rewrites that record of the file, not a new one.
        [Fact]
        public void EditedIsolateReplacesItsRecord()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.TST";
            using (var form = NewDataFile(file))
            {
                Enter(form, "SPEC_DATE", new DateTime(2026, 3, 10).ToShortDateString());
                Enter(form, "SPEC_TYPE", "bl");
                var answered = AnswerDialogs(null, "OK"); // the error dialog, if any
                SaveTwoIsolatesAndSelectTheFirst(form, "1");
                Call(form, "EditIsolateButton_Click", form, EventArgs.Empty);
                Assert.Equal(0, answered());
                Assert.Equal("10-Mar-2026", Box(form, "SPEC_DATE").Text);
                Assert.Equal("bl", Box(form, "SPEC_TYPE").Text);
                Enter(form, "PATIENT_ID", "P9");
                Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.Editing));
            }
            using (var reader = new dBASE_Library.Reader(file, CALNEVIO_Main.WindowsSystemDefaultOemEncoding("USA")))
            {
                var rows = new System.Collections.Generic.List<string>();
                for (var r = reader.GetNextRecord(); r != null; r = reader.GetNextRecord()) rows.Add(r["PATIENT_ID"] + " " + r["ORGANISM"] + " " + r["CIP_NM"] + " " + r["SPEC_TYPE"]);
                Assert.Equal(new[] { "P9 eco 1 bl", "P2 sau  " }, rows);
            }
        }

        // The arrow keys move to the next or previous field, from the last (antibiotic) box round to the
        // first, and a code picked from the field's code list goes into that field.
        [Fact]
        public void ArrowKeysMoveFieldToFieldAndAPickedCodeGoesIntoTheField()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.TST"))
            {
                void press(Control from, Keys key) { from.Select(); Application.DoEvents(); Call(form, "DataEntryTextBox_KeyDown", form, new KeyEventArgs(key)); }
                press(Box(form, "LAST_NAME"), Keys.Down);
                Assert.Same(Box(form, "FIRST_NAME"), form.ActiveControl);
                press(Box(form, "LAST_NAME"), Keys.Up);
                Assert.Same(Box(form, "PATIENT_ID"), form.ActiveControl);
                press(Get<System.Collections.Generic.List<TextBox>>(form, "_antibioticTextBoxes")[0], Keys.Down);
                Assert.Same(Box(form, "PATIENT_ID"), form.ActiveControl);
                Box(form, "SEX").Select();
                Application.DoEvents();
                var codes = Get<DataGridView>(form, "CodeDataGridView");
                codes.ClearSelection();
                codes.Rows.Cast<DataGridViewRow>().First(r => r.Cells[0].Value.ToString() == "m").Selected = true;
                Assert.Equal("m", Box(form, "SEX").Text);
                Assert.Equal("", Box(form, "DATE_BIRTH").Text);
            }
        }

        // Left (and Up) in the first antibiotic box, which has no antibiotic before it, goes to the field
        // just before the antibiotic boxes, not to the one above that.
        [Fact]
        public void LeftFromTheFirstAntibioticGoesToTheFieldJustBeforeTheAntibiotics()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.TST"))
            {
                var fields = Get<DataField[]>(form, "DataEntryFields");
                var list = Get<System.Collections.Generic.List<TextBox>>(form, "DataEntryFieldList");
                var first = Get<System.Collections.Generic.List<TextBox>>(form, "_antibioticTextBoxes")[0];
                string before = fields[Convert.ToInt32(list[list.IndexOf(first) - 1].Tag)].dbName;
                foreach (var key in new[] { Keys.Left, Keys.Up })
                {
                    first.Select();
                    Application.DoEvents();
                    Call(form, "DataEntryTextBox_KeyDown", form, new KeyEventArgs(key));
                    Assert.Equal(before, fields[Convert.ToInt32(form.ActiveControl.Tag)].dbName);
                }
            }
        }

        // Answers the message boxes that open, in turn, with the given buttons; returns how many were answered.
        static Func<int> AnswerMessageBoxes(params DialogResult[] answers)
        {
            return AnswerDialogs(null, answers.Select(a => a.ToString()).ToArray());
        }

        // Answers the modal dialogs that open, in turn, with the buttons of the given texts (prepare may fill a
        // dialog in first); the function returned stops answering and tells how many were answered.
        static Func<int> AnswerDialogs(Action<Form> prepare, params string[] buttons)
        {
            int next = 0;
            var timer = new Timer { Interval = 100 };
            System.Collections.Generic.IEnumerable<Control> all(Control c) => c.Controls.Cast<Control>().SelectMany(child => new[] { child }.Concat(all(child)));
            timer.Tick += (s, e) =>
            {
                var box = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
                var button = box == null ? null : all(box).OfType<Button>().FirstOrDefault(b => b.Visible && b.Text.Replace("&", "") == buttons[next]);
                if (button == null) return;
                prepare?.Invoke(box);
                button.PerformClick();
                if (++next == buttons.Length) timer.Stop();
            };
            timer.Start();
            return () => { timer.Stop(); return next; };
        }

        static string[] ReadDbase(string file)
        {
            using (var reader = new dBASE_Library.Reader(file, CALNEVIO_Main.WindowsSystemDefaultOemEncoding("USA")))
            {
                var rows = new System.Collections.Generic.List<string>();
                for (var r = reader.GetNextRecord(); r != null; r = reader.GetNextRecord()) rows.Add(r["PATIENT_ID"] + " " + r["ORGANISM"]);
                return rows.ToArray();
            }
        }

        // Save isolate with nothing entered in any field: the form refuses ("No data have been
        // entered") and writes no record.
        [Fact]
        public void SaveIsolateRefusesAnEmptyForm()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.TST";
            using (var form = NewDataFile(file))
            {
                var answered = AnswerMessageBoxes(DialogResult.OK);
                Call(form, "SaveIsolateButton_Click", form, EventArgs.Empty);
                Assert.Equal(1, answered());
                Assert.Equal(0, Get<DataGridView>(form, "IsolateDisplayGrid").Rows.Count);
            }
            Assert.Empty(ReadDbase(file));
        }

        // Delete isolate: the isolate selected in the list, once confirmed, is marked deleted in the
        // dBASE file and leaves the list at once; the other stays. (Under Mono, DataGridView's
        // Rows.Remove did not reach the bound table, so the row stayed on screen.)
        [Fact]
        public void DeleteIsolateMarksItDeletedInTheFile()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.TST";
            using (var form = NewDataFile(file))
            {
                SaveTwoIsolatesAndSelectTheFirst(form);
                var answered = AnswerMessageBoxes(DialogResult.Yes);
                Call(form, "DeleteIsolateButton_Click", form, EventArgs.Empty);
                Assert.Equal(1, answered());
                Assert.Equal(new object[] { "P2" }, Get<DataGridView>(form, "IsolateDisplayGrid").Rows.Cast<DataGridViewRow>().Select(r => r.Cells["PATIENT_ID"].Value));
            }
            Assert.Equal(new[] { "P2 sau" }, ReadDbase(file));
        }

        // Data entry > Modify clinical report: a heading line with its alignment and the reports per page set
        // in the dialogs are saved in the laboratory's configuration and read back with it; the printing
        // aligns it as saved.
        [Fact]
        public void ClinicalReportLayoutIsSavedInTheConfiguration()
        {
            OpenLaboratory();
            using (var layout = new ModifyClinicalReport())
            {
                layout.Show();
                using (var header = new ReportHeaderConfiguration())
                {
                    header.Show();
                    Get<TextBox[]>(header, "txtReportLine")[1].Text = "Microbiology department";
                    Get<ComboBox[]>(header, "cmbAlignment")[1].SelectedItem = "Right";
                    Call(header, "cmdOK_Click", header, EventArgs.Empty);
                }
                Get<ComboBox>(layout, "cmbNumReportsPerPage").Text = "3";
                Call(layout, "cmdOK_Click", layout, EventArgs.Empty);
            }
            Globals.s_clinicalReportFormat = default;
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Assert.Equal(3, Globals.s_clinicalReportFormat.NumberOfReportsPerPage);
            Assert.Equal("Microbiology department", Globals.s_clinicalReportFormat.ReportHeading[2]);
            Assert.Equal((int)modCommonRoutines.TextAlignEnum.RightAlign, Globals.s_clinicalReportFormat.ReportHeadingAlignment[2]);
            Assert.Equal(PrintDataContainer.Justification.Right, (PrintDataContainer.Justification)Globals.s_clinicalReportFormat.ReportHeadingAlignment[2]);
        }

        // Print on the isolate list, "Isolates with these values" of a dBASE data file, with no printer
        // installed: the clinical report of the isolate chosen is drawn into the PNG file named in the save dialog.
        [Fact]
        public void ClinicalReportOfTheIsolatesChosenIsPrintedToAFile()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.TST"))
            {
                SaveTwoIsolatesAndSelectTheFirst(form);
                var answered = AnswerDialogs(dialog =>
                {
                    if (!(dialog is PrintResultsConfiguration)) return;
                    Get<RadioButton>(dialog, "optSelectedIsolates").Checked = true;
                    Get<ComboBox>(dialog, "cmbDataField").SelectedIndex = 0; // identification number
                    Get<TextBox>(dialog, "txtFieldValues").Text = "P2";
                }, "Print", "OK", "Save");
                Call(form, "DataGridPrintButton_Click", form, EventArgs.Empty);
                Assert.Equal(3, answered());
            }
            using (var page = new System.Drawing.Bitmap(dir + "ClinicalReports.png"))
            {
                Assert.Equal(1654, page.Width); // A4 at 200 dpi
                Assert.Contains(Enumerable.Range(0, 100).SelectMany(y => Enumerable.Range(0, 100).Select(x => page.GetPixel(200 + 4 * x, 200 + 4 * y))), p => p.R < 128);
            }
        }

        // Data entry > Open data file: a data file made by New data file matches its laboratory and
        // opens without the file-structure notice; a file that is no data file is refused.
        [Fact]
        public void OpenDataFileChecksTheFileAgainstTheLaboratory()
        {
            string dir = OpenLaboratory();
            CALNEVIO_MainForm.CreateDataEntryFile(dir + "W2026USA.TST");
            File.WriteAllText(dir + "NOTES.TST", "not a data file");
            bool saved = Globals.s_batchMode;
            try
            {
                Globals.s_batchMode = true; // no message box for the refused file
                using (var main = new CALNEVIO_MainForm())
                {
                    var args = new object[] { false, true };
                    Globals.s_dataEntryFileInfo = new FileNameInfo("W2026USA.TST", dir);
                    Assert.True((bool)Call(main, "CheckDataFileForDataEntry", args));
                    Assert.False((bool)args[1]);
                    Globals.s_dataEntryFileInfo = new FileNameInfo("NOTES.TST", dir);
                    Assert.False((bool)Call(main, "CheckDataFileForDataEntry", args));
                }
            }
            finally
            {
                Globals.s_batchMode = saved;
            }
        }

        // Data entry on a laboratory updated for GLASS-Fungi opens with no message: its fungal
        // identification fields are data fields with a box of their own, not antibiotics without a code.
        [Fact]
        public void DataEntryOfAGlassFungiLaboratoryOpensWithoutMessage()
        {
            string dir = OpenLaboratory();
            Assert.True(CALNEVIO.WelveTecExports.WHO_BloodCultureConfiguration.CreateUpdateLabWhoBloodCulture());
            modConfigurationRoutines.SaveConfigurationFile();
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            var answered = AnswerMessageBoxes(DialogResult.OK);
            using (var form = NewDataFile(dir + "W2026USA.TST"))
            {
                Assert.Equal(0, answered());
                Assert.NotNull(Box(form, CommonFields.Other.WHO_BloodCultureStudy.FungalIdentificationMethod));
            }
        }

        // An antibiotic result entered for an isolate is interpreted as the user leaves its box:
        // ampicillin 10 mm for E. coli is resistant under CLSI (R <= 13), 20 mm susceptible (the
        // engine's breakpoints come as additional ones, shown after the primary interpretation).
        [Fact]
        public void AntibioticResultIsInterpretedOnEntry()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.sqlite"))
            {
                Enter(form, "ORGANISM", "eco");
                var boxes = Get<System.Collections.Generic.List<TextBox>>(form, "_antibioticTextBoxes");
                var labels = Get<System.Collections.Generic.List<Label>>(form, "_antibioticInterpretationLabels");
                boxes[0].Text = "10";
                Call(form, "AntibioticsTextBox_Leave", boxes[0], EventArgs.Empty);
                Assert.Contains("R", labels[0].Text.Split(','));
                Assert.DoesNotContain("S", labels[0].Text.Split(','));
                boxes[0].Text = "20";
                Call(form, "AntibioticsTextBox_Leave", boxes[0], EventArgs.Empty);
                Assert.Contains("S", labels[0].Text.Split(','));
                Assert.DoesNotContain("R", labels[0].Text.Split(','));
            }
        }

        // A ciprofloxacin MIC entered with a "<" or ">" for E. coli (CLSI S <= 0.25, R >= 1, among the
        // engine's breakpoints added after the primary one): each breakpoint reads the result as typed,
        // so ">0.03" is not called susceptible nor "<4" resistant.
        [Fact]
        public void QualifiedAntibioticResultIsInterpretedWithItsQualifier()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.sqlite"))
            {
                Enter(form, "ORGANISM", "eco");
                var boxes = Get<System.Collections.Generic.List<TextBox>>(form, "_antibioticTextBoxes");
                var labels = Get<System.Collections.Generic.List<Label>>(form, "_antibioticInterpretationLabels");
                boxes[1].Text = ">0.03";
                Call(form, "AntibioticsTextBox_Leave", boxes[1], EventArgs.Empty);
                Assert.Contains("R?", labels[1].Text.Split(','));
                Assert.DoesNotContain("S", labels[1].Text.Split(','));
                boxes[1].Text = "<4";
                Call(form, "AntibioticsTextBox_Leave", boxes[1], EventArgs.Empty);
                Assert.Contains("S?", labels[1].Text.Split(','));
                Assert.DoesNotContain("R", labels[1].Text.Split(','));
            }
        }

        // The rules used in data entry are those the data file can apply: a rule asking for ampicillin
        // AND ciprofloxacin is left out for a file holding only ciprofloxacin, whatever the order of
        // its two drugs; a rule on ciprofloxacin alone is kept.
        [Fact]
        public void RuleNeedingADrugTheFileLacksIsLeftOutOfDataEntry()
        {
            string dir = OpenLaboratory();
            using (var form = NewDataFile(dir + "W2026USA.sqlite"))
            {
                int amp = Array.FindIndex(Globals.s_labDrugs, d => d.DrugCodeComplete == "AMP_ND10");
                int cip = Array.FindIndex(Globals.s_labDrugs, d => d.DrugCodeComplete == "CIP_NM");
                Assert.True(amp > 0 && cip > 0);
                ExpertRule Rule(params int[] drugs)
                {
                    var rule = new ExpertRule();
                    rule.Initialize();
                    rule.DrugCriteriaSets[1].DrugCriteria = new Criteria[drugs.Length + 1];
                    for (int i = 0; i < drugs.Length; i++)
                    {
                        rule.DrugCriteriaSets[1].DrugCriteria[i + 1].AntibioticNumber = drugs[i];
                        rule.DrugCriteriaSets[1].DrugCriteria[i + 1].AntibioticNumbers = new int[1];
                    }
                    return rule;
                }
                var args = new object[] { new[] { new ExpertRule(), Rule(amp, cip), Rule(cip), Rule(cip, amp) }, null,
                    new DataField[1], new[] { new TorroTec.Drug(), Globals.s_labDrugs[cip] } };
                Call(form, "AdjustExpertRulesForDataFile", args);
                var kept = (ExpertRule[])args[1];
                Assert.Equal(2, kept.Length);
                Assert.Equal(1, kept[1].DrugCriteriaSets[1].DrugCriteria[1].AntibioticNumber);
                Assert.Equal(1, kept[1].DrugCriteriaSets[1].DrugCriteria.Length - 1);
            }
        }

        static string DataFileWithOneIsolate(string file, string patient, string organism)
        {
            using (var form = NewDataFile(file))
            {
                Enter(form, "PATIENT_ID", patient);
                Enter(form, "ORGANISM", organism);
                Assert.True((bool)Call(form, "SaveData", DataEntryInitMode.ClearAll));
            }
            return file;
        }

        // Combines the files as "Combine or export data files" does in the CALNEVIO format, with or
        // without the laboratory's protection of patient information.
        static int Combine(string output, bool protect, params string[] files)
        {
            var settings = Globals.Laboratory.EncryptionSettings;
            return CALNEVIO.DataManipulationExtension.ManipulationLibraryExtension.MergeMultiple(files.Select(f => new FileNameInfo(f)).ToList(), new FileNameInfo(output), hashPatientInfo: protect,
                saltString: settings.SecretWord, encryptedTextFields: settings.EncryptedFields, deletedTextFields: settings.DeletedFields, hashOutputLength: settings.EncryptedFieldLength,
                includeUnderscores: settings.IncludeUnderscoresInProtectedValue, hexOutput: settings.HexadecimalProtectedValue, ageOption: settings.AgeProtection, dobOption: settings.DateOfBirthProtection,
                otherDateOption: settings.OtherDateProtection, addOrSubtractDays: settings.AddOrSubtractDays, addDays: settings.AddDays, shiftByDays: settings.ShiftDays, useCapturaRules: false);
        }

        // Two data files combine into one holding both isolates; protected, the patient number is
        // replaced (it is one of the laboratory's encrypted fields) and the organism kept. In batch
        // mode a file whose field has another type is left out without a message.
        [Fact]
        public void CombineAndProtectDataFiles()
        {
            string dir = OpenLaboratory();
            string first = DataFileWithOneIsolate(dir + "A.sqlite", "P1", "eco");
            string second = DataFileWithOneIsolate(dir + "B.sqlite", "P2", "sau");

            Assert.Equal(2, Combine(dir + "AB.sqlite", false, first, second));
            Assert.Equal(new[] { "P1 eco", "P2 sau" }, ReadIsolates(dir + "AB.sqlite", "PATIENT_ID", "ORGANISM"));

            Assert.Equal(1, Combine(dir + "A_ENC.sqlite", true, first));
            string[] row = ReadIsolates(dir + "A_ENC.sqlite", "PATIENT_ID", "ORGANISM")[0].Split(' ');
            Assert.NotEqual("P1", row[0]);
            Assert.NotEqual("", row[0]);
            Assert.Equal("eco", row[1]);

            string numeric = dir + "C.sqlite";
            using (var connection = new System.Data.SQLite.SQLiteConnection("Data Source=" + numeric))
            {
                connection.Open();
                new System.Data.SQLite.SQLiteCommand("CREATE TABLE " + DatabaseHelper.IsolatesTableName + " (PATIENT_ID INTEGER)", connection).ExecuteNonQuery();
            }
            var shown = new System.Collections.Generic.List<string>();
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal).ToList().ForEach(f => { shown.Add(f.Text); f.Close(); });
            Globals.s_batchMode = true;
            timer.Start();
            try { Assert.Equal(1, Combine(dir + "AC.sqlite", false, first, numeric)); }
            finally { timer.Stop(); Globals.s_batchMode = false; }
            Assert.Empty(shown);
        }

        [Fact]
        public void SaveIsolateQuestionListsOnlyRulesAboveLowPriorityAndNoLocationChoiceForHumans()
        {
            var saved = Globals.s_expertRulesAlertCombinedDataEntry;
            try
            {
                var rules = new ExpertRule[3];
                for (int i = 0; i < rules.Length; i++) rules[i].Initialize();
                rules[1].RuleDescriptionDisplay = "MRSA";
                rules[1].RulePriority = ExpertRule.RulePriorities.High;
                rules[1].MicrobiologistMessage = "Confirm methicillin resistance";
                rules[2].RuleDescriptionDisplay = "Rare species";
                rules[2].RulePriority = ExpertRule.RulePriorities.Low;
                Globals.s_expertRulesAlertCombinedDataEntry = rules;
                var flags = new bool[9];
                flags[3] = true;

                using (var form = new SaveIsolateOptions("h", new[] { 0, 1, 2 }, new string[1], flags))
                {
                    form.LoadForm(null, null);
                    Assert.Equal(new object[] { "MRSA", "Confirm methicillin resistance", "" }, System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Cast<object>(form.AlertRulesListBox.Items)));
                    Assert.True(form.ImportantResistanceCheckbox.Checked);
                    Assert.False(form.QualityControlAlertCheckbox.Checked);
                    Assert.False(form.SaveAndContinueWithLocationRadioButton.Enabled);
                    form.SaveAndContinueWithSpecimenRadioButton.Checked = true;
                    Assert.Equal(DataEntryInitMode.ContinueSpecimen, form.RetrieveFormOptions());
                }
            }
            finally
            {
                Globals.s_expertRulesAlertCombinedDataEntry = saved;
            }
        }

        // A typed date is rewritten in the short date form; a date after today is refused and
        // marked out of range, and the entry is left as typed.
        [Fact]
        public void CheckValidEntryRewritesDatesAndRefusesFutureOnes()
        {
            var fields = new TorroTec.DataField[2];
            fields[1].dbName = "SPEC_DATE";
            fields[1].dbType = TorroTec.FieldTypes.Date_;
            int field = 1;
            bool showMessage = false, outOfRange = false;
            string description = "", inst = "", dept = "", loc = "", spec = "";
            var organism = new TorroTec.Organism();
            System.Windows.Forms.ListBox list = null;
            TorroTec.DoubleBufferedDataGridView grid = null;

            string entry = new System.DateTime(2024, 3, 5).ToString("d") + " ";
            Assert.True(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
            Assert.Equal(new System.DateTime(2024, 3, 5).ToShortDateString(), entry);
            Assert.False(outOfRange);

            string future = System.DateTime.Today.AddDays(2).ToString("d");
            entry = future;
            Assert.False(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
            Assert.True(outOfRange);
            Assert.Equal(future, entry);
        }

        // A known ward fills its name and its institution, department and location type.
        [Fact]
        public void CheckValidEntryFillsTheWardsInstitutionDepartmentAndLocationType()
        {
            var saved = Globals.s_locations;
            try
            {
                Globals.s_locations = new Location[2];
                Globals.s_locations[1].Initialize();
                Globals.s_locations[1].LocationCode = "ICU1";
                Globals.s_locations[1].LocationName = "Intensive care 1";
                Globals.s_locations[1].LocationInstitution = "GEN";
                Globals.s_locations[1].PatientDepartment = "med";
                Globals.s_locations[1].LocationType = "icu";
                var fields = new TorroTec.DataField[2];
                fields[1].dbName = "WARD";
                fields[1].dbType = TorroTec.FieldTypes.Text;
                fields[1].dbLength = 10;
                int field = 1;
                bool showMessage = false, outOfRange = false;
                string entry = "icu1", description = "", inst = "", dept = "", loc = "", spec = "";
                var organism = new TorroTec.Organism();
                System.Windows.Forms.ListBox list = null;
                TorroTec.DoubleBufferedDataGridView grid = null;

                Assert.True(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
                Assert.Equal(new[] { "Intensive care 1", "GEN", "med", "icu" }, new[] { description, inst, dept, loc });
            }
            finally
            {
                Globals.s_locations = saved;
            }
        }

        // Save isolate, then Cancel in the save options dialog: nothing is written and the entry
        // stays on the form.
        [Fact]
        public void SaveIsolateCancelledInTheOptionsDialogWritesNothing()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.TST";
            using (var form = NewDataFile(file))
            {
                Enter(form, "PATIENT_ID", "P1");
                Enter(form, "ORGANISM", "eco");
                var answered = AnswerDialogs(null, "Cancel");
                Call(form, "SaveIsolateButton_Click", form, EventArgs.Empty);
                Assert.Equal(1, answered());
                Assert.Equal("P1", Box(form, "PATIENT_ID").Text);
            }
            Assert.Empty(ReadDbase(file));
        }

        // A data file whose ciprofloxacin column the laboratory no longer lists: the drug is found in
        // the antibiotics list by its code (name, list position), with no "code definitions not found".
        [Fact]
        public void AntibioticColumnNotInTheLaboratoryIsFoundInTheAntibioticsList()
        {
            string dir = OpenLaboratory();
            string file = dir + "W2026USA.sqlite";
            NewDataFile(file).Dispose();
            string config = dir + Globals.Laboratory.ConfigurationFile;
            File.WriteAllText(config, File.ReadAllText(config).Replace("\r\nCIP_NM,Ciprofloxacin_CLSI_MIC,,", ""));
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            var answered = AnswerMessageBoxes(DialogResult.OK);
            Globals.s_dataEntryFileInfo = new FileNameInfo(file);
            using (var form = new DataEntryForm(false, false, true))
            {
                form.Show();
                Application.DoEvents();
                Assert.Equal(0, answered());
                var drug = Get<TorroTec.Drug[]>(form, "DataEntryDrugs").Single(d => d.DrugCode == "CIP");
                Assert.Equal("Ciprofloxacin", drug.DrugNameEnglish);
                Assert.True(drug.WhoListPosition > 0);
            }
        }
    }

    // The code tables, read as the program reads them on start (CALNEVIO_Main.ReadCodeFiles), once a
    // run: several tables share their column objects, so each can be made only once in a process.
    internal static class CalnevioCodeTables
    {
        static bool s_read;

        internal static void Read()
        {
            string bin = Path.GetDirectoryName(typeof(CalnevioCodeTables).Assembly.Location) + Path.DirectorySeparatorChar;
            Globals.s_applicationCodePath = bin + "Codes" + Path.DirectorySeparatorChar;
            Globals.s_applicationLanguagePath = bin + "Language" + Path.DirectorySeparatorChar;
            if (s_read) return;
            s_read = true;
            Assert.True((bool)typeof(CALNEVIO_Main).GetMethod("ReadCodeFiles", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null));
        }
    }
}
