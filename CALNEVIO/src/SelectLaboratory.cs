/*
 * Lists the laboratory configuration files of Globals.s_applicationConfigPath and applies the
 * button actions to the selected entry. Open, modify and copy each go through LoadConfigFile,
 * which copies the entry's codes and file name into Globals.Laboratory, calls
 * modConfigurationRoutines.ReadConfigurationFile and refreshes the main window's menus. Modify and
 * copy then test Globals.Laboratory.ConfigurationFile for an empty value before going on.
 * LoadConfigFileList rebuilds the list when the folder changes and after a copy or deletion.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Lists the laboratory configuration files (LAB&lt;country&gt;.&lt;laboratory&gt;) of the
    /// configuration folder and runs the chosen action on the selected one: open, modify, copy,
    /// delete or update to EUCAST; New creates a default laboratory. The main window opens it on
    /// start and from File > Open laboratory.
    /// </summary>
    internal partial class SelectLaboratory
    {
        /// <summary>
        /// The module name passed to modMiscellaneous.SystemErrorHandler when filling the list
        /// fails.
        /// </summary>
        private const string ModuleName = "SelectLaboratory";

        /// <summary>
        /// Set for the whole of LoadConfigFile and cleared in its finally block, so an exception
        /// cannot leave it set.
        /// </summary>
        private bool _inLoadConfigFile;

        /// <summary>
        /// Looked up on each use and null when no main window is open, which is why every call
        /// through it uses ?.
        /// </summary>
        private static CALNEVIO_MainForm MainForm => Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();

        /// <summary>
        /// Null when nothing is selected; the as cast also gives null for any item that is not a
        /// LaboratoryEntry.
        /// </summary>
        private LaboratoryEntry SelectedEntry => ConfigFilesListBox.SelectedItem as LaboratoryEntry;

        private void LoadConfigFileList(string configPath)
        {
            try
            {
                // Clearing first drops the entries of a previous folder, and an empty or missing
                // folder leaves the list empty with no selection.
                ConfigFilesListBox.Items.Clear();
                ConfigFilesListBox.Items.AddRange(ReadLaboratoryList(configPath).ToArray());
                if (ConfigFilesListBox.Items.Count > 0) ConfigFilesListBox.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                bool userCancel = false;
                // Errors are reported rather than thrown, and the list then stays empty because
                // AddRange runs only after the whole folder has been read.
                modMiscellaneous.SystemErrorHandler(ex, "LoadConfigFileList", ModuleName, false, ref userCancel);
            }
        }

        /// <summary>
        /// Reads the selected configuration into the globals; the menus of the main window follow the
        /// result either way.
        /// </summary>
        private void LoadConfigFile()
        {
            // Guards against a second load while one is running (double-click during the read).
            if (_inLoadConfigFile) return;
            _inLoadConfigFile = true;
            try
            {
                var entry = SelectedEntry;
                if (entry != null)
                {
                    // The codes come from the file name: LABNL.ABC has its dot at index 5, which
                    // gives country NL and laboratory ABC.
                    Globals.Laboratory.CountryCode = entry.CountryCode;
                    Globals.Laboratory.LaboratoryCode = entry.LaboratoryCode;
                    Globals.Laboratory.ConfigurationFile = entry.FileName;
                    modConfigurationRoutines.ReadConfigurationFile();
                }
            }
            catch (Exception ex)
            {
                // A failed read is only shown and not rethrown, so the calling handler goes on to
                // its next step.
                MessageBox.Show(ex.Message + Environment.NewLine + "Source:  " + ex.Source);
            }
            finally
            {
                // Runs after every attempt that got past the guard, whether it succeeded, failed
                // or found no selection.
                MainForm?.SetMenuVisibility();
                _inLoadConfigFile = false;
            }
        }

        private void NewLaboratoryButton_Click(object sender, EventArgs e)
        {
            // Creates the default laboratory before ModifyLaboratory opens, and this dialog closes
            // only after that child has been closed.
            Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.CreateNewLabDefault();
            MainForm?.SetMenuVisibility();
            using (var modifyLaboratory = new ModifyLaboratory())
            {
                FormHelper.ShowModalChild(this, modifyLaboratory);
            }
            Cursor = Cursors.Default;
            Close();
        }

        private void OpenLaboratoryButton_Click(object sender, EventArgs e)
        {
            // With no selection nothing happens and the dialog stays open.
            if (SelectedEntry == null) return;
            Cursor = Cursors.WaitCursor;
            LoadConfigFile();
            Cursor = Cursors.Default;
            Close();
        }

        private void ModifyLaboratoryButton_Click(object sender, EventArgs e)
        {
            if (SelectedEntry == null) return;
            Cursor = Cursors.WaitCursor;
            LoadConfigFile();
            // Close is requested before the modify dialog opens, and that dialog is skipped when
            // no configuration file name is set.
            Close();
            Cursor = Cursors.Default;
            if (string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile)) return;
            using (var modifyLaboratory = new ModifyLaboratory())
            {
                FormHelper.ShowModalChild(this, modifyLaboratory);
            }
        }

        /// <summary>
        /// The selected laboratory is loaded and saved under the codes given in the copy dialog; the
        /// list is then reloaded with the copy selected.
        /// </summary>
        private void CopyLaboratoryButton_Click(object sender, EventArgs e)
        {
            if (SelectedEntry == null) return;
            Cursor = Cursors.WaitCursor;
            LoadConfigFile();
            if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile))
            {
                // Compared without case afterwards to detect whether the copy step switched
                // Globals.Laboratory to another file; if the name is unchanged, the list is left
                // alone.
                string originalFile = Globals.Laboratory.ConfigurationFile;
                modMiscellaneous.CopyTheCurrentLaboratoryConfiguration(this);
                if (!string.Equals(originalFile, Globals.Laboratory.ConfigurationFile, StringComparison.OrdinalIgnoreCase))
                {
                    LoadConfigFileList(Globals.s_applicationConfigPath);
                    // The list is rebuilt so that the new file appears, and then the copy's row is
                    // found by its file name.
                    SelectEntry(Globals.Laboratory.ConfigurationFile);
                }
            }
            Cursor = Cursors.Default;
        }

        private void SelectEntry(string configurationFile)
        {
            // A linear search by file name that ignores case; if there is no match, the selection
            // the reload set is kept, which is the first row when there are any rows.
            for (int i = 0; i < ConfigFilesListBox.Items.Count; i++)
            {
                if (string.Equals(((LaboratoryEntry)ConfigFilesListBox.Items[i]).FileName, configurationFile, StringComparison.OrdinalIgnoreCase))
                {
                    ConfigFilesListBox.SelectedIndex = i;
                    break;
                }
            }
        }

        /// <summary>
        /// After a deletion the same row stays selected when one is left there, else the row above.
        /// Deleting the loaded laboratory clears it.
        /// </summary>
        private void DeleteLaboratoryButton_Click(object sender, EventArgs e)
        {
            var entry = SelectedEntry;
            if (entry == null) return;
            // Saved before the reload, because reloading resets the selection to the first row.
            int currentItem = ConfigFilesListBox.SelectedIndex;
            if (modMiscellaneous.DeleteTheCurrentLaboratoryConfiguration(entry.FileName))
            {
                LoadConfigFileList(Globals.s_applicationConfigPath);
                // Deleting index 2 of 5 rows keeps index 2, deleting index 4 (the last) selects
                // index 3, and deleting the only row gives -1, which clears the selection.
                ConfigFilesListBox.SelectedIndex = currentItem < ConfigFilesListBox.Items.Count ? currentItem : currentItem - 1;

                if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile) && string.Equals(entry.FileName, Globals.Laboratory.ConfigurationFile, StringComparison.OrdinalIgnoreCase))
                {
                    Globals.Laboratory = new LaboratoryInfo();
                    MainForm?.SetMenuVisibility(false);
                }
            }
        }

        private void UpdateLaboratoryToEucastButton_Click(object sender, EventArgs e)
        {
            var entry = SelectedEntry;
            if (entry == null) return;
            Cursor = Cursors.WaitCursor;
            // Copied into a local because UpdateLabEUCAST takes it by ref, so a change it makes
            // cannot reach the list entry; the folder path, by contrast, is passed by ref straight
            // from the global.
            string configFile = entry.FileName;
            modConfigurationRoutines.UpdateLabEUCAST(ref Globals.s_applicationConfigPath, ref configFile);
            Cursor = Cursors.Default;
        }

        private void BrowseButton_Click(object sender, EventArgs e)
        {
            using (var dialog = new FolderBrowserDialog())
            {
                dialog.SelectedPath = Globals.s_applicationConfigPath;
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    // The folder is joined directly to file names, so it keeps a trailing separator.
                    Globals.s_applicationConfigPath = dialog.SelectedPath + Path.DirectorySeparatorChar;
                }
            }
            // Runs whether or not a folder was chosen, so cancelling the folder dialog just
            // reloads the current folder.
            ConfigurationFilePathLabel.Text = Globals.s_applicationConfigPath;
            LoadConfigFileList(Globals.s_applicationConfigPath);
        }

        private void SelectLanguageButton_Click(object sender, EventArgs e)
        {
            using (var languageAndDates = new LanguageAndDates())
            {
                FormHelper.ShowModalChild(this, languageAndDates);
            }
            Refresh();
        }

        private void SelectFontsButton_Click(object sender, EventArgs e)
        {
            using (var systemConfiguration = new SystemConfiguration())
            {
                systemConfiguration.ViewSpecificTab(SystemConfiguration.TabIndexes.Fonts);
                FormHelper.ShowModalChild(this, systemConfiguration);
            }
            Refresh();
        }

        private void Cancel_Button_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void SelectLaboratory_Load(object sender, EventArgs e)
        {
            // The menus stay hidden while this dialog is open; FormClosed shows them again.
            MainForm?.SetMenuVisibility(false);
            LoadConfigFileList(Globals.s_applicationConfigPath);
            ConfigurationFilePathLabel.Text = Globals.s_applicationConfigPath;
        }

        private void SelectLaboratory_FormClosed(object sender, FormClosedEventArgs e)
        {
            MainForm?.SetMenuVisibility();
        }

        private void ConfigFilesListBox_DoubleClick(object sender, EventArgs e)
        {
            // A double-click acts exactly like the Open button, including closing this dialog.
            OpenLaboratoryButton_Click(OpenLaboratoryButton, EventArgs.Empty);
        }

        private void ConfigFilesListBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == (char)Keys.Enter)
            {
                // Marked as handled so that the list box does not process the Enter key as well.
                e.Handled = true;
                OpenLaboratoryButton_Click(OpenLaboratoryButton, EventArgs.Empty);
            }
        }
    }
}
