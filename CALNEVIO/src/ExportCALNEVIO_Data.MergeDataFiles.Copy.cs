/*
 * Validates the export settings on the form and, if they pass, starts combining the selected data
 * files on a background worker. The chosen format drives everything: a switch picks the output
 * extension and folder, then one branch per format family checks inputs, reads option controls
 * into form fields, and may show dialogs, archive old GARRARIX output or save settings. Every
 * failed check or declined prompt shows a message, calls ToggleControls(true) to undo the
 * disabling done at entry, and returns. Only when all checks pass does control reach the worker
 * setup at the end, so every field assigned here is set before RunProcess is attached and started.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace CALNEVIO {
   partial class ExportCALNEVIO_Data : TorroTec.FormTemplate {
      /// <summary>
      /// Runs on the UI thread when the merge button is clicked. The order is fixed: disable
      /// controls, reject an empty file list, resolve the format and output path, run the
      /// format-specific checks, then start the worker. Any return before the end leaves no worker
      /// started.
      /// </summary>
      private void MergeDataFilesButton_Click(object eventSender, System.EventArgs eventArgs) {
         // Filled by modDatabaseTools.FileExists through its ref parameter; when it ends up true,
         // the run stops after the replace step and no export is started.
         bool overwriteOutput = false;

         // Controls are disabled first so settings cannot change while checks and dialogs run;
         // each exit path below must re-enable them.
         ToggleControls(false);
         // Both cancellation flags are cleared so a cancel set during an earlier run is not
         // carried into this one.
         Globals.s_userRequestedCancellation = false;
         Globals.CancelAnalysis = false;

         // The first entry of _combineDataFiles is not treated as an input file, since the name
         // check below iterates Skip(1). A count of exactly one therefore means no data files were
         // chosen.
         if (_combineDataFiles.Count() == 1) {
            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouHaveNotEnteredAnyDataFilesToAnalyze);
            ToggleControls(true);
            return;
         }

         // Default output folder; only GARRARIX switches it to the application output path in the
         // switch below.
         string outputFolder = Globals.s_applicationDataPathCurrent;

         // The combo box items are key/value pairs whose Value is the format code compared against
         // the DataFileFormats constants throughout this method.
         KeyValuePair<string, string> selectedFormat = (KeyValuePair<string, string>)CombineFileFormatComboBox.SelectedItem;
         _combineFileFormat = selectedFormat.Value;

         // GARRARIX and formats not named in the switch, such as DalmeRix, keep this empty
         // string, so the extension step later appends nothing for them.
         string outputFileType = string.Empty;
         switch (_combineFileFormat) {
            case TorroTec.DataFileFormats.EARSNetCAESAR:
            case TorroTec.DataFileFormats.WHO_IndividualStudy:
               outputFileType = TorroTec.FileExtensions.CSV;
               break;
            case TorroTec.DataFileFormats.GLASS_Fungi:
            case TorroTec.DataFileFormats.PAHO_ReLAVRA:
            case TorroTec.DataFileFormats.GLASS:
            case TorroTec.DataFileFormats.Text:
            case TorroTec.DataFileFormats.EARSVet:
               outputFileType = TorroTec.FileExtensions.Text;
               break;
            case TorroTec.DataFileFormats.CALNEVIO:
            case TorroTec.DataFileFormats.CAPTURA:
               // For these two formats the user picks the file type, so the extension comes from
               // the selected item's Value instead of a fixed constant.
               outputFileType = ((KeyValuePair<string, string>) OutputFileTypeComboBox.SelectedItem).Value;
               break;
            case TorroTec.DataFileFormats.DHIS2:
               outputFileType = TorroTec.FileExtensions.CSV;
               break;
            case TorroTec.DataFileFormats.CALTELIO_Study:
               outputFileType = TorroTec.FileExtensions.Excel;
               break;
            case TorroTec.DataFileFormats.TelviRen_Model_A:
            case TorroTec.DataFileFormats.TelviRen_Model_B:
            case TorroTec.DataFileFormats.AMRIS:
            case TorroTec.DataFileFormats.INFECT_AMR:
               outputFileType = TorroTec.FileExtensions.CSV;
               break;
            case TorroTec.DataFileFormats.GARRARIX:
               // GARRARIX output goes into a folder that must exist, and that folder is based on
               // the output path rather than the data path.
               outputFolder = Globals.s_applicationOutputPathCurrent;
               break;
         }

         string outputFileName = OutputFile1TextBox.Text;
         // Splits the text box entry into _outputFilePath and _outputFileName through the ref
         // arguments, passing the folder returned by UsePath as the last argument. Later code
         // rebuilds the full name as _outputFilePath + _outputFileName with no separator added.
         modDatabaseTools.ExtractFileNamePath( outputFileName, ref _outputFilePath, ref _outputFileName, CALNEVIO_Main.UsePath(ref outputFolder));

         if ((_combineFileFormat == TorroTec.DataFileFormats.GLASS_Fungi) ||
             (_combineFileFormat == TorroTec.DataFileFormats.CALTELIO_Study)) {
            // For GLASS (fungi) or EGASP studies, we need a date range
            if (ExportDates_ReportPeriodStartDatePicker.Value > ExportDates_ReportPeriodEndDatePicker.Value) {
               // Equal dates pass; only a start strictly after the end is rejected.
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheEndDateCannotPrecedeTheStartDate);
               ToggleControls(true);
               return;
            }

            // Then, the Specimen Date field is required
            if (!Globals.s_labDataFields.Skip(1).Any(f => f.dbName == TorroTec.CommonFields.Specimen.SpecimenDate)) {
               // Skip(1) ignores the first lab field entry; the export stops when no later entry
               // has the specimen date database name.
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing + "\r\n" + TorroTec.TorroTec_Resources.Resources.SpecimenDate, TorroTec.TorroTec_Resources.Resources._Error, MessageBoxButtons.OK);
               ToggleControls(true);
               return;
            }
         }

         // DHIS2 collects its options through a dialog and does not pass through the output file
         // name and overwrite checks of the general branch.
         if (_combineFileFormat == TorroTec.DataFileFormats.DHIS2) {
            TorroTec.DHIS2.Options.Initailize(ref Globals.s_analysisExportFiles.DHIS2_Options);
            // The dialog is seeded with the parent org unit ID and level saved in settings; the
            // three empty strings fill the caption slots that the GLASS variant below fills with
            // RIS and sample labels.
            using (TorroTec.DHIS2AdditionalInputDialog additionalInputDialog = new TorroTec.DHIS2AdditionalInputDialog(Globals.s_analysisExportFiles.DHIS2_Options, TorroTec.DHIS2.Constants.dfNumerators, Globals.s_applicationOutputPathCurrent,
                                                                                                                                   "", "", "",
                                                                                                                                   CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID, CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel)) {
               // Only OK applies the dialog's values; any other result, such as closing the
               // dialog, cancels the export.
               if (TorroTec.FormHelper.ShowModalChild(this, additionalInputDialog) == DialogResult.OK) {
                  additionalInputDialog.RetrieveFormOptions(ref Globals.s_analysisExportFiles.DHIS2_Options);
                  // The chosen parent org unit is written back to settings and saved, so the next
                  // DHIS2 or GLASS-to-DHIS2 export opens with it.
                  CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID;
                  CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel;
                  CALNEVIO.Properties.Settings.Default.Save();
               } else {
                  ToggleControls(true);
                  return;
               }
            }
            // DHIS2 also reads the patient encryption checkbox, as the EARS-Net, GLASS study, Text
            // and default branches do.
            EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
         } else if (_combineFileFormat == TorroTec.DataFileFormats.GARRARIX) {
            // For GARRARIX, outputFilePath must not be empty
            if (string.IsNullOrWhiteSpace(_outputFilePath)) {
               // Whitespace-only paths count as missing, because GARRARIX needs an existing folder,
               // not just a file name.
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile);
               ToggleControls(true);
               return;
            }
            if (!Directory.Exists(_outputFilePath)) {
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFolderWasNotFound);
               ToggleControls(true);
               return;
            }
            // Any top-level file, not only earlier GARRARIX output, triggers the prompt; files
            // inside subfolders are ignored.
            if (Directory.EnumerateFiles(_outputFilePath).Any()) {
               if (DialogResult.Yes != MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheOutputDirectoryIsNotEmptyIfYouContinueTheseFilesWillBe, TorroTec.TorroTec_Resources.Resources.DoYouWantToContinue, MessageBoxButtons.YesNo)) {
                  ToggleControls(true);
                  return;
               }

               // The current Archive files in the output directory will be moved to a subdirectory named "archive"
               string subFolder = Path.Combine(_outputFilePath, "archive");
               // The archive subfolder is created the first time files are found and reused on
               // later runs.
               if (!Directory.Exists(subFolder)) {
                  Directory.CreateDirectory(subFolder);
               }
               // Files are deleted only after the archive call reports success, so a failed
               // archive leaves the folder as it was and stops the run. The delete loop is
               // top-level only, so the archive subfolder and its contents survive.
               if (TorroTec.DataManipulation.Compression.CreateTopLevelFilesArchive(_outputFilePath, subFolder, "GARRARIX_Archive")) {
                  foreach(string file in Directory.EnumerateFiles(_outputFilePath, "*", SearchOption.TopDirectoryOnly)) {
                     File.Delete(file);
                  }
               } else {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereWasAProblemCreatingTheArchive);
                  ToggleControls(true);
                  return;
               }
            }
            // Settings are written only when the folder changed, avoiding a save on every run.
            if (CALNEVIO.Properties.Settings.Default.GARRARIX_ExportPath != _outputFilePath) {
               CALNEVIO.Properties.Settings.Default.GARRARIX_ExportPath = _outputFilePath;
               CALNEVIO.Properties.Settings.Default.Save();
            }

            // Time parts are dropped with .Date, so two times on the same day both become midnight
            // and compare as equal in the order check below.
            GARRARIX_PlannedDeliveryDate = GARRARIX_PlannedDeliveryDatePicker.Value.Date;
            GARRARIX_LabID = GARRARIX_LaboratoryID_Textbox.Text;
            GARRARIX_LabName = GARRARIX_LaboratoryNameTextbox.Text;
            GARRARIX_IncludeBacteremia = GARRARIX_IncludeBacteremiaCheckbox.Checked;
            GARRARIX_IncludeCDiff = GARRARIX_IncludeCDiffCheckbox.Checked;
            GARRARIX_DeliveryNumber = Convert.ToInt32(GARRARIX_DeliveryNumber_Picker.Value);
            GARRARIX_StartDate = GARRARIX_StartDatePicker.Value.Date;
            GARRARIX_EndDate = GARRARIX_EndDatePicker.Value.Date;

            // Check validity of entry
            if (string.IsNullOrWhiteSpace(GARRARIX_LabID)) {
               // A blank or whitespace lab code is rejected; the message text names the field and
               // the caption says it is missing.
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.LaboratoryCode, TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
               ToggleControls(true);
               return;
            }
            // Start and end on the same day pass; only a start after the end is refused.
            if(GARRARIX_StartDate > GARRARIX_EndDate) {
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheEndDateCannotPrecedeTheStartDate, TorroTec.TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
               ToggleControls(true);
               return;
            }
         } else if (_combineFileFormat != TorroTec.DataFileFormats.GLASS) {
            // Check name of output file
            if (string.IsNullOrEmpty(_outputFileName)) {
               // This branch covers every format except DHIS2, GARRARIX and GLASS, and all of them
               // need an output file name.
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile);
               ToggleControls(true);
               return;
            }
            // If there is an extension in name, just check the old fashioned way
            // Else, add extension before checking name
            if (!_outputFileName.Contains(".")) {
               // Any dot anywhere in the name counts as an extension: "results" gets the format's
               // extension constant appended, while "lab.v2" is left unchanged.
               _outputFileName += outputFileType;
            }
            // The text box is updated to the full name so the appended extension is visible.
            OutputFile1TextBox.Text = _outputFilePath + _outputFileName;


            // Check that the output file hasn't the same name than any of the input files
            foreach (TorroTec.FileNameInfo inputFile in _combineDataFiles.Skip(1)) {
               // Lowercasing both sides makes the comparison case-insensitive, matching Windows
               // file names, so an output named like any input file is refused regardless of case.
               if (inputFile.FullPath.ToLowerInvariant() == (_outputFilePath + _outputFileName).ToLowerInvariant()) {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.PleaseChooseADifferentFileName);
                  ToggleControls(true);
                  return;
               }
            }

            // EGASP is excluded because its output name must point at an existing Excel template,
            // checked further down, so an existing file is expected there rather than treated as a
            // conflict.
            if (_combineFileFormat != TorroTec.DataFileFormats.CALTELIO_Study) {
               if (modDatabaseTools.FileExists(_outputFilePath, _outputFileName, true, ref overwriteOutput)) {
                  // When the file exists, ReplaceFile is asked to deal with it; a false result
                  // cancels the run.
                  if (!TorroTec.FileHelper.ReplaceFile(_outputFilePath, _outputFileName, true)) {
                     ToggleControls(true);
                     return;
                  }
               }
            }

            if (overwriteOutput) {
               ToggleControls(true);
               return;
            }

            if (_combineFileFormat == TorroTec.DataFileFormats.EARSNetCAESAR ||
                _combineFileFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA) {
               // For EARS-Net/CAESAR/RELAVRA format
               EARSNetDataSource = EARSNetDataSourceTextBox.Text;
               EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
               if (_combineFileFormat == TorroTec.DataFileFormats.EARSNetCAESAR) {
                  // SelectedIndex -1 means no year was chosen; the message joins the breakpoints
                  // label with the invalid-entry text.
                  if (EARSNetDataYearComboBox.SelectedIndex == -1) {
                     MessageBox.Show(TorroTec.TorroTec_Resources.Resources.Breakpoints + " - " + TorroTec.TorroTec_Resources.Resources.InvalidEntry);
                     ToggleControls(true);
                     return;
                  }
                  // -1 is the default NullSafeInt returns when the selected value cannot be read.
                  EARSNetDataYear = TorroTec.DatabaseHelper.NullSafeInt(EARSNetDataYearComboBox.SelectedValue, -1);
               }
               if (_combineFileFormat == TorroTec.DataFileFormats.PAHO_ReLAVRA) {
                  // ReLAVRA reuses the shared report period pickers, storing them in the blood
                  // culture period fields, as GLASS_Fungi does below.
                  WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
                  WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
               }
            } else if (_combineFileFormat == TorroTec.DataFileFormats.WHO_IndividualStudy ||
                       _combineFileFormat == TorroTec.DataFileFormats.GLASS_Fungi) {
               // For GLASS format
               EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
               // SelectedItem is unboxed directly to int, so the year list must hold boxed
               // integers.
               WHO_GLASS_LineListingDataYear = (int)WelveTecs_DataYearSelection.SelectedItem;
               if (_combineFileFormat == TorroTec.DataFileFormats.GLASS_Fungi) {
                  WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
                  WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
               }
            } else if (_combineFileFormat == TorroTec.DataFileFormats.CALTELIO_Study) {
               // Check Excel input file validity
               if (!File.Exists(_outputFilePath + _outputFileName) ||
                   !CALNEVIO.CALTELIO.Export.CheckExcelInputTemplate(_outputFilePath + _outputFileName)) {
                  // The output file acts as an input here: it must already exist and pass the
                  // template check before the export starts.
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustChooseAnEgaspExcelTemplateFile);
                  ToggleControls(true);
                  return;
               }
               // The report period comes from the same pickers whose order was checked at the top
               // of the method.
               CALTELIO_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date;
               CALTELIO_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date;
            } else if (_combineFileFormat == TorroTec.DataFileFormats.DalmeRix) {
               // Facility code is optional, but if non-blank, it must be a 4 or 5 digit number
               string facilityCodeOverrideString = DalmeRixFacilityCodeOverrideTextBox.Text.Trim();
               // Runs TryParse and stores the parsed number in DalmeRixFacilityCodeOverride as a
               // side effect, including the 0 that a failed parse leaves.
               bool localTryParse() {
                  bool parsed = int.TryParse(facilityCodeOverrideString, out int facilityCode);
                  DalmeRixFacilityCodeOverride = facilityCode;
                  return parsed;
               }
               if(string.IsNullOrWhiteSpace(facilityCodeOverrideString)) {
                  // Blank input selects the DoNotOverrideFacilityCode sentinel instead of a
                  // number.
                  DalmeRixFacilityCodeOverride = DalmeRix.Library.CommonRoutines.DoNotOverrideFacilityCode;
               } else if(!s_dalmeRixFacilityCodeRegex.IsMatch(facilityCodeOverrideString) || !localTryParse()) {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFacilityCodeMustBeFourOrFiveNumericDigits);
                  ToggleControls(true);
                  return;
               }

               if(UseDalmeRixDateRangeCheckbox.Checked) {
                  // With the checkbox on, the month comes from the date-range options; otherwise
                  // DateTime.MinValue is stored.
                  DalmeRixMonth = ExtractDateFromDalmeRixOptions();
               } else {
                  DalmeRixMonth = System.DateTime.MinValue;
               }

               DalmeRixHashPatientID = HashDalmeRixPatientID.Checked;
               DalmeRixHashSpecimenNumber = HashDalmeRixSpecimenNumber.Checked;
            } else if (_combineFileFormat == TorroTec.DataFileFormats.Text) {
               EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
               // Text export settings map straight from radio buttons and a checkbox; an unchecked
               // radio button stores false.
               TextExport_HorizontalAntimicrobialResults = ExportOptions_HorizontalAntimicrobialsRadioButton.Checked;
               ExportOptions_TestInterpretations = ExportOptions_TestInterpretationsRadioButton.Checked;
               TextExport_EnforceCodeLists = ExportOptions_EnforceCodeListsCheckbox.Checked;
            } else if (_combineFileFormat == TorroTec.DataFileFormats.TelviRen_Model_A ||
                       _combineFileFormat == TorroTec.DataFileFormats.TelviRen_Model_B) {
               // -1 is stored when no data year item can be read.
               TelviRen_DataYear = TorroTec.DatabaseHelper.NullSafeInt(PrilaLia_DataYear.SelectedItem, -1);
               TelviRen_ApplyDataYearFilter = PrilaLia_ApplyDataYearFilterCheckbox.Checked;
               TelviRen_DataRepresentativeness = TorroTec.DatabaseHelper.NullSafeString(PrilaLia_DataRepresentativenessDropDown.SelectedValue);
               TelviRen_ApplyDataRepresentativenessFilter = PrilaLia_ApplyDataRepFilterCheckbox.Checked;
               TelviRen_SurveillanceProgram = TorroTec.DatabaseHelper.NullSafeString(PrilaLia_SurveillanceProgramDropDown.SelectedValue);
               TelviRen_ApplySurveillanceProgramFilter = PrilaLia_ApplySurvProgFilterCheckbox.Checked;
               TelviRen_UseClinicalBreakpoints = PrilaLia_UseClinicalBreakpointsRadioButton.Checked;
               TelviRen_GenerateFeedbackReport = PrilaLia_GenerateFeedbackReportCheckbox.Checked;
               // Suppression counts only when the feedback report is also on; ticking the box
               // without the report leaves the flag false and shows no warning.
               TelviRen_SuppressInvalidRecords = TelviRen_GenerateFeedbackReport && PrilaLia_SuppressInvalidDataCheckbox.Checked;
               // When suppression is on, the warning must be answered Yes; any other answer
               // cancels the run.
               if (TelviRen_SuppressInvalidRecords &&
                   MessageBox.Show(TorroTec.TorroTec_Resources.Resources.InvalidRecordsWillNotBeDeletedFromYourCALNEVIODataFileBut + Environment.NewLine + Environment.NewLine + TorroTec.TorroTec_Resources.Resources.WeDoNotRecommendThatYouSuppressTheseResultsUntil + Environment.NewLine + Environment.NewLine + TorroTec.TorroTec_Resources.Resources.DoYouWantToContinue, TorroTec.TorroTec_Resources.Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes) {
                  ToggleControls(true);
                  return;
               }
            } else if (_combineFileFormat == TorroTec.DataFileFormats.EARSVet) {
               // Data year and partner are both required; a SelectedIndex below zero means nothing
               // was chosen.
               if (EV_DataYearComboBox.SelectedIndex >= 0) {
                  EARS_Vet_DataYear = TorroTec.DatabaseHelper.NullSafeInt(EV_DataYearComboBox.SelectedItem, -1);
               } else {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.DataYear, TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                  ToggleControls(true);
                  return;
               }
               if (EV_PartnerComboBox.SelectedIndex >= 0) {
                  EARS_Vet_Partner = TorroTec.DatabaseHelper.NullSafeString(EV_PartnerComboBox.SelectedValue);
               } else {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.Partner, TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                  ToggleControls(true);
                  return;
               }
            } else if (_combineFileFormat == TorroTec.DataFileFormats.AMRIS) {
               if (AMRIS_HumanRadioButton.Checked) {
                  // Environmental is the fallback whenever neither the human nor the animal button
                  // is checked.
                  AMRIS_ExportType = CALNEVIO.AMRIS.Constants.ExportTypes.Human;
               } else if (AMRIS_AnimalRadioButton.Checked) {
                  AMRIS_ExportType = CALNEVIO.AMRIS.Constants.ExportTypes.Animal;
               } else {
                  AMRIS_ExportType = CALNEVIO.AMRIS.Constants.ExportTypes.Environmental;
               }
               AMRIS_LaboratoryName = AMRIS_LaboratoryNameTextBox.Text.Trim();
               AMRIS_UseClinicalBreakpoints = AMRIS_ClinicalBreakpointsRadioButton.Checked;

               // Checked after trimming, so a name made only of spaces is rejected.
               if (string.IsNullOrEmpty(AMRIS_LaboratoryName)) {
                  MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustEnterALaboratoryName, TorroTec.TorroTec_Resources.Resources.ARequiredFieldIsMissing, MessageBoxButtons.OK);
                  ToggleControls(true);
                  return;
               }
            } else if (_combineFileFormat == TorroTec.DataFileFormats.INFECT_AMR) {
               INFECT_AMR_Region = TorroTec.DatabaseHelper.NullSafeString(INFECT_AMR_RegionComboBox.SelectedValue);
            } else {
               // Remaining formats, such as CALNEVIO and CAPTURA, only read the encryption checkbox
               // here.
               EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked;
            }
         } else {
            // GLASS code
            // Double-check that options are properly configured
            if (GLASS_ExportToDHIS2Checkbox.Checked) {
               TorroTec.DHIS2.Options.Initailize(ref _glassDhis2Options);
               // The DHIS2 output names reuse the RIS and sample file names with the text
               // extension swapped for CSV; the dialog may then change them.
               _glassDhis2Options.OutputFileName1 = RISFileNameTextBox.Text.Replace(TorroTec.FileExtensions.Text, TorroTec.FileExtensions.CSV);
               _glassDhis2Options.OutputFileName2 = SamplesFileNameTextBox.Text.Replace(TorroTec.FileExtensions.Text, TorroTec.FileExtensions.CSV);
               // The metadata file sits at a fixed name in the application output folder.
               _glassDhis2Options.MetadataFileName = Globals.s_applicationOutputPathCurrent + "DHIS2_GLASS_Metadata.json";
               using (TorroTec.DHIS2AdditionalInputDialog additionalInputDialog = new TorroTec.DHIS2AdditionalInputDialog(_glassDhis2Options, TorroTec.DHIS2.Constants.dfRIS_SS, Globals.s_applicationOutputPathCurrent, TorroTec.TorroTec_Resources.Resources.RISstatistics, TorroTec.TorroTec_Resources.Resources.SampleStatistics, "",
                                                                                                                                      CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID, CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel)) {
                  if (TorroTec.FormHelper.ShowModalChild(this, additionalInputDialog) == DialogResult.OK) {
                     additionalInputDialog.RetrieveFormOptions(ref _glassDhis2Options);
                     // The names the dialog returned become the GLASS outputs, replacing the text
                     // box names.
                     GlassRisFile = _glassDhis2Options.OutputFileName1;
                     GlassSampleFile = _glassDhis2Options.OutputFileName2;
                     CALNEVIO.Properties.Settings.Default.DHIS2_ParentUID = _glassDhis2Options.ParentOrgUnitID;
                     CALNEVIO.Properties.Settings.Default.DHIS2_ParentLevel = _glassDhis2Options.ParentOrgUnitLevel;
                     CALNEVIO.Properties.Settings.Default.Save();
                  } else {
                     ToggleControls(true);
                     return;
                  }
               }
            } else {
               // Without DHIS2 the text box names are used as entered, with no extension handling.
               GlassRisFile = RISFileNameTextBox.Text;
               GlassSampleFile = SamplesFileNameTextBox.Text;
            }

            GlassSelectedMacroList = GetSelectedMacros();
            // The macro list is built first because CreateReportAndMacros takes it together with
            // the full file list, including its first entry.
            GlassFiles = CALNEVIO.GLASS.Library.MacroPreparation.CreateReportAndMacros(_combineDataFiles, GlassSelectedMacroList);
            GlassSelectedYear = GetSelectedYear();
            // The data set label comes from the zero-based index: index 0 gives DS1, index 2 gives
            // DS3, and no selection (-1) gives DS0.
            GlassDataSetValue = "DS" + (GLASSDataSet.SelectedIndex + 1);
            GlassUseDateFilter = GLASS_UseDateFilterCheckbox.Checked;
            // The argument is true only when DHIS2 export is off.
            if (!CheckGlassOptionValidity(!GLASS_ExportToDHIS2Checkbox.Checked)) {
               MessageBox.Show(TorroTec.TorroTec_Resources.Resources.OneOrMoreGlassOptionsAreNotCorrectlyConfigured);
               ToggleControls(true);
               return;
            }

            // Replacement is confirmed only for enabled panels and only for direct file output; No
            // cancels, Yes moves on to the next check.
            if (RISPanel.Enabled && !GLASS_ExportToDHIS2Checkbox.Checked) {
               if (File.Exists(GlassRisFile)) {
                  if (MessageBox.Show(TorroTec.TorroTec_Resources.Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec.TorroTec_Resources.Resources.RISstatistics, MessageBoxButtons.YesNo) == DialogResult.No) {
                     ToggleControls(true);
                     return;
                  }
               }
            }
            if (SamplesPanel.Enabled && !GLASS_ExportToDHIS2Checkbox.Checked) {
               if (File.Exists(GlassSampleFile)) {
                  if (MessageBox.Show(TorroTec.TorroTec_Resources.Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec.TorroTec_Resources.Resources.SampleStatistics, MessageBoxButtons.YesNo) == DialogResult.No) {
                     ToggleControls(true);
                     return;
                  }
               }
            }
         }

         // Input and output options are ok, just run the analysis
         WorkerThread = new System.ComponentModel.BackgroundWorker();
         // A new worker is created on every run; RunProcess does the export off the UI thread and
         // WorkerThreadCompleted is attached for completion.
         WorkerThread.DoWork += new System.ComponentModel.DoWorkEventHandler(RunProcess);
         WorkerThread.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(WorkerThreadCompleted);
         // The UI culture is passed as the work argument so the worker thread can use the same
         // culture; controls stay disabled on this path, since nothing in this method re-enables
         // them.
         WorkerThread.RunWorkerAsync(Application.CurrentCulture);
      }
   }
}
