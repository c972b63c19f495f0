/*
 * Tests the configuration forms through the routines behind them rather than through clicks. One
 * test loads a tab-delimited code dictionary into an editor grid and writes it back, and another
 * checks what the editor does when saving on close fails. Others clean a caliper reading, read
 * back expert-rule and print-selection options, remove an antibiotic from expert rules and read
 * back the institution editor. Each test builds its own input, such as a temporary folder, a rules
 * array or field definitions. Tests that change static globals save them first and restore them in
 * a finally block.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // Configuration screens, through the routines behind them (forms are built under Xvfb).
    public class ConfigFormsTests
    {
        /// <summary>
        /// The dictionary's one record loads into GridTable, and a row typed into the grid is
        /// written after it with the header line kept. A missing file gives an empty table whose
        /// columns are the given field names.
        /// </summary>
        [Fact]
        public void CodeDictionaryEditorListsTheDictionaryCodesAndSavesThemBack()
        {
            // The unique folder keeps runs apart, and the trailing separator lets file names be
            // added below by plain concatenation.
            string folder = Path.Combine(Path.GetTempPath(), "cde_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            try
            {
                // The file has a header line plus one record, each ending in CRLF.
                // File.ReadAllLines with UTF8 drops the byte-order mark that WriteAllText adds, so
                // the first line read back compares as the bare header.
                File.WriteAllText(folder + "org.txt", "LOCAL_CODE\tCALNEVIO_CODE\tDESCRIPTION\r\nEC1\teco\tEscherichia coli\r\n", Encoding.UTF8);
                var dict = new DictionaryInfo
                {
                    DictFileInfo = new FileName("", "", folder, "org.txt"),
                    DictFileFormat = "TEXT-TAB",
                    DictFieldNumLocalCode = 1
                };
                // the callers hand over the dictionary's field names (BacLink: the header its dictionary reader found)
                var fieldNames = new[] { "LOCAL_CODE", "CALNEVIO_CODE", "DESCRIPTION" };
                // Each using block disposes its editor, so the second block below builds a new one
                // that reads the file as it then stands.
                using (var editor = new CodeDictionaryEditor(dict, new Dictionary<string, bool>(), folder, folder, fieldNames, Encoding.UTF8))
                {
                    // Assert.Single fails unless exactly one data row was loaded, so the header
                    // line became column names rather than a row.
                    Assert.Equal("EC1", Assert.Single(editor.GridTable.Rows.Cast<System.Data.DataRow>())[0]);
                    ((System.Windows.Forms.DataGridView)editor.Controls.Find("DataGridView1", true)[0]).Rows.Add("KP2", "kpn", "Klebsiella pneumoniae");
                    // The new row went into the visible DataGridView, not GridTable, so this
                    // checks that the save picks up what was typed into the grid.
                    Assert.True(editor.SaveFileFromGrid());
                }
                string[] lines = File.ReadAllLines(folder + "org.txt", Encoding.UTF8);
                // The header comes first, the original record is kept, and the new row is last.
                Assert.Equal(new[] { "LOCAL_CODE\tCALNEVIO_CODE\tDESCRIPTION", "EC1\teco\tEscherichia coli", "KP2\tkpn\tKlebsiella pneumoniae" }, lines);

                // a dictionary file not there yet: its columns are the field names
                File.Delete(folder + "org.txt");
                using (var editor = new CodeDictionaryEditor(dict, new Dictionary<string, bool>(), folder, folder, fieldNames, Encoding.UTF8))
                {
                    // With no file to read, the columns follow the order of fieldNames.
                    Assert.Equal(fieldNames, editor.GridTable.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
                    Assert.Empty(editor.GridTable.Rows);
                }
            }
            finally
            {
                // The recursive delete runs even when an assertion failed part way through.
                Directory.Delete(folder, true);
            }
        }

        // Closing the dictionary editor with unsaved edits and answering Yes to saving: when the
        // save fails, the editor stays open with the edits instead of closing and losing them.
        [Fact]
        public void CodeDictionaryEditorStaysOpenWhenTheSaveOnClosingFails()
        {
            string folder = Path.Combine(Path.GetTempPath(), "cde_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(folder);
            try
            {
                File.WriteAllText(folder + "org.txt", "LOCAL_CODE\tCALNEVIO_CODE\tDESCRIPTION\r\nEC1\teco\tEscherichia coli\r\n", Encoding.UTF8);
                var dict = new DictionaryInfo
                {
                    DictFileInfo = new FileName("", "", folder, "org.txt"),
                    DictFileFormat = "TEXT-TAB",
                    DictFieldNumLocalCode = 1
                };
                var fieldNames = new[] { "LOCAL_CODE", "CALNEVIO_CODE", "DESCRIPTION" };
                using (var editor = new CodeDictionaryEditor(dict, new Dictionary<string, bool>(), folder, folder, fieldNames, Encoding.UTF8))
                {
                    // The form is shown so that Close runs its closing question and Visible means
                    // something later.
                    editor.Show();
                    var grid = (System.Windows.Forms.DataGridView)editor.Controls.Find("DataGridView1", true)[0];
                    // Changing a cell leaves an unsaved edit, which makes closing ask whether to
                    // save.
                    grid.Rows[0].Cells[0].Value = "EC9";
                    // the dictionary file can no longer be written: its name is now a folder's
                    File.Delete(folder + "org.txt");
                    // A directory of the same name makes the write fail without any change to
                    // permissions.
                    Directory.CreateDirectory(folder + "org.txt");

                    // The expected boxes, in order, are Yes to the save question and then OK on
                    // the failure message.
                    var answers = new Queue<string>(new[] { "Yes", "OK" });
                    // A WinForms timer ticks on the UI thread inside each message box's modal
                    // loop, so it can click buttons while Close is blocked.
                    var timer = new System.Windows.Forms.Timer { Interval = 100 };
                    timer.Tick += (s, e) =>
                    {
                        var box = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>()
                            .LastOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                        // The & access-key marker is removed before the texts are compared. The
                        // Count check keeps a late tick from calling Peek on an empty queue, which
                        // would throw.
                        var button = box?.Controls.OfType<System.Windows.Forms.Button>().FirstOrDefault(b => answers.Count > 0 && b.Text.Replace("&", "") == answers.Peek());
                        // If no box is open yet or it lacks the expected button, the timer waits
                        // for the next tick.
                        if (button == null) return;
                        answers.Dequeue();
                        button.PerformClick();
                        // Stopping after the last answer keeps the timer from clicking buttons in
                        // any later box.
                        if (answers.Count == 0) timer.Stop();
                    };
                    timer.Start();
                    editor.Close();
                    // This stop also covers the case where an expected box never appeared.
                    timer.Stop();

                    // Both answers were used, so both boxes appeared, in that order.
                    Assert.Empty(answers);
                    // The failed save cancelled the close: the form is neither disposed nor
                    // hidden, and the grid still holds the edit.
                    Assert.False(editor.IsDisposed);
                    Assert.True(editor.Visible);
                    Assert.Equal("EC9", grid.Rows[0].Cells[0].Value);

                    // the user may still close without saving
                    answers.Enqueue("No");
                    // The edit is still pending, so closing asks again, and the queued No closes
                    // without saving.
                    timer.Start();
                    editor.Close();
                    timer.Stop();
                    timer.Dispose();
                    Assert.False(editor.Visible);
                }
            }
            finally
            {
                // The recursive delete also removes the directory named org.txt.
                Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void CaliperReadingLosesOnlyTheIgnoredCharacters()
        {
            // no port 99 here: the test screen opens all the same and says the caliper failed
            using (var test = new CALNEVIO.CaliperSettingsTest(99, 9600, 0, 8, 1, "mM"))
            {
                // The spaces, the unit letters and the carriage return go, leaving the number. A
                // null reading gives an empty string.
                Assert.Equal("23.5", test.CleanReading(" 23.5mm\r"));
                Assert.Equal("", test.CleanReading(null));
            }
        }

        [Fact]
        public void ExpertRulesConfigurationWithNoRuleCheckedGivesNoRuleListAndLeavesTheOriginal()
        {
            var original = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
            original.EnabledExpertInterpretationRules = new System.Collections.Generic.List<string> { "MRS", "ICR" };
            using (var form = new CALNEVIO.ExpertRulesConfiguration(original, true))
            {
                var kept = form.RetrieveFormOptions();
                Assert.Equal(new[] { "MRS", "ICR" }, kept.EnabledExpertInterpretationRules);
                // The returned list is a different object, so changing it cannot alter the
                // configuration passed in.
                Assert.NotSame(original.EnabledExpertInterpretationRules, kept.EnabledExpertInterpretationRules);
            }
            // the engine reads a missing list as "no expert rule"; an empty one is never handed over
            original.EnabledExpertInterpretationRules = new System.Collections.Generic.List<string>();
            using (var form = new CALNEVIO.ExpertRulesConfiguration(original, false))
            {
                // An empty list passed in comes back as null rather than as an empty list.
                Assert.Null(form.RetrieveFormOptions().EnabledExpertInterpretationRules);
            }
        }

        [Fact]
        public void PrintOptionsKeepTypedValuesAsOneTabDelimitedCriterion()
        {
            var fields = new DataField[3];
            fields[1] = new DataField { dbName = "PATIENT_ID", Description = "Identification number", dbType = FieldTypes.Text, dbLength = 12 };
            fields[2] = new DataField { dbName = "DATE_DATA", Description = "Date of data entry", dbType = FieldTypes.Date_, dbLength = 8 };
            using (var form = new CALNEVIO.PrintResultsConfiguration())
            {
                form.LoadForm(fields, new[] { 1, 0, 2 }, 2, 0, 1, 1);
                var values = (System.Windows.Forms.TextBox)form.Controls.Find("txtFieldValues", true)[0];
                // The values are split on commas and trimmed, and blanks are dropped, so " P-7,
                // ,Q8 " gives P-7 and Q8.
                values.Text = " P-7, ,Q8 ";
                var criteria = form.SelectionCriteria();
                // A length of 2 with the criterion at index 1 shows the array is one-based, with
                // slot 0 unused.
                Assert.Equal(2, criteria.Length);
                Assert.Equal("PATIENT_ID", criteria[1].FieldName);
                // TextValues joins the values with tabs and adds a tab at each end, while
                // DisplayText joins them with ", ".
                Assert.Equal("\tP-7\tQ8\t", criteria[1].TextValues);
                Assert.Equal("P-7, Q8", criteria[1].DisplayText);
                values.Text = " , ";
                // When no value remains after trimming, the result is null rather than an empty
                // array.
                Assert.Null(form.SelectionCriteria());
            }
        }

        // AntibioticConfigurationForm, antibiotic 2 removed: a rule listing antibiotics 2, 3 and 4 keeps the other two, renumbered 2 and 3
        [Fact]
        public void RemovedAntibioticLeavesTheRulesLaterAntibioticsOneLower()
        {
            // The elements are set in place without new, so ExpertRule is a struct, and slot 0
            // stays unused.
            var rules = new CALNEVIO.ExpertRule[2];
            rules[1].DrugCriteriaSets = new CALNEVIO.CriteriaSet[1];
            // The lists are one-based with 0 first. Removing antibiotic 2 drops the 2 and turns 3
            // and 4 into 2 and 3, giving {0, 2, 3}.
            rules[1].AbxSelectiveReporting = new[] { 0, 2, 3, 4 };
            rules[1].AbxChangeInterpretation = new[] { 0, 2, 3, 4 };
            // GetUninitializedObject skips the form's constructor, so the private routine runs
            // without building a window.
            var form = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(CALNEVIO.AntibioticConfigurationForm));
            var args = new object[] { rules, 2 };
            typeof(CALNEVIO.AntibioticConfigurationForm).GetMethod("RemoveAntibioticFromRules", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(form, args);
            // If the parameter is passed by reference, Invoke writes the new array back into
            // args[0], so the rules are read back from there.
            rules = (CALNEVIO.ExpertRule[])args[0];
            Assert.Equal(new[] { 0, 2, 3 }, rules[1].AbxSelectiveReporting);
            Assert.Equal(new[] { 0, 2, 3 }, rules[1].AbxChangeInterpretation);
        }

        [Fact]
        public void InstitutionEditorDropsBlankRowsAndTakesTheCodeLengthOfTheLaboratoryField()
        {
            // These statics are shared by every test in the process, so they are saved here and
            // restored in finally.
            var savedInstitutions = CALNEVIO.Globals.s_institutions;
            var savedFields = CALNEVIO.Globals.s_labDataFields;
            try
            {
                CALNEVIO.Globals.s_labDataFields = new DataField[2];
                CALNEVIO.Globals.s_labDataFields[1] = new DataField { dbName = "INSTITUT", dbLength = 5, dbType = FieldTypes.Text };
                // Index 0 holds an empty CodeText, as the lists here are one-based.
                CALNEVIO.Globals.s_institutions = new[] { new CodeText(), new CodeText("H1", "General hospital") };
                using (var editor = new CALNEVIO.DepartmentAndInstitutionEditor(CALNEVIO.DepartmentAndInstitutionEditor.EditorModes.Institution))
                {
                    var grid = (System.Windows.Forms.DataGridView)editor.Controls.Find("PrimaryDataGrid", true)[0];
                    Assert.Equal(5, ((System.Windows.Forms.DataGridViewTextBoxColumn)grid.Columns["Code"]).MaxInputLength);
                    // This row holds only blanks, so it is dropped.
                    grid.Rows.Add("  ", " ");
                    grid.Rows.Add(" Clinic ", "C2");
                    var institutions = editor.RetrieveFormOptions();
                    // Three entries remain: the empty slot 0, H1 and the new row, whose padded "
                    // Clinic " comes back trimmed.
                    Assert.Equal(3, institutions.Length);
                    Assert.Equal("H1", institutions[1].Code);
                    Assert.Equal("Clinic", institutions[2].Text);
                }
            }
            finally
            {
                CALNEVIO.Globals.s_institutions = savedInstitutions;
                CALNEVIO.Globals.s_labDataFields = savedFields;
            }
        }
    }
}
