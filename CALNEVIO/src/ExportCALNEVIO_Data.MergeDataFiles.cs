/*
 * Checks the export options chosen on the form for the selected combine format, copies them into
 * the form's fields, and starts a background merge. The handler first disables the controls and
 * clears the global cancellation flags, then works out the default file extension and output
 * folder for the format and splits the output text box into folder and file name. Each
 * format-specific branch that follows either stores its settings or shows a message, re-enables
 * the controls and returns. The DHIS2 and GLASS branches also save the parent organisation unit to
 * user settings. Only when every check passes is a new BackgroundWorker created, wired to
 * RunProcess and WorkerThreadCompleted, and started with the form's cultures.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CALNEVIO.DalmeRix.Library;
using CALNEVIO.GLASS.Library;
using TorroTec;
using DHIS2 = TorroTec.DHIS2;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class ExportCALNEVIO_Data : FormTemplate
    {
        // Validate Export Options and Run Analysis.
        private void MergeDataFilesButton_Click(object eventSender, EventArgs eventArgs)
        {
            // Passed by reference to modDatabaseTools.FileExists and read afterwards to stop the
            // run. It stays false for CALTELIO_Study, which never makes that call.
            bool fileReplaceCancelled = false;

            // The controls are locked before any check, so every early return below has to call
            // ToggleControls(true); a return without it would leave the form disabled.
            ToggleControls(false);
            // Both flags are cleared here, so a cancel requested during an earlier run does not
            // carry into this one.
            Globals.s_userRequestedCancellation = false;
            Globals.CancelAnalysis = false;

            // Entry 0 of _combineDataFiles is not one of the data files (the name check below
            // skips it with Skip(1)), so a count of 1 means the user has chosen no data files.
            if (_combineDataFiles.Count() == 1)
            {
                _ = MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotEnteredAnyDataFilesToAnalyze);
                ToggleControls(true);
                return;
            }

            // Most formats default to the application data folder; GARRARIX switches to the output
            // folder in the switch below.
            string outputPath = Globals.s_applicationDataPathCurrent;

            // The combo box holds key/value pairs. Value is the format identifier compared against
            // the DataFileFormats members throughout this handler.
            var selectedFormat = (KeyValuePair<string, string>)CombineFileFormatComboBox.SelectedItem;

            _combineFileFormat = selectedFormat.Value;
            string fileExtension = string.Empty;

            // Each case uses a guarded var pattern, which lets it compare against DataFileFormats
            // members that need not be compile-time constants. The ?? "" turns a null on either
            // side into an empty string before comparing. A format with no case, such as DalmeRix,
            // leaves fileExtension empty, so no extension is appended to its name later.
            switch (_combineFileFormat ?? "")
            {
                case var case1 when case1 == (DataFileFormats.EARSNetCAESAR ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                case var case2 when case2 == (DataFileFormats.GLASS_Fungi ?? ""):
                case var case3 when case3 == (DataFileFormats.PAHO_ReLAVRA ?? ""):
                case var case4 when case4 == (DataFileFormats.GLASS ?? ""):
                case var case5 when case5 == (DataFileFormats.Text ?? ""):
                case var case6 when case6 == (DataFileFormats.EARSVet ?? ""):
                    {
                        fileExtension = FileExtensions.Text;
                        break;
                    }

                case var case7 when case7 == (DataFileFormats.CALNEVIO ?? ""):
                case var case8 when case8 == (DataFileFormats.CAPTURA ?? ""):
                    {
                        // CALNEVIO and CAPTURA take their extension from the separate output file
                        // type list rather than a fixed one.
                        fileExtension = ((KeyValuePair<string, string>)OutputFileTypeComboBox.SelectedItem).Value;
                        // Throws if no output file type is selected, because a null item cannot be
                        // unboxed to a KeyValuePair.
                        break;
                    }

                case var case9 when case9 == (DataFileFormats.DHIS2 ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                case var case10 when case10 == (DataFileFormats.CALTELIO_Study ?? ""):
                    {
                        fileExtension = FileExtensions.Excel;
                        break;
                    }

                case var case11 when case11 == (DataFileFormats.TelviRen_Model_A ?? ""):
                case var case12 when case12 == (DataFileFormats.TelviRen_Model_B ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                case var case13 when case13 == (DataFileFormats.WHO_IndividualStudy ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                case var case14 when case14 == (DataFileFormats.AMRIS ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                case var case15 when case15 == (DataFileFormats.INFECT_AMR ?? ""):
                    {
                        fileExtension = FileExtensions.CSV;
                        break;
                    }

                // GARRARIX sets no extension because it writes into a directory, which must be
                // empty, and not into one named file.
                case var case16 when case16 == (DataFileFormats.GARRARIX ?? ""):
                    {
                        // Only GARRARIX changes outputPath, and it leaves fileExtension empty.
                        outputPath = Globals.s_applicationOutputPathCurrent;
                        break;
                    }
            }

            // Fills _outputFilePath and _outputFileName by reference from the text box. The folder
            // chosen in the switch goes in through CALNEVIO_Main.UsePath. Later lines join the two
            // parts with no separator between them.
            modDatabaseTools.ExtractFileNamePath(OutputFile1TextBox.Text, ref _outputFilePath, ref _outputFileName, CALNEVIO_Main.UsePath(ref outputPath));

            // Validate options
            if ((_combineFileFormat ?? "") == (DataFileFormats.GLASS_Fungi ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.CALTELIO_Study ?? "")) // GLASS Fungi, WHO EGASP Study
            {
                // Check that report period start date is on or before the report period end date
                if (ExportDates_ReportPeriodStartDatePicker.Value > ExportDates_ReportPeriodEndDatePicker.Value)
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.TheEndDateCannotPrecedeTheStartDate);
                    ToggleControls(true);
                    return;
                }

                // Like _combineDataFiles, entry 0 of s_labDataFields is skipped. The run can go on
                // only if some later field has a dbName equal to the specimen date field.
                if (!Globals.s_labDataFields.Skip(1).Any(f => (f.dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? "")))
                {
                    _ = MessageBox.Show($"{TorroTec_Resources.Resources.ARequiredFieldIsMissing}\r\n{TorroTec_Resources.Resources.SpecimenDate}",
                                    TorroTec_Resources.Resources._Error, MessageBoxButtons.OK);
                    ToggleControls(true);
                    return;
                }
            }

            if ((_combineFileFormat ?? "") == (DataFileFormats.DHIS2 ?? "")) // DHIS2
            {
                // Check whether options for DHIS2 export are provided
                DHIS2.Options.Initailize(ref Globals.s_analysisExportFiles.DHIS2_Options);
                using (var dhis2Form = new DHIS2AdditionalInputDialog(Globals.s_analysisExportFiles.DHIS2_Options, 1, Globals.s_applicationOutputPathCurrent,
                                                                      "", "", "", Properties.Settings.Default.DHIS2_ParentUID, Properties.Settings.Default.DHIS2_ParentLevel))
                {
                    if (FormHelper.ShowModalChild(this, dhis2Form, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    {
                        dhis2Form.RetrieveFormOptions(ref Globals.s_analysisExportFiles.DHIS2_Options);

                        Properties.Settings.Default.DHIS2_ParentUID = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID;
                        Properties.Settings.Default.DHIS2_ParentLevel = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel;
                        Properties.Settings.Default.Save();
                    }
                    else
                    {
                        ToggleControls(true);
                        return;
                    }
                }

                // DHIS2 is the first branch of the chain, so the encryption and interpretation
                // options it needs are read here. The general branch below never runs for it.
                EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
                ExportOptions_TestInterpretations = ExportOptions_TestInterpretationsRadioButton.Checked;
            }
            else if ((_combineFileFormat ?? "") == (DataFileFormats.GARRARIX ?? "")) // GARRARIX
            {
                // For GARRARIX the output path is a folder; it must exist and hold no files before
                // anything is written.
                if (string.IsNullOrWhiteSpace(_outputFilePath))
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile);
                    ToggleControls(true);
                    return;
                }
                else if (!Directory.Exists(_outputFilePath))
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.TheFolderWasNotFound);
                    ToggleControls(true);
                    return;
                }
                else if (Directory.EnumerateFiles(_outputFilePath).Any())
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.PleaseChooseAnEmptyDirectoryYouMayAlsoCreateANewDirectoryToUse,
                                        TorroTec_Resources.Resources.TheOutputDirectoryMustBeEmpty);
                    ToggleControls(true);
                    return;
                }

                // All GARRARIX values are stored before they are validated, so a failed check
                // still leaves these fields updated, but no worker starts. .Date drops the time of
                // day from each picker.
                GARRARIX_PlannedDeliveryDate = GARRARIX_PlannedDeliveryDatePicker.Value.Date;
                GARRARIX_LabID = GARRARIX_LaboratoryID_Textbox.Text;
                GARRARIX_LabName = GARRARIX_LaboratoryNameTextbox.Text;
                GARRARIX_IncludeBacteremia = GARRARIX_IncludeBacteremiaCheckbox.Checked;
                GARRARIX_IncludeCDiff = GARRARIX_IncludeCDiffCheckbox.Checked;
                GARRARIX_DeliveryNumber = Convert.ToInt32(GARRARIX_DeliveryNumber_Picker.Value);
                GARRARIX_StartDate = GARRARIX_StartDatePicker.Value.Date;
                GARRARIX_EndDate = GARRARIX_EndDatePicker.Value.Date;

                // The laboratory ID is required. A start date after the end date is rejected,
                // while equal dates pass.
                if (string.IsNullOrWhiteSpace(GARRARIX_LabID))
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.LaboratoryCode, TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                    ToggleControls(true);
                    return;
                }
                else if (GARRARIX_StartDate > GARRARIX_EndDate)
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.TheEndDateCannotPrecedeTheStartDate,
                                        TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
                    ToggleControls(true);
                    return;
                }
            }
            else if ((_combineFileFormat ?? "") != (DataFileFormats.GLASS ?? "")) // Not GLASS - standard annual submission
            {
                // Every format except GLASS and GARRARIX writes to one named output file, so a name
                // is required.
                if (string.IsNullOrEmpty(_outputFileName))
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile);
                    ToggleControls(true);
                    return;
                }

                // Assign file extension
                if (!_outputFileName.Contains("."))
                {
                    _outputFileName = $"{_outputFileName}{fileExtension}";
                }

                // Make sure they are not replacing their current data file
                OutputFile1TextBox.Text = $"{_outputFilePath}{_outputFileName}";
                // The output path is compared case-insensitively against every chosen data file.
                // For example, "C:\Data\Lab1" and "c:\data\lab1" count as the same file, and the
                // run stops.
                foreach (FileNameInfo file in _combineDataFiles.Skip(1))
                {
                    if ((file.FullPath.ToLowerInvariant() ?? "") == ($"{_outputFilePath}{_outputFileName}".ToLowerInvariant() ?? ""))
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.PleaseChooseADifferentFileName);
                        ToggleControls(true);
                        return;
                    }
                }

                // CALTELIO_Study skips the replace prompt because its output file must already
                // exist as an Excel template, which is checked further down.
                if ((_combineFileFormat ?? "") != (DataFileFormats.CALTELIO_Study ?? ""))
                {
                    // If FileExists reports the file and FileHelper.ReplaceFile returns false, the
                    // run stops here. A cancellation signalled through the ref flag is handled by
                    // the next check.
                    if (modDatabaseTools.FileExists(_outputFilePath, _outputFileName, true, ref fileReplaceCancelled) && !FileHelper.ReplaceFile(_outputFilePath, _outputFileName, true))
                    {
                        ToggleControls(true);
                        return;
                    }
                }

                if (fileReplaceCancelled)
                {
                    ToggleControls(true);
                    return;
                }

                // EARS-Net CAESAR and PAHO-ReLAVRA share the data source and encryption settings.
                // Each then reads one extra set of values of its own.
                if ((_combineFileFormat ?? "") == (DataFileFormats.EARSNetCAESAR ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.PAHO_ReLAVRA ?? ""))
                {
                    // EARS-Net - identical record output, either CSV or XML
                    // PAHO-ReLAVRA - identical record output, either CSV or XML
                    EARSNetDataSource = EARSNetDataSourceTextBox.Text;
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
                    if ((_combineFileFormat ?? "") == (DataFileFormats.EARSNetCAESAR ?? ""))
                    {
                        // A SelectedIndex of -1 means no year was picked. In that case the run
                        // stops before NullSafeInt could fall back to -1.
                        if (EARSNetDataYearComboBox.SelectedIndex == -1)
                        {
                            _ = MessageBox.Show($"{TorroTec_Resources.Resources.Breakpoints} - {TorroTec_Resources.Resources.InvalidEntry}");
                            ToggleControls(true);
                            return;
                        }

                        EARSNetDataYear = DatabaseHelper.NullSafeInt(EARSNetDataYearComboBox.SelectedValue, -1);
                    }

                    if ((_combineFileFormat ?? "") == (DataFileFormats.PAHO_ReLAVRA ?? ""))
                    {
                        // Only the date part of each picker is kept for the PAHO report period.
                        WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
                        WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.WHO_IndividualStudy ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.GLASS_Fungi ?? ""))
                {
                    // WHO Individual Study - identical record output, either CSV or XML
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
                    // Convert.ToInt32 returns 0 for a null object, so an empty year selection
                    // yields 0 instead of throwing.
                    WHO_GLASS_LineListingDataYear = Convert.ToInt32(WelveTecs_DataYearSelection.SelectedItem);
                    if ((_combineFileFormat ?? "") == (DataFileFormats.GLASS_Fungi ?? ""))
                    {
                        WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
                        WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.CALTELIO_Study ?? ""))
                {
                    // WHO EGASP Study - single Excel file requirements
                    if (!File.Exists(_outputFilePath + _outputFileName) ||
                        !CALTELIO.Export.CheckExcelInputTemplate(_outputFilePath + _outputFileName))
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.YouMustChooseAnEgaspExcelTemplateFile);
                        ToggleControls(true);
                        return;
                    }
                    else
                    {
                        CALTELIO_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
                        CALTELIO_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.DalmeRix ?? ""))
                {
                    // A blank override stores CommonRoutines.DoNotOverrideFacilityCode. Otherwise
                    // the text must match s_dalmeRixFacilityCodeRegex and parse as an int; the ||
                    // short-circuits, so parsing runs only after the regex matches. The local
                    // function stores the parsed value even when parsing fails. Because the value
                    // is an int, "01234" is stored as 1234.
                    var facilityCodeOverrideString = DalmeRixFacilityCodeOverrideTextBox.Text.Trim();

                    bool tryParseFacilityCode()
                    {
                        bool parsed = int.TryParse(facilityCodeOverrideString, out int facilityCode);
                        DalmeRixFacilityCodeOverride = facilityCode;
                        return parsed;
                    }

                    if (string.IsNullOrWhiteSpace(facilityCodeOverrideString))
                    {
                        DalmeRixFacilityCodeOverride = CommonRoutines.DoNotOverrideFacilityCode;
                    }
                    else if (!s_dalmeRixFacilityCodeRegex.IsMatch(facilityCodeOverrideString) || !tryParseFacilityCode())
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.TheFacilityCodeMustBeFourOrFiveNumericDigits);
                        ToggleControls(true);
                        return;
                    }

                    // DateTime.MinValue is stored when the date range box is clear. Otherwise the
                    // month comes from ExtractDateFromDalmeRixOptions.
                    if (UseDalmeRixDateRangeCheckbox.Checked)
                    {
                        DalmeRixMonth = ExtractDateFromDalmeRixOptions();
                    }
                    else
                    {
                        DalmeRixMonth = DateTime.MinValue;
                    }

                    DalmeRixHashPatientID = HashDalmeRixPatientID.Checked;
                    DalmeRixHashSpecimenNumber = HashDalmeRixSpecimenNumber.Checked;
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.Text ?? ""))
                {
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
                    TextExport_HorizontalAntimicrobialResults = ExportOptions_HorizontalAntimicrobialsRadioButton.Checked;
                    ExportOptions_TestInterpretations = ExportOptions_TestInterpretationsRadioButton.Checked;
                    TextExport_EnforceCodeLists = ExportOptions_EnforceCodeListsCheckbox.Checked;
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.TelviRen_Model_A ?? "") || (_combineFileFormat ?? "") == (DataFileFormats.TelviRen_Model_B ?? ""))
                {
                    // QUARIVAN PrilaLia
                    // Get control values
                    TelviRen_DataYear = DatabaseHelper.NullSafeInt(PrilaLia_DataYear.SelectedItem, -1);
                    TelviRen_ApplyDataYearFilter = PrilaLia_ApplyDataYearFilterCheckbox.Checked;
                    TelviRen_DataRepresentativeness = DatabaseHelper.NullSafeString(PrilaLia_DataRepresentativenessDropDown.SelectedValue);
                    TelviRen_ApplyDataRepresentativenessFilter = PrilaLia_ApplyDataRepFilterCheckbox.Checked;
                    TelviRen_SurveillanceProgram = DatabaseHelper.NullSafeString(PrilaLia_SurveillanceProgramDropDown.SelectedValue);
                    TelviRen_ApplySurveillanceProgramFilter = PrilaLia_ApplySurvProgFilterCheckbox.Checked;
                    TelviRen_UseClinicalBreakpoints = PrilaLia_UseClinicalBreakpointsRadioButton.Checked;
                    TelviRen_GenerateFeedbackReport = PrilaLia_GenerateFeedbackReportCheckbox.Checked;
                    // Invalid records can be suppressed only when a feedback report is generated;
                    // the && forces false otherwise. A clear feedback box therefore also skips the
                    // warning below.
                    TelviRen_SuppressInvalidRecords = TelviRen_GenerateFeedbackReport && PrilaLia_SuppressInvalidDataCheckbox.Checked;

                    if (TelviRen_SuppressInvalidRecords)
                    {
                        // Any answer other than Yes re-enables the controls and cancels the run.
                        if (MessageBox.Show($"{TorroTec_Resources.Resources.InvalidRecordsWillNotBeDeletedFromYourCALNEVIODataFileBut}{Environment.NewLine}{Environment.NewLine}{TorroTec_Resources.Resources.WeDoNotRecommendThatYouSuppressTheseResultsUntil}{Environment.NewLine}{Environment.NewLine}{TorroTec_Resources.Resources.DoYouWantToContinue}",
                                            TorroTec_Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                        {
                            ToggleControls(true);
                            return;
                        }
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.EARSVet ?? ""))
                {
                    // EARS-Vet needs both a data year and a partner. A SelectedIndex of -1 on
                    // either combo box stops the run with a message naming the missing field.
                    if (EV_DataYearComboBox.SelectedIndex >= 0)
                    {
                        EARS_Vet_DataYear = DatabaseHelper.NullSafeInt(EV_DataYearComboBox.SelectedItem, -1);
                    }
                    else
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.DataYear, TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                        ToggleControls(true);
                        return;
                    }

                    if (EV_PartnerComboBox.SelectedIndex >= 0)
                    {
                        EARS_Vet_Partner = DatabaseHelper.NullSafeString(EV_PartnerComboBox.SelectedValue);
                    }
                    else
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.Partner, TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                        ToggleControls(true);
                        return;
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.AMRIS ?? ""))
                {
                    // Environmental is the fallback: it is chosen when the environmental option is
                    // checked, and also when neither the human nor the animal button is checked.
                    if (AMRIS_HumanRadioButton.Checked)
                    {
                        AMRIS_ExportType = AMRIS.Constants.ExportTypes.Human;
                    }
                    else if (AMRIS_AnimalRadioButton.Checked)
                    {
                        AMRIS_ExportType = AMRIS.Constants.ExportTypes.Animal;
                    }
                    else
                    {
                        AMRIS_ExportType = AMRIS.Constants.ExportTypes.Environmental;
                    }

                    // The name is trimmed before the emptiness check, so a name of spaces only
                    // counts as missing.
                    AMRIS_LaboratoryName = AMRIS_LaboratoryNameTextBox.Text.Trim();
                    AMRIS_UseClinicalBreakpoints = AMRIS_ClinicalBreakpointsRadioButton.Checked;

                    if (string.IsNullOrEmpty(AMRIS_LaboratoryName))
                    {
                        _ = MessageBox.Show(TorroTec_Resources.Resources.YouMustEnterALaboratoryName,
                                            TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                        ToggleControls(true);
                        return;
                    }
                }
                else if ((_combineFileFormat ?? "") == (DataFileFormats.INFECT_AMR ?? ""))
                {
                    INFECT_AMR_Region = DatabaseHelper.NullSafeString(INFECT_AMR_RegionComboBox.SelectedValue);
                }
                else
                {
                    // Formats with no branch above, such as CALNEVIO and CAPTURA, read only the
                    // encryption option.
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
                }
            }
            else // GLASS AMR - Standard annual submission split into two output files (RIS statistics and sample stats)
            {
                // DHIS2
                if (GLASS_ExportToDHIS2Checkbox.Checked)
                {
                    DHIS2.Options.Initailize(ref _glassDhis2Options);
                    _glassDhis2Options.OutputFileName1 = RISFileNameTextBox.Text.Replace(FileExtensions.Text, FileExtensions.CSV);
                    _glassDhis2Options.OutputFileName2 = SamplesFileNameTextBox.Text.Replace(FileExtensions.Text, FileExtensions.CSV);
                    // The metadata file always goes to the application output folder, whatever
                    // folder the two data files use.
                    _glassDhis2Options.MetadataFileName = $"{Globals.s_applicationOutputPathCurrent}DHIS2_GLASS_Metadata.json";
                    using (var dhis2Form = new DHIS2AdditionalInputDialog(_glassDhis2Options, 2, Globals.s_applicationOutputPathCurrent,
                        TorroTec_Resources.Resources.RISstatistics, TorroTec_Resources.Resources.SampleStatistics, "",
                        Properties.Settings.Default.DHIS2_ParentUID, Properties.Settings.Default.DHIS2_ParentLevel))
                    {
                        if (FormHelper.ShowModalChild(this, dhis2Form, false, FormStartPosition.CenterParent) == DialogResult.OK)
                        {
                            dhis2Form.RetrieveFormOptions(ref _glassDhis2Options);
                            GlassRisFile = _glassDhis2Options.OutputFileName1;
                            GlassSampleFile = _glassDhis2Options.OutputFileName2;

                            Properties.Settings.Default.DHIS2_ParentUID = _glassDhis2Options.ParentOrgUnitID;
                            Properties.Settings.Default.DHIS2_ParentLevel = _glassDhis2Options.ParentOrgUnitLevel;
                            Properties.Settings.Default.Save();
                        }
                        else
                        {
                            ToggleControls(true);
                            return;
                        }
                    }
                }
                else
                {
                    GlassRisFile = RISFileNameTextBox.Text;
                    GlassSampleFile = SamplesFileNameTextBox.Text;
                }

                // The macro list must be built first because CreateReportAndMacros takes it along
                // with the data file list.
                GlassSelectedMacroList = GetSelectedMacros();
                GlassFiles = GLASS.Library.MacroPreparation.CreateReportAndMacros(_combineDataFiles, GlassSelectedMacroList);
                GlassSelectedYear = GetSelectedYear();
                // The combo box index is zero-based, so the first entry gives "DS1".
                GlassDataSetValue = $"DS{GLASSDataSet.SelectedIndex + 1}";
                GlassUseDateFilter = GLASS_UseDateFilterCheckbox.Checked;

                // Validate GLASS-specific options
                if (!CheckGlassOptionValidity(!GLASS_ExportToDHIS2Checkbox.Checked))
                {
                    _ = MessageBox.Show(TorroTec_Resources.Resources.OneOrMoreGlassOptionsAreNotCorrectlyConfigured);
                    ToggleControls(true);
                    return;
                }

                // Do we wish to overwrite an existing RIS file?
                if (RISPanel.Enabled && !GLASS_ExportToDHIS2Checkbox.Checked && File.Exists(GlassRisFile))
                {
                    if (MessageBox.Show(TorroTec_Resources.Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec_Resources.Resources.RISstatistics,
                                        MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        ToggleControls(true);
                        return;
                    }
                }

                // Do we wish to overwrite an existing sample statistics file?
                if (SamplesPanel.Enabled && !GLASS_ExportToDHIS2Checkbox.Checked && File.Exists(GlassSampleFile))
                {
                    if (MessageBox.Show(TorroTec_Resources.Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec_Resources.Resources.SampleStatistics,
                                        MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        ToggleControls(true);
                        return;
                    }
                }
            }

            // A new worker is made for each run. The culture and UI culture are passed so the
            // worker thread formats values and reads resource strings the same way as the form.
            WorkerThread = new BackgroundWorker();
            // Both handlers are attached before RunWorkerAsync starts the work. The culture array
            // passed in reaches RunProcess as DoWorkEventArgs.Argument. The controls stay disabled
            // after this handler returns.
            WorkerThread.DoWork += RunProcess;
            WorkerThread.RunWorkerCompleted += WorkerThreadCompleted;
            WorkerThread.RunWorkerAsync(new[] { System.Windows.Forms.Application.CurrentCulture, System.Globalization.CultureInfo.CurrentUICulture });
        }
    }
}
