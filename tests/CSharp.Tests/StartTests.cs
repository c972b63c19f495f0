/*
 * These tests drive the program's start-up and laboratory screens in process, against a fresh
 * temporary configuration folder for each test instance. The constructor prepares settings, code
 * tables and globals in the order Main does, and Dispose closes leftover windows, restores the
 * laboratory and cultures, and deletes the folder. Modal windows are handled by Drive: it polls
 * Application.OpenForms on a WinForms timer while the action runs, passes each new visible window
 * to an answer callback and records its type name. Private handlers and fields are reached by
 * reflection through CallStatic, Call, Click and Field. The tests share static state (Globals and
 * Settings.Default), so each one relies on the constructor having run and on Dispose putting that
 * state back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // The program's start: code tables, the laboratory selection, the main window and its menus.
    // Modal windows are answered by a timer that runs inside their message loop (under Xvfb).
    public class StartTests : IDisposable
    {
        /// <summary>
        /// Directory of the test assembly with a trailing separator, so "Codes" and "Language" can
        /// be appended by plain concatenation; the shipped code tables and language files must sit
        /// there.
        /// </summary>
        private static readonly string s_programFolder = Path.GetDirectoryName(typeof(StartTests).Assembly.Location) + Path.DirectorySeparatorChar;
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own folder and never
        /// lists another test's laboratories; the trailing separator lets paths be built as
        /// _configFolder + "LABFRA.HT1".
        /// </summary>
        private readonly string _configFolder = Path.Combine(Path.GetTempPath(), "start_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        /// <summary>
        /// Captured before the program's settings change the thread cultures, so Dispose can
        /// restore them.
        /// </summary>
        private readonly System.Globalization.CultureInfo _culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        private readonly System.Globalization.CultureInfo _uiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

        public StartTests()
        {
            // Must exist before it becomes the configuration path, where laboratory files are
            // written and ReadLaboratoryList looks.
            Directory.CreateDirectory(_configFolder);
            // as Main starts on a fresh install: the user settings, then the code tables and globals
            CALNEVIO.Properties.Settings.Default.Reset();
            // No laboratory is open when a test starts.
            Globals.Laboratory = new LaboratoryInfo();
            // Applies the just-reset settings before the code tables are read.
            modMiscellaneous.LoadApplicationSettings();
            // the folders the program finds beside itself (the test runner is elsewhere)
            Globals.s_applicationCodePath = s_programFolder + "Codes" + Path.DirectorySeparatorChar;
            Globals.s_applicationLanguagePath = s_programFolder + "Language" + Path.DirectorySeparatorChar;
            Globals.s_applicationConfigPath = _configFolder;
            // ReadCodeFiles returns false when the code files are missing (see the first test), so
            // every test stops here if the tables are not beside the assembly.
            Assert.True(CallStatic<bool>("ReadCodeFiles"));
            // The method returns nothing; Invoke then yields null, which the cast to object
            // accepts.
            CallStatic<object>("SetGlobalVariables");
            // Runs after the tables and globals, as in the start sequence.
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
        }

        public void Dispose()
        {
            // ToArray copies the list first, because disposing a form removes it from
            // Application.OpenForms and would change the collection while it is being enumerated.
            foreach (var form in Application.OpenForms.Cast<Form>().ToArray()) form.Dispose();
            Globals.Laboratory = new LaboratoryInfo();
            // the settings set the program's language and date format
            System.Threading.Thread.CurrentThread.CurrentCulture = _culture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = _uiCulture;
            // Application.CurrentCulture is restored too, since the settings may have changed it
            // along with the thread.
            Application.CurrentCulture = _culture;
            // The recursive delete also removes the laboratory files a test wrote.
            Directory.Delete(_configFolder, true);
        }

        /// <summary>
        /// Invokes a parameterless static method of CALNEVIO_Main, public or not, with a null
        /// target; a misspelt name makes GetMethod return null, and the call then throws
        /// NullReferenceException.
        /// </summary>
        private static T CallStatic<T>(string name) =>
            (T)typeof(CALNEVIO_Main).GetMethod(name, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).Invoke(null, null);

        /// <summary>
        /// Calls an event handler as the form would: the form itself as sender and EventArgs.Empty.
        /// </summary>
        private static void Click(object form, string handler) => Call(form, handler, form, EventArgs.Empty);

        /// <summary>
        /// Finds only non-public instance methods by name; an overloaded name would make GetMethod
        /// throw AmbiguousMatchException.
        /// </summary>
        private static void Call(object form, string method, params object[] args) =>
            form.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, args);

        /// <summary>
        /// Reads a control held in a field rather than exposed as a property, e.g.
        /// LaboratoryNameTextBox of CreateOrCopyExistingLaboratory.
        /// </summary>
        private static T Field<T>(object form, string name) =>
            (T)form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(form);

        /// <summary>
        /// Runs the action; each window it opens is passed once to answer (the newest first), and
        /// closed when answer returns false. Gives the type names of the windows seen, in order.
        /// </summary>
        private static List<string> Drive(Action action, Func<Form, bool> answer = null)
        {
            // Windows already open (such as a selection the test showed itself) are never handed
            // to answer.
            var before = new HashSet<Form>(Application.OpenForms.Cast<Form>());
            // Each window is answered once, even when it stays open after answer returns true.
            var handled = new HashSet<Form>();
            var seen = new List<string>();
            // This is the System.Windows.Forms timer, whose Tick runs on the UI thread from any
            // message loop, including the nested loop of ShowDialog or a message box, which is how
            // windows are reached while action is still blocked.
            using (var timer = new Timer { Interval = 150 })
            {
                timer.Tick += (s, e) =>
                {
                    // LastOrDefault takes the newest open form; the Visible check skips forms
                    // created but not yet shown.
                    var form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && !before.Contains(f) && !handled.Contains(f));
                    // Nothing new yet: the next tick, 150 ms later, looks again.
                    if (form == null) return;
                    handled.Add(form);
                    seen.Add(form.GetType().Name);
                    // answered after the tick, so a window the answer opens gets its own ticks
                    form.BeginInvoke(new Action(() => { if (answer == null || !answer(form)) form.Close(); }));
                };
                // Started before action, so a modal window opened by action is seen from its own
                // loop.
                timer.Start();
                // When action returns, the timer is disposed and stops, so windows still open
                // after that are neither answered nor recorded.
                action();
            }
            // Names are in the order the windows were noticed, e.g. SelectLaboratory then
            // ModifyLaboratory when Modify opens the configuration over the selection.
            return seen;
        }

        private static bool PressButton(Form form, string text)
        {
            // Ampersands are removed so a mnemonic caption such as "&Yes" matches "Yes"; the first
            // match in AllControls' depth-first order wins.
            var button = AllControls(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == text);
            // False when there is no such button; used as an answer in Drive, the window then gets
            // closed.
            if (button == null) return false;
            button.PerformClick();
            return true;
        }

        /// <summary>
        /// Lazy pre-order walk: each child comes before its own descendants, at every depth.
        /// </summary>
        private static IEnumerable<Control> AllControls(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(AllControls(c)));

        /// <summary>
        /// A laboratory made as New laboratory makes it: the default laboratory, then the
        /// configuration window's fields and Save.
        /// </summary>
        private static List<string> CreateLaboratoryThroughTheSelection(string countryName, string name, string code)
        {
            // the selection closes itself after New
            var selection = new SelectLaboratory();
            // Shown without a modal loop so the New handler can be called directly; Drive records
            // it as already open, so it is never answered.
            selection.Show();
            return Drive(() => Click(selection, "NewLaboratoryButton_Click"), form =>
            {
                // Any other window is closed by Drive.
                if (!(form is ModifyLaboratory modify)) return false;
                // FindStringExact gives -1 when the country is not listed, which leaves no country
                // selected.
                modify.CountryNameComboBox.SelectedIndex = modify.CountryNameComboBox.FindStringExact(countryName);
                modify.LaboratoryNameTextbox.Text = name;
                modify.LaboratoryCodeTextbox.Text = code;
                // Returning true leaves the window to close through its own Save.
                Click(modify, "cmdSave_Click");
                return true;
            });
        }

        [Fact]
        public void StartupLoadsTheShippedCodeTablesAndAFolderWithoutThemFails()
        {
            // done by the constructor through the start's own routines
            Assert.Contains(Globals.s_countryTable.Rows.Cast<System.Data.DataRow>(), r => (string)r["ISO3_97"] == "FRA");
            // The data fields and antibiotics tables must both be non-empty after start-up.
            Assert.True(Globals.s_dataFieldsTable.Rows.Count > 0);
            Assert.True(Globals.s_antibioticsTable.Rows.Count > 0);
            // the specimen list starts with a blank entry; the shipped specimens follow it
            Assert.Contains(Globals.s_specimens.Skip(1), s => s.SpecimenCodeEnglish == "bl");

            // missing code files lead to the File-locations prompt (ReadCodeFiles false)
            Globals.s_applicationCodePath = _configFolder;
            // The empty configuration folder holds no code files.
            Assert.False(CallStatic<bool>("ReadCodeFiles"));
        }

        [Fact]
        public void TheMainWindowOpensTheLaboratorySelectionAndWithoutALaboratoryShowsOnlyFileAndHelp()
        {
            using (var main = new CALNEVIO_MainForm())
            {
                // Showing the main window opens the selection; with no answer Drive closes it, so
                // no laboratory is opened.
                var seen = Drive(() => main.Show());
                Assert.Equal(new[] { "SelectLaboratory" }, seen);
                Assert.True(main.FileMenu.Available && main.HelpMenu.Available);
                Assert.False(main.DataEntryMenu.Available || main.DataAnalysisMenu.Available || main.ModifyLaboratoryMenuItem.Available);
                // The bare title; once a laboratory is open the name is appended (see the next
                // test).
                Assert.Equal(CALNEVIO_Main.GetSoftwareTitle(), main.Text);
            }
        }

        [Fact]
        public void NewLaboratoryIsSavedUnderItsCountryAndCodeAndListed()
        {
            Assert.Equal(new[] { "ModifyLaboratory" }, CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1"));
            var entry = Assert.Single(SelectLaboratory.ReadLaboratoryList(_configFolder));
            // The name is "LAB", the country's three-letter code and the laboratory code: France
            // and HT1 give LABFRA.HT1.
            Assert.Equal("LABFRA.HT1", entry.FileName);
            Assert.Equal("Hopital Test", entry.LaboratoryName);
        }

        [Fact]
        public void OpenLaboratoryReadsItAndTheMainWindowShowsItsMenusAndName()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            // Cleared so the open laboratory below comes from reading the file, not from state
            // left by creating it.
            Globals.Laboratory = new LaboratoryInfo();

            using (var main = new CALNEVIO_MainForm())
            {
                // the selection opened on start: the laboratory listed first is opened
                var seen = Drive(() => main.Show(), form =>
                {
                    if (!(form is SelectLaboratory)) return false;
                    // Opens the laboratory listed first, here the only one.
                    Click(form, "OpenLaboratoryButton_Click");
                    return true;
                });
                Assert.Equal(new[] { "SelectLaboratory" }, seen);
                Assert.Equal("LABFRA.HT1", Globals.Laboratory.ConfigurationFile);
                Assert.Equal("Hopital Test", Globals.Laboratory.LaboratoryName);
                Assert.True(main.DataEntryMenu.Available && main.DataAnalysisMenu.Available && main.ModifyLaboratoryMenuItem.Available && main.UpdateLabEucastMenuItem.Available);
                // The open laboratory's name follows the title after " - ".
                Assert.Equal(CALNEVIO_Main.GetSoftwareTitle() + " - Hopital Test", main.Text);
            }
        }

        [Fact]
        public void ModifyLaboratoryOpensTheSelectedLaboratoryAndSavesTheChanges()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            // Cleared so the configuration shown must be read from the saved file.
            Globals.Laboratory = new LaboratoryInfo();
            string shownName = null;
            using (var selection = new SelectLaboratory())
            {
                // the selection is a dialog: Modify closes it and opens the configuration over it
                var seen = Drive(() => selection.ShowDialog(), form =>
                {
                    if (form is SelectLaboratory)
                    {
                        // The ModifyLaboratory window this opens is answered on a later tick,
                        // because each answer runs through BeginInvoke.
                        Click(form, "ModifyLaboratoryButton_Click");
                        return true;
                    }
                    if (!(form is ModifyLaboratory modify)) return false;
                    // The name loaded from the file, captured before it is overwritten and checked
                    // after the dialog ends.
                    shownName = modify.LaboratoryNameTextbox.Text;
                    modify.LaboratoryNameTextbox.Text = "Hopital Central";
                    Click(modify, "cmdSave_Click");
                    return true;
                });
                Assert.Equal(new[] { "SelectLaboratory", "ModifyLaboratory" }, seen);
            }
            Assert.Equal("Hopital Test", shownName);
            var entry = Assert.Single(SelectLaboratory.ReadLaboratoryList(_configFolder));
            Assert.Equal("Hopital Central", entry.LaboratoryName);
        }

        [Fact]
        public void CopyLaboratorySavesTheCopyUnderTheNewCodesAndKeepsTheOriginal()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            using (var selection = new SelectLaboratory())
            {
                selection.Show();
                var seen = Drive(() => Click(selection, "CopyLaboratoryButton_Click"), form =>
                {
                    if (!(form is CreateOrCopyExistingLaboratory copy)) return false;
                    Field<TextBox>(copy, "LaboratoryNameTextBox").Text = "Copie Labo";
                    // The code is entered in lower case: the file name is compared upper-cased
                    // below, while the file itself keeps "cl2".
                    Field<TextBox>(copy, "LaboratoryCodeTextBox").Text = "cl2";
                    Click(copy, "OkButton_Click");
                    return true;
                });
                Assert.Equal(new[] { "CreateOrCopyExistingLaboratory" }, seen);
            }
            var list = SelectLaboratory.ReadLaboratoryList(_configFolder);
            // The expected order puts the copy first, and list[0] below relies on that.
            Assert.Equal(new[] { "LABFRA.CL2", "LABFRA.HT1" }, list.Select(e => e.FileName.ToUpperInvariant()));
            Assert.Equal(new[] { "Copie Labo", "Hopital Test" }, list.Select(e => e.LaboratoryName));
            // the laboratory's own institution follows the new code
            Assert.Contains("\"cl2\",\"Copie Labo\"", File.ReadAllText(_configFolder + list[0].FileName));
        }

        [Fact]
        public void DeleteLaboratoryRemovesTheFileOnlyWhenConfirmedAndForgetsTheOpenLaboratory()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            using (var main = new CALNEVIO_MainForm())
            using (var selection = new SelectLaboratory())
            {
                // Opening the laboratory first is what lets the deletion be checked for clearing
                // Globals.Laboratory.
                Drive(() => main.Show(), form =>
                {
                    if (!(form is SelectLaboratory)) return false;
                    Click(form, "OpenLaboratoryButton_Click");
                    return true;
                });
                // A separate selection window, shown without a modal loop, whose delete handler is
                // called directly.
                selection.Show();

                // No keeps the file
                Drive(() => Click(selection, "DeleteLaboratoryButton_Click"), form => PressButton(form, "No"));
                // Answering No keeps the file.
                Assert.True(File.Exists(_configFolder + "LABFRA.HT1"));

                Drive(() => Click(selection, "DeleteLaboratoryButton_Click"), form => PressButton(form, "Yes"));
                Assert.False(File.Exists(_configFolder + "LABFRA.HT1"));
                // Deleting the laboratory that is open also forgets it.
                Assert.True(string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile));
            }
        }
            [Fact]
        public void UpdateToEucastSwitchesADiskTestThatEucastCoversAndSavesWhenConfirmed()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            // Same drug, test method and potency, differing only in guideline, so the two codes
            // differ only by the guideline.
            string clsiCode = modConfigurationRoutines.MakeDrugCodeComplete("CIP", "CLSI", TorroTec.Drug.TestCodes.DiskDiffusion, "5", true);
            string eucastCode = modConfigurationRoutines.MakeDrugCodeComplete("CIP", "EUCAST", TorroTec.Drug.TestCodes.DiskDiffusion, "5", true);
            string file = _configFolder + "LABFRA.HT1";
            var lines = File.ReadAllLines(file).ToList();
            // The CLSI entry goes on the line after "Default Test Method"; without that line
            // FindIndex gives -1 and the entry would go at the top.
            lines.Insert(lines.FindIndex(l => l.StartsWith("Default Test Method")) + 1, clsiCode + ",Ciprofloxacin_CLSI_Disk_5,,,");
            File.WriteAllLines(file, lines);

            using (var selection = new SelectLaboratory())
            {
                selection.Show();
                // update? yes; save the changes? yes; review the configuration now? no
                var answers = new Queue<string>(new[] { "Yes", "Yes", "No" });
                // One answer per window, in order; once the queue is empty, or no button matches,
                // the answer is false and the window is closed.
                var seen = Drive(() => Click(selection, "UpdateLaboratoryToEucastButton_Click"), form => answers.Count > 0 && PressButton(form, answers.Dequeue()));
                // All three questions were asked.
                Assert.Equal(0, answers.Count);
                Assert.DoesNotContain("ErrorDialog", seen);
            }
            string saved = File.ReadAllText(file);
            // The trailing comma makes the code match as a whole entry, not as the prefix of a
            // longer one.
            Assert.Contains(eucastCode + ",", saved);
            Assert.DoesNotContain(clsiCode + ",", saved);
        }

        [Fact]
        public void SelectLanguageStoresTheChosenLanguageOfEachArea()
        {
            var settings = CALNEVIO.Properties.Settings.Default;
            // The finally puts the specimens language back and saves it whatever the assertions
            // do, so later tests do not start in French.
            try
            {
                using (var selection = new SelectLaboratory())
                {
                    selection.Show();
                    var seen = Drive(() => Click(selection, "SelectLanguageButton_Click"), form =>
                    {
                        if (!(form is LanguageAndDates language)) return false;
                        // the saved (default) languages are shown selected
                        Assert.Equal("en", language.SpecimensDropDown.SelectedValue);
                        language.SpecimensDropDown.SelectedValue = "fr";
                        Click(language, "SaveChanges");
                        return true;
                    });
                    // Only the first window is checked; others may follow it.
                    Assert.Equal("LanguageAndDates", seen[0]);
                }
                // Reload reads the saved values, so the checks prove SaveChanges persisted the
                // choice rather than only setting it in memory.
                settings.Reload();
                Assert.Equal("fr", settings.SpecimensCultureCode);
                // The organisms language, not touched here, keeps its default.
                Assert.Equal("en", settings.OrganismsCultureCode);
            }
            finally
            {
                settings.SpecimensCultureCode = "en";
                settings.Save();
            }
        }

        [Fact]
        public void SelectFontsOpensTheFontsTabOfTheSystemConfiguration()
        {
            using (var selection = new SelectLaboratory())
            {
                selection.Show();
                // Stays -1 if no SystemConfiguration window appears.
                int tab = -1;
                var seen = Drive(() => Click(selection, "SelectFontsButton_Click"), form =>
                {
                    if (form is SystemConfiguration configuration) tab = configuration.MainTabContainer.SelectedIndex;
                    // False closes the window once its tab has been read.
                    return false;
                });
                Assert.Equal(new[] { "SystemConfiguration" }, seen);
                Assert.Equal((int)SystemConfiguration.TabIndexes.Fonts, tab);
            }
        }

        [Fact]
        public void ResetPreferencesRestoresTheDefaultFoldersAndLanguages()
        {
            var settings = CALNEVIO.Properties.Settings.Default;
            settings.DataPath = _configFolder;
            settings.MessagesCultureCode = "fr";
            // Non-default values are saved first, so the reset has something to undo.
            settings.Save();

            // what Main does for RESET_PREFERENCES
            CALNEVIO_Main.ResetSystemSettings();
            // Reapplies the reset settings to the globals, as start-up does.
            modMiscellaneous.LoadApplicationSettings();

            settings.Reload();
            Assert.NotEqual(_configFolder, settings.DataPath);
            Assert.Equal("en", settings.MessagesCultureCode);
            Assert.Equal("dd/MM/yy", settings.DefaultDateFormat);
            // The global data path follows the reset setting, not only the saved setting.
            Assert.NotEqual(_configFolder, Globals.s_applicationDataPathCurrent);
        }

        // On a fresh install antibiotics show their CALNEVIO codes: the Profiles button of the antibiotics window
        // lists an antibiotic just added (before the window is closed) by its code.
        [Fact]
        public void OnAFreshInstallTheProfilesListAnAntibioticJustAddedByItsCode()
        {
            // The default laboratory supplies the antibiotics grid.
            modConfigurationRoutines.CreateNewLabDefault();
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                var grid = (DataGridView)form.Controls.Find("SearchableDataGridView", true)[0];
                // Column 1 holds the name with the potency; First throws if the antibiotic is
                // missing.
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[1].Value == "Ampicillin (10)").Cells[1];
                // Moves the selected antibiotic into the laboratory's list, as the arrow button
                // does.
                Click(form, "MoveRightButton_Click");
                // the first profile: ampicillin
                Globals.s_profileDrugs[1, 1] = 1;
                // Profile 1 then counts one drug, all of them primary.
                Globals.s_numProfileDrugsPrimary[1] = Globals.s_numProfileDrugsTotal[1] = 1;
                object shown = null;
                Drive(() => Click(form, "ProfilesButton_Click"), profiles =>
                {
                    shown = ((ProfileConfiguration)profiles).ProfilesDataGrid.Rows[0].Cells[1].Value;
                    return false;
                });
                // The code as the grid holds it, trailing spaces included.
                Assert.Equal("AMP  ", shown);
            }
        }

        // Help > Documentation with its folder in place opens it or, where nothing opens a folder (Mono without a
        // desktop), reports why through the program's error handling; the program goes on
        [Fact]
        public void DocumentationOpensItsFolderOrReportsWhyNot()
        {
            using (var main = new CALNEVIO_MainForm())
            {
                // The selection opened on start is closed, leaving no laboratory open.
                Drive(() => main.Show());
                // An existing folder, so the item has a folder to open.
                Globals.s_applicationDocumentPath = _configFolder;
                var seen = Drive(() => main.DocumentationMenuItem.PerformClick());
                Assert.DoesNotContain("MessageBoxForm", seen);
                Assert.True(main.Visible);
            }
            // Cleared in case the error path set them, since the next tests share these statics.
            Globals.CancelAnalysis = Globals.s_errorEncounteredDuringAnalysis = false;
        }

        // The error dialog's Open the system folder button opens the program's folder or, where nothing opens a folder
        // (Mono without a desktop), says why; the dialog stays and the program goes on
        [Fact]
        public void ErrorDialogOpensTheSystemFolderOrSaysWhyNot()
        {
            using (var dialog = new TorroTec.ErrorDialog("Error description", "ErrorLog.txt", _configFolder, false))
            {
                dialog.Show();
                // PressButton is true only when the button was found and clicked; any window the
                // click opens is closed by Drive.
                Drive(() => Assert.True(PressButton(dialog, "Open the system folder")));
                Assert.True(dialog.Visible);
            }
        }

        // File > Modify laboratory, twice: the configuration window deletes the session's code lists when it closes, so
        // the laboratory is read again and the code list screen shows the saved codes each time
        [Fact]
        public void ModifyLaboratoryAgainShowsTheSavedCodeLists()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            // Appends a WARD code list with one code, w7.
            File.AppendAllLines(_configFolder + "LABFRA.HT1", new[] { "", "[Code list: WARD]", "List type = TABLE", "w7,Ward seven" });
            // Reads the changed file so the WARD field is in s_labDataFields; FindIndex gives -1
            // if it is missing.
            modConfigurationRoutines.ReadConfigurationFile();
            int field = Array.FindIndex(Globals.s_labDataFields, f => f.dbName == "WARD");
            var codes = new List<int>();
            using (var main = new CALNEVIO_MainForm())
            {
                Drive(() => main.Show());
                // Twice, because the configuration window deletes the session's code lists when it
                // closes.
                for (int i = 0; i < 2; i++)
                    Drive(() => main.ModifyLaboratoryMenuItem.PerformClick(), form =>
                    {
                        if (!(form is ModifyLaboratory)) return false;
                        // DataFieldConfiguration.cmdDataCodes_Click for the ward field
                        using (var list = new frmConfigFieldsCodes())
                        {
                            // The field index is passed by ref, as the method requires.
                            list.LoadFormDataFieldCodes(ref field);
                            list.Show();
                            // Rows.Count - 1 leaves out the grid's new-row line, so the single
                            // saved code gives 1.
                            codes.Add(list.CodeGridView.Rows.Count - 1);
                        }
                        // False closes the configuration window, which then deletes the session's
                        // code lists before the next pass.
                        return false;
                    });
            }
            Assert.Equal(new[] { 1, 1 }, codes);
        }

        [Fact]
        public void EveryMenuItemOfTheMainWindowOpensItsScreen()
        {
            CreateLaboratoryThroughTheSelection("France", "Hopital Test", "HT1");
            string file = _configFolder + "LABFRA.HT1";
            // The laboratory file's text, written back before each item so no item sees another's
            // changes.
            string laboratory = File.ReadAllText(file);
            using (var main = new CALNEVIO_MainForm())
            {
                Drive(() => main.Show());
                // the first window each item opens (the update items ask first, or open their programme's dialog)
                var expected = new Dictionary<ToolStripMenuItem, string>
                {
                    [main.NewLaboratoryMenuItem] = "ModifyLaboratory",
                    [main.OpenLaboratoryMenuItem] = "SelectLaboratory",
                    [main.ModifyLaboratoryMenuItem] = "ModifyLaboratory",
                    [main.LabFromDataMenuItem] = "CreateOrCopyExistingLaboratory",
                    [main.UpdateLabEucastMenuItem] = "MessageBoxForm",
                    [main.FileLocationsMenuItem] = "SystemConfiguration",
                    [main.SelectLanguageMenuItem] = "LanguageAndDates",
                    [main.FontsMenuItem] = "SystemConfiguration",
                    [main.SelectAntibioticCodesMenuItem] = "GuidelineSelection",
                    [main.NewDataFileMenuItem] = "DialogForm",
                    [main.OpenDataFileMenuItem] = "DialogForm",
                    [main.ModifyClinicalReportMenuItem] = "ModifyClinicalReport",
                    [main.ModifyDataFileStructureMenuItem] = "DialogForm",
                    [main.DataAnalysisMenuItem] = "AnalysisConfigurationMainForm",
                    [main.ExportDataFilesMenuItem] = "ExportCALNEVIO_Data",
                    [main.EncryptDataFilesMenuItem] = "ExportCALNEVIO_Data",
                    [main.DocumentationMenuItem] = "MessageBoxForm",
                    [main.AboutMenuItem] = "SoftwareInformation",
                };
                // The programme submenus are flattened into their items; these are only checked to
                // open some window without an error dialog.
                var programmeItems = new[] { main.EarsNetMenuItem, main.ElretiaMenuItem, main.GlassMenuItem, main.EgaspMenuItem, main.CaldaTixMenuItem, main.QuarivanMenuItem, main.CyretixMenuItem, main.TriCycleMenuItem, main.EarsVetMenuItem, main.AmrisMenuItem }
                    .SelectMany(m => m.DropDownItems.OfType<ToolStripMenuItem>()).ToArray();
                // Left out: Exit (ends the process); Quick analysis (it lists the reports beside the
                // program, and in a test the program folder is the test runner's); recent files (none).
                foreach (var item in expected.Keys.Concat(programmeItems))
                {
                    // each item starts from the open laboratory, as a user finds it
                    File.WriteAllText(file, laboratory);
                    // Set as if the laboratory had been opened, then the file is read into the
                    // globals.
                    Globals.Laboratory = new LaboratoryInfo { CountryCode = "FRA", LaboratoryCode = "HT1", ConfigurationFile = "LABFRA.HT1" };
                    modConfigurationRoutines.ReadConfigurationFile();
                    // Updates the menus for the open laboratory, so Available reflects it.
                    main.SetMenuVisibility();
                    Assert.True(item.Available, item.Name);

                    // With no answer, every window the item opens is closed.
                    var seen = Drive(() => item.PerformClick());
                    Assert.True(seen.Count > 0, item.Name);
                    Assert.False(seen.Contains("ErrorDialog"), item.Name);
                    // For items listed in expected, the first window seen must be the one named
                    // there.
                    if (expected.TryGetValue(item, out string first)) Assert.Equal(first, seen[0]);
                }
            }
        }
    }
}
