/*
 * A tabbed preferences dialog that copies Settings.Default into its controls when the form loads
 * (LoadPrefs) and writes them back only when Save is pressed. Until then the controls act as the
 * working copy: folder dialogs fill the read-only path boxes, font dialogs set each font button's
 * Font, and radio buttons, checkboxes and numeric boxes hold the cluster-alert and caliper
 * options. SaveSettings runs the four per-tab Save methods, persists the settings, calls
 * modMiscellaneous.LoadApplicationSettings and closes with OK. The two reset buttons write
 * Settings.Default directly and then rerun LoadPrefs. Ctrl+S is routed through the Save button.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using static TorroTec.FormHelper;
using static TorroTec.Properties.Resources.NonTranslatedResources;
using CALNEVIO.Properties;
using TorroTec;
using TorroTec.TorroTec_Resources;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Application preferences
    /// </summary>
    public partial class SystemConfiguration : FormTemplate
    {
        // -----------------------------------------------

        /// <summary>
        /// For abstracting random number generation
        /// </summary>
        private readonly Random _randomNumberGenerator = new Random();

        /// <summary>
        /// Constructor
        /// </summary>
        public SystemConfiguration()
        {
            // Builds every control and subscribes all handlers, including Load to LoadPrefs and
            // KeyDown to HandleShortcuts, so it must run before the form is shown.
            InitializeComponent();
        }

        /// <summary>
        /// Imports language translation
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Form
            Text = Resources.Configuration;

            // Form buttons
            SaveChangesButton.Text = Resources.Save1;
            // Designer texts are placeholders. Each visible caption is replaced here with the
            // Resources string for the current language.
            CancelChangesButton.Text = Resources.Cancel1;

            // Cluster alerts tab
            ClusterAlertsTab.Text = Resources.ClusterAlerts;
            // The radio-button texts describe the two states of one boolean setting. See LoadPrefs
            // and SaveClusterAlertsPreferences for how each pair maps to that setting.
            ClusterAlertsLoggingCleanupLabel.Text = Resources.LogFile;
            ClusterAlertsDeleteLog.Text = Resources.CleanupLogFileAutomatically;
            ClusterAlertsLeaveLog.Text = Resources.KeepLogFileForDebugging;
            ClusterAlertsAllow64BitSaTScanLabel.Text = Resources.Allow64BitSaTScan;
            ClusterAlertsAutomatic64Bit.Text = Resources.Automatic;
            ClusterAlertsForce32BitSaTScan.Text = Resources.AlwaysUse32BitSaTScan;
            ClusterAlertsSaTScanDebuggingCheckbox.Text = Resources.VerboseSaTScanLog;
            ClusterAlertsReplicate56MetaCheckbox.Text = Resources.Replicate56MetaFileBehavior;
            ClusterAlertsReplicate56BaselineCheckbox.Text = Resources.Replicate56BaselineDaysBehavior;
            ClusterAlertsProspectiveSimProLabel.Text = Resources.ProspectiveAndSimulatedProspective;
            ClusterAlertsUseFirstIsolateCheckbox.Text = Resources.UseFirstIsolateInDataFileForStartDate;
            ClusterAlertsKeepSaTScanTempFilesCheckbox.Text = Resources.KeepSaTScanTempFilesForDebugging;

            // Caliper tab
            CaliperTab.Text = Resources.Caliper;
            CaliperTabCaliperUsedCheckbox.Text = Resources.CaliperUsed;
            CaliperTabCommPortLabel.Text = Resources.ComPortNumber;
            CaliperTabBaudRateLabel.Text = Resources.BaudRate;
            CaliperTabParityLabel.Text = Resources.ParityBits;
            CaliperTabDataBitsLabel.Text = Resources.DataBits;
            CaliperTabStopBitsLabel.Text = Resources.StopBits;
            CaliperTabIgnoredCharactersLabel.Text = Resources.IgnoredCharacters;
            CaliperTabTestCaliperSettingsButton.Text = Resources.TestCaliperSettings;

            // File locations tab
            FileLocationsTab.Text = Resources.FileLocations;
            FileLocations_ResetPreferencesButton.Text = Resources.ResetPreferences;
            // All six Browse buttons share one translated string.
            BrowseCodes.Text = Resources.Browse;
            BrowseData.Text = Resources.Browse;
            BrowseDocumentation.Text = Resources.Browse;
            BrowseLanguages.Text = Resources.Browse;
            BrowseMacros.Text = Resources.Browse;
            BrowseOutput.Text = Resources.Browse;
            // DataLabel and the other path labels line up by row with the text boxes of the same
            // prefix, which LoadPrefs fills.
            DataLabel.Text = Resources.Data;
            OutputLabel.Text = Resources.OutputFiles;
            MacrosLabel.Text = Resources.Macros;
            CodesLabel.Text = Resources.Codes;
            LanguagesLabel.Text = Resources.Languages;
            DocumentationLabel.Text = Resources.Documentation;

            // Font tab
            FontTab.Text = Resources.Font;
            Fonts_ResetPreferencesButton.Text = Resources.ResetPreferences;
            // Only the font labels are translated. The font buttons' own text is overwritten in
            // LoadPrefs with the font's name and size.
            ScreenFontLabel.Text = Resources.ScreenFont;
            AnalysisReportFontLabel.Text = Resources.AnalysisReportFont;
            ClinicalReportFontLabel.Text = Resources.ClinicalReportFont;
        }

        /// <summary>
        /// Lets form to be opened with specific tab already selected
        /// </summary>
        /// <param name="selectedTab"> Tab that should be selected</param>
        public void ViewSpecificTab(TabIndexes selectedTab)
        {
            // The enum value is used as a raw index into MainTabContainer.TabPages. This only
            // works while TabIndexes follows the order the tabs are added in InitializeComponent.
            // For example, TabIndexes.Caliper is 3, which selects CaliperTab, the fourth page
            // added.
            MainTabContainer.SelectTab((int) selectedTab);
        }

        /// <summary>
        /// Loads user preferences
        /// </summary>
        private void LoadPrefs(object s, EventArgs e)
        {
            // File locations
            DataPathTextBox.Text = Path.GetFullPath(Settings.Default.DataPath);
            // Path.GetFullPath turns a stored relative path into an absolute one using the
            // process's current directory. The boxes therefore show absolute paths even when the
            // setting is relative.
            OutputPathTextBox.Text = Path.GetFullPath(Settings.Default.OutputPath);
            MacrosPathTextBox.Text = Path.GetFullPath(Settings.Default.MacroPath);
            CodesPathTextBox.Text = Path.GetFullPath(Settings.Default.CodePath);
            LanguagesPathTextBox.Text = Path.GetFullPath(Settings.Default.LanguagePath);
            DocumentationPathTextBox.Text = Path.GetFullPath(Settings.Default.DocumentPath);
            // These two labels identify the running program. The path label shows the file
            // location of the executing assembly, replacing the designer's sample text.
            FileLocations_ExeDescriptionLabel.Text = CALNEVIO_SoftwareTitle;
            FileLocations_ExePathLabel.Text = Assembly.GetExecutingAssembly().Location;

            // Fonts
            ScreenFontButton.Font = Settings.Default.SysScreenFont;
            // Each font button previews its font in that font, with a caption such as "Arial, 9".
            // Font.Size is in the font's own unit.
            ScreenFontButton.Text = $"{Settings.Default.SysScreenFont.Name}, {Settings.Default.SysScreenFont.Size}";
            // The button's Font property is the pending value that SaveFontPreferences later reads
            // back.
            AnalysisReportFontButton.Font = Settings.Default.AnalysisReportsFont;
            AnalysisReportFontButton.Text =
                $"{Settings.Default.AnalysisReportsFont.Name}, {Settings.Default.AnalysisReportsFont.Size}";
            ClinicalReportsFontButton.Font = Settings.Default.ClinicalReportsFont;
            ClinicalReportsFontButton.Text =
                $"{Settings.Default.ClinicalReportsFont.Name}, {Settings.Default.ClinicalReportsFont.Size}";

            // Cluster alerts
            if (Settings.Default.ClusterAlertsCleanupLogFile) ClusterAlertsDeleteLog.Checked = true;
            else ClusterAlertsLeaveLog.Checked = true;
            // Each boolean setting drives a pair of radio buttons, and checking one clears the
            // other. On save, only the first button of each pair is read.
            if (Settings.Default.Allow64BitSaTScan) ClusterAlertsAutomatic64Bit.Checked = true;
            else ClusterAlertsForce32BitSaTScan.Checked = true;
            ClusterAlertsSaTScanDebuggingCheckbox.Checked = Settings.Default.VerboseSaTScanLog;
            ClusterAlertsReplicate56MetaCheckbox.Checked = Settings.Default.SaTScanReplicate56BehaviorMetaFiles;
            ClusterAlertsReplicate56BaselineCheckbox.Checked = Settings.Default.SaTScanReplicate56Baseline;
            ClusterAlertsUseFirstIsolateCheckbox.Checked = Settings.Default.UseFirstIsolateForProSimPro;
            ClusterAlertsKeepSaTScanTempFilesCheckbox.Checked = Settings.Default.SaTScanKeepTempFilesForDebugging;

            // Caliper
            CaliperTabCaliperUsedCheckbox.Checked = Settings.Default.Caliper;
            // NumericUpDown.Value throws ArgumentOutOfRangeException outside the designer ranges.
            // Those ranges are port 1–256, baud 110–115200 and data bits 5–8, so stored values
            // must stay within them.
            CaliperTabComPortNumber.Value = Settings.Default.CaliperComPortNumber;
            CaliperTabBaudRate.Value = Settings.Default.CaliperBaudRate;
            // The index selects from the designer's item lists: parity None/Odd/Even/Mark/Space,
            // and stop bits None/1/2/1.5. This order matches the numeric values of the
            // System.IO.Ports Parity and StopBits enums. An index past the list end throws, and -1
            // clears the selection.
            CaliperTabParityComboBox.SelectedIndex = Settings.Default.CaliperParity;
            CaliperTabDataBits.Value = Settings.Default.CaliperDataBits;
            CaliperTabStopBitsComboBox.SelectedIndex = Settings.Default.CaliperStopBits;
            CaliperTabIgnoredCharacters.Text = Settings.Default.CaliperStrippedCharacters;
        }

        /// <summary>
        /// Copies each tab's controls into Settings.Default, persists them with Save, then calls
        /// LoadApplicationSettings only after the new values are stored. It then shows a
        /// confirmation and closes with DialogResult.OK.
        /// </summary>
        private void SaveSettings(object s, EventArgs e)
        {
            // If any of these steps throws, for example when GetFullPath rejects a path,
            // Settings.Default.Save is never reached. Any values already assigned stay only in
            // memory.
            SaveFileLocationPreferences();
            SaveFontPreferences();
            SaveClusterAlertsPreferences();
            SaveCaliperPreferences();
            // This is the only place besides the font reset where settings are written to storage.
            Settings.Default.Save();
            modMiscellaneous.LoadApplicationSettings();
            MessageBox.Show(Resources.ChangesSavedSuccessfully);
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Updates modified file locations
        /// </summary>
        private void SaveFileLocationPreferences()
        {
            // The boxes are read-only, so their text comes only from LoadPrefs or a Browse dialog.
            // Each value goes through FixPathName and then GetFullPath, so an absolute path is
            // stored.
            Settings.Default.DataPath = Path.GetFullPath(modDatabaseTools.FixPathName(DataPathTextBox.Text));
            Settings.Default.OutputPath = Path.GetFullPath(modDatabaseTools.FixPathName(OutputPathTextBox.Text));
            Settings.Default.MacroPath = Path.GetFullPath(modDatabaseTools.FixPathName(MacrosPathTextBox.Text));
            Settings.Default.CodePath = Path.GetFullPath(modDatabaseTools.FixPathName(CodesPathTextBox.Text));
            Settings.Default.LanguagePath = Path.GetFullPath(modDatabaseTools.FixPathName(LanguagesPathTextBox.Text));
            Settings.Default.DocumentPath = Path.GetFullPath(modDatabaseTools.FixPathName(DocumentationPathTextBox.Text));
        }

        /// <summary>
        /// Updates modified fonts
        /// </summary>
        private void SaveFontPreferences()
        {
            Settings.Default.SysScreenFont = ScreenFontButton.Font;
            Settings.Default.AnalysisReportsFont = AnalysisReportFontButton.Font;
            Settings.Default.ClinicalReportsFont = ClinicalReportsFontButton.Font;
            // Besides storing the screen font, this also assigns it to ScreenFont. The two report
            // fonts go only to settings.
            ScreenFont = ScreenFontButton.Font;
        }

        /// <summary>
        /// Updates modified cluster alerts settings
        /// </summary>
        private void SaveClusterAlertsPreferences()
        {
            // Only the first radio of each pair is read. Its Checked value is the setting, and the
            // other radio's state follows from it.
            Settings.Default.ClusterAlertsCleanupLogFile = ClusterAlertsDeleteLog.Checked;
            Settings.Default.Allow64BitSaTScan = ClusterAlertsAutomatic64Bit.Checked;
            Settings.Default.VerboseSaTScanLog = ClusterAlertsSaTScanDebuggingCheckbox.Checked;
            Settings.Default.SaTScanReplicate56BehaviorMetaFiles = ClusterAlertsReplicate56MetaCheckbox.Checked;
            Settings.Default.SaTScanReplicate56Baseline = ClusterAlertsReplicate56BaselineCheckbox.Checked;
            Settings.Default.UseFirstIsolateForProSimPro = ClusterAlertsUseFirstIsolateCheckbox.Checked;
            Settings.Default.SaTScanKeepTempFilesForDebugging = ClusterAlertsKeepSaTScanTempFilesCheckbox.Checked;
        }

        /// <summary>
        /// Updates modified caliper settings
        /// </summary>
        private void SaveCaliperPreferences()
        {
            Settings.Default.Caliper = CaliperTabCaliperUsedCheckbox.Checked;
            // Values are bounded by each control's Minimum and Maximum, so the decimal-to-int
            // conversion stays in range.
            Settings.Default.CaliperComPortNumber = Convert.ToInt32(CaliperTabComPortNumber.Value);
            Settings.Default.CaliperBaudRate = Convert.ToInt32(CaliperTabBaudRate.Value);
            // SelectedIndex is stored as-is and is -1 when nothing is selected. The stop-bits box
            // is editable (not DropDownList), so typed text that isn't chosen from the list gives
            // -1.
            Settings.Default.CaliperParity = CaliperTabParityComboBox.SelectedIndex;
            Settings.Default.CaliperDataBits = Convert.ToInt32(CaliperTabDataBits.Value);
            Settings.Default.CaliperStopBits = CaliperTabStopBitsComboBox.SelectedIndex;
            Settings.Default.CaliperStrippedCharacters = CaliperTabIgnoredCharacters.Text;
        }

        /// <summary>
        /// Closes without copying controls into Settings.Default, so edits made in the controls are
        /// discarded. Changes already written by a reset button are not undone.
        /// </summary>
        private void CancelChanges(object s, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Browse: data files path
        /// </summary>
        private void BrowseData_Click(object sender, EventArgs e)
        {
            // The wait cursor is set before the dialog is built. The finally block always restores
            // Arrow, even if the dialog throws, rather than restoring whatever cursor was showing
            // before.
            try
            {
                Cursor = Cursors.WaitCursor;
                // The current box text is passed as the starting folder. The box is updated only
                // when the dialog returns OK, so cancelling keeps the old path.
                using (var dlg = new SelectFolderDialog(DataPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        DataPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Browse: Output path
        /// </summary>
        private void BrowseOutput_Click(object sender, EventArgs e)
        {
            // Same pattern as BrowseData_Click, for the output path box.
            try
            {
                Cursor = Cursors.WaitCursor;
                using (var dlg = new SelectFolderDialog(OutputPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        OutputPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Browse: Macros path
        /// </summary>
        private void BrowseMacros_Click(object sender, EventArgs e)
        {
            // Same pattern as BrowseData_Click, for the macros path box.
            try
            {
                Cursor = Cursors.WaitCursor;
                using (var dlg = new SelectFolderDialog(MacrosPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        MacrosPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Browse: Codes path
        /// </summary>
        private void BrowseCodes_Click(object sender, EventArgs e)
        {
            // Same pattern as BrowseData_Click, for the codes path box.
            try
            {
                Cursor = Cursors.WaitCursor;
                using (var dlg = new SelectFolderDialog(CodesPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        CodesPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Browse: Language path
        /// </summary>
        private void BrowseLanguages_Click(object sender, EventArgs e)
        {
            // Same pattern as BrowseData_Click, for the languages path box.
            try
            {
                Cursor = Cursors.WaitCursor;
                using (var dlg = new SelectFolderDialog(LanguagesPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        LanguagesPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Browse: Documentation path
        /// </summary>
        private void BrowseDocumentation_Click(object sender, EventArgs e)
        {
            // Same pattern as BrowseData_Click, for the documentation path box.
            try
            {
                Cursor = Cursors.WaitCursor;
                using (var dlg = new SelectFolderDialog(DocumentationPathTextBox.Text, "", true))
                {
                    if (ShowModalChild(this, dlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        DocumentationPathTextBox.Text = modDatabaseTools.FixPathName(dlg.SelectedPath);
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Choose screen font
        /// </summary>
        private void ScreenFontButton_Click(object sender, EventArgs e)
        {
            using (var fontDialog = new FontDialog())
            {
                fontDialog.ShowEffects = true;
                // The dialog opens on the stored setting, not on the button's current font. After
                // an unsaved pick, reopening it starts from the saved font again.
                fontDialog.Font = Settings.Default.SysScreenFont;
                if (fontDialog.ShowDialog() == DialogResult.OK)
                {
                    // On OK, the chosen font is kept only on the button until Save. Cancel leaves
                    // both the button and the settings unchanged.
                    ScreenFontButton.Font = fontDialog.Font;
                    ScreenFontButton.Text = $"{fontDialog.Font.Name}, {fontDialog.Font.Size}";
                }
            }
        }

        /// <summary>
        /// Choose analysis report font
        /// </summary>
        private void AnalysisReportFontButton_Click(object sender, EventArgs e)
        {
            // Same flow as ScreenFontButton_Click, seeded from AnalysisReportsFont.
            using (var fontDialog = new FontDialog())
            {
                fontDialog.ShowEffects = true;
                fontDialog.Font = Settings.Default.AnalysisReportsFont;
                if (fontDialog.ShowDialog() == DialogResult.OK)
                {
                    AnalysisReportFontButton.Font = fontDialog.Font;
                    AnalysisReportFontButton.Text = $"{fontDialog.Font.Name}, {fontDialog.Font.Size}";
                }
            }
        }

        /// <summary>
        /// Choose clinical report font
        /// </summary>
        private void ClinicalReportsFontButton_Click(object sender, EventArgs e)
        {
            // Same flow as ScreenFontButton_Click, seeded from ClinicalReportsFont.
            using (var fontDialog = new FontDialog())
            {
                fontDialog.ShowEffects = true;
                fontDialog.Font = Settings.Default.ClinicalReportsFont;
                if (fontDialog.ShowDialog() == DialogResult.OK)
                {
                    ClinicalReportsFontButton.Font = fontDialog.Font;
                    ClinicalReportsFontButton.Text = $"{fontDialog.Font.Name}, {fontDialog.Font.Size}";
                }
            }
        }

        /// <summary>
        /// Reset file location preferences
        /// </summary>
        private void FileLocations_ResetPreferencesButton_Click(object sender, EventArgs e)
        {
            // The ResetPreferences string is used for both the prompt text and its caption.
            // Anything other than Yes leaves everything untouched.
            if (MessageBox.Show(Resources.ResetPreferences, Resources.ResetPreferences, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // This runs before the Globals default paths are read on the following lines.
                modMiscellaneous.SetDefaultApplicationPaths();
                // Settings.Default is changed in memory without Save(). A later Save persists
                // these paths, and Cancel does not revert them.
                Settings.Default.DataPath = Globals.s_applicationDataPathDefault;
                Settings.Default.OutputPath = Globals.s_applicationOutputPathDefault;
                Settings.Default.MacroPath = Globals.s_applicationMacroPathDefault;
                Settings.Default.CodePath = Globals.s_applicationCodePath;
                Settings.Default.LanguagePath = Globals.s_applicationLanguagePath;
                Settings.Default.DocumentPath = Globals.s_applicationDocumentPath;
                modMiscellaneous.LoadApplicationSettings();
                // LoadPrefs reloads every tab from Settings.Default. Unsaved edits on the other
                // tabs are replaced by their stored values.
                LoadPrefs(sender, e);
            }
        }

        /// <summary>
        /// Reset font preferences 
        /// </summary>
        private void Fonts_ResetPreferencesButton_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show($"{Resources.Font} - {Resources.ResetPreferences}",
                Resources.ResetPreferences, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Unlike the path reset, this one calls Save() immediately. The default fonts stay
                // persisted even if the dialog is then cancelled.
                Settings.Default.ClinicalReportsFont =  new Font("Consolas", 9);
                Settings.Default.AnalysisReportsFont =  new Font("Consolas", 9);
                Settings.Default.SysScreenFont = new Font("Arial", 9);
                Settings.Default.Save();
                modMiscellaneous.LoadApplicationSettings();
                // Reloading shows the new defaults on the buttons, and also resets every other tab
                // to its stored values.
                LoadPrefs(sender, e);
            }
        }

        /// <summary>
        /// Enables or disables caliper settings
        /// </summary>
        private void CaliperTabCaliperUsedCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            var sendingCheckbox = (CheckBox) sender;
            // Checked starts true in the designer, so LoadPrefs raises this only when the stored
            // Caliper setting is false. Disabling the panel greys out every serial-port control
            // inside it.
            CaliperTabCaliperPanel.Enabled = sendingCheckbox.Checked;
        }

        /// <summary>
        /// Test caliper settings
        /// </summary>
        private void CaliperTabTestCaliperSettingsButton_Click(object sender, EventArgs e)
        {
            // The test uses the controls' current values, not the saved settings, so settings can
            // be tried before saving. Parity and stop bits are passed as list indexes.
            var comPortNumber = Convert.ToInt32(CaliperTabComPortNumber.Value);
            var baudRate = Convert.ToInt32(CaliperTabBaudRate.Value);
            var parityIndex = CaliperTabParityComboBox.SelectedIndex;
            var dataBits = Convert.ToInt32(CaliperTabDataBits.Value);
            var stopBitsIndex = CaliperTabStopBitsComboBox.SelectedIndex;
            var ignoredCharacters = CaliperTabIgnoredCharacters.Text;

            using (var caliperSettingsTest = new CaliperSettingsTest(comPortNumber, baudRate, parityIndex, dataBits, stopBitsIndex, ignoredCharacters))
            {
                // The using block disposes the test dialog once its modal run ends.
                ShowModalChild(this, caliperSettingsTest, false, FormStartPosition.CenterParent);
            }
        }

        // -----------------------------------------------

        /// <summary>
        /// Checks for key press for keyboard shortcuts
        /// </summary>
        private void HandleShortcuts(object s, KeyEventArgs e)
        {
            // KeyPreview is set in the designer, so the form sees key presses before the focused
            // control does.
            if (e.Control)
            {
                switch (e.KeyCode)
                {
                    case Keys.S:
                        // Handled stops the focused control from also processing the key.
                        // PerformClick sends Ctrl+S through SaveSettings exactly like a mouse
                        // click. Other Ctrl combinations fall through untouched.
                        e.Handled = true;
                        SaveChangesButton.PerformClick();
                        break;
                }
            }
        }

        /// <summary>
        /// Each value must equal the position of its page in MainTabContainer, because
        /// ViewSpecificTab passes it straight to SelectTab.
        /// </summary>
        public enum TabIndexes
        {
            FileLocations = 0,
            Fonts = 1,
            ClusterAlerts = 2,
            Caliper = 3
        }
    }
}
