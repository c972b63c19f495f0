/*
 * Drives the option side of the combine/export form: choosing a format resets the format-specific
 * controls, then shows, positions and pre-fills only the controls of that format. Worker-thread
 * progress events reach the labels through BeginInvoke. The Setup methods fill the GLASS,
 * DalmeRix, PrilaLia and data-year lists and preselect their defaults. The default file-name
 * builders read those selections, and the option-change handlers rebuild the names when the
 * selections move. For GLASS, GetSelectedMacros turns the ticked boxes into macro names, and
 * CheckGlassOptionValidity checks that list, held in GlassSelectedMacroList, against the enabled
 * sections and their file names.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using CALNEVIO.GLASS.Library;
using TorroTec;
using NonTranslatedResources = TorroTec.Properties.Resources.NonTranslatedResources;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

/*
 * The part of the combine/export form that the C# pieces call but did not hold: the handlers the
 * designer wires (format choice, GLASS, DalmeRix and PrilaLia options, progress, stop), the option
 * set-ups and the GLASS macro choice. Written after the form's VB twin
 * (CombineExportOrEncryptFilesForm.ProgressAndOptions.vb/.OptionsAndFiles.vb); the formats the VB twin did not have (EARS-Vet,
 * AMRIS, INFECT-AMR, GARRARIX) show their panels the same way.
 */
namespace CALNEVIO
{
    internal partial class ExportCALNEVIO_Data
    {
        private void StopAnalysisButton_Click(object eventSender, EventArgs eventArgs)
        {
            // The user is asked only while the worker is running and no cancel has been requested
            // yet, so clicking again after confirming a cancel does not ask a second time.
            if (WorkerThread != null && WorkerThread.IsBusy && !Globals.CancelAnalysis)
            {
                AskCancel();
            }
        }

        // Progress events come from the worker thread; BeginInvoke moves the label updates to the
        // UI thread without making the worker wait. A closed form takes no more updates.
        private void HandleCombineReportProgress(long progressCount)
        {
            // The IsDisposed check is repeated in each progress handler below, because any of them
            // can still be raised after the user has closed the form.
            if (!IsDisposed)
            {
                // The count is formatted with the current culture's group separator, for example
                // 1234567 shows as "1,234,567" under English settings; the lambda captures
                // progressCount, so each queued update shows its own value.
                BeginInvoke(new Action(() => NumberOfRecordsLabel.Text = $"{TorroTec_Resources.Resources.NumberOfRecords} = {progressCount:#,##0}"));
            }
        }

        private void HandleSummaryProgressMessage(string summaryProgressMessage)
        {
            if (!IsDisposed)
            {
                BeginInvoke(new Action(() => SummaryProgressMessageLabel.Text = summaryProgressMessage));
            }
        }

        private void HandleAnalysisProgress(bool analyzingData, string fileName, long progressCount)
        {
            if (!IsDisposed)
            {
                BeginInvoke(new Action(() =>
                {
                    // The activity text depends on the phase: analysing or reading.
                    string activity = analyzingData ? TorroTec_Resources.Resources.AnalysisInProgress : TorroTec_Resources.Resources.ReadingFile;
                    // With no file name (null or empty) only the activity is shown; otherwise the
                    // two are joined, for example "Reading file - lab1.sqlite" if that is the
                    // resource text and file.
                    SummaryProgressMessageLabel.Text = string.IsNullOrEmpty(fileName) ? activity : $"{activity} - {fileName}";
                    // Both labels are set in one UI-thread call, so the message and the count
                    // always come from the same event.
                    NumberOfRecordsLabel.Text = $"{TorroTec_Resources.Resources.NumberOfRecords} = {progressCount:#,##0}";
                }));
            }
        }

        private void AnalysisReportCompletionHandler(bool analyzingData, long total)
        {
            if (!IsDisposed)
            {
                BeginInvoke(new Action(() =>
                {
                    // At completion an analysis shows its finished text; a read-only pass keeps
                    // the reading text, and the count shows the final total.
                    SummaryProgressMessageLabel.Text = analyzingData ? TorroTec_Resources.Resources.AnalysisFinished : TorroTec_Resources.Resources.ReadingFile;
                    NumberOfRecordsLabel.Text = $"{TorroTec_Resources.Resources.NumberOfRecords} = {total:#,##0}";
                }));
            }
        }

        /// <summary>
        /// Every format-specific control is reset to its hidden or enabled default first; each case
        /// then shows only its own controls.
        /// </summary>
        private void CombineFileFormatComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            EGASP_Panel.Visible = false;
            PrilaLia_Panel.Visible = false;
            GlassOptionsPanel.Visible = false;
            WelveTecs_DataYearPanel.Visible = false;
            EV_Panel.Visible = false;
            AMRIS_OptionsPanel.Visible = false;
            INFECT_AMR_Panel.Visible = false;
            GARRARIX_Panel.Visible = false;
            // The browse button and the single output box are restored here because the GLASS case
            // hides them and nothing else turns them back on.
            BrowseFilesButton.Enabled = true;
            BrowseFilesButton.Visible = true;
            OutputFile1TextBox.Enabled = true;
            OutputFile1TextBox.Visible = true;
            NewDataFileLabel.Visible = true;
            DalmeRix_Panel.Visible = false;
            EARSNetDataSourceLabel.Visible = false;
            EARSNetDataSourceTextBox.Visible = false;
            EARSNetBreakpointsLabel.Visible = false;
            EARSNetDataYearComboBox.Visible = false;
            // Re-enabled on every change because the CAPTURA case disables it; leaving it disabled
            // would lock the box for the other formats.
            EncryptPatientInformationCheckbox.Enabled = true;
            EncryptPatientInformationCheckbox.Visible = false;
            ConfigureEncryptionSettingsButton.Visible = false;
            ExportDatesPanel.Visible = false;
            ExportOptionsPanel.Visible = false;
            // DHIS2 disables this group box, so the reset turns it back on for plain text export.
            ExportOptions_HorizontalVerticalGroupBox.Enabled = true;
            OutputFileTypeComboBox.Enabled = true;
            OutputFileTypeComboBox.Visible = false;

            // Warnings of a data file type or option change have already been given.
            OutputFile1TextBox.Text = string.Empty;

            // The combo holds KeyValuePair<string, string> items; the format code is the Value. An
            // item must be selected, because the unboxing cast cannot take null.
            var selectedFormat = (KeyValuePair<string, string>)CombineFileFormatComboBox.SelectedItem;
            // A null Value becomes an empty string, which matches no format, so only the reset
            // defaults above stay on screen.
            string format = selectedFormat.Value ?? "";
            if (format == DataFileFormats.EARSNetCAESAR || format == DataFileFormats.PAHO_ReLAVRA)
            {
                bool useCodesDefaultedIfNotFound = true;
                // The two-letter code is worked out once and then used twice: in the TESSy data
                // source text and in the pre-check of specimen encryption.
                string countryCodeIso2 = modLang.GetIsoCountryCode2Letter(Globals.Laboratory.CountryCode, ref useCodesDefaultedIfNotFound);

                if (format == DataFileFormats.EARSNetCAESAR)
                {
                    // For CAESAR the label reads the network name, the hyphen spacer and the data
                    // source caption, and the source box is pre-filled, for example "DK-EARS-Net".
                    EARSNetDataSourceLabel.Text = NonTranslatedResources.EARSNet_CAESAR + TextConstants.HyphenSpacer + TorroTec_Resources.Resources.DataSource;
                    EARSNetDataSourceLabel.Visible = true;
                    EARSNetDataSourceTextBox.Visible = true;
                    EARSNetDataSourceTextBox.Text = GetTessyDataSource(countryCodeIso2);
                    EARSNetBreakpointsLabel.Visible = true;
                    EARSNetDataYearComboBox.Visible = true;
                }

                EncryptPatientInformationCheckbox.Text = TorroTec_Resources.Resources.EncryptSpecimenNumber;
                EncryptPatientInformationCheckbox.Visible = true;
                // Specimen number encryption is pre-checked only for these two countries.
                EncryptPatientInformationCheckbox.Checked = new[] { "DK", "SI" }.Contains(countryCodeIso2);
            }
            else if (format == DataFileFormats.EARSVet)
            {
                // The panel takes the place of the encryption checkbox, which the reset has hidden
                // and this case leaves hidden. The PrilaLia, AMRIS, INFECT-AMR and GARRARIX cases
                // below place their panels the same way.
                EV_Panel.Left = EncryptPatientInformationCheckbox.Left;
                EV_Panel.Top = EncryptPatientInformationCheckbox.Top;
                EV_Panel.Visible = true;
            }
            else if (format == DataFileFormats.WHO_IndividualStudy || format == DataFileFormats.GLASS_Fungi)
            {
                EncryptPatientInformationCheckbox.Text = TorroTec_Resources.Resources.EncryptSpecimenNumber;
                EncryptPatientInformationCheckbox.Visible = true;
                // For these study formats the specimen number is always pre-checked for
                // encryption, whatever the country; the user can still clear it.
                EncryptPatientInformationCheckbox.Checked = true;

                // The panels are chained by position: the data year panel first, the dates below it.
                WelveTecs_DataYearPanel.Left = EncryptPatientInformationCheckbox.Left - 3;
                // The 5-pixel gap and the 3-pixel left offset line the panel edge up under the
                // checkbox text.
                WelveTecs_DataYearPanel.Top = EncryptPatientInformationCheckbox.Bottom + 5;
                WelveTecs_DataYearPanel.Visible = true;

                if (format == DataFileFormats.GLASS_Fungi)
                {
                    // The fungal period defaults to the whole previous calendar year.
                    int previousYear = DateTime.Now.Year - 1;
                    // For example, in 2024 the period becomes 1 January 2023 to 31 December 2023;
                    // the pickers are overwritten on each selection of this format.
                    ExportDates_ReportPeriodStartDatePicker.Value = new DateTime(previousYear, 1, 1);
                    ExportDates_ReportPeriodEndDatePicker.Value = new DateTime(previousYear, 12, 31);

                    // The dates panel hangs below the data year panel, so it must be placed after
                    // that panel, whose Bottom it reads.
                    ExportDatesPanel.Left = WelveTecs_DataYearPanel.Left - 3;
                    ExportDatesPanel.Top = WelveTecs_DataYearPanel.Bottom + 5;
                    ExportDatesPanel.Visible = true;
                }
            }
            else if (format == DataFileFormats.CALTELIO_Study)
            {
                // The EGASP period runs from the first of last month to today.
                DateTime lastMonth = DateTime.Now.AddMonths(-1);
                // For example, on 15 March 2024 the period is 1 February 2024 to 15 March 2024; on
                // 10 January 2024, AddMonths rolls back to December, giving 1 December 2023 to 10
                // January 2024.
                ExportDates_ReportPeriodStartDatePicker.Value = new DateTime(lastMonth.Year, lastMonth.Month, 1);
                ExportDates_ReportPeriodEndDatePicker.Value = DateTime.Now.Date;

                ExportDatesPanel.Left = EncryptPatientInformationCheckbox.Left - 3;
                ExportDatesPanel.Top = EncryptPatientInformationCheckbox.Top;
                ExportDatesPanel.Visible = true;

                // The EGASP panel is placed after the dates panel because it is positioned from
                // that panel's Bottom.
                EGASP_Panel.Left = ExportDatesPanel.Left;
                EGASP_Panel.Top = ExportDatesPanel.Bottom + 5;
                EGASP_Panel.Visible = true;
            }
            else if (format == DataFileFormats.GLASS)
            {
                // GLASS writes a RIS file and a samples file named in its own panel, so the single
                // output name and its browse button are hidden.
                OutputFile1TextBox.Visible = false;
                BrowseFilesButton.Visible = false;
                NewDataFileLabel.Visible = false;

                // The GLASS panel sits below the save-as label, taking the space the hidden output
                // controls left.
                GlassOptionsPanel.Left = SaveAsTypeLabel.Left;
                GlassOptionsPanel.Top = SaveAsTypeLabel.Bottom + 20;
                GlassOptionsPanel.Visible = true;

                // Defaults only fill empty boxes, so names already entered survive a format switch.
                if (string.IsNullOrEmpty(SamplesFileNameTextBox.Text))
                {
                    // The default name comes from the data year and data set now selected in the
                    // GLASS panel.
                    SamplesFileNameTextBox.Text = GetDefaultSampleFileName();
                }

                if (string.IsNullOrEmpty(RISFileNameTextBox.Text))
                {
                    RISFileNameTextBox.Text = GetDefaultRisFileName();
                }
            }
            else if (format == DataFileFormats.DalmeRix)
            {
                // The DalmeRix panel sits under the output box, which stays visible for this
                // format.
                DalmeRix_Panel.Left = OutputFile1TextBox.Left;
                DalmeRix_Panel.Top = OutputFile1TextBox.Bottom + 5;
                DalmeRix_Panel.Visible = true;
                DalmeRix_Panel.Enabled = true;
            }
            else if (format == DataFileFormats.DHIS2 || format == DataFileFormats.Text)
            {
                if (format == DataFileFormats.DHIS2)
                {
                    // DHIS2 puts the export options just under the save-as label; plain text, in
                    // the else branch, puts them under the encryption checkbox.
                    ExportOptionsPanel.Left = SaveAsTypeLabel.Left;
                    ExportOptionsPanel.Top = SaveAsTypeLabel.Bottom + 10;
                    // DHIS2 shows the export options but not the horizontal/vertical choice.
                    ExportOptions_HorizontalVerticalGroupBox.Enabled = false;
                }
                else
                {
                    ExportOptionsPanel.Left = EncryptPatientInformationCheckbox.Left;
                    ExportOptionsPanel.Top = EncryptPatientInformationCheckbox.Bottom;
                }
                ExportOptionsPanel.Visible = true;

                // DHIS2 and text export offer patient-information encryption with its settings
                // button. The button's Enabled state follows the checkbox through its
                // CheckedChanged handler.
                EncryptPatientInformationCheckbox.Text = TorroTec_Resources.Resources.EncryptPatientInformation1;
                EncryptPatientInformationCheckbox.Visible = true;
                ConfigureEncryptionSettingsButton.Visible = true;

                // The export field arrays start again from one slot, so no field info of an
                // earlier selection is reused.
                modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
                // One-slot arrays are passed by ref, and PutDataFieldInfoInArrays writes the lab
                // data fields' names, types, lengths and descriptions into them.
                string[] fieldNames = new string[1];
                string[] fieldTypes = new string[1];
                int[] fieldLengths = new int[1];
                string[] fieldDescriptions = new string[1];
                modDatabaseTools.PutDataFieldInfoInArrays(ref Globals.s_labDataFields, ref fieldNames, ref fieldTypes, ref fieldLengths, ref fieldDescriptions);
                // The four arrays are stored on the form together, so the name, type, length and
                // description of a field share the same index.
                ExportLabFieldNames = fieldNames;
                ExportFieldTypes = fieldTypes;
                ExportFieldLengths = fieldLengths;
                ExportFieldDescriptions = fieldDescriptions;
            }
            else if (format == DataFileFormats.CALNEVIO || format == DataFileFormats.CAPTURA)
            {
                // CALNEVIO and CAPTURA exports also show the output file type choice.
                EncryptPatientInformationCheckbox.Text = TorroTec_Resources.Resources.EncryptPatientInformation1;
                EncryptPatientInformationCheckbox.Visible = true;
                if (format == DataFileFormats.CAPTURA)
                {
                    // CAPTURA always exports with patient information encrypted.
                    EncryptPatientInformationCheckbox.Checked = true;
                    // The reset at the top re-enables the checkbox when another format is chosen
                    // later.
                    EncryptPatientInformationCheckbox.Enabled = false;
                }
                ConfigureEncryptionSettingsButton.Visible = true;
                OutputFileTypeComboBox.Visible = true;
            }
            else if (format == DataFileFormats.TelviRen_Model_A || format == DataFileFormats.TelviRen_Model_B)
            {
                // The PrilaLia panel covers both TelviRen models; the model only changes the A or
                // B suffix of the default file name.
                PrilaLia_Panel.Left = EncryptPatientInformationCheckbox.Left;
                PrilaLia_Panel.Top = EncryptPatientInformationCheckbox.Top;
                PrilaLia_Panel.Visible = true;
                // The VB twin also ran PrilaLia_OptionChanged on a format change.
                OutputFile1TextBox.Text = GetDefaultPrilaLia_FileName(format == DataFileFormats.TelviRen_Model_A);
            }
            else if (format == DataFileFormats.AMRIS)
            {
                // The AMRIS options take the place of the encryption checkbox.
                AMRIS_OptionsPanel.Left = EncryptPatientInformationCheckbox.Left;
                AMRIS_OptionsPanel.Top = EncryptPatientInformationCheckbox.Top;
                AMRIS_OptionsPanel.Visible = true;
            }
            else if (format == DataFileFormats.INFECT_AMR)
            {
                // The INFECT-AMR panel takes the place of the encryption checkbox.
                INFECT_AMR_Panel.Left = EncryptPatientInformationCheckbox.Left;
                INFECT_AMR_Panel.Top = EncryptPatientInformationCheckbox.Top;
                INFECT_AMR_Panel.Visible = true;
            }
            else if (format == DataFileFormats.GARRARIX)
            {
                // The GARRARIX panel takes the place of the encryption checkbox.
                GARRARIX_Panel.Left = EncryptPatientInformationCheckbox.Left;
                GARRARIX_Panel.Top = EncryptPatientInformationCheckbox.Top;
                GARRARIX_Panel.Visible = true;
            }
        }

        /// <summary>
        /// The proposed TESSy data source of the country's EARS-Net submission: the two-letter
        /// country code and the network, e.g. "DK-EARS-Net". The user can change it.
        /// </summary>
        private static string GetTessyDataSource(string countryCodeIso2) => $"{countryCodeIso2}-EARS-Net";

        /// <summary>
        /// The settings button is usable only while encryption is ticked.
        /// </summary>
        private void EncryptPatientInformationCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // Fires also when code sets Checked, so a pre-checked format enables the button too.
            ConfigureEncryptionSettingsButton.Enabled = ((CheckBox)sender).Checked;
        }

        private void BrowseForSamplesFile(object s, EventArgs e)
        {
            // The default name given here is used only when the samples box is empty.
            BrowseForGlassFile(SamplesFileNameTextBox, GetDefaultSampleFileName());
        }

        private void BrowseForRisFile(object s, EventArgs e)
        {
            // The default name given here is used only when the RIS box is empty.
            BrowseForGlassFile(RISFileNameTextBox, GetDefaultRisFileName());
        }

        /// <summary>
        /// The dialog starts from the name in the box, or from the default name; the box changes
        /// only when the user confirms.
        /// </summary>
        private void BrowseForGlassFile(TextBox fileNameTextBox, string defaultFileName)
        {
            try
            {
                // The wait cursor is set before the dialog is built; the finally block puts the
                // arrow back even if the dialog throws.
                Cursor = Cursors.WaitCursor;
                // The using block disposes the dialog once the chosen name has been copied out.
                using (SaveFileDialog fileDialog = GenerateDefaultSaveFileDialog())
                {
                    // A cancelled dialog leaves the box as it was.
                    fileDialog.FileName = string.IsNullOrEmpty(fileNameTextBox.Text) ? defaultFileName : fileNameTextBox.Text;
                    if (fileDialog.ShowDialog() == DialogResult.OK)
                    {
                        fileNameTextBox.Text = fileDialog.FileName;
                    }
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        private void ToggleSamplesPanel(object s, EventArgs e)
        {
            // Unticking the samples section disables its panel, and GetSelectedMacros then skips
            // all its sample types, whatever their own boxes show.
            SamplesPanel.Enabled = EnableSampleStatisticsCheckbox.Checked;
        }

        private void ToggleRISPanel(object s, EventArgs e)
        {
            // Unticking the RIS section disables its panel, and GetSelectedMacros then skips all
            // its RIS types, whatever their own boxes show.
            RISPanel.Enabled = EnableRISCheckbox.Checked;
        }

        private void SetupGlassOptions()
        {
            DateTime today = DateTime.Now;
            // Clearing first keeps a repeated setup from adding the years twice.
            DataYear.Items.Clear();
            // 50 years back to 5 ahead; the previous year is preselected.
            for (int i = -50; i <= 5; i++)
            {
                // For example, in 2024 the items run from "1974" to "2029", 56 strings in
                // ascending order.
                DataYear.Items.Add(today.AddYears(i).ToString("yyyy"));
            }
            // The string "2023" in that example selects the matching item, because strings compare
            // by value.
            DataYear.SelectedItem = today.AddYears(-1).ToString("yyyy");

            // Data set i is shown at index i-1; the file names add 1 to SelectedIndex.
            GLASSDataSet.Items.Clear();
            for (int i = 1; i <= 5; i++)
            {
                // The resource caption loses its trailing colon and spaces, so a caption reading
                // "Data set:" gives items "Data set 1" to "Data set 5".
                GLASSDataSet.Items.Add($"{TorroTec_Resources.Resources.DataSetColon.TrimEnd(':', ' ')} {i}");
            }
            GLASSDataSet.SelectedIndex = 0;
        }

        /// <summary>
        /// For example "GLASS-XX-2023-DS1-RIS.txt" in the output folder.
        /// </summary>
        private string GetDefaultRisFileName()
        {
            // The output path is joined by plain concatenation, so it must end with a directory
            // separator. Index 0 gives DS1, and with no year selected that part of the name is
            // empty.
            return Path.GetFullPath($"{Globals.s_applicationOutputPathCurrent}GLASS-{Globals.Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-RIS.txt");
        }

        private string GetDefaultSampleFileName()
        {
            // This is built like the RIS name, with "-Sample" in place of "-RIS", so both names
            // change together when the year or data set changes.
            return Path.GetFullPath($"{Globals.s_applicationOutputPathCurrent}GLASS-{Globals.Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-Sample.txt");
        }

        /// <summary>
        /// A section's macros are added only while its enable box is ticked; RIS macros come first.
        /// </summary>
        private List<string> GetSelectedMacros()
        {
            // The result is a new list on each call; the caller stores it in
            // GlassSelectedMacroList before CheckGlassOptionValidity reads it.
            var macroList = new List<string>();
            if (EnableRISCheckbox.Checked)
            {
                // Each body site adds one macro, in a fixed order: anorectal, blood, CSF, lower
                // respiratory, pharyngeal, stool, urine, urogenital.
                if (RIS_Anorectal.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Anorectal);
                if (RIS_Blood.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Blood);
                if (RIS_CSF.Checked) macroList.Add(MacroTemplates.GLASS_RIS_CerebrospinalFluid);
                if (RIS_LowerRespiratoryTract.Checked) macroList.Add(MacroTemplates.GLASS_RIS_LowerRespiratoryTract);
                if (RIS_Pharyngeal.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Pharyngeal);
                if (RIS_Stool.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Stool);
                if (RIS_Urine.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Urine);
                if (RIS_Urogenital.Checked) macroList.Add(MacroTemplates.GLASS_RIS_Urogenital);
            }

            if (EnableSampleStatisticsCheckbox.Checked)
            {
                // The sample macros follow the same body-site order as the RIS ones.
                if (SampleAnorectal.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Anorectal);
                if (SampleBlood.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Blood);
                if (SampleCSF.Checked) macroList.Add(MacroTemplates.GLASS_Samples_CerebrospinalFluid);
                if (SampleLowerResp.Checked) macroList.Add(MacroTemplates.GLASS_Samples_LowerRespiratoryTract);
                if (SamplePharyngeal.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Pharyngeal);
                if (SampleStool.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Stool);
                if (SampleUrine.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Urine);
                if (SampleUrogenital.Checked) macroList.Add(MacroTemplates.GLASS_Samples_Urogenital);
            }

            return macroList;
        }

        /// <summary>
        /// These tables sort the macros in GlassSelectedMacroList into the RIS and sample sections;
        /// they list the same eight body sites as GetSelectedMacros.
        /// </summary>
        private static readonly string[] s_glassRisMacros = { MacroTemplates.GLASS_RIS_Anorectal, MacroTemplates.GLASS_RIS_Blood, MacroTemplates.GLASS_RIS_CerebrospinalFluid, MacroTemplates.GLASS_RIS_LowerRespiratoryTract, MacroTemplates.GLASS_RIS_Pharyngeal, MacroTemplates.GLASS_RIS_Stool, MacroTemplates.GLASS_RIS_Urine, MacroTemplates.GLASS_RIS_Urogenital };
        /// <summary>
        /// The sample table must be kept in step with the sample macros added in GetSelectedMacros,
        /// or the validity check would miss them.
        /// </summary>
        private static readonly string[] s_glassSamplesMacros = { MacroTemplates.GLASS_Samples_Anorectal, MacroTemplates.GLASS_Samples_Blood, MacroTemplates.GLASS_Samples_CerebrospinalFluid, MacroTemplates.GLASS_Samples_LowerRespiratoryTract, MacroTemplates.GLASS_Samples_Pharyngeal, MacroTemplates.GLASS_Samples_Stool, MacroTemplates.GLASS_Samples_Urine, MacroTemplates.GLASS_Samples_Urogenital };

        /// <summary>
        /// Reads GlassSelectedMacroList (set from GetSelectedMacros first). False for an empty
        /// list, for an enabled section with none of its macros, and, when checkFileNames is set,
        /// for an enabled section without its output file. Nothing enabled is not valid either.
        /// </summary>
        private bool CheckGlassOptionValidity(bool checkFileNames)
        {
            // A null or empty list means nothing was ticked, so the options are invalid before any
            // section is looked at.
            if (GlassSelectedMacroList == null || GlassSelectedMacroList.Count == 0)
            {
                return false;
            }

            bool hasSomethingToExport = false;
            if (EnableRISCheckbox.Checked)
            {
                // For example, with RIS enabled but only sample macros in the list, Exists finds
                // no RIS macro and the method returns false at once.
                if (!GlassSelectedMacroList.Exists(m => s_glassRisMacros.Contains(m)) || (checkFileNames && string.IsNullOrEmpty(GlassRisFile)))
                {
                    return false;
                }
                // The flag is set only after a section passes both of its checks.
                hasSomethingToExport = true;
            }

            if (EnableSampleStatisticsCheckbox.Checked)
            {
                // The file-name check is skipped when checkFileNames is false, so this call can
                // test only the macro choice.
                if (!GlassSelectedMacroList.Exists(m => s_glassSamplesMacros.Contains(m)) || (checkFileNames && string.IsNullOrEmpty(GlassSampleFile)))
                {
                    return false;
                }
                hasSomethingToExport = true;
            }

            // With neither section ticked the flag stays false, so a list left over from an
            // earlier choice still fails.
            return hasSomethingToExport;
        }

        /// <summary>
        /// A change of year or data set, while GLASS is the chosen format, resets both GLASS file
        /// names to their defaults.
        /// </summary>
        private void GlassOptionChanged(object s, EventArgs e)
        {
            // SelectedItem is null when no format is chosen, and it is tested before the unboxing
            // cast.
            object selectedItem = CombineFileFormatComboBox.SelectedItem;
            if (selectedItem != null && ((KeyValuePair<string, string>)selectedItem).Value == DataFileFormats.GLASS)
            {
                // Unlike the format switch, which fills only empty boxes, this overwrites both
                // names, including ones typed by hand.
                RISFileNameTextBox.Text = GetDefaultRisFileName();
                SamplesFileNameTextBox.Text = GetDefaultSampleFileName();
            }
        }

        /// <summary>
        /// When GLASS data goes to DHIS2, the RIS and sample file inputs are locked.
        /// </summary>
        private void GLASS_ExportToDHIS2Checkbox_CheckedChanged(object sender, EventArgs e)
        {
            // When the DHIS2 box is cleared, all four controls are enabled again.
            bool toDhis2 = ((CheckBox)sender).Checked;
            RISFileNameTextBox.Enabled = !toDhis2;
            BrowseRISFile.Enabled = !toDhis2;
            SamplesFileNameTextBox.Enabled = !toDhis2;
            BrowseSamplesFile.Enabled = !toDhis2;
        }

        private void SetupDalmeRixOptions()
        {
            DateTime today = DateTime.Now;
            // The reporting period defaults to the previous month.
            DateTime reportingDefault = today.AddMonths(-1);

            DalmeRix_Month.Items.Clear();
            // The months go into a DataTable bound as the data source, so the display text and the
            // month number can differ.
            var monthTable = new DataTable();
            // Columns added without a type hold strings, so the month numbers are stored as "1" to
            // "12".
            monthTable.Columns.Add(new DataColumn("Text"));
            monthTable.Columns.Add(new DataColumn("Value"));
            for (int i = 1; i <= 12; i++)
            {
                // The year 2015 serves only to build a date; MMMM gives the month name in the
                // current culture, for example "January".
                monthTable.Rows.Add(new DateTime(2015, i, 1).ToString("MMMM", CultureInfo.CurrentCulture), i);
            }
            DalmeRix_Month.DataSource = monthTable;
            DalmeRix_Month.DisplayMember = "Text";
            DalmeRix_Month.ValueMember = "Value";
            // The selected value is given as an invariant string to match the string "Value"
            // column.
            DalmeRix_Month.SelectedValue = reportingDefault.Month.ToString(CultureInfo.InvariantCulture);

            DalmeRix_Year.Items.Clear();
            // The year table is built the same way as the month table, with untyped string
            // columns.
            var yearTable = new DataTable();
            yearTable.Columns.Add("Text");
            yearTable.Columns.Add("Value");
            // For example, in 2024 this covers 1974 to 2026, 53 years; the default year (this year
            // or last) is always in that range.
            for (int i = -50; i <= 2; i++)
            {
                var yearValue = new DateTime(today.AddYears(i).Year, 1, 1);
                yearTable.Rows.Add(yearValue.ToInvarientString("yyyy"), yearValue.Year);
            }
            DalmeRix_Year.DataSource = yearTable;
            DalmeRix_Year.DisplayMember = "Text";
            DalmeRix_Year.ValueMember = "Value";
            // The year is set as a string to match the string values in the bound column.
            DalmeRix_Year.SelectedValue = reportingDefault.Year.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// The first day of the chosen DalmeRix month.
        /// </summary>
        private DateTime ExtractDateFromDalmeRixOptions()
        {
            // Both selected values are the strings stored in the bound tables, so int.Parse turns
            // them back into numbers; year "2023" and month "12" give 1 December 2023.
            int spanYear = int.Parse(DalmeRix_Year.SelectedValue.ToString());
            int spanMonth = int.Parse(DalmeRix_Month.SelectedValue.ToString());
            return new DateTime(spanYear, spanMonth, 1);
        }

        /// <summary>
        /// Returns the GLASS data year as a number, for example "2023" gives 2023; a year must be
        /// selected.
        /// </summary>
        private int GetSelectedYear()
        {
            // Parsed with the culture SetupGlassOptions wrote the items in.
            return DateTime.ParseExact(DataYear.SelectedItem.ToString(), "yyyy", Thread.CurrentThread.CurrentCulture).Year;
        }

        private void UseDalmeRixDateRangeCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // The DalmeRix date panel is usable only while its checkbox is ticked.
            DalmeRix_DatePanel.Enabled = ((CheckBox)sender).Checked;
        }

        private void SetupPrilaLia_Options()
        {
            // Years are added as ints, newest first, so in 2024 the list runs from 2024 down to
            // 2015 and index 0 preselects the current year.
            for (int yearIndex = DateTime.Now.Year; yearIndex >= 2015; yearIndex--)
            {
                PrilaLia_DataYear.Items.Add(yearIndex);
            }
            PrilaLia_DataYear.SelectedIndex = 0;

            // Item1 is the label shown, Item2 the code that goes into the file name.
            var dataRepresentativeness = new List<Tuple<string, string>>
            {
                new Tuple<string, string>(TorroTec_Resources.Resources.LocalPilotSurveillance, TelviRen.Constants.DataRepresentativeness.LocalPilot),
                new Tuple<string, string>(TorroTec_Resources.Resources.NationalPilotSurveillance, TelviRen.Constants.DataRepresentativeness.NationalPilot),
                new Tuple<string, string>(TorroTec_Resources.Resources.SystematicSurveillance, TelviRen.Constants.DataRepresentativeness.Systematic)
            };
            // DisplayMember and ValueMember are set before DataSource, so binding uses them at
            // once and SelectedValue returns the Item2 code.
            PrilaLia_DataRepresentativenessDropDown.DisplayMember = "Item1";
            PrilaLia_DataRepresentativenessDropDown.ValueMember = "Item2";
            PrilaLia_DataRepresentativenessDropDown.DataSource = dataRepresentativeness;
            // Index 0 preselects local pilot surveillance.
            PrilaLia_DataRepresentativenessDropDown.SelectedIndex = 0;

            var surveillanceProgram = new List<Tuple<string, string>>
            {
                new Tuple<string, string>(DynamicTranslator.CodeList("Healthy terrestrial animals and their environment"), TelviRen.Constants.SurveillanceProgram.HealthyTerrestrialAnimals_ANIMPH),
                new Tuple<string, string>(DynamicTranslator.CodeList("Diseased terrestrial animals"), TelviRen.Constants.SurveillanceProgram.DiseasedTerrestrialAnimals_ANIMAH),
                new Tuple<string, string>(DynamicTranslator.CodeList("Healthy aquatic animals and their environment"), TelviRen.Constants.SurveillanceProgram.HealthyAquaticAnimals_AQUAPH),
                new Tuple<string, string>(DynamicTranslator.CodeList("Diseased aquatic animals"), TelviRen.Constants.SurveillanceProgram.DiseasedAquaticAnimals_AQUAAH),
                new Tuple<string, string>(DynamicTranslator.CodeList("Food commodities"), TelviRen.Constants.SurveillanceProgram.FoodCommodities_FOODPH)
            };
            PrilaLia_SurveillanceProgramDropDown.DisplayMember = "Item1";
            PrilaLia_SurveillanceProgramDropDown.ValueMember = "Item2";
            PrilaLia_SurveillanceProgramDropDown.DataSource = surveillanceProgram;
            // Index 0 preselects the healthy terrestrial animals programme.
            PrilaLia_SurveillanceProgramDropDown.SelectedIndex = 0;
        }

        /// <summary>
        /// Serves the year, representativeness, programme and format lists: for PrilaLia Model A
        /// or B the output name is set to its default.
        /// </summary>
        private void PrilaLia_OptionChanged(object s, EventArgs e)
        {
            object fileType = CombineFileFormatComboBox.SelectedItem;
            if (fileType != null)
            {
                // The format is tested before the name is rebuilt, so changing these lists under
                // another format leaves the output name alone.
                string format = ((KeyValuePair<string, string>)fileType).Value;
                if (format == DataFileFormats.TelviRen_Model_A || format == DataFileFormats.TelviRen_Model_B)
                {
                    OutputFile1TextBox.Text = GetDefaultPrilaLia_FileName(format == DataFileFormats.TelviRen_Model_A);
                }
            }
        }

        /// <summary>
        /// For 2023 and Model B: {country}_2023_{representativeness}_{programme}_OPTB.csv in the
        /// output folder.
        /// </summary>
        private string GetDefaultPrilaLia_FileName(bool modelA)
        {
            // The year is the int item and the two codes are the selected Item2 values; the output
            // path is joined by concatenation, so it must end with a separator.
            return Path.GetFullPath($"{Globals.s_applicationOutputPathCurrent}{Globals.Laboratory.CountryCode}_{PrilaLia_DataYear.SelectedItem}_{PrilaLia_DataRepresentativenessDropDown.SelectedValue}_{PrilaLia_SurveillanceProgramDropDown.SelectedValue}_OPT{(modelA ? "A" : "B")}.csv");
        }

        /// <summary>
        /// Invalid records can be suppressed only when the feedback report, which finds them, is
        /// made.
        /// </summary>
        private void PrilaLia_GenerateFeedbackReportCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // The suppress checkbox's own tick is not cleared when it is disabled.
            PrilaLia_SuppressInvalidDataCheckbox.Enabled = PrilaLia_GenerateFeedbackReportCheckbox.Checked;
        }

        private void SetupWelveTecOptions()
        {
            // 56 years in ascending order; the previous year is preselected (boxed ints match by value).
            DateTime creationDate = DateTime.Today;
            // For example, in 2024 the items run from 1974 to 2029 as ints, and 2023 is
            // preselected.
            for (int yearIndex = -50; yearIndex <= 5; yearIndex++)
            {
                WelveTecs_DataYearSelection.Items.Add(creationDate.AddYears(yearIndex).Year);
            }
            WelveTecs_DataYearSelection.SelectedItem = creationDate.Year - 1;
        }

        /// <summary>
        /// GLASS line listings: the sample statistics are made per sample type; no unknown type.
        /// </summary>
        private static MacroPreparation.AnalysisFiles WelveTec_Individual_SamplesMacros(FileNameInfo[] inputDataFiles)
        {
            // The eight sample types match the sample macros in s_glassSamplesMacros, in the same
            // order.
            var glassSampleTypes = new List<string>
            {
                MacroTemplates.GLASS_Samples_Anorectal,
                MacroTemplates.GLASS_Samples_Blood,
                MacroTemplates.GLASS_Samples_CerebrospinalFluid,
                MacroTemplates.GLASS_Samples_LowerRespiratoryTract,
                MacroTemplates.GLASS_Samples_Pharyngeal,
                MacroTemplates.GLASS_Samples_Stool,
                MacroTemplates.GLASS_Samples_Urine,
                MacroTemplates.GLASS_Samples_Urogenital
            };
            // MacroPreparation.CreateReportAndMacros builds the report and macros from the given
            // input files and sample types.
            return MacroPreparation.CreateReportAndMacros(inputDataFiles, glassSampleTypes);
        }

        /// <summary>
        /// Fungal line listings are split only into blood samples.
        /// </summary>
        private static MacroPreparation.AnalysisFiles WelveTec_Fungal_SamplesMacros(FileNameInfo[] inputDataFiles)
        {
            // The list holds only the fungal blood-sample macro.
            return MacroPreparation.CreateReportAndMacros(inputDataFiles, new List<string> { MacroTemplates.Fungal_Samples_Blood });
        }
    }
}
