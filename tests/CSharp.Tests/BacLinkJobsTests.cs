/*
 * Drives the BacLink windows through their own event handlers and checks what they leave in the
 * shared `Globals` state and on disk. Each test starts from `NewFolder`, which points every
 * program path at a fresh temporary folder and installs a one-country table. Because the tests
 * share these statics, the xUnit collection keeps them from running in parallel. `SaveFormat`
 * fills `Globals.BaclinkConfig` and writes it as a .cfg file, which the main window then lists and
 * loads. `Call` invokes handlers by reflection, and `AnswerDialogs` runs an action while a timer
 * answers each modal form it opens and records one text line per dialog for the asserts.
 * Conversion tests also load the code tables shipped beside the test assembly and run through
 * `WithMainWindow`.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BacLink;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // The jobs a user runs through BacLink's screens, driven through the screens' own handlers.
    [Collection("BacLink")]
    public class BacLinkJobsTests
    {
        /// <summary>
        /// Creates an empty folder, makes it every path the program uses, and installs the country
        /// table. It returns the folder with a trailing separator, so callers build file paths by
        /// plain concatenation (dir + "a.cfg").
        /// </summary>
        private static string NewFolder()
        {
            // The "N" format gives 32 hex digits without hyphens, so each call gets a folder of
            // its own and no test sees another's files.
            string dir = Path.Combine(Path.GetTempPath(), "baclinkjob" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            // The chained assignment gives all four paths the same folder. Tests that need the
            // shipped code files repoint `ApplicationPath` for a moment and then set it back to
            // this folder.
            Globals.ApplicationPath = Globals.ApplicationDataPath = Globals.ApplicationCodePath = Globals.TemporaryFilesPath = dir;
            // `WithMainWindow` switches `BatchMode` off only while a conversion runs and sets it
            // back to true afterwards.
            Globals.BatchMode = true;
            // the country table of the program's start, with one country (its columns are read by name)
            var countries = new System.Data.DataTable();
            // `Columns.Add` returns the column it added, so `ISO3_97` becomes the primary key and
            // rows can be found by country code.
            countries.PrimaryKey = new[] { countries.Columns.Add("ISO3_97", typeof(string)) };
            countries.Columns.Add("COUNTRY", typeof(string));
            countries.Columns.Add("DEFAULT_ANSI_CODE_PAGE", typeof(int));
            countries.Columns.Add("DEFAULT_OEM_CODE_PAGE", typeof(int));
            // France's ANSI page 1252 is what the first test expects as the import code page once
            // FRA is chosen on the configuration screen.
            countries.Rows.Add("FRA", "France", 1252, 850);
            Globals.CountriesTable = countries;
            return dir;
        }

        /// <summary>
        /// Reads a field, or failing that a property, of any visibility. Tests use it for controls
        /// a form keeps private, such as `CodesListBox` or `Cancel_Button`. If neither member
        /// exists, `GetProperty` returns null and the call throws `NullReferenceException`.
        /// </summary>
        private static object Get(object target, string name)
        {
            const BindingFlags all = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            var field = target.GetType().GetField(name, all);
            return field != null ? field.GetValue(target) : target.GetType().GetProperty(name, all).GetValue(target);
        }

        /// <summary>
        /// Invokes a handler or method by name on a form that is never shown, standing in for the
        /// click, load or leave event the user would cause.
        /// </summary>
        private static object Call(object target, string handler, params object[] args)
        {
            var method = target.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            // Given no arguments, a two-parameter method is taken as an (object sender, EventArgs
            // e) handler: the target itself becomes the sender, with `EventArgs.Empty`.
            // Parameterless methods such as `UpdateConfigList` are called with no arguments.
            if (args.Length == 0 && method.GetParameters().Length == 2)
                args = new object[] { target, EventArgs.Empty };
            try
            {
                return method.Invoke(target, args);
            }
            catch (TargetInvocationException ex)
            {
                // Unwraps the reflection wrapper so a failing handler surfaces with its own
                // exception type. Asserts and exception filters in the tests see the real
                // exception.
                throw ex.InnerException;
            }
        }

        // Answers every dialog that opens while the action runs (message boxes included) by
        // running the given reply for its type name, or closing it with OK/Yes; returns the texts seen.
        private static List<string> AnswerDialogs(Action action, Dictionary<string, Action<Form>> replies = null)
        {
            // One entry per dialog, in the order the timer found them. Tests count them or match
            // them with `StartsWith` on the type name.
            var seen = new List<string>();
            // Forms already open before the action, including an outer dialog when calls are
            // nested inside a reply, are marked as handled. Only dialogs opened by this action get
            // answered.
            var done = new HashSet<Form>(Application.OpenForms.Cast<Form>());
            Exception failure = null;
            // This is the Windows Forms timer, since only `System.Windows.Forms` is imported for
            // `Timer`. Its Tick runs on the UI thread whenever a message loop runs, including the
            // one a modal `ShowDialog` call starts inside the action.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // `ToList` takes a copy, so forms that close while being answered do not change
                // the collection being iterated.
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    // Non-modal windows are left alone. Each modal form is handled once, because
                    // it is added to `done` before anything else happens to it.
                    if (!f.Modal || done.Contains(f))
                        continue;
                    done.Add(f);
                    // A form that keeps its message in a private `msgbox_text` field is recorded
                    // by that text. Any other form is recorded by the texts of all its labels.
                    var text = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic)?.GetValue(f) as string;
                    // The entry is the type name, a colon, the caption and the message, then
                    // "[text=DialogResult,...]" for every button. For example, a form with Yes and
                    // No buttons ends in "[&Yes=Yes,&No=No]" when its button texts carry
                    // accelerator marks.
                    seen.Add(f.GetType().Name + ": " + f.Text + " " + (text ?? string.Join(" ", AllControls(f).OfType<Label>().Select(l => l.Text))) + " [" + string.Join(",", AllControls(f).OfType<Button>().Select(b => b.Text + "=" + b.DialogResult)) + "]");
                    Action<Form> reply;
                    // Replies are looked up by the short type name, such as "DialogForm" or
                    // "MessageBoxForm", not the namespace-qualified one.
                    if (replies != null && replies.TryGetValue(f.GetType().Name, out reply))
                    {
                        try
                        {
                            reply(f);
                        }
                        catch (Exception ex)
                        {
                            // An exception from a reply, usually a failed assert, is kept and the
                            // form is closed, so the modal call returns and the action can finish.
                            // Only the first failure is kept, and it is rethrown after the timer
                            // stops.
                            failure = failure ?? ex;
                            f.Close();
                        }
                    }
                    else
                    {
                        // The "&" accelerator marks are removed before comparing, so "&Yes"
                        // matches. Clicking Yes lets that button's own `DialogResult` close the
                        // dialog.
                        var yes = AllControls(f).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "Yes");
                        // A dialog with no Yes button is closed by setting `DialogResult` to OK,
                        // which ends a modal form's `ShowDialog` with OK.
                        if (yes != null)
                            yes.PerformClick();
                        else
                            f.DialogResult = DialogResult.OK;
                    }
                }
            };
            timer.Start();
            try
            {
                // Runs on the calling thread. The Tick handler only gets its turn while the action
                // sits inside a modal loop or pumps messages itself.
                action();
            }
            finally
            {
                // Stopping in finally keeps this timer from answering dialogs of a later call,
                // even when the action throws.
                timer.Stop();
                timer.Dispose();
            }
            // Wrapping the failure keeps the original as the inner exception, so the test report
            // shows which assert inside which dialog failed.
            if (failure != null)
                throw new Exception("in a dialog", failure);
            return seen;
        }

        /// <summary>
        /// Walks the control tree depth-first, yielding each child before its descendants. The form
        /// passed in is not yielded itself.
        /// </summary>
        private static IEnumerable<Control> AllControls(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control grandChild in AllControls(child))
                    yield return grandChild;
            }
        }

        // New format: the configuration screen opened with no file starts from the defaults; the
        // laboratory code names the code dictionaries; Save writes a .cfg the main list shows.
        [Fact]
        public void NewFormatIsSavedAndListed()
        {
            // The format is created from scratch, so no `SaveFormat` is called first.
            string dir = NewFolder();
            Globals.BaclinkConfig.ConfigurationFilePath = dir;
            // An empty file name makes the screen start from the defaults and makes Save ask for a
            // file name.
            Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
            using (var screen = new ConfigurationMainScreen())
            {
                // The screen is never shown, so its Load handler is run directly to fill the combo
                // boxes.
                Call(screen, "ConfigurationMainScreen_Load");
                // Country entries are `Tuple<string, string>` with the ISO3 code as `Item2`. With
                // the one-country table, FRA is the only entry.
                screen.CountryNameComboBox.SelectedItem = screen.CountryNameComboBox.Items.Cast<Tuple<string, string>>().Single(c => c.Item2 == "FRA");
                screen.LaboratoryNameTextBox.Text = "North Hospital";
                // The padded, lower-case code is deliberate. The asserts below expect the
                // dictionary name to use the trimmed code as typed ("nh1") and the saved
                // laboratory code to be upper-cased ("NH1").
                screen.LaboratoryCodeTextBox.Text = " nh1 ";
                // Leave only fires on a focus change, which an unshown form never has, so the
                // handler is called directly. It is what names the code dictionaries after the
                // laboratory code.
                Call(screen, "LaboratoryCodeTextBox_Leave");
                AnswerDialogs(() => Call(screen, "FileStructureButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["SourceFileStructure"] = f =>
                    {
                        var structure = (SourceFileStructure)f;
                        structure.FileFormatComboBox.SelectedItem = BacLinkInputFileFormats.TextDelimited;
                        // Delimiter index 1 is the one the checks below read back as ",".
                        structure.FieldDelimiterComboBox.SelectedIndex = 1;
                        structure.HeaderCheckBox.Checked = true;
                        structure.FileOriginComboBox.SelectedIndex = 1;
                        // Checking MIC is what makes `MethodTested` read false, true, false below,
                        // so MIC is entry 1 of that array.
                        structure.MicCheckBox.Checked = true;
                        structure.OKButton.PerformClick();
                    }
                });
                // Save without a file name asks for one (the proposed name is laboratory and format).
                var seen = AnswerDialogs(() => Call(screen, "SaveButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["DialogForm"] = f =>
                    {
                        // The file name box is the last control whose type is exactly `ComboBox`.
                        // Subclassed combo boxes in the dialog are skipped by the type check.
                        var name = AllControls(f).OfType<ComboBox>().Last(c => c.GetType() == typeof(ComboBox));
                        // The proposed name is the laboratory name, a hyphen, the format's name
                        // and .cfg.
                        Assert.Equal("North Hospital-TEXT.cfg", name.Text);
                        name.Text = dir + "north.cfg";
                        AllControls(f).OfType<Button>().Single(b => b.Text == "Save").PerformClick();
                    }
                });
                // Saving opens two dialogs: the file dialog answered above, and one more modal
                // form closed with Yes or OK by default.
                Assert.Equal(2, seen.Count);
            }
            Assert.Equal("CodeDict_Organism_nh1.txt", Globals.BaclinkConfig.OrganismDictionary.DictFileName);
            Assert.True(File.Exists(dir + "north.cfg"));

            // With no file name set, the main window has no saved choice to select, and the list
            // holds only north.cfg.
            Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
            using (var main = new BacLinkMainForm())
            {
                var list = main.ConfigurationsListView;
                // Reading `Handle` creates the list view's native window although the form is
                // never shown. The list is then filled and selected as on screen.
                Assert.NotEqual(IntPtr.Zero, list.Handle);
                Call(main, "UpdateConfigList");
                Assert.Equal("North Hospital", list.Items.Cast<ListViewItem>().Single().Text);
                // `OnChange` acts on the list's selection. The checks below read
                // `Globals.BaclinkConfig` as the main window leaves it after selecting north.cfg.
                Call(main, "OnChange");
            }
            Assert.Equal("NH1", Globals.BaclinkConfig.LaboratoryCode);
            Assert.Equal(BacLinkInputFileFormats.TextDelimited, Globals.BaclinkConfig.ImportFile.FileFormat);
            Assert.Equal(",", Globals.BaclinkConfig.ImportFile.FieldDelimiter);
            Assert.True(Globals.BaclinkConfig.ImportFile.Header);
            Assert.Equal(1252, Globals.BaclinkConfig.ImportFile.CodePage);
            // The array is compared only on its first three entries.
            Assert.Equal(new[] { false, true, false }, Globals.BaclinkConfig.ImportFile.MethodTested.Take(3));
            Assert.Equal("FRA", Globals.BaclinkConfig.CountryCode);
        }

        /// <summary>
        /// Writes a minimal tab-delimited format named `fileName` into `dir`. The optional `more`
        /// callback can change any global after the standard fields are defined and before the file
        /// is written.
        /// </summary>
        private static void SaveFormat(string dir, string fileName, string labName, Action more = null)
        {
            // Starts from the program's initial configuration, so nothing from an earlier test or
            // format leaks into this one.
            ImportRoutines.InitializeConfiguration();
            // The ref local aliases the global field itself, so each assignment below lands in
            // `Globals.BaclinkConfig` directly, whether or not the type is a struct.
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            config.ConfigurationFilePath = dir;
            config.ConfigurationFileName = fileName;
            config.LaboratoryName = labName;
            // "LAB" and "FRA" are the parts the main window later uses to propose an output name
            // such as FRA-LAB-march.sqlite.
            config.LaboratoryCode = "LAB";
            config.CountryCode = "FRA";
            config.ImportFile.FileFormat = BacLinkInputFileFormats.TextDelimited;
            config.ImportFile.FieldDelimiter = "\t";
            config.ImportFile.Header = true;
            // Field definitions come after the file settings above and before `more`, so a
            // callback's field renames are not overwritten.
            ImportRoutines.DefineStandardImportFields();
            ImportRoutines.FindStandardExportFields();
            // Antibiotic entries are used from index 1 (see `SaveConversionFormat`), so an array
            // of length 1 holds no antibiotic.
            Globals.ImportFileDrugs = new Type_ImportAntibioticFields[1];
            more?.Invoke();
            // The save must report success. The format, fields, criteria and antibiotics written
            // are the current globals, after the `more` callback has run.
            Assert.True(BacLinkConfigurationLibrary.SaveConfigurationFile(config, Globals.BacLinkFields, Globals.Criteria, Globals.ImportFileDrugs, dir + Globals.ValidEntriesTempFile));
        }

        // Edit format: the selected format opens in the configuration screen; a new laboratory
        // name saved there is what the list shows afterwards. Delete format removes the file.
        [Fact]
        public void FormatIsEditedThenDeleted()
        {
            string dir = NewFolder();
            SaveFormat(dir, "a.cfg", "Alpha");
            SaveFormat(dir, "b.cfg", "Beta");
            // Naming b.cfg makes the list select Beta when it is filled, as the assert below
            // checks.
            Globals.BaclinkConfig.ConfigurationFileName = "b.cfg";
            using (var main = new BacLinkMainForm())
            {
                var list = main.ConfigurationsListView;
                Assert.NotEqual(IntPtr.Zero, list.Handle);
                Call(main, "UpdateConfigList");
                Assert.Equal("Beta", list.SelectedItems[0].Text);
                Call(main, "OnChange");

                // Edit opens the configuration screen modally, so the editing happens inside the
                // reply while the main window's handler waits.
                var seen = AnswerDialogs(() => Call(main, "EditFormatButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["ConfigurationMainScreen"] = f =>
                    {
                        var screen = (ConfigurationMainScreen)f;
                        Assert.Equal("Beta", screen.LaboratoryNameTextBox.Text);
                        screen.LaboratoryNameTextBox.Text = "Gamma";
                        // The format already has a file name, so Save asks for none. Exactly one
                        // dialog, closed with Yes or OK, appears.
                        var saved = AnswerDialogs(() => Call(screen, "SaveButton_Click"));
                        Assert.Single(saved);
                        screen.Close();
                    }
                });
                // The list is refilled with the new name and sorted by it: Alpha before Gamma.
                Assert.Equal(new[] { "Alpha", "Gamma" }, list.Items.Cast<ListViewItem>().Select(item => item.Text));
                // The item's `Tag` holds the file name, and the edited format stays the selected
                // one.
                Assert.Equal("b.cfg", list.SelectedItems[0].Tag);

                // The delete confirmation is answered Yes by default, so the selected b.cfg is
                // removed.
                AnswerDialogs(() => Call(main, "DeleteFormatButton_Click"));
                Assert.False(File.Exists(dir + "b.cfg"));
                Assert.Equal("Alpha", list.Items.Cast<ListViewItem>().Single().Text);
            }
        }

        // Closing the format screen with an unsaved change asks whether to save it: Cancel, or Yes
        // and then Cancel in the file dialog, keeps the screen open with the change on it; No then
        // closes it without saving.
        [Fact]
        public void CancelAtTheSavePromptKeepsTheFormatScreenOpen()
        {
            string dir = NewFolder();
            SaveFormat(dir, "a.cfg", "Alpha");
            // Alpha is the format that `OnChange` loads and the screen edits.
            Globals.BaclinkConfig.ConfigurationFileName = "a.cfg";
            using (var main = new BacLinkMainForm())
            {
                Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                Call(main, "UpdateConfigList");
                Call(main, "OnChange");
                AnswerDialogs(() => Call(main, "EditFormatButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["ConfigurationMainScreen"] = f =>
                    {
                        var screen = (ConfigurationMainScreen)f;
                        screen.LaboratoryNameTextBox.Text = "Gamma";
                        // `Close` raises the screen's closing logic synchronously. The unsaved
                        // change makes it ask, and that question is answered Cancel.
                        var asked = AnswerDialogs(() => screen.Close(), new Dictionary<string, Action<Form>>
                        {
                            ["MessageBoxForm"] = box => AllControls(box).OfType<Button>().Single(b => b.Text.Replace("&", "") == "Cancel").PerformClick()
                        });
                        Assert.Single(asked);
                        Assert.True(screen.Visible, "still open after Cancel");
                        Assert.Equal("Gamma", screen.LaboratoryNameTextBox.Text);
                        // Yes without a file name yet opens the file dialog; cancelling it saves nothing
                        Globals.BaclinkConfig.ConfigurationFileName = "";
                        // This time the prompt gets Yes, which leads to the file dialog because no
                        // file name is set, and the file dialog gets Cancel.
                        asked = AnswerDialogs(() => screen.Close(), new Dictionary<string, Action<Form>>
                        {
                            ["MessageBoxForm"] = box => AllControls(box).OfType<Button>().Single(b => b.Text.Replace("&", "") == "Yes").PerformClick(),
                            ["DialogForm"] = dialog => AllControls(dialog).OfType<Button>().Single(b => b.Text.Replace("&", "") == "Cancel").PerformClick()
                        });
                        // Two dialogs: the save question and the file dialog.
                        Assert.Equal(2, asked.Count);
                        Assert.True(screen.Visible, "still open after a cancelled Save As");
                        AnswerDialogs(() => screen.Close(), new Dictionary<string, Action<Form>>
                        {
                            ["MessageBoxForm"] = box => AllControls(box).OfType<Button>().Single(b => b.Text.Replace("&", "") == "No").PerformClick()
                        });
                        // After No, the screen closes without writing Gamma anywhere.
                        Assert.False(screen.Visible, "closed after No");
                    }
                });
            }
            // The file on disk still holds the original laboratory name, since no save happened.
            Assert.Contains("Alpha", File.ReadAllText(dir + "a.cfg"));
        }

        // A format of tab-delimited files (patient, date, organism, ampicillin disk zone) whose
        // organism E.COLI the laboratory's dictionary names.
        private static string SaveConversionFormat()
        {
            // The folder holds lab.cfg, the organism dictionary and later the input and output
            // files.
            string dir = NewFolder();
            // the organisms and antibiotics the program's start reads from its folder
            Globals.ApplicationPath = Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location) + Path.DirectorySeparatorChar;
            Globals.ApplicationCodePath = Globals.ApplicationPath + "Codes" + Path.DirectorySeparatorChar;
            // Code tables are read from the Codes folder beside the test assembly while
            // `ApplicationPath` points there.
            MainModule.LoadCalnevioCodes();
            // Set back right away, so every file the conversion opens later is looked up in the
            // test folder.
            Globals.ApplicationPath = Globals.ApplicationCodePath = dir;
            SaveFormat(dir, "lab.cfg", "Hospital", () =>
            {
                // Entry 0 of `MethodTested` is switched on to match the antibiotic below, whose
                // `DrugTestMethod` is 0.
                Globals.BaclinkConfig.ImportFile.MethodTested[0] = true;
                Globals.BaclinkConfig.SpecimenDate.DateFormat = "DD/MM/YYYY";
                // 65001 is UTF-8, used for both the input file and the dictionary file.
                Globals.BaclinkConfig.ImportFile.CodePage = Globals.BaclinkConfig.DictionaryFileCodePage = 65001;
                Globals.BaclinkConfig.OrganismDictionary.DictFilePath = dir;
                Globals.BaclinkConfig.OrganismDictionary.DictFileName = "CodeDict_Organism_LAB.txt";
                // These local names match the header row the conversion tests write to lab.txt.
                Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName = "PATIENT";
                Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.LocalFieldName = "DATE";
                Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
                // Length 2 gives one antibiotic at index 1: column AMP read as code AMP with
                // potency 10, by test method 0.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Globals.ImportFileDrugs[1] = new Type_ImportAntibioticFields { DrugResultField = "AMP", DrugCalnevioCode = "AMP", DrugCalnevioPotency = "10", DrugTestMethod = 0 };
            });
            // A tab-separated dictionary with a header row and one entry, mapping the laboratory's
            // E.COLI to the code eco.
            File.WriteAllText(dir + "CodeDict_Organism_LAB.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            return dir;
        }

        // Runs the job with the main window open on the format of the folder, lab.txt as input and
        // out.sqlite as output; the job gets the window and its Begin conversion (which returns
        // when the window is enabled again).
        private static void WithMainWindow(string dir, Action<BacLinkMainForm, Action> job)
        {
            // `BatchMode` is false only for the job, and the finally block sets it back for the
            // other tests.
            Globals.BatchMode = false;
            // the conversion's events are static: windows of the tests before no longer listen
            foreach (var field in typeof(ImportRoutines).GetFields(BindingFlags.Static | BindingFlags.NonPublic).Where(f => typeof(Delegate).IsAssignableFrom(f.FieldType)))
                field.SetValue(null, null);
            try
            {
                // the program runs its windows under Application's context, so a worker reports back on the window thread
                System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
                using (var main = new BacLinkMainForm())
                {
                    // Reading each `Handle` creates the native windows the conversion reports to,
                    // without showing the form.
                    Assert.NotEqual(IntPtr.Zero, main.BeginConversionButton.Handle);
                    Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                    Assert.NotEqual(IntPtr.Zero, main.Handle);
                    Globals.BaclinkConfig.ConfigurationFilePath = dir;
                    Globals.BaclinkConfig.ConfigurationFileName = "lab.cfg";
                    Call(main, "UpdateConfigList");
                    Call(main, "OnChange");
                    // The input and output are typed into the boxes as a user would. The
                    // conversion reads them from there.
                    main.InputFileNameTextBox.Text = dir + "lab.txt";
                    main.OutputFileNameTextBox.Text = dir + "out.sqlite";
                    job(main, () =>
                    {
                        // The click starts the conversion and returns. The loop then pumps
                        // messages until the window is enabled again, for at most 60 seconds. At
                        // least one pass always runs, and a run that exceeds the deadline simply
                        // ends the wait.
                        Call(main, "BeginConversionButton_Click");
                        var until = DateTime.Now.AddSeconds(60);
                        do
                            Application.DoEvents();
                        while (!main.Enabled && DateTime.Now < until);
                    });
                }
            }
            finally
            {
                Globals.BatchMode = true;
            }
        }

        // Convert: Begin conversion runs the selected format on the input file in the background,
        // shows the progress, the first isolate and the completion, then offers the codes it did
        // not understand for review; the output data file holds every isolate.
        [Fact]
        public void ConversionRunsFromTheMainWindow()
        {
            string dir = SaveConversionFormat();
            // Two isolates: P1 with E.COLI, which the dictionary knows, and P2 with PSEUDO, which
            // it does not.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tDATE\tORG\tAMP\r\nP1\t03/02/2024\tE.COLI\t25\r\nP2\t04/02/2024\tPSEUDO\t12\r\n");
            WithMainWindow(dir, (main, convert) =>
            {
                // The review lists the organism column with its code PSEUDO.
                var seen = AnswerDialogs(convert, new Dictionary<string, Action<Form>>
                {
                    ["NewCodeSummary"] = summary =>
                    {
                        // The reply asks the summary to define a code. The list it opens must
                        // offer only PSEUDO, and it is closed without defining anything.
                        var chosen = AnswerDialogs(() => Call(summary, "DefineThisCode"), new Dictionary<string, Action<Form>>
                        {
                            ["ChooseNewCodeToDefine"] = choose =>
                            {
                                var codes = (ListBox)Get(choose, "CodesListBox");
                                Assert.Equal(new[] { "PSEUDO" }, codes.Items.Cast<string>());
                                // Closing here makes the wait in `DefineThisCode` return, so the
                                // summary can be closed next.
                                choose.Close();
                            }
                        });
                        Assert.Single(chosen);
                        summary.Close();
                    }
                });

                // The Begin conversion wait ends once `main` is enabled, so all of these dialogs
                // have already been seen.
                Assert.DoesNotContain(seen, d => d.StartsWith("ErrorDialog"));
                Assert.Contains(seen, d => d.StartsWith("ConversionCompletedForm"));
                Assert.Contains(seen, d => d.StartsWith("NewCodeSummary"));
                Assert.True(main.Enabled);

                // The user defines the code there: its definition searches the organisms for
                // it, finds one and selects it; the second conversion recognises it.
                using (var choose = new ChooseNewCodeToDefine("ORG", false, null))
                {
                    var codes = (ListBox)Get(choose, "CodesListBox");
                    // Index 0 is PSEUDO, the only code left unknown by the first run.
                    codes.SelectedIndex = 0;
                    AnswerDialogs(() => Call(choose, "DefineButton_Click"), new Dictionary<string, Action<Form>>
                    {
                        ["BacLinkDefineGenericCode"] = define =>
                        {
                            var code = (BacLinkDefineGenericCode)define;
                            // The define dialog's search has already picked pae as the code for
                            // PSEUDO. OK accepts it.
                            Assert.Equal("pae", code.RetrieveResults().Rows[0][BacLinkDefineGenericCode.ColumnNames.CodeColumnHeader]);
                            code.OkButton.PerformClick();
                        }
                    });
                    // A defined code leaves the list of codes still to define.
                    Assert.Empty(codes.Items);
                }
                // The second run uses the same input and output. The new dictionary entry means no
                // "Define Codes" question appears.
                seen = AnswerDialogs(convert);
                Assert.DoesNotContain(seen, d => d.StartsWith("ErrorDialog") || d.Contains("Define Codes"));
            });
            using (var conn = new System.Data.SQLite.SQLiteConnection("Data Source=" + dir + "out.sqlite"))
            {
                conn.Open();
                // The P2 isolate is stored with the code chosen for PSEUDO.
                Assert.Equal("pae", new System.Data.SQLite.SQLiteCommand("SELECT ORGANISM FROM Isolates WHERE PATIENT_ID = 'P2'", conn).ExecuteScalar());
            }
        }

        // Cancel: on a large file whose organisms are all unknown (a message each), the progress
        // window still answers its Cancel button, the conversion stops and asks whether to keep
        // the isolates converted so far.
        [Fact]
        public void CancelStopsALargeConversion()
        {
            string dir = SaveConversionFormat();
            // Builds 20000 rows, P1 to P20000, each with its own unknown organism X1 to X20000, so
            // the conversion has a message to show for every row.
            File.WriteAllText(dir + "lab.txt", "PATIENT\tDATE\tORG\tAMP\r\n" + string.Concat(Enumerable.Range(1, 20000).Select(i => $"P{i}\t03/02/2024\tX{i}\t25\r\n")));
            WithMainWindow(dir, (main, convert) =>
            {
                // Cancel once the window has shown the fifth unknown code
                using (var timer = new Timer { Interval = 200 })
                {
                    var seen = AnswerDialogs(convert, new Dictionary<string, Action<Form>>
                    {
                        ["ConversionProgress"] = progress =>
                        {
                            // The reply only arms the timer and returns. Each tick checks the
                            // progress window's messages while the conversion keeps running.
                            timer.Tick += (s, e) =>
                            {
                                // `UserCancelConversion` guards the click, so Cancel is pressed
                                // once even though the timer keeps ticking.
                                if (!Globals.UserCancelConversion && ((ListBox)Get(progress, "MessagesListBox")).Items.Cast<string>().Any(m => m.Contains("X5")))
                                    ((Button)Get(progress, "Cancel_Button")).PerformClick();
                            };
                            timer.Start();
                        }
                    });
                    // The keep-partial-output question is closed with Yes or OK by default, so the
                    // isolates done so far are written.
                    Assert.Contains(seen, d => d.StartsWith("GeneratePartialOutputOnCancel"));
                    Assert.DoesNotContain(seen, d => d.StartsWith("ConversionCompletedForm"));
                }
            });
            // The partial output gets a name of its own starting "out_", and exactly one such file
            // must exist.
            string output = Directory.GetFiles(dir, "out_*.sqlite").Single();
            using (var conn = new System.Data.SQLite.SQLiteConnection("Data Source=" + output))
            {
                conn.Open();
                // At least five isolates, since X5 had been reported before Cancel, and fewer than
                // all 20000.
                Assert.InRange((long)new System.Data.SQLite.SQLiteCommand("SELECT COUNT(*) FROM Isolates", conn).ExecuteScalar(), 5L, 19999L);
            }
        }

        // Codes and dates: the screen shows the format's codes; a dictionary named in its box is
        // taken as soon as the box is left, and OK keeps the date format and the result codes.
        [Fact]
        public void CodesAndDatesAreSet()
        {
            string dir = NewFolder();
            // The preset male codes must appear on the screen.
            SaveFormat(dir, "lab.cfg", "Hospital", () => Globals.BaclinkConfig.MaleCodes = "H,HOMME");
            using (var screen = new ConfigurationMainScreen())
            {
                AnswerDialogs(() => Call(screen, "CodesAndDatesButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["ConfigureLaboratoryCodesForm"] = f =>
                    {
                        var codes = (ConfigureLaboratoryCodesForm)f;
                        Assert.Equal("H,HOMME", codes.Sex_MaleTextBox.Text);
                        // The box takes a full path, but the Leave handler stores the file name
                        // and folder separately, as the asserts show.
                        codes.CodeDict_OrganismTextBox.Text = dir + "orgs.txt";
                        Call(codes, "TxtCodeDictionary_2_Leave");
                        Assert.Equal("orgs.txt", Globals.BaclinkConfig.OrganismDictionary.DictFileName);
                        codes.Dates_SpecimenDateComboBox.Text = "YYYY-MM-DD";
                        // The date box is committed by its Leave handler, which the unshown form
                        // never raises on its own.
                        Call(codes, "CmbDateFormat_0_Leave");
                        codes.AbxResults_ResistantTextBox.Text = "R,RES";
                        // OK keeps the resistant codes typed, along with the date format committed
                        // above.
                        codes.OkButton.PerformClick();
                    }
                });
            }
            Assert.Equal("YYYY-MM-DD", Globals.BaclinkConfig.SpecimenDate.DateFormat);
            // The date format is held twice, in the configuration and in the specimen date field,
            // and both must change.
            Assert.Equal("YYYY-MM-DD", Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.DateField.DateFormat);
            Assert.Equal("R,RES", Globals.BaclinkConfig.ResistantCodes);
            Assert.Equal(dir, Globals.BaclinkConfig.OrganismDictionary.DictFilePath);
        }

        // File structure: the format the user picks brings its preset (VITEK (COMPACT): its data
        // fields and codes); the format read with the configuration keeps the configuration's codes.
        [Fact]
        public void PickedFormatBringsItsPreset()
        {
            string dir = NewFolder();
            // "RES" tells the saved codes apart from the preset's codes.
            SaveFormat(dir, "lab.cfg", "Hospital", () => Globals.BaclinkConfig.ResistantCodes = "RES");
            using (var structure = new SourceFileStructure())
            {
                Call(structure, "SourceFileStructure_Load");
                // Loading the screen keeps the configuration's codes as saved.
                Assert.Equal("RES", Globals.BaclinkConfig.ResistantCodes);
                // Setting `SelectedItem` raises the combo's selection change, which loads the
                // chosen format's preset. The asserts after the using block read what it set.
                structure.FileFormatComboBox.SelectedItem = BacLinkInputFileFormats.Vitek_Compact_Vitek2;
            }
            Assert.Equal("Patient ID", Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName);
            Assert.Equal("Organism Name", Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName);
            Assert.Equal("R,POS,SYN-R", Globals.BaclinkConfig.ResistantCodes);
        }

        // File structure: a format read one antibiotic per row (SEDRI-LIMS) brings the columns of
        // that row: the antibiotic, its measurement and its interpretation.
        [Fact]
        public void PickedFormatBringsItsAntibioticColumns()
        {
            string dir = NewFolder();
            SaveFormat(dir, "lab.cfg", "Hospital");
            using (var structure = new SourceFileStructure())
            {
                Call(structure, "SourceFileStructure_Load");
                // Choosing this format fills the antibiotic entry at index 1 with the three column
                // names checked below.
                structure.FileFormatComboBox.SelectedItem = BacLinkInputFileFormats.SEDRI_LIMS;
            }
            Assert.Equal("ANTIBIOTIC+++POTENCY", Globals.ImportFileDrugs[1].DrugNameField);
            Assert.Equal("MEASUREMENT", Globals.ImportFileDrugs[1].DrugResultField);
            Assert.Equal("INTERPRETATION", Globals.ImportFileDrugs[1].DrugQualResultField);
        }

        // Dates: a format read by dates (CROATIA-MIKRA) shows the Dates button; the range chosen
        // there is what the main window hands the conversion as its table.
        [Fact]
        public void DatesAreChosenForTheFormatReadByDates()
        {
            string dir = NewFolder();
            // The callback switches the saved format to MIKRA_Croatia after the defaults were set.
            SaveFormat(dir, "lab.cfg", "Hospital", () => Globals.BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.MIKRA_Croatia);
            using (var main = new BacLinkMainForm())
            {
                Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                // the window is not shown (its start reads the program's folder): the table list and
                // the Dates button are taken out of it, so that they report their own visibility
                main.SelectDatesButton.Parent.Controls.Remove(main.SelectDatesButton);
                main.cmbTableName.Parent.Controls.Remove(main.cmbTableName);
                Call(main, "UpdateConfigList");
                Call(main, "OnChange");
                // Showing the button depends on the format loaded by `OnChange`.
                Assert.True(main.SelectDatesButton.Visible);
                AnswerDialogs(() => Call(main, "SelectDatesButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["SelectDatesForm"] = f =>
                    {
                        ((SelectDatesForm)f).DateRangeRadioButton.Checked = true;
                        ((SelectDatesForm)f).OkButton.PerformClick();
                    }
                });
                Assert.True(Globals.InputDatesDefineRange);
                // The table list shows the range text that `Globals` holds.
                Assert.Equal(Globals.InputDatesRangeDisplay, main.cmbTableName.SelectedItem);
            }
        }

        // Data fields: a sample of the laboratory's file is opened and its columns are matched
        // to the program's fields (patient, a date with its format); an antibiotic column named
        // by its code is defined through the search of the antibiotic list.
        [Fact]
        public void DataFieldsAreMatchedOnASampleFile()
        {
            string dir = NewFolder();
            // Code page 1252 is the encoding the sample file is written in below.
            SaveFormat(dir, "lab.cfg", "Hospital", () => Globals.BaclinkConfig.ImportFile.CodePage = 1252);
            // The breakpoints file is copied so the antibiotic list loads from the test folder.
            File.Copy(Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes", "LEGACY_GENERAL_BREAKPOINTS.txt"), dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));
            // In 1252 the degree sign in "N° PATIENT" is one byte. The format's code page must
            // decode it back to the same column name.
            File.WriteAllBytes(dir + "sample.txt", System.Text.Encoding.GetEncoding(1252).GetBytes("N\u00b0 PATIENT\tDATE\tAMP\r\nP1\t2024-02-03\tR\r\n"));
            using (var fields = new MatchDataFieldsType())
            {
                Call(fields, "frmConfigFields_Load");
                var seen = AnswerDialogs(() => Call(fields, "CmdSampleFile_0_Click"), new Dictionary<string, Action<Form>>
                {
                    ["DialogForm"] = f =>
                    {
                        // Mono's file dialog: the file name box, then Open
                        AllControls(f).OfType<ComboBox>().Last(c => c.GetType() == typeof(ComboBox)).Text = dir + "sample.txt";
                        AllControls(f).OfType<Button>().Single(b => b.Text == "Open").PerformClick();
                    }
                });
                // Entry 0 is skipped. Each entry after it is a column name, " = ", and its value
                // in the first data row.
                Assert.Equal(new[] { "N\u00b0 PATIENT = P1", "DATE = 2024-02-03", "AMP = R" }, fields.lstLocalFields.Items.Cast<object>().Skip(1).Select(i => i.ToString()));
                // Creates the list view's window so its items can be selected.
                Assert.NotEqual(IntPtr.Zero, fields.lvCalnevioFields.Handle);
                Match(fields, 1, Globals.FieldNumber.PatientNumber);
                Match(fields, 2, Globals.FieldNumber.SpecimenDate, "YYYY-MM-DD");
                // the program's fields are listed by their names
                Assert.Equal("Identification number = N\u00b0 PATIENT", fields.lvCalnevioFields.Items.Cast<ListViewItem>().Single(item => Microsoft.VisualBasic.Conversion.Val(item.Tag) == Globals.FieldNumber.PatientNumber).Text);

                Call(fields, "CmdModifyAntibioticList_0_Click");
                // Entry 3 is the AMP column of the sample.
                fields.lstLocalFields.SelectedIndex = 3;
                Call(fields, "cmdMatchFields_Click");
                AnswerDialogs(() => Call(fields, "CmdModifyAntibioticList_2_Click"), new Dictionary<string, Action<Form>>
                {
                    ["BacLinkDefineAntibiotic"] = f =>
                    {
                        // the search starts from the column name and hides the other antibiotics
                        var grid = ((BacLinkDefineAntibiotic)f).AntibioticsDataGrid;
                        var shown = grid.Rows.Cast<DataGridViewRow>().Where(r => r.Visible).ToList();
                        // The search filters the grid: at least one row is visible and at least
                        // one is hidden.
                        Assert.InRange(shown.Count, 1, grid.Rows.Count - 1);
                        // AMP10 is the row whose code and potency the asserts below find stored as
                        // AMP and 10.
                        shown.Single(r => (string)r.Cells[BacLinkDefineAntibiotic.ColumnNames.AbxCodeColumnHeader].Value == "AMP10").Selected = true;
                        ((BacLinkDefineAntibiotic)f).OkButton.PerformClick();
                    }
                });
            }
            Assert.Equal("AMP", Globals.ImportFileDrugs[1].DrugResultField);
            Assert.Equal("AMP", Globals.ImportFileDrugs[1].DrugCalnevioCode);
            Assert.Equal("10", Globals.ImportFileDrugs[1].DrugCalnevioPotency);
            // The column name with its degree sign is kept exactly as read from the 1252 file.
            Assert.Equal("N\u00b0 PATIENT", Globals.BacLinkFields[Globals.FieldNumber.PatientNumber].ImportField.LocalFieldName);
            Assert.Equal("DATE", Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.LocalFieldName);
            Assert.Equal("YYYY-MM-DD", Globals.BaclinkConfig.SpecimenDate.DateFormat);
        }

        // Define antibiotic for a fixed-sequence file with several methods per line and only MIC
        // tested: the method buttons stay off, and OK takes the antibiotic chosen.
        [Fact]
        public void AntibioticIsDefinedWithOneMethodTested()
        {
            string dir = NewFolder();
            File.Copy(Path.Combine(Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location), "Codes", "LEGACY_GENERAL_BREAKPOINTS.txt"), dir + "LEGACY_GENERAL_BREAKPOINTS.txt");
            Assert.True(CodeLookup.LoadAntibiotics(dir, ref Globals.AntibioticsTable));
            // A configuration of its own, not the global one: several methods per line, with only
            // entry 1 (MIC) tested.
            var config = new Type_BacLinkConfiguration();
            config.ImportFile.Initialize();
            config.ImportFile.MultipleMethodsPerLine = true;
            config.ImportFile.MethodTested[1] = true;
            // Opened for the single column name AMP, with the antibiotics just loaded.
            using (var define = new BacLinkDefineAntibiotic(config, null, Globals.AntibioticsTable, new List<string> { "AMP" }))
            using (var timer = new Timer { Interval = 100 })
            {
                // Shown modelessly, so `PerformClick` below runs here and a message box it opens
                // would be modal and seen by the timer.
                define.Show();
                // Selects the AMP10 row among the rows the search left visible.
                define.AntibioticsDataGrid.Rows.Cast<DataGridViewRow>().Single(r => r.Visible && (string)r.Cells[BacLinkDefineAntibiotic.ColumnNames.AbxCodeColumnHeader].Value == "AMP10").Selected = true;
                // a message box that opens (no method picked) is counted and closed
                int messages = 0;
                // Each tick closes every modal form and counts it, so a message box cannot block
                // the OK click.
                timer.Tick += (s, e) => Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList().ForEach(f => { messages++; f.Close(); });
                timer.Start();
                define.OkButton.PerformClick();
                // No message box opened: with one method tested, OK needs no method choice.
                Assert.Equal(0, messages);
                Assert.Equal(DialogResult.OK, define.DialogResult);
            }
        }

        /// <summary>
        /// Matches one sample column to one program field, as the user would. It selects the
        /// column's entry, leaves only the field's item selected, sets the date format when given,
        /// then runs the match button's handler. `localField` counts from 1, since entry 0 of the
        /// column list is not a column.
        /// </summary>
        private static void Match(MatchDataFieldsType fields, int localField, int bacLinkField, string dateFormat = null)
        {
            fields.lstLocalFields.SelectedIndex = localField;
            // The selection is cleared first, so a field left selected by an earlier match is not
            // matched again.
            fields.lvCalnevioFields.SelectedItems.Clear();
            fields.lvCalnevioFields.Items.Cast<ListViewItem>().Single(item => Microsoft.VisualBasic.Conversion.Val(item.Tag) == bacLinkField).Selected = true;
            if (dateFormat != null)
                fields.cmbDateFormats.Text = dateFormat;
            Call(fields, "cmdMatchFields_Click");
        }

        // Data filter: the button is on for a format whose fields are read from the file;
        // user-defined criteria open the criteria list, which offers to leave out
        // the quality-control specimens (found by their type numbers in the specimen list).
        [Fact]
        public void DataFilterOffersToExcludeQualityControl()
        {
            string dir = NewFolder();
            // The format reads the sex field from the file, which is what turns the Filter button
            // on.
            SaveFormat(dir, "lab.cfg", "Hospital", () => Globals.BacLinkFields[Globals.FieldNumber.Sex].ImportField.LocalFieldName = "SEX");
            Globals.ApplicationPath = Path.GetDirectoryName(typeof(CodeLookup).Assembly.Location) + Path.DirectorySeparatorChar;
            Globals.ApplicationCodePath = Globals.ApplicationPath + "Codes" + Path.DirectorySeparatorChar;
            // The specimen list, where the quality-control types are found, is loaded from the
            // shipped Codes folder.
            MainModule.LoadCalnevioSpecimens(); // the organism table can be built once per process, and other tests build it
            Globals.ApplicationPath = Globals.ApplicationCodePath = dir;
            using (var screen = new ConfigurationMainScreen())
            {
                Call(screen, "ConfigurationMainScreen_Load");
                Assert.True(screen.FilterButton.Enabled);
                var seen = AnswerDialogs(() => Call(screen, "FilterButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["DataFilterConfiguration"] = f =>
                    {
                        var filter = (DataFilterConfiguration)f;
                        // Entry 2 is the user-defined criteria choice, stored as `DataFilter` 2.
                        filter.cboIsolateFilter.SelectedIndex = 2;
                        var lists = AnswerDialogs(() => Call(filter, "cmdIsolates_Click"), new Dictionary<string, Action<Form>>
                        {
                            ["IsolateCriteriaList"] = l =>
                            {
                                // The exclude check box names the quality-control specimen types
                                // it found in the specimen list.
                                Assert.Contains("'qc' , 'eq' , 'iq'", ((IsolateCriteriaList)l).chkExcludeQC.Text);
                                Call(l, "CloseButton_Click");
                            }
                        });
                        Assert.Single(lists);
                        // This action keeps the choice made, as the `DataFilter` assert after the
                        // screen shows.
                        Call(filter, "CmdAction_0_Click");
                    }
                });
                Assert.DoesNotContain(seen, d => d.StartsWith("ErrorDialog"));
            }
            Assert.Equal(2, Globals.BaclinkConfig.ExportFile.DataFilter);
        }

        // Data filter of a reopened format: the screen shows the format's criteria as user-defined
        // and Cancel keeps them: closing the configuration asks nothing.
        [Fact]
        public void SavedDataFilterReopensWithItsCriteria()
        {
            string dir = NewFolder();
            SaveFormat(dir, "lab.cfg", "Hospital", () =>
            {
                Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName = "ORG";
                // Criteria are used from index 1, so this holds one criterion: organism with the
                // value eco.
                Globals.Criteria = new Criteria[2];
                Globals.Criteria[1] = new Criteria { VariableFieldNumber = Globals.FieldNumber.Organism, TextValues = "\teco\t" };
            });
            // The globals are reset after saving, so everything the screen shows comes from
            // lab.cfg as read back.
            ImportRoutines.InitializeConfiguration();
            string shown = null;
            List<string> asked = null;
            using (var main = new BacLinkMainForm())
            {
                Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                Call(main, "UpdateConfigList");
                AnswerDialogs(() => Call(main, "EditFormatButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["ConfigurationMainScreen"] = f =>
                    {
                        AnswerDialogs(() => Call(f, "FilterButton_Click"), new Dictionary<string, Action<Form>>
                        {
                            ["DataFilterConfiguration"] = d =>
                            {
                                var filter = (DataFilterConfiguration)d;
                                shown = filter.cboIsolateFilter.Text + ": " + string.Join(", ", filter.lstIsolates.Items.Cast<string>());
                                // This action closes the filter screen without keeping changes.
                                // The saved criteria must come through unchanged.
                                Call(filter, "CmdAction_1_Click");
                            }
                        });
                        // No change was made, so closing the configuration screen opens no dialog.
                        asked = AnswerDialogs(() => f.Close());
                    }
                });
            }
            // The filter shows as user-defined, with the criterion written as the field name, " =
            // ", and its value.
            Assert.Equal(TorroTec.TorroTec_Resources.Resources.UserDefinedCriteria + ": Organism = eco", shown);
            Assert.Empty(asked);
            // Exactly one criterion after index 0, and its values are as saved.
            Assert.Equal("\teco\t", Globals.Criteria.Skip(1).Single().TextValues);
        }

        // Code dictionary: View Dictionary of the codes screen opens the format's organism
        // dictionary; a code typed into the grid's new row is saved to the file.
        [Fact]
        public void CodeTypedIntoTheDictionaryIsSaved()
        {
            string dir = NewFolder();
            SaveFormat(dir, "lab.cfg", "Hospital", () =>
            {
                // 65001 (UTF-8) is the code page the dictionary editor reads and writes orgs.txt
                // with.
                Globals.BaclinkConfig.DictionaryFileCodePage = 65001;
                Globals.BaclinkConfig.OrganismDictionary.DictFilePath = dir;
                Globals.BaclinkConfig.OrganismDictionary.DictFileName = "orgs.txt";
            });
            File.WriteAllText(dir + "orgs.txt", "LOCAL ORGANISM CODE\tCALNEVIO ORGANISM CODE\tORGANISM NAME\r\nE.COLI\teco\tEscherichia coli\r\n");
            using (var screen = new ConfigurationMainScreen())
            {
                AnswerDialogs(() => Call(screen, "CodesAndDatesButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["ConfigureLaboratoryCodesForm"] = f =>
                    {
                        AnswerDialogs(() => Call(f, "ViewOrganismDictionaryButton_Click"), new Dictionary<string, Action<Form>>
                        {
                            ["CodeDictionaryEditor"] = editor =>
                            {
                                // The grid is found by name anywhere in the editor's control tree.
                                var grid = (DataGridView)editor.Controls.Find("DataGridView1", true)[0];
                                // The first cell of the new row is edited. Moving the current cell
                                // to column 1 commits it before the second value is typed.
                                grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells[0];
                                grid.BeginEdit(true);
                                grid.EditingControl.Text = "K.PNEU";
                                grid.CurrentCell = grid.Rows[grid.CurrentCell.RowIndex].Cells[1];
                                grid.BeginEdit(true);
                                grid.EditingControl.Text = "kpn";
                                // `EndEdit` commits the second cell before the editor's save
                                // handler reads the grid.
                                grid.EndEdit();
                                Call(editor, "cmdSave_Click");
                                editor.Close();
                            }
                        });
                        ((ConfigureLaboratoryCodesForm)f).OkButton.PerformClick();
                    }
                });
            }
            // The new line has the local code, the program's code, and an empty name column.
            Assert.Contains("K.PNEU\tkpn\t", File.ReadAllLines(dir + "orgs.txt"));
        }

        // New data file: the output name and folder set in the editor are what the main window
        // proposes as the output file of the format.
        [Fact]
        public void NewDataFileSettingsReachTheMainWindow()
        {
            string dir = NewFolder();
            SaveFormat(dir, "lab.cfg", "Hospital");
            using (var screen = new ConfigurationMainScreen())
            {
                AnswerDialogs(() => Call(screen, "NewFileButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["DefaultOutputFileSettings"] = f =>
                    {
                        // The editor starts with the template "*.sqlite".
                        Assert.Equal("*.sqlite", ((TextBox)Get(f, "OutputFileNameTemplateTextBox")).Text);
                        ((TextBox)Get(f, "OutputFileNameTemplateTextBox")).Text = "hospital.sqlite";
                        ((TextBox)Get(f, "DataFileLocationTextBox")).Text = dir + "out";
                        // The OK handler stores the template and folder in the configuration.
                        Call(f, "OkButton_Click");
                    }
                });
                // With a file name set, Save writes lab.cfg without asking for one.
                Globals.BaclinkConfig.ConfigurationFileName = "lab.cfg";
                AnswerDialogs(() => Call(screen, "SaveButton_Click"));
            }
            using (var main = new BacLinkMainForm())
            {
                Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                Call(main, "UpdateConfigList");
                Call(main, "OnChange");
                // The main window proposes the folder, a separator and the template as the output
                // file.
                Assert.Equal(dir + "out" + Path.DirectorySeparatorChar + "hospital.sqlite", main.OutputFileNameTextBox.Text);
            }
        }

        // Formats of the same laboratory name are all listed (the sorted list is keyed by the
        // shown name), and a delete the user does not confirm leaves the file.
        [Fact]
        public void SameNamedFormatsAreListedAndAnUnconfirmedDeleteKeepsTheFile()
        {
            string dir = NewFolder();
            SaveFormat(dir, "a.cfg", "Lab");
            SaveFormat(dir, "b.cfg", "Lab");
            Globals.BaclinkConfig.ConfigurationFileName = "a.cfg";
            using (var main = new BacLinkMainForm())
            {
                Assert.NotEqual(IntPtr.Zero, main.ConfigurationsListView.Handle);
                Call(main, "UpdateConfigList");
                // Both files are listed even though they share a name. They are compared by `Tag`
                // in sorted order, since the shown texts are equal.
                Assert.Equal(new[] { "a.cfg", "b.cfg" }, main.ConfigurationsListView.Items.Cast<ListViewItem>().Select(item => (string)item.Tag).OrderBy(t => t));
                Assert.All(main.ConfigurationsListView.Items.Cast<ListViewItem>(), item => Assert.Equal("Lab", item.Text));

                // The delete question is answered No, so the selected file is kept.
                var asked = AnswerDialogs(() => Call(main, "DeleteFormatButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["MessageBoxForm"] = box => AllControls(box).OfType<Button>().Single(b => b.Text.Replace("&", "") == "No").PerformClick()
                });
                Assert.Single(asked);
                Assert.True(File.Exists(dir + "a.cfg"));
                Assert.Equal(2, main.ConfigurationsListView.Items.Count);
            }
        }

        // Help > Documentation with the Documents folder beside the program opens it or, where nothing opens a folder
        // (Mono without a desktop), writes why to the error log; the program goes on.
        [Fact]
        public void DocumentationOpensTheFolderOrReportsWhyNot()
        {
            string dir = NewFolder();
            // The Documents folder exists, so the handler attempts to open it. The only check is
            // that no exception escapes and any dialog is closed.
            Directory.CreateDirectory(dir + "Documents");
            using (var main = new BacLinkMainForm())
                AnswerDialogs(() => Call(main, "DocumentationToolStripMenuItem_Click"));
            // Reset afterwards, so later tests, which share `Globals`, start with the flag false
            // whatever the handler did.
            Globals.SystemCancelConversion = false;
        }

        // Choosing the input file proposes the output file: country, laboratory and input name.
        [Fact]
        public void ChosenInputFileNamesTheOutputFile()
        {
            string dir = NewFolder();
            SaveFormat(dir, "lab.cfg", "Hospital");
            // The file only needs to exist for the open dialog to accept it.
            File.WriteAllText(dir + "march.txt", "PATIENT\r\n");
            using (var main = new BacLinkMainForm())
            {
                AnswerDialogs(() => Call(main, "BrowseForInputFileButton_Click"), new Dictionary<string, Action<Form>>
                {
                    ["DialogForm"] = f =>
                    {
                        // The file dialog's name box gets the full path, then Open is clicked.
                        AllControls(f).OfType<ComboBox>().Last(c => c.GetType() == typeof(ComboBox)).Text = dir + "march.txt";
                        AllControls(f).OfType<Button>().Single(b => b.Text == "Open").PerformClick();
                    }
                });
                Assert.Equal(dir + "march.txt", main.InputFileNameTextBox.Text);
                // Proposed in the input's folder: country FRA, laboratory code LAB from
                // `SaveFormat`, and the input's name without its extension.
                Assert.Equal(dir + "FRA-LAB-march.sqlite", main.OutputFileNameTextBox.Text);
            }
        }
    }
}
