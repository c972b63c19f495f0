/*
 * Drives the laboratory configuration screens and the programme routines of the File menu by
 * calling their private handlers through reflection, while WinForms timers poll
 * Application.OpenForms and answer the modal dialogs and message boxes those handlers open. Each
 * test instance gets its own temporary folder, which the constructor makes the application
 * configuration path before it loads the code tables and globals; Dispose deletes the folder
 * again. Most tests build a laboratory with NewLaboratory, change it through a form, then let
 * SaveAndReopen write LABESP.H1 and read it back into a fresh default laboratory. The assertions
 * therefore check what survived the file, not what the form left in memory. All of this state
 * lives in the static Globals, so tests reset it with CreateNewLabDefault before they build on it.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // The laboratory configuration screens, driven through their own handlers (the dialogs they open are answered
    // from a timer, as a user would); each job ends with the configuration file saved and read back.
    public class LabConfigTests : IDisposable
    {
        /// <summary>
        /// xUnit makes a new instance per test, so each test gets its own folder; the trailing
        /// separator lets file names be appended directly, as in _dir + "LABESP.H1".
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "labcfg_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        /// <summary>
        /// Repeats the program's start for every test: the globals the screens read are reset, the
        /// configuration path is pointed at the test's folder, and only then are the code tables
        /// and derived globals loaded.
        /// </summary>
        public LabConfigTests()
        {
            // The folder must exist before anything saves a configuration or data file into it.
            Directory.CreateDirectory(_dir);
            // Set before any routine runs and cleared in Dispose, so the flag holds for the whole
            // test.
            Globals.s_batchMode = true;
            // Reopen asserts that this flag is still false after a read, so a value left over from
            // an earlier test in the same process would fail that check.
            Globals.s_errorEncounteredDuringAnalysis = false;
            // A new LaboratoryInfo, so no laboratory from a previous test carries over through the
            // static Globals.
            Globals.Laboratory = new LaboratoryInfo();
            // Every configuration file saved or read by name alone, such as LABESP.H1, lands in
            // the test's own folder.
            Globals.s_applicationConfigPath = _dir;
            // the program's start: code tables, then the globals
            CalnevioCodeTables.Read();
            // SetGlobalVariables is a non-public static method, so it is reached by reflection;
            // both arguments are null because there is no instance and it takes no parameters. It
            // runs after the code tables have been read.
            typeof(CALNEVIO_Main).GetMethod("SetGlobalVariables", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            // Completes the start sequence after the general globals have been set.
            modConfigurationRoutines.SetGlobalVariablesWithLanguage();
        }

        // CALNEVIO_Main.ReadCodeFiles, which can run once per process (the code tables share their columns)
        public void Dispose()
        {
            // Undoes the constructor's setup, starting with the flag.
            Globals.s_batchMode = false;
            // The recursive delete removes everything the test wrote into the folder:
            // configuration files, data files and exports.
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Calls a private instance event handler by name, with a null sender and EventArgs.Empty,
        /// so it fits only handlers with the (object, EventArgs) signature. Handlers that take
        /// other argument types are invoked directly with their own argument arrays. A wrong name
        /// makes GetMethod return null, and the test then fails with a NullReferenceException.
        /// </summary>
        private static void Handler(object form, string name) =>
            form.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });

        /// <summary>
        /// Controls.Find with searchAllChildren true looks inside nested panels and tab pages.
        /// Without a match the [0] index throws, and a control of another type fails the cast.
        /// </summary>
        private static T Find<T>(System.Windows.Forms.Control form, string name) where T : System.Windows.Forms.Control =>
            (T)form.Controls.Find(name, true)[0];

        /// <summary>
        /// Country ESP and code H1 give the file name LABESP.H1 that Reopen and the assertions
        /// expect, just as ARG and CN2 give LABARG.CN2 in
        /// SaveFromTheConfigurationWindowAndReadBack.
        /// </summary>
        private void NewLaboratory()
        {
            // Starts from the default laboratory, so nothing from an earlier laboratory remains in
            // the globals.
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.CountryCode = "ESP";
            Globals.Laboratory.LaboratoryCode = "H1";
            Globals.Laboratory.LaboratoryName = "Hospital Uno";
        }

        /// <summary>
        /// After this call the globals hold only what the file kept, so any later assertion checks
        /// the saved file rather than the form's edits.
        /// </summary>
        private void SaveAndReopen()
        {
            modConfigurationRoutines.SaveConfigurationFile();
            Reopen();
        }

        private void Reopen()
        {
            // Resets to defaults before reading, so a value the file does not hold cannot survive
            // from memory and hide a loss.
            modConfigurationRoutines.CreateNewLabDefault();
            // The name carries no folder; the file is found in _dir, which the constructor set as
            // the configuration path.
            Globals.Laboratory.ConfigurationFile = "LABESP.H1";
            // The read reports success as a bool, and errors met while reading raise the global
            // flag that the next line checks.
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Assert.False(Globals.s_errorEncounteredDuringAnalysis);
        }

        /// <summary>
        /// The display names are moved right in the order given, and that order becomes the order
        /// of the laboratory's antibiotics, as Antibiotics shows with CIP_ND5 before AMP_ND10.
        /// </summary>
        private static void AddAntibiotics(params string[] names)
        {
            using (var form = new AntibioticConfigurationForm())
            {
                // Show runs the form's Load, which fills the grid; the rows searched below exist
                // only after that.
                form.Show();
                var grid = Find<System.Windows.Forms.DataGridView>(form, "SearchableDataGridView");
                foreach (string name in names)
                {
                    // Matches the exact display text in column 1, potency included. First throws
                    // if the name is missing, so a renamed entry fails here.
                    grid.CurrentCell = grid.Rows.Cast<System.Windows.Forms.DataGridViewRow>().First(r => (string)r.Cells[1].Value == name).Cells[1];
                    // MoveRight moves whatever is in the grid's current cell, which is why
                    // CurrentCell is set just before it.
                    Handler(form, "MoveRightButton_Click");
                }
                // OK commits the editor's list to the globals before the form is disposed at the
                // end of the using block.
                Handler(form, "OkButton_Click");
            }
            // ModifyLaboratory.AntibioticsButton_Click, once the editor is closed
            modConfigurationRoutines.DefineAntibioticFields();
        }

        [Fact]
        public void Antibiotics()
        {
            NewLaboratory();
            // Two disk tests, which become laboratory antibiotics 1 and 2.
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)");
            // the same antibiotic again, as MIC (the search list then shows names without potencies)
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                var grid = Find<System.Windows.Forms.DataGridView>(form, "SearchableDataGridView");
                // A row is made current before the test method is switched, as a user would have
                // one selected.
                grid.CurrentCell = grid.Rows[1].Cells[1];
                Find<System.Windows.Forms.RadioButton>(form, "MicOptionRadioButton").Checked = true;
                // found through the search box, which hides the other rows
                var search = Find<System.Windows.Forms.TextBox>(form, "AntibioticSearchTextBox");
                search.Text = "cipro";
                // Invoked directly rather than through Handler, because Handler's EventArgs.Empty
                // does not match the KeyUp parameter type and Invoke would reject it. The search
                // box is passed as the sender and the key arguments as null.
                form.GetType().GetMethod("AntibioticSearchTextBox_KeyUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { search, null });
                // The filter hides rows instead of removing them, so only visible rows count as
                // the search result.
                var shown = grid.Rows.Cast<System.Windows.Forms.DataGridViewRow>().Where(r => r.Visible).ToArray();
                // The trailing space is part of the value the grid holds for the name without a
                // potency.
                Assert.Equal(new object[] { "Ciprofloxacin " }, shown.Select(r => r.Cells[1].Value));
                grid.CurrentCell = shown[0].Cells[1];
                Handler(form, "MoveRightButton_Click");
                Handler(form, "OkButton_Click");
            }
            modConfigurationRoutines.DefineAntibioticFields();
            SaveAndReopen();
            // Skip(1) because index 0 of s_labDrugs holds no antibiotic. The MIC test is a third
            // entry with its own code, placed after the two disk tests.
            Assert.Equal(new[] { "CIP_ND5", "AMP_ND10", "CIP_NM" }, Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete));
            // a user-defined antibiotic, added and then edited: the edit dialog shows what the antibiotic has
            string shownCode = null, shownName = null;
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                // Disk tests with row 0 current: moving that row right opens
                // frmUserDefinedAntibiotic, which the WhenShown call below fills in and confirms.
                Find<System.Windows.Forms.RadioButton>(form, "DiskOptionRadioButton").Checked = true;
                var grid = Find<System.Windows.Forms.DataGridView>(form, "SearchableDataGridView");
                grid.CurrentCell = grid.Rows[0].Cells[1];
                // Armed before the handler that opens the dialog, because that handler blocks in
                // the modal dialog's message loop, and only the timer's ticks inside that loop can
                // fill in and close the dialog.
                WhenShown<frmUserDefinedAntibiotic>(dialog =>
                {
                    Find<System.Windows.Forms.TextBox>(dialog, "txtAntibioticName").Text = "Local drug";
                    Find<System.Windows.Forms.TextBox>(dialog, "txtDiskPotency").Text = "15";
                    Handler(dialog, "cmdOK_Click");
                });
                Handler(form, "MoveRightButton_Click");
                // Index 3 of the local list is the fourth antibiotic, the user-defined one after
                // CIP disk, AMP disk and CIP MIC. The edit handler below acts on it.
                Find<System.Windows.Forms.ListBox>(form, "lstLocalAbxList").SelectedIndex = 3;
                WhenShown<frmUserDefinedAntibiotic>(dialog =>
                {
                    // Read before anything is changed, to check that the edit dialog was loaded
                    // from the antibiotic as it was saved.
                    shownCode = Find<System.Windows.Forms.TextBox>(dialog, "txtAntibioticCode").Text;
                    shownName = Find<System.Windows.Forms.TextBox>(dialog, "txtAntibioticName").Text;
                    Find<System.Windows.Forms.TextBox>(dialog, "txtDiskPotency").Text = "20";
                    Handler(dialog, "cmdOK_Click");
                });
                Handler(form, "EditAntibioticButton_Click");
                Handler(form, "OkButton_Click");
            }
            modConfigurationRoutines.DefineAntibioticFields();
            SaveAndReopen();
            // X_1 is the code the editor gave the new antibiotic, and the edit dialog shows it
            // unchanged.
            Assert.Equal("X_1", shownCode);
            Assert.Equal("Local drug", shownName);
            // Index 4 is the fourth laboratory antibiotic, because s_labDrugs is read from 1.
            // After two round trips it keeps its name, and the edited potency 20 has replaced the
            // 15 it was created with.
            Assert.Equal("Local drug", Globals.s_labDrugs[4].DrugName);
            Assert.Equal("20", Globals.s_labDrugs[4].DiskPotency);
            // The edit leaves ampicillin at position 2.
            Assert.Equal("Ampicillin", Globals.s_labDrugs[2].DrugName);
            // After both edits and two saves the breakpoint reference is CLSI.
            Assert.Equal("CLSI", Globals.Laboratory.BreakpointReference);
        }

        // Move down with every antibiotic of the local list selected: nothing can move, so the order stays
        [Fact]
        public void MovingDownWithEveryAntibioticSelectedKeepsTheOrder()
        {
            // Three antibiotics, so a move down would have both room and neighbours if any item
            // were left unselected.
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)", "Oxacillin (1)");
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                var list = Find<System.Windows.Forms.ListBox>(form, "lstLocalAbxList");
                // Every item is selected, the last one included, so no selected item has an
                // unselected item below it to swap with.
                for (int i = 0; i < list.Items.Count; i++)
                    list.SetSelected(i, true);
                // With nothing able to move, the handler must leave the order alone rather than
                // shift some items and not others.
                Handler(form, "MoveDownButton_Click");
                Handler(form, "OkButton_Click");
            }
            modConfigurationRoutines.DefineAntibioticFields();
            SaveAndReopen();
            // Exactly the order in which AddAntibiotics added them.
            Assert.Equal(new[] { "CIP_ND5", "AMP_ND10", "OXA_ND1" }, Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete));
        }

        [Fact]
        public void Panels()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)", "Oxacillin (1)");
            // The form works on the four panel arrays passed in; RetrieveFormOptions writes them
            // back by ref, so Globals change only at that call.
            using (var form = new AntibioticPanels(Globals.s_drugPanels, Globals.s_drugPanelsSelective, Globals.s_expertRulesAbxPanels, Globals.s_expertRulesAbxReporting))
            {
                form.Show();
                // The table behind the grid is edited directly, which skips the grid's cell
                // editing.
                var table = (System.Data.DataTable)Find<System.Windows.Forms.DataGridView>(form, "PanelGrid").DataSource;
                // Row 2 is ticked before row 0, yet the saved panel gives ciprofloxacin position 1
                // and oxacillin position 2. Positions follow the drug order, not the order of the
                // ticks.
                table.Rows[2]["IN_PANEL"] = true;
                table.Rows[0]["IN_PANEL"] = true;
                // Conditional reporting of the first panel: oxacillin second-line, printed when resistant
                WhenShown<PanelConditionalAntibioticReporting>(dialog =>
                {
                    var grid = Find<System.Windows.Forms.DataGridView>(dialog, "ConditionalPanelReportingGrid");
                    // Column 4 of grid row 1 is the second-line mark of the second antibiotic in
                    // the panel.
                    grid[4, 1].Value = true;
                    Find<System.Windows.Forms.CheckBox>(dialog, "chkPrintIfResistant").CheckState = System.Windows.Forms.CheckState.Checked;
                    Handler(dialog, "OKButton_Click");
                });
                Handler(form, "ConditionalReportingButton_Click");
                // Must run inside the using block, while the form still holds its edits; otherwise
                // the globals keep their old values.
                form.RetrieveFormOptions(ref Globals.s_drugPanels, ref Globals.s_drugPanelsSelective, ref Globals.s_expertRulesAbxPanels, ref Globals.s_expertRulesAbxReporting);
            }
            SaveAndReopen();
            // s_drugPanels[panel, drug] is the drug's position in the panel, with 0 meaning not in
            // it. For drugs 1 to 3 this gives ciprofloxacin 1, ampicillin 0 and oxacillin 2.
            Assert.Equal(new[] { 1, 0, 2 }, Enumerable.Range(1, 3).Select(k => Globals.s_drugPanels[1, k]));
            // an empty Streptococcus panel takes the Staphylococcus one; Gram negative stays empty
            Assert.Equal(new[] { 1, 0, 2 }, Enumerable.Range(1, 3).Select(k => Globals.s_drugPanels[2, k]));
            // Panel index 7 has no antibiotic for any of the three drugs.
            Assert.Equal(new[] { 0, 0, 0 }, Enumerable.Range(1, 3).Select(k => Globals.s_drugPanels[7, k]));
            // Only drug 3, oxacillin, carries the selective mark from the conditional reporting
            // dialog.
            Assert.Equal(new[] { 0, 0, 1 }, Enumerable.Range(1, 3).Select(k => Globals.s_drugPanelsSelective[1, k]));
            // Index 1 is the first panel, whose print-if-resistant box was ticked.
            Assert.True(Globals.s_expertRulesAbxPanels[1].PrintSecondLineIfResistant);
        }

        [Fact]
        public void DataFields()
        {
            NewLaboratory();
            // The field array is read from 1, so these are the first two fields before the move.
            string first = Globals.s_labDataFields[1].dbName, second = Globals.s_labDataFields[2].dbName;
            using (var form = new DataFieldConfiguration())
            {
                form.Show();
                var list = Find<System.Windows.Forms.ListBox>(form, "lstLocalDataFields");
                // List index i shows field i + 1, so index 1 is the second field, and moving it up
                // swaps fields 1 and 2, as the assertions after the reopen show.
                list.SelectedIndex = 1;
                Handler(form, "cmdMoveUp_Click");
                // FindIndex gives the field's 1-based position in the array; subtracting 1 turns
                // it into the list index.
                list.SelectedIndex = Array.FindIndex(Globals.s_labDataFields, f => f.dbName == "PATIENT_ID") - 1;
                Find<System.Windows.Forms.TextBox>(form, "txtFieldLength").Text = "17";
                // The typed length takes effect through the Leave handler, called here as leaving
                // the box would call it.
                Handler(form, "txtFieldLength_Leave");
                // Modify list: the last name field taken out, the diagnosis field of the field list added
                WhenShown<frmConfigFieldsAdd>(dialog =>
                {
                    var fields = Find<System.Windows.Forms.CheckedListBox>(dialog, "lstFields");
                    for (int i = 0; i < fields.Items.Count; i++)
                    {
                        if (fields.Items[i].ToString().EndsWith("(LAST_NAME)")) fields.SetItemChecked(i, false);
                        if (fields.Items[i].ToString().EndsWith("(DIAGNOSIS)")) fields.SetItemChecked(i, true);
                    }
                    Handler(dialog, "cmdOK_Click");
                });
                // Opens frmConfigFieldsAdd as a modal dialog, which the WhenShown set up above
                // answers.
                Handler(form, "cmdModifyList_Click");
                // One field out and one in: the list still shows exactly the non-antibiotic fields
                // the globals count.
                Assert.Equal(Globals.s_numLabDataFieldsWithoutAbx, list.Items.Count);
                Handler(form, "cmdClose_Click");
            }
            SaveAndReopen();
            Assert.Equal(second, Globals.s_labDataFields[1].dbName);
            Assert.Equal(first, Globals.s_labDataFields[2].dbName);
            Assert.Equal(17, Globals.s_labDataFields.First(f => f.dbName == "PATIENT_ID").dbLength);
            // Take(n + 1) covers index 0 and the n data fields; the added DIAGNOSIS comes last,
            // after the fields already configured.
            var names = Globals.s_labDataFields.Take(Globals.s_numLabDataFieldsWithoutAbx + 1).Select(f => f.dbName).ToList();
            Assert.Equal("DIAGNOSIS", names.Last());
            Assert.DoesNotContain("LAST_NAME", names);
            // the clinical report no longer shows the field taken out
            Assert.DoesNotContain(Globals.s_clinicalReportFormat.DataFieldsClinical1.Skip(1), k => Globals.s_labDataFields[k].dbName == "LAST_NAME");
            // The saved file names FIRST_NAME for the clinical report's top-left position.
            Assert.Contains("Data Fields Top Left = FIRST_NAME", File.ReadAllLines(_dir + "LABESP.H1"));
        }

        [Fact]
        public void Locations()
        {
            NewLaboratory();
            using (var form = new LocationEditor())
            {
                form.Show();
                // typed into the grid's new row and the department picked from the list while the code cell is current,
                // as a user does (a grid bound to a table ended the program under Mono, and the picked value was lost)
                var grid = Find<System.Windows.Forms.DataGridView>(form, "LocationDataGrid");
                // A name and a code typed into the grid's new row.
                TypeInNewRow(grid, "Ward 7", "w7");
                var departments = Find<System.Windows.Forms.ListBox>(form, "DepartmentDescriptors");
                // Items are "code\tdescription", so the "med\t" prefix matches the code med
                // exactly and not a longer code that starts with med. Without a match FindIndex
                // gives -1, which clears the selection.
                departments.SelectedIndex = departments.Items.Cast<string>().ToList().FindIndex(i => i.StartsWith("med\t"));
                // The current cell moves off the row that was typed into.
                grid.CurrentCell = grid.Rows[0].Cells[0];
                // A row with a blank name; it is not saved, because the locations then number 2,
                // slot 0 plus Ward 7.
                grid.Rows.Add(" ", "", "", "", "");
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            // reopened, the editor shows the saved location, and OK keeps it
            using (var form = new LocationEditor())
            {
                form.Show();
                // The reopened editor shows the saved location in its first grid row.
                Assert.Equal("Ward 7", Find<System.Windows.Forms.DataGridView>(form, "LocationDataGrid").Rows[0].Cells[0].Value);
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            // Two entries, slot 0 and Ward 7, so neither the blank row nor the second OK added a
            // location.
            Assert.Equal(2, Globals.s_locations.Length);
            Assert.Equal("w7", Globals.s_locations[1].LocationCode);
            Assert.Equal("med", Globals.s_locations[1].PatientDepartment);
        }

        // Runs the action on the first dialog of type T that opens (a modal dialog runs its own message loop).
        private static void WhenShown<T>(Action<T> action) where T : System.Windows.Forms.Form
        {
            // A WinForms timer ticks on the UI thread, so its ticks also run inside the message
            // loop of a modal dialog that is blocking the test.
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            // The first tick that finds the dialog visible only sets this flag, so the action runs
            // on a later tick, at least 100 ms afterwards.
            bool seen = false;
            timer.Tick += (s, e) =>
            {
                // Takes the first open form of type T; the timer keeps ticking until one is open.
                var form = System.Windows.Forms.Application.OpenForms.OfType<T>().FirstOrDefault();
                // Not open yet, or not yet visible: wait for the next tick.
                if (form == null || !form.Visible) return;
                // once more through the message loop, so the dialog has finished loading
                if (!seen) { seen = true; return; }
                // Stopped before the action, which can pump messages while it closes the dialog,
                // so the action runs only once.
                timer.Stop();
                action(form);
            };
            timer.Start();
        }

        [Fact]
        public void AlertRules()
        {
            NewLaboratory();
            // ModifyLaboratory.cmdExpertRules_Click
            modConfigurationRoutines.ReadPredefinedExpertRules();
            string ruleSource, ruleDescription;
            using (var form = new AlertEditor())
            {
                // LoadForm fills the editor before Show, in the order the program uses.
                form.LoadForm();
                form.Show();
                // Combined rule 1 is grid row 0, the one clicked below; its source and short
                // description are kept to find it again after the reopen.
                ruleSource = Globals.s_expertRulesAlertCombined[1].RuleSource;
                ruleDescription = Globals.s_expertRulesAlertCombined[1].RuleDescriptionShort;
                var grid = Find<System.Windows.Forms.DataGridView>(form, "AlertDataGrid");
                grid.CurrentCell = grid.Rows[0].Cells[1];
                // Invoked with a DataGridViewCellEventArgs for column 1 and row 0, which the
                // generic Handler cannot pass, so that the rule's details load into the editor's
                // fields.
                form.GetType().GetMethod("DataGridView1_CellClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(form, new object[] { grid, new System.Windows.Forms.DataGridViewCellEventArgs(1, 0) });
                // a click on the box sets its CheckState
                Find<System.Windows.Forms.CheckBox>(form, "ChkActiveRule").CheckState = System.Windows.Forms.CheckState.Unchecked;
                // a new rule given up in its dialog adds nothing
                WhenShown<DefineExpertRule>(dialog => Handler(dialog, "cmdCancel_Click"));
                Handler(form, "NewRuleButton_Click");
                // Still exactly one entry after the cancelled dialog, so giving up a new rule
                // appends nothing.
                Assert.Single(Globals.s_expertRulesUserDefined);
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            // Read again after the reopen so that the disabled list from the file applies to the
            // predefined rules.
            modConfigurationRoutines.ReadPredefinedExpertRules();
            Assert.Contains(ruleDescription, Globals.s_disabledPredefinedExpertRulesDescriptionShort);
            // Skip(1) passes over slot 0 of the combined list.
            Assert.False(Globals.s_expertRulesAlertCombined.Skip(1).First(r => r.RuleDescriptionShort == ruleDescription).RuleEnabled);

            // the CALNEVIO rule set given up (Select predefined rules): no predefined rule is left
            using (var form = new AlertEditor())
            {
                form.LoadForm();
                form.Show();
                WhenShown<ExpertRuleSetSelectionForm>(dialog =>
                {
                    // The first selected rule set is moved out of the local list.
                    Find<System.Windows.Forms.ListBox>(dialog, "lstLocalAlertRules").SelectedIndex = 0;
                    Handler(dialog, "cmdMoveLeft_Click");
                    // PerformClick raises the button's Click, so the dialog closes the way a mouse
                    // click closes it.
                    Find<System.Windows.Forms.Button>(dialog, "cmdOK").PerformClick();
                });
                Handler(form, "SelectPredefinedRulesButton_Click");
                // One entry is left, slot 0, so no predefined rule remains.
                Assert.Single(Globals.s_expertRulesAlertCombined);
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            // The saved file records that no rule set is in use.
            Assert.Contains("Expert rule sets = None", File.ReadAllLines(_dir + "LABESP.H1"));
            modConfigurationRoutines.ReadPredefinedExpertRules();
            Assert.Single(Globals.s_expertRulesPreDefined);
        }

        [Fact]
        public void SaveFromTheConfigurationWindowAndReadBack()
        {
            // No NewLaboratory here: the window itself supplies the country, name and code.
            modConfigurationRoutines.CreateNewLabDefault();
            using (var form = new ModifyLaboratory())
            {
                form.Show();
                form.CountryCodeTextbox.Text = "ARG";
                // Typed with spaces around it; after the save and the read it is "Centro Norte".
                form.LaboratoryNameTextbox.Text = " Centro Norte ";
                form.LaboratoryCodeTextbox.Text = "CN2";
                Find<System.Windows.Forms.CheckBox>(form, "AnimalCheckbox").Checked = true;
                // The save handler also closes the window, which the next line checks through
                // IsDisposed.
                Handler(form, "cmdSave_Click");
                Assert.True(form.IsDisposed);
            }
            // The file is named LAB, then the country, a dot and the code.
            Assert.True(File.Exists(_dir + "LABARG.CN2"));
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.ConfigurationFile = "LABARG.CN2";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Assert.Equal("Centro Norte", Globals.Laboratory.LaboratoryName);
            Assert.Equal("ARG", Globals.Laboratory.CountryCode);
            Assert.Equal("CN2", Globals.Laboratory.LaboratoryCode);
            // Human stays on, animal is added from the box, and food stays off.
            Assert.True(Globals.Laboratory.HumanLab && Globals.Laboratory.AnimalLab && !Globals.Laboratory.FoodLab);
            Assert.False(Globals.s_errorEncounteredDuringAnalysis);

            // Modify laboratory: an antibiotic added through the window's button, then the window closed and saved at its question
            using (var form = new ModifyLaboratory())
            {
                form.Show();
                // Armed before the button's handler, which opens the antibiotic editor as a modal
                // dialog.
                WhenShown<AntibioticConfigurationForm>(editor =>
                {
                    var grid = Find<System.Windows.Forms.DataGridView>(editor, "SearchableDataGridView");
                    grid.CurrentCell = grid.Rows.Cast<System.Windows.Forms.DataGridViewRow>().First(r => (string)r.Cells[1].Value == "Cefoxitin (30)").Cells[1];
                    Handler(editor, "MoveRightButton_Click");
                    Handler(editor, "OkButton_Click");
                });
                Handler(form, "AntibioticsButton_Click");
                // Armed before Close, to answer the window's save question with Yes.
                AnswerMessageBoxes(System.Windows.Forms.DialogResult.Yes);
                form.Close();
                Assert.True(form.IsDisposed);
            }
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.ConfigurationFile = "LABARG.CN2";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            // The first save held no antibiotics, so FOX_ND30 reached the file only through the
            // Yes to the closing question.
            Assert.Equal(new[] { "FOX_ND30" }, Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete));
            Assert.Equal("Centro Norte", Globals.Laboratory.LaboratoryName);
        }

        [Fact]
        public void SpeciesSpecificBreakpoints()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)");
            // one disk breakpoint of the laboratory (R <= 14, S >= 21) for E. coli and ampicillin
            Globals.s_configFileSpeciesSpecificBreakpoints = new SpecialBreakpoint[2];
            Globals.s_configFileSpeciesSpecificBreakpoints[1] = new SpecialBreakpoint
            {
                OrganismCode = "eco", DrugNumber = 2, DrugCodeComplete = Globals.s_labDrugs[2].DrugCodeComplete,
                LowSpecial = 15, HighSpecial = 20, BreakpointType = "Human"
            };
            SaveAndReopen();
            // Still slot 0 plus one entry after the round trip.
            Assert.Equal(2, Globals.s_configFileSpeciesSpecificBreakpoints.Length);
            using (var form = new OrganismSpecificBreakpoints(TorroTec.Drug.TestCodes.Disk))
            {
                form.Show();
                // A non-public property read by reflection; the assertions and edits go to this
                // table and not to the grid's cells.
                var table = (System.Data.DataTable)typeof(OrganismSpecificBreakpoints).GetProperty("SpeciesSpecificData", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Assert.Equal("14", table.Rows[0]["R"]);
                Assert.Equal("21", table.Rows[0]["S"]);
                // R lowered from 14 to 12, which is saved as LowSpecial 13 (12 + 1), while
                // HighSpecial stays 20.
                table.Rows[0]["R"] = "12";
                // Add: K. pneumoniae and ciprofloxacin chosen in the dialog, then the breakpoints typed into the new row
                WhenShown<frmAbxBreakpointsSpeciesAdd>(dialog =>
                {
                    var organisms = Find<System.Windows.Forms.ListBox>(dialog, "lstOrganismList");
                    // The "kpn\t" prefix matches the organism code exactly, as with the
                    // departments in Locations.
                    organisms.SelectedIndex = organisms.Items.Cast<object>().ToList().FindIndex(i => i.ToString().StartsWith("kpn\t"));
                    // Local antibiotic 0 is ciprofloxacin, the laboratory's drug 1.
                    Find<System.Windows.Forms.ListBox>(dialog, "lstLocalAntibioticList").SelectedIndex = 0;
                    Handler(dialog, "cmdOK_Click");
                });
                Handler(form, "AddButton_Click");
                var grid = Find<System.Windows.Forms.DataGridView>(form, "DisplayGrid");
                // Ends any edit the grid has open, so that the direct writes to the new row's
                // table are not overwritten by the grid.
                grid.EndEdit();
                // Row 1 is the row the Add button created. R 18 and S 25 are saved as LowSpecial
                // 19 and HighSpecial 24.
                table.Rows[1]["R"] = "18";
                table.Rows[1]["S"] = "25";
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            var breakpoint = Globals.s_configFileSpeciesSpecificBreakpoints[1];
            Assert.Equal("eco", breakpoint.OrganismCode);
            Assert.Equal(2, breakpoint.DrugNumber);
            Assert.Equal(13f, breakpoint.LowSpecial);
            Assert.Equal(20f, breakpoint.HighSpecial);
            breakpoint = Globals.s_configFileSpeciesSpecificBreakpoints[2];
            Assert.Equal("kpn", breakpoint.OrganismCode);
            Assert.Equal(1, breakpoint.DrugNumber);
            Assert.Equal(19f, breakpoint.LowSpecial);
            Assert.Equal(24f, breakpoint.HighSpecial);
        }

        [Fact]
        public void EngineExpertRules()
        {
            NewLaboratory();
            SaveAndReopen();
            // The engine rules a new laboratory has after one save and read.
            Assert.Equal(new[] { "MRS", "BLNAR-HFLU", "ICR" }, Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules);
            // Expert rules button of the antibiotics screen, answered with OK
            WhenShown<ExpertRulesConfiguration>(dialog =>
            {
                var rules = Find<System.Windows.Forms.CheckedListBox>(dialog, "ExpertRulesList");
                // Item 0 is unticked and item 1 ticked; after the save, ESBL-CONFIRMED stands
                // where MRS stood.
                rules.SetItemChecked(0, false);
                rules.SetItemChecked(1, true);
                Find<System.Windows.Forms.CheckBox>(dialog, "IntrinsicResistanceCheckBox").Checked = false;
                // PerformClick raises the OK button's Click, as a user's click would.
                Find<System.Windows.Forms.Button>(dialog, "OKButton").PerformClick();
            });
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                // The antibiotics form is closed without OK, yet the dialog's settings are saved,
                // so OK in the rules dialog alone takes them.
                Handler(form, "ExpertRulesButton_Click");
            }
            SaveAndReopen();
            Assert.Equal(new[] { "ESBL-CONFIRMED", "BLNAR-HFLU", "ICR" }, Globals.Laboratory.AMR_EngineConfig.EnabledExpertInterpretationRules);
            Assert.False(Globals.Laboratory.AMR_EngineConfig.UseIntrinsicResistanceRules);
        }

        // Types a row into the grid's new row, as a user does
        private static void TypeInNewRow(System.Windows.Forms.DataGridView grid, string text, string code)
        {
            // NewRowIndex is the grid's empty last row, which only becomes a real row once it is
            // edited.
            grid.CurrentCell = grid.Rows[grid.NewRowIndex].Cells[0];
            // BeginEdit(true) opens the cell's editing control, and EditingControl is null until
            // it does.
            grid.BeginEdit(true);
            grid.EditingControl.Text = text;
            // The row is read from CurrentCell so that the same row is used once the edit has made
            // it a real row; moving the current cell commits the text.
            grid.CurrentCell = grid.Rows[grid.CurrentCell.RowIndex].Cells[1];
            grid.BeginEdit(true);
            grid.EditingControl.Text = code;
            // EndEdit commits the code; without it the value would stay in the editing control.
            grid.EndEdit();
        }

        [Fact]
        public void CodeListOfADataField()
        {
            NewLaboratory();
            // The 1-based position of WARD, passed by ref to the code screen.
            int field = Array.FindIndex(Globals.s_labDataFields, f => f.dbName == "WARD");
            // DataFieldConfiguration.cmdDataCodes_Click for the ward field: a table of codes, the blank row left out
            using (var form = new frmConfigFieldsCodes())
            {
                form.LoadFormDataFieldCodes(ref field);
                form.Show();
                // Codes are taken from the table shown on the screen.
                form.UseCodesFromTheTableOption.Checked = true;
                TypeInNewRow(form.CodeGridView, "Ward seven", "w7");
                // A blank row between the two codes; the saved list skips it.
                form.CodeGridView.Rows.Add("", "");
                TypeInNewRow(form.CodeGridView, "Emergency room", "er");
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            Assert.Contains("w7,Ward seven", File.ReadAllLines(_dir + "LABESP.H1"));
            Assert.Equal("TABLE", Globals.s_labDataFields[field].CodeList.DictListType);
            // reopened, the screen shows every code (under Mono a bound grid showed the first alone), and OK keeps them with the one added
            using (var form = new frmConfigFieldsCodes())
            {
                form.LoadFormDataFieldCodes(ref field);
                form.Show();
                Assert.True(form.UseCodesFromTheTableOption.Checked);
                // The null at the end is the grid's new row, so the reopened grid shows both saved
                // codes and nothing else.
                Assert.Equal(new[] { "w7", "er", null }, form.CodeGridView.Rows.Cast<System.Windows.Forms.DataGridViewRow>().Select(r => (string)r.Cells[1].Value));
                TypeInNewRow(form.CodeGridView, "Intensive care", "ic");
                Handler(form, "OkButton_Click");
            }
            SaveAndReopen();
            // SkipWhile finds the WARD code list header and Skip(2) passes over it and the line
            // after it; the codes follow until the blank line, in the order typed, with the blank
            // row left out.
            Assert.Equal(new[] { "w7,Ward seven", "er,Emergency room", "ic,Intensive care" },
                File.ReadAllLines(_dir + "LABESP.H1").SkipWhile(l => l != "[Code list: WARD]").Skip(2).TakeWhile(l => l != ""));
        }

        [Fact]
        public void ResistanceProfile()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)", "Oxacillin (1)");
            // ProfileConfiguration.cmdEdit_Click on the first profile, answered with OK
            int profile = 1;
            // The drug table is cloned so the form works on a copy, and only RetrieveFormOptions
            // writes it back.
            using (var form = new EditAntibioticProfile(Globals.s_profileNames[profile], Globals.s_labDrugs.ToArray(), profile, (int[,])Globals.s_profileDrugs.Clone(),
                       Globals.s_numProfileDrugsPrimary[profile], Globals.s_numProfileDrugsTotal[profile] - Globals.s_numProfileDrugsPrimary[profile]))
            {
                form.Show();
                var all = Find<System.Windows.Forms.ListBox>(form, "AllAntibioticsList");
                // AllAntibioticsList index i is laboratory drug i + 1, so oxacillin (drug 3) and
                // then ciprofloxacin (drug 1) become primary, and ampicillin (drug 2)
                // supplementary.
                all.SelectedIndex = 2;
                Handler(form, "PrimaryProfileAdd");
                all.SelectedIndex = 0;
                Handler(form, "PrimaryProfileAdd");
                all.SelectedIndex = 1;
                Handler(form, "SupplementaryProfileAdd");
                // Must run before the form is disposed.
                form.RetrieveFormOptions(ref Globals.s_profileDrugs, ref Globals.s_numProfileDrugsPrimary[profile], ref Globals.s_numProfileDrugsTotal[profile]);
            }
            SaveAndReopen();
            // Drugs are kept in the order added, primary before supplementary: 3, 1, then 2.
            Assert.Equal(new[] { 3, 1, 2 }, Enumerable.Range(1, 3).Select(k => Globals.s_profileDrugs[profile, k]));
            // Two primary drugs and three in all, so one supplementary.
            Assert.Equal(2, Globals.s_numProfileDrugsPrimary[profile]);
            Assert.Equal(3, Globals.s_numProfileDrugsTotal[profile]);
        }

        // ProfileConfiguration.cmdDelete_Click on profile 21 of 23: the later profiles move up with their drugs, the last slot is freed
        [Fact]
        public void DeletedProfileTakesItsDrugsAlong()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)");
            // Profiles 21 to 23 each get one drug: 1, 2 and 1, so a move can be told apart from a
            // copy.
            for (int p = 21; p <= 23; p++)
            {
                Globals.s_profileNames[p] = "Profile " + p;
                Globals.s_numProfileDrugsPrimary[p] = Globals.s_numProfileDrugsTotal[p] = 1;
                Globals.s_profileDrugs[p, 1] = p == 22 ? 2 : 1;
            }
            // An instance made without running its constructor, so no controls exist, and
            // DeleteProfile has to work on the globals alone.
            var form = (ProfileConfiguration)System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(ProfileConfiguration));
            typeof(ProfileConfiguration).GetMethod("DeleteProfile", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { 21 });
            // Profile 22 and its drug 2 moved up into slot 21.
            Assert.Equal("Profile 22", Globals.s_profileNames[21]);
            Assert.Equal(2, Globals.s_profileDrugs[21, 1]);
            // Slot 22 now holds profile 23's drug 1.
            Assert.Equal(1, Globals.s_profileDrugs[22, 1]);
            // The name moved up is not left behind in its old slot.
            Assert.Equal(1, Globals.s_profileNames.Count(n => n == "Profile 23"));
            // The last slot is emptied.
            Assert.Equal(string.Empty, Globals.s_profileNames.Last());
        }

        // ProfileConfigurationForm: the selected profiles applied (ProfileExporter.UpdateCurrentInstance); a profile whose
        // selected codes are none of the laboratory's antibiotics is left with no antibiotic
        [Fact]
        public void AppliedProfileWithNoLaboratoryAntibioticIsLeftEmpty()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)");
            // IndexOf gives -1 if no profile has this name, and the writes below would then throw.
            int profile = Array.IndexOf(Globals.s_profileNames, "Gram negative");
            // A drug is set beforehand so that the assertions show it is cleared, not merely
            // absent.
            Globals.s_profileDrugs[profile, 1] = 1;
            var selected = new System.Data.DataTable();
            selected.Columns.Add(TorroTec.ProfileExporter.GroupSchema.Profile);
            selected.Columns.Add(TorroTec.ProfileExporter.GroupSchema.SelectedAbx);
            selected.Columns.Add(TorroTec.ProfileExporter.GroupSchema.Include, typeof(bool));
            // Neither of these codes belongs to the laboratory, whose only antibiotic is CIP_ND5.
            selected.Rows.Add("Gram negative", "AMK_ND30,GEN_ND10", true);
            TorroTec.ProfileExporter.UpdateCurrentInstance(selected, Globals.s_profileNames, 20, Globals.s_labDrugs,
                ref Globals.s_profileDrugs, ref Globals.s_numProfileDrugsPrimary, ref Globals.s_numProfileDrugsTotal);
            // No laboratory antibiotic matches, so the first slot holds 0 and no primary drug is
            // counted.
            Assert.Equal(0, Globals.s_profileDrugs[profile, 1]);
            Assert.Equal(0, Globals.s_numProfileDrugsPrimary[profile]);
        }

        // ModifyLaboratory: tabbing out of the laboratory name and code boxes keeps the institutions configured
        [Fact]
        public void LeavingTheLaboratoryNameAndCodeKeepsTheInstitutions()
        {
            NewLaboratory();
            // Slot 0 holds an empty CodeText, and the three institutions follow from index 1.
            Globals.s_institutions = new[] { new TorroTec.CodeText(), new TorroTec.CodeText("h1", "Hospital Uno"), new TorroTec.CodeText("cs", "Clinica Sur"), new TorroTec.CodeText("oth", "Other") };
            using (var form = new ModifyLaboratory())
            {
                form.Show();
                // Both handlers run with the name and code unchanged.
                Handler(form, "txtLaboratoryName_Leave");
                Handler(form, "txtLaboratoryCode_Leave");
            }
            // The three institutions are still there, in their order.
            Assert.Equal(new[] { "h1", "cs", "oth" }, Globals.s_institutions.Skip(1).Select(i => i.Code));
        }

        // ModifyLaboratory: a new laboratory code taken as a new configuration file, then the window closed
        // without saving, leaves the laboratory as its own file has it
        [Fact]
        public void ClosingWithoutSavingAfterANewCodeKeepsTheOriginalLaboratory()
        {
            NewLaboratory();
            // Saved and reopened, so LABESP.H1 exists and the globals match it before the window
            // changes anything.
            modConfigurationRoutines.SaveConfigurationFile();
            Reopen();
            using (var form = new ModifyLaboratory())
            {
                form.Show();
                form.LaboratoryCodeTextbox.Text = "H2";
                // Armed just before the Leave handler that asks this question; it stops after one
                // answer.
                AnswerMessageBoxes(System.Windows.Forms.DialogResult.OK); // create a new configuration file?
                Handler(form, "txtLaboratoryCode_Leave");
                // A second timer, armed before Close, for the save question.
                AnswerMessageBoxes(System.Windows.Forms.DialogResult.No); // save the changes?
                form.Close();
                Assert.True(form.IsDisposed);
            }
            // Answering No left no H2 file behind.
            Assert.False(File.Exists(_dir + "LABESP.H2"));
            // The globals are back to the H1 laboratory as its file holds it.
            Assert.Equal("LABESP.H1", Globals.Laboratory.ConfigurationFile);
            Assert.Equal("H1", Globals.Laboratory.LaboratoryCode);
            Assert.Equal("Hospital Uno", Globals.Laboratory.LaboratoryName);
        }

        // ModifyLaboratory: a laboratory code changed to that of another laboratory, whose configuration file is in
        // the configuration folder (here not the program's own folder), asks whether to replace that file, and No
        // puts the code back and keeps the file
        [Fact]
        public void CodeOfAnotherLaboratoryAsksToReplaceItsFileInTheConfigurationFolder()
        {
            NewLaboratory();
            // A laboratory H2 named Hospital Dos is saved first, so that its file is already in
            // the configuration folder.
            Globals.Laboratory.LaboratoryCode = "H2";
            Globals.Laboratory.LaboratoryName = "Hospital Dos";
            modConfigurationRoutines.SaveConfigurationFile();
            // Then H1 is made, saved and reopened as the laboratory the window edits.
            NewLaboratory();
            modConfigurationRoutines.SaveConfigurationFile();
            Reopen();
            // the first question is answered No where it asks yes or no (replace the file?), else Cancel
            string answer = null;
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                // Message boxes are matched by the type name MessageBoxForm, the same as in
                // AnswerMessageBoxes.
                var box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>()
                    .FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                var buttons = box?.Controls.OfType<System.Windows.Forms.Button>().ToList();
                // Replace drops the mnemonic ampersand. No is preferred, so the yes-or-no replace
                // question gets No and any other box gets Cancel.
                var button = buttons?.FirstOrDefault(b => b.Text.Replace("&", "") == "No") ?? buttons?.FirstOrDefault(b => b.Text.Replace("&", "") == "Cancel");
                // A box with neither button is left alone and tried again on the next tick.
                if (button == null) return;
                timer.Stop();
                // Kept so the test can check which question was answered.
                answer = button.Text.Replace("&", "");
                button.PerformClick();
            };
            using (var form = new ModifyLaboratory())
            {
                form.Show();
                form.LaboratoryCodeTextbox.Text = "H2";
                timer.Start();
                Handler(form, "txtLaboratoryCode_Leave");
                Assert.Equal("No", answer);
                // The No puts the code back to H1.
                Assert.Equal("H1", form.LaboratoryCodeTextbox.Text);
                AnswerMessageBoxes(System.Windows.Forms.DialogResult.No); // save the changes?
                form.Close();
            }
            Globals.Laboratory.ConfigurationFile = "LABESP.H2";
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            // H2's file still holds its own laboratory.
            Assert.Equal("Hospital Dos", Globals.Laboratory.LaboratoryName);
        }

        [Fact]
        public void InstitutionsAndDepartments()
        {
            NewLaboratory();
            // LocationEditor.EditInstitutionsButton_Click and EditDepartments_Click, answered with OK
            foreach (var mode in new[] { DepartmentAndInstitutionEditor.EditorModes.Institution, DepartmentAndInstitutionEditor.EditorModes.Department })
                using (var editor = new DepartmentAndInstitutionEditor(mode))
                {
                    editor.Show();
                    // typed into the grid's new row, as a user does (a grid bound to a table added a blank row under Mono)
                    var grid = Find<System.Windows.Forms.DataGridView>(editor, "PrimaryDataGrid");
                    // The count before typing includes the grid's new row.
                    int rows = grid.Rows.Count;
                    TypeInNewRow(grid, "Clinica Sur", "CS");
                    // Typing adds exactly one row.
                    Assert.Equal(rows + 1, grid.Rows.Count);
                    // RetrieveFormOptions returns the new list, which is assigned to the global
                    // that matches the editor mode.
                    if (mode == DepartmentAndInstitutionEditor.EditorModes.Institution)
                        Globals.s_institutions = editor.RetrieveFormOptions();
                    else
                        Globals.s_departments = editor.RetrieveFormOptions();
                }
            // The number of departments before the round trip, including the one just added.
            int departments = Globals.s_departments.Length;
            SaveAndReopen();
            // Only CS is among the institutions, so a new laboratory has none of its own.
            Assert.Equal(new[] { "CS" }, Globals.s_institutions.Skip(1).Select(i => i.Code));
            Assert.Equal("Clinica Sur", Globals.s_institutions[1].Text);
            Assert.Equal(departments, Globals.s_departments.Length);
            // The added department comes back last, and the count stays the same.
            Assert.Equal("CS", Globals.s_departments.Last().Code);
        }

        // Answers the message boxes that open, in turn, with the given buttons.
        private static void AnswerMessageBoxes(params System.Windows.Forms.DialogResult[] answers)
        {
            // The index of the next answer to give.
            int next = 0;
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>()
                    .FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                // The button's text, without its ampersand, is compared with the DialogResult's
                // name, so this works only where the caption reads OK, Yes, No or Cancel exactly.
                var button = box?.Controls.OfType<System.Windows.Forms.Button>().FirstOrDefault(b => b.Text.Replace("&", "") == answers[next].ToString());
                if (button == null) return;
                button.PerformClick();
                // Stops once the last answer has been clicked.
                if (++next == answers.Length) timer.Stop();
            };
            timer.Start();
        }

        // File > Create a laboratory from a data file (CALNEVIO_MainForm.CreateNewLabSpecial): a text field that is not a
        // standard field is kept with the codes found in the file
        [Fact]
        public void LaboratoryFromADataFile()
        {
            string data = _dir + "data.sqlite";
            using (var connection = new System.Data.SQLite.SQLiteConnection($"Data Source={data}"))
            {
                connection.Open();
                // X_FARM is not a standard field; its values FA and FB are the codes that must end
                // up in the laboratory.
                new System.Data.SQLite.SQLiteCommand("CREATE TABLE Isolates (COUNTRY_A TEXT, LABORATORY TEXT, SPEC_DATE DATE, ORGANISM TEXT, X_FARM TEXT, AMP_ND10 TEXT);" +
                    "INSERT INTO Isolates VALUES ('ESP','H1','2024-03-01','eco','FA','12'), ('ESP','H1','2024-03-05','kpn','FB','6');", connection).ExecuteNonQuery();
            }
            modConfigurationRoutines.CreateNewLabDefault(false, true);
            Globals.Laboratory.CountryCode = "ESP";
            Globals.Laboratory.LaboratoryCode = "H1";
            Globals.Laboratory.LaboratoryName = "Hospital Uno";
            // The file list is read from 1, so slot 0 is null.
            Assert.True(CreateLaboratoryFromData.CreateNewLabFromData(new[] { null, new TorroTec.FileNameInfo(data) }));
            SaveAndReopen();
            Assert.Contains("X_FARM", LaboratoryFields());
            var lines = File.ReadAllLines(_dir + "LABESP.H1");
            // Each code found in the data is saved with an empty description.
            Assert.Equal(new[] { "FA,", "FB," }, lines.SkipWhile(l => l != "[Code list: X_FARM]").Skip(2).TakeWhile(l => l != ""));
        }

        [Fact]
        public void UpdateToEucast()
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)", "Ampicillin (10)", "Oxacillin (1)");
            // oxacillin is there under EUCAST already as well: the CLSI test is left as it is
            using (var form = new AntibioticConfigurationForm())
            {
                form.Show();
                var guidelines = Find<System.Windows.Forms.ComboBox>(form, "cmbAbxGuidelinesText");
                // The guideline is switched to EUCAST before oxacillin is added, so this oxacillin
                // is a EUCAST test beside the CLSI one.
                guidelines.SelectedIndex = guidelines.Items.Cast<object>().ToList().FindIndex(i => i.ToString().StartsWith("EUCAST"));
                var grid = Find<System.Windows.Forms.DataGridView>(form, "SearchableDataGridView");
                grid.CurrentCell = grid.Rows.Cast<System.Windows.Forms.DataGridViewRow>().First(r => (string)r.Cells[1].Value == "Oxacillin (1)").Cells[1];
                Handler(form, "MoveRightButton_Click");
                Handler(form, "OkButton_Click");
            }
            modConfigurationRoutines.DefineAntibioticFields();
            // Saved before the update, which works on the saved laboratory.
            modConfigurationRoutines.SaveConfigurationFile();
            // CALNEVIO_MainForm.UpdateLabEucastMenuItem_Click: update, save, no review
            string file = Globals.Laboratory.ConfigurationFile;
            AnswerMessageBoxes(System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.Yes, System.Windows.Forms.DialogResult.No);
            // Both arguments are passed by ref, so the routine can change them.
            modConfigurationRoutines.UpdateLabEUCAST(ref Globals.s_applicationConfigPath, ref file);
            SaveAndReopen();
            // Ciprofloxacin and ampicillin moved from CLSI to EUCAST codes, while oxacillin keeps
            // its CLSI test and its EUCAST one.
            Assert.Equal(new[] { "CIP_ED5", "AMP_ED10", "OXA_ND1", "OXA_ED1" }, Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete));
        }
    
        // CALNEVIO_MainForm.CreateNewLabSpecial as a programme item of the File menu runs it: the new laboratory's
        // description is answered, every other window and message box with its first button of OK/Yes or by closing;
        // returns the windows seen and the routine's result.
        private static System.Collections.Generic.List<string> ProgrammeLaboratory(string labType, bool update = false, Action<System.Windows.Forms.Form> answer = null)
        {
            // Window type names in the order they appeared, each run of repeats recorded once; the
            // routine's result is added last.
            var seen = new System.Collections.Generic.List<string>();
            // Forms already answered, so the description form is not handled again while its OK
            // handler is still running.
            var handled = new System.Collections.Generic.HashSet<System.Windows.Forms.Form>();
            // The main form is created but never shown; it is only the instance the private method
            // runs on.
            using (var main = new CALNEVIO_MainForm())
            using (var timer = new System.Windows.Forms.Timer { Interval = 150 })
            {
                timer.Tick += (s, e) =>
                {
                    // The newest visible window not yet handled, so a message box opened over a
                    // dialog is answered first.
                    var form = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().LastOrDefault(f => f.Visible && f != main && !handled.Contains(f));
                    if (form == null) return;
                    if (seen.LastOrDefault() != form.GetType().Name) seen.Add(form.GetType().Name);
                    if (form is CreateOrCopyExistingLaboratory create)
                    {
                        handled.Add(form);
                        var country = Find<System.Windows.Forms.ComboBox>(create, "CountryNameDropDownBox");
                        // Spain gives the country code ESP, so the file is LABESP.H1.
                        country.SelectedIndex = country.FindStringExact("Spain");
                        Find<System.Windows.Forms.TextBox>(create, "LaboratoryNameTextBox").Text = "Hospital Uno";
                        Find<System.Windows.Forms.TextBox>(create, "LaboratoryCodeTextBox").Text = "H1";
                        Find<System.Windows.Forms.CheckBox>(create, "HumanCheckbox").Checked = true;
                        Handler(create, "OkButton_Click");
                        return;
                    }
                    // The caller's answer runs first, so options are set before the same tick
                    // clicks OK.
                    answer?.Invoke(form);
                    // the review question after the save is answered No; elsewhere OK or Yes
                    var button = AllButtons(form).FirstOrDefault(b => new[] { "OK", form.GetType().Name == "MessageBoxForm" && seen.Count > 2 ? "No" : "Yes" }.Contains(b.Text.Replace("&", "").Trim()));
                    // Windows with no such button are closed.
                    if (button != null) button.PerformClick(); else form.Close();
                };
                timer.Start();
                // Blocks until the routine finishes, while the timer answers each window it opens.
                object rc = typeof(CALNEVIO_MainForm).GetMethod("CreateNewLabSpecial", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(main, new object[] { labType, update, false });
                // The result is appended last, so callers check seen.Last().
                seen.Add("rc=" + rc);
            }
            return seen;
        }

        /// <summary>
        /// Recurses through every nested container, because the buttons of some windows sit inside
        /// panels rather than on the form.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<System.Windows.Forms.Button> AllButtons(System.Windows.Forms.Control parent) =>
            parent.Controls.Cast<System.Windows.Forms.Control>().SelectMany(c => (c is System.Windows.Forms.Button b ? new[] { b } : new System.Windows.Forms.Button[0]).Concat(AllButtons(c)));

        // the programme routine's antibiotics, as saved by CreateNewLabSpecial, come back from the configuration file
        private static void ProgrammeLaboratoryReadBack(string labType, Action<System.Windows.Forms.Form> answer = null)
        {
            var seen = ProgrammeLaboratory(labType, false, answer);
            Assert.Equal("rc=True", seen.Last());
            // Captured before the reset below clears the globals.
            var set = Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete).ToArray();
            string file = Globals.Laboratory.ConfigurationFile;
            // the country chosen in the description
            Assert.Equal("LABESP.H1", file);
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.ConfigurationFile = file;
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            Assert.False(Globals.s_errorEncounteredDuringAnalysis);
            // NotEmpty, so that the comparison cannot pass with two empty lists.
            Assert.NotEmpty(set);
            Assert.Equal(set, Globals.s_labDrugs.Skip(1).Select(d => d.DrugCodeComplete));
        }

        /// <summary>
        /// These routines need no answers beyond OK or Yes and the laboratory description.
        /// </summary>
        [Fact]
        public void CaldaTixLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.CaldaTixLab);

        [Fact]
        public void CyretixLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.CYRETIX);
        [Fact]
        public void EarsVetLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.EARSVet);

        [Fact]
        public void TriCycleLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.WHO_GLASS_ESBL_TriCycle);

        [Fact]
        public void EgaspLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.GLASS_EGASP);

        [Fact]
        public void ElretiaLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.ElretiaLab);

        [Fact]
        public void EarsNetLaboratory() => ProgrammeLaboratoryReadBack(SpecialLabTypes.EARS_Net_CAESAR_Lab);

        // the minimal configuration: the core fields and the GLASS module's
        [Fact]
        public void GlassLaboratory()
        {
            // The GLASS list is ticked in the configuration dialog before the same tick clicks its
            // OK.
            ProgrammeLaboratoryReadBack(SpecialLabTypes.GLASS_AMR, form => { if (form is CALNEVIO.GLASS.Library.GlassConfigurationDialog glass) glass.GlassList.Checked = true; });
            Assert.True(Globals.Laboratory.GlassMode);
            Assert.All(new[] { "PATIENT_ID", "SPEC_DATE", "ORGANISM", "INF_ORIGIN" }, field => Assert.Contains(field, LaboratoryFields()));
        }

        // QUARIVAN: the data field modules of healthy and of diseased aquatic animals (OK stays off until one is
        // ticked), every panel offered, the guideline, the short field list
        private static void QuarivanModules(System.Windows.Forms.Form form)
        {
            // The index counts only the check boxes among the form's direct controls, so the
            // second and fourth boxes are ticked.
            if (form is CALNEVIO.QUARIVAN_AnimalHealth.QUARIVAN_DatafieldSelection)
                foreach (var box in form.Controls.OfType<System.Windows.Forms.CheckBox>().Where((b, i) => i == 1 || i == 3)) box.Checked = true;
        }

        [Fact]
        public void QuarivanLaboratory()
        {
            ProgrammeLaboratoryReadBack(SpecialLabTypes.QUARIVAN, QuarivanModules);
            // The description ticked human, yet the routine leaves only the animal kind.
            Assert.True(Globals.Laboratory.AnimalLab && !Globals.Laboratory.HumanLab);
            Assert.Contains(Globals.s_labDataFields, f => f.dbName == "SPECIES");
            // oxolinic acid is in the aquatic Gram-negative panel only
            int oxo = Array.FindIndex(Globals.s_labDrugs, d => d.DrugCode == "OXO");
            // Oxolinic acid is in panel 7 and not in panel 1.
            Assert.NotEqual(0, Globals.s_drugPanels[7, oxo]);
            Assert.Equal(0, Globals.s_drugPanels[1, oxo]);
        }

        // File > programme > Update: the open laboratory, with an antibiotic of its own, is completed (no description
        // is asked) and saved; gives the data fields added
        private string[] ProgrammeUpdate(string labType, Action<System.Windows.Forms.Form> answer = null, Action change = null)
        {
            NewLaboratory();
            AddAntibiotics("Ciprofloxacin (5)");
            // Saved and reopened, so the laboratory is on disk before the caller's change and the
            // update.
            SaveAndReopen();
            // The change edits the saved file and reopens it, so the update finds the laboratory
            // without that field.
            change?.Invoke();
            var fields = LaboratoryFields();
            // Update mode: the routine works on the open laboratory.
            var seen = ProgrammeLaboratory(labType, true, answer);
            Assert.Equal("rc=True", seen.Last());
            Assert.DoesNotContain("CreateOrCopyExistingLaboratory", seen);
            Assert.Equal("LABESP.H1", Globals.Laboratory.ConfigurationFile);
            // A round trip, so the assertions see what the update saved.
            SaveAndReopen();
            Assert.Equal("Hospital Uno", Globals.Laboratory.LaboratoryName);
            // The laboratory's own antibiotic stays first.
            Assert.Equal("CIP_ND5", Globals.s_labDrugs[1].DrugCodeComplete);
            // Except keeps the order of the new list, so the fields added are returned in the
            // order the laboratory lists them.
            return LaboratoryFields().Except(fields).ToArray();
        }

        /// <summary>
        /// Slot 0 is skipped, and the data fields that come before the antibiotic fields are taken.
        /// </summary>
        private static string[] LaboratoryFields() =>
            Globals.s_labDataFields.Skip(1).Take(Globals.s_numLabDataFieldsWithoutAbx).Select(f => f.dbName).ToArray();

        // the fields of the EARS-Net module that the laboratory lacks (here the carbapenem field too, which its prompt names)
        [Fact]
        public void EarsNetUpdate() => Assert.Equal(new[] { "INF_ORIGIN", "CARBAPENEM", "MECA_PCR", "PBP2A_AGGL" }, ProgrammeUpdate(SpecialLabTypes.EARS_Net_CAESAR_Lab, null, () =>
        {
            // Every line containing ",CARBAPENEM," is dropped from the file, which takes the field
            // away, so the update has to add it back.
            File.WriteAllLines(_dir + "LABESP.H1", File.ReadAllLines(_dir + "LABESP.H1").Where(l => !l.Contains(",CARBAPENEM,")));
            Reopen();
        }));

        [Fact]
        public void ElretiaUpdate()
        {
            Assert.Equal(new[] { "X_SCO", "X_SCV" }, ProgrammeUpdate(SpecialLabTypes.ElretiaLab));
            // The routine also adds AMK_ND30.
            Assert.Contains(Globals.s_labDrugs, d => d.DrugCodeComplete == "AMK_ND30");
        }

        // a laboratory without the date of admission, updated with the GLASS field list
        [Fact]
        public void GlassUpdate()
        {
            var added = ProgrammeUpdate(SpecialLabTypes.GLASS_AMR,
                form => { if (form is CALNEVIO.GLASS.Library.GlassConfigurationDialog glass) glass.GlassList.Checked = true; },
                () =>
                {
                    // Dropping DATE_ADMIS makes it one of the fields the GLASS update adds.
                    File.WriteAllLines(_dir + "LABESP.H1", File.ReadAllLines(_dir + "LABESP.H1").Where(l => !l.Contains(",DATE_ADMIS,")));
                    Reopen();
                });
            // DATE_ADMIS and INF_ORIGIN, in that order.
            Assert.Equal(new[] { "DATE_ADMIS", "INF_ORIGIN" }, added);
        }

        // the laboratory kinds already set stay set; the laboratory's antibiotic stays first
        [Fact]
        public void QuarivanUpdate()
        {
            // The first three fields added, in the order the laboratory lists them.
            Assert.Equal(new[] { "SPECIES", "ANIM_TYPE", "MARKET_CAT" }, ProgrammeUpdate(SpecialLabTypes.QUARIVAN, QuarivanModules).Take(3));
            // Human was set by NewLaboratory and stays set alongside animal.
            Assert.True(Globals.Laboratory.HumanLab && Globals.Laboratory.AnimalLab);
            Assert.Contains(Globals.s_labDrugs, d => d.DrugCodeComplete == "OXO_NM");
        }

        // a routine without an update mode of its own works on the open laboratory
        [Fact]
        public void CyretixUpdate() => Assert.Equal(new[] { "DATE_RECV", "ID_METHOD", "DATE_AST" }, ProgrammeUpdate(SpecialLabTypes.CYRETIX));

        // AMRIS adds no antibiotics: its module's data fields and all four laboratory kinds (the description asked human only)
        [Fact]
        public void AmrisLaboratory()
        {
            Assert.Equal("rc=True", ProgrammeLaboratory(SpecialLabTypes.AMRIS).Last());
            // All fields, antibiotic fields included, for comparison after the read.
            var fields = Globals.s_labDataFields.Skip(1).Select(f => f.dbName).ToArray();
            string file = Globals.Laboratory.ConfigurationFile;
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.ConfigurationFile = file;
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            // Food and environmental are set, though the description ticked human only.
            Assert.True(Globals.Laboratory.FoodLab && Globals.Laboratory.EnvironmentalLab);
            // The file gives back the same fields in the same order.
            Assert.Equal(fields, Globals.s_labDataFields.Skip(1).Select(f => f.dbName));
        }

        // a programme routine that adds data fields only: the laboratory made through CreateNewLabSpecial and read back
        private static string[] ProgrammeLaboratoryFields(string labType)
        {
            // Fails at once if the routine reported failure.
            Assert.Equal("rc=True", ProgrammeLaboratory(labType).Last());
            string file = Globals.Laboratory.ConfigurationFile;
            modConfigurationRoutines.CreateNewLabDefault();
            Globals.Laboratory.ConfigurationFile = file;
            Assert.True(modConfigurationRoutines.ReadConfigurationFile());
            return LaboratoryFields();
        }

        // WHO blood-culture study (GLASS-Fungi): the facility type and fungal test fields its export reads
        [Fact]
        public void WhoBloodCultureLaboratory()
        {
            // A fresh laboratory from the GLASS_Fungi routine.
            var fields = ProgrammeLaboratoryFields(SpecialLabTypes.GLASS_Fungi);
            Assert.Contains("HCF_TYPE", fields);
            Assert.Contains(TorroTec.CommonFields.Other.WHO_BloodCultureStudy.FungalSusceptibilityTestMethod, fields);
            Assert.True(Globals.Laboratory.HumanLab);
        }

        // PrilaLia: an animal laboratory with the fields its export and its filters read, each once
        [Fact]
        public void PrilaLiaLaboratory()
        {
            // SpecialLabTypes.TelviRen is the routine for this laboratory.
            var fields = ProgrammeLaboratoryFields(SpecialLabTypes.TelviRen);
            Assert.True(Globals.Laboratory.AnimalLab);
            Assert.Contains(TorroTec.VetFields.AnimalSpecies, fields);
            Assert.Contains(TorroTec.CommonFields.PrilaLia.StrainCode, fields);
            Assert.Contains(TorroTec.VetFields.SurveillanceProgram, fields);
            // Distinct equals the list itself, so no field was added twice.
            Assert.Equal(fields.Distinct(), fields);
            // a new data file of the laboratory matches it: its notes fields fit a dBASE field
            CALNEVIO_MainForm.CreateDataEntryFile(_dir + "W2025ESP.H1");
            // Folder and file name are passed separately and by ref, as FindFileDifferences takes
            // them.
            string path = _dir, file = "W2025ESP.H1";
            var fileFields = new TorroTec.DataField[1];
            int[] missingLab = new int[1], missingFile = new int[1];
            int[,] lengths = new int[1, 1];
            bool sameSequence = true;
            // False for the file just created from the laboratory's own fields.
            Assert.False(modDatabaseTools.FindFileDifferences(ref Globals.s_labDataFields, ref path, ref file, ref fileFields, ref missingLab, ref missingFile, ref lengths, ref sameSequence));
            // the PrilaLia export (model A) runs on it, once the user has added an antibiotic
            AddAntibiotics("Ampicillin (10)");
            // Saved, so that the command-line run reads the laboratory with ampicillin.
            modConfigurationRoutines.SaveConfigurationFile();
            string data = _dir + "data.sqlite";
            using (var connection = new System.Data.SQLite.SQLiteConnection($"Data Source={data}"))
            {
                connection.Open();
                // CATTLE is the species value that the export below writes out.
                new System.Data.SQLite.SQLiteCommand("CREATE TABLE Isolates (LABORATORY TEXT, COUNTRY_A TEXT, SPEC_NUM TEXT, SPEC_DATE DATE, ORGANISM TEXT, SPECIES TEXT, STRAIN TEXT, DATA_YEAR TEXT, AMP_ND10 TEXT);" +
                    "INSERT INTO Isolates VALUES ('H1', 'ESP', 'S1', '2025-02-05', 'eco', 'CATTLE', 'ST131', '2025', '20');", connection).ExecuteNonQuery();
            }
            // Releases pooled connections, so the file is no longer held open by this process.
            System.Data.SQLite.SQLiteConnection.ClearAllPools();
            using (var commandLine = new CommandLineTests())
            {
                // The data file is the last argument, after the output path.
                var (exitCode, error) = commandLine.Run("TELVIREN_A", _dir + "LABESP.H1", "2025", "true", "X", "false", "ANIMAH", "false", "false", "false", _dir + "out.csv", data);
                Assert.True(exitCode == 0, error);
            }
            // the isolate's row: the strain and the ampicillin zone of the laboratory's fields; the species not in the
            // PrilaLia codes goes as other, with the value in its notes
            var lines = File.ReadAllLines(_dir + "out.csv").Select(l => l.Split(',')).ToArray();
            // Header names are quoted, so the name is looked up with its quotes and the value
            // stripped of them; a plain Split(',') expects no commas inside values.
            Func<string, string> value = name => lines[1][Array.IndexOf(lines[0], "\"" + name + "\"")].Trim('"');
            Assert.Equal("ST131", value("CLONE_STRAIN"));
            Assert.Equal("20", value("VALUE_AMP"));
            // The species is written as "O", and its value goes to SPECIES_NOTES.
            Assert.Equal("O", value("SPECIES"));
            Assert.Equal("CATTLE", value("SPECIES_NOTES"));
        }
    }
}
