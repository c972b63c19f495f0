/*
 * Runs one data export on a BackgroundWorker and then reports its outcome on the UI thread.
 * RunProcess runs as the worker's DoWork handler: it picks the exporter that matches
 * _combineFileFormat, passes it the form's option fields, and for some formats leaves a return
 * code in e.Result. WorkerThreadCompleted detaches and disposes the worker, then queues UI work
 * that reads either that code or the output files to choose a message, and offers validation or
 * viewing. Both methods share _combineFileFormat, _outputFilePath, _outputFileName and the GLASS
 * temp file fields. Cancel_Button_Click either asks to cancel a busy export through AskCancel or
 * closes the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using CALNEVIO.DataManipulationExtension;
using CALNEVIO.TelviRen.Library;
using CALNEVIO.TelviRen.Model_A;
using CALNEVIO.TelviRen.Model_B;
using CALNEVIO.GLASS;
using CALNEVIO.GLASS.Validation;
using CALNEVIO.WelveTecExports;
using TorroTec;
using TorroTec.DHIS2;
using TorroTec.Properties;
using IO = System.IO;

namespace CALNEVIO
{
    internal partial class ExportCALNEVIO_Data : FormTemplate
    {
        /// <summary>
        /// Worker-thread body of the export. e.Argument must be the culture and UI culture as a
        /// CultureInfo array, or one CultureInfo for both; any other value makes the cast throw,
        /// and the catch swallows it, so nothing is exported. Because every exception is handled
        /// here with rethrow false, the worker always ends without an error
        /// and e.Result stays null if an exporter threw. The completion handler then shows a
        /// generic conversion error for formats that expect a return code, or a success message for
        /// those that don't.
        /// </summary>
        private void RunProcess(object s, DoWorkEventArgs e)
        {
            try
            {
                // A worker thread does not take the UI thread's cultures, so the cultures passed in
                // are applied to formatting and resource lookup before any exporter formats
                // numbers or dates or reads localized strings.
                System.Globalization.CultureInfo[] cultures = e.Argument as System.Globalization.CultureInfo[] ?? new[] { (System.Globalization.CultureInfo)e.Argument, (System.Globalization.CultureInfo)e.Argument };
                System.Threading.Thread.CurrentThread.CurrentCulture = cultures[0];
                System.Threading.Thread.CurrentThread.CurrentUICulture = cultures[1];

                // The format is null-coalesced to empty, and each constant is null-coalesced the
                // same way, so the string comparisons never see null. A null format behaves like
                // an empty one: it matches a constant that is null or empty, and otherwise falls
                // through to the default merge.
                switch (_combineFileFormat ?? "")
                {
                    // EARS-Net and ReLAVRA share one exporter, which receives the format to tell
                    // them apart. No return code is stored, so the completion handler judges
                    // success by whether the output file exists.
                    case var case1 when case1 == (DataFileFormats.EARSNetCAESAR ?? ""):
                    case var case2 when case2 == (DataFileFormats.PAHO_ReLAVRA ?? ""):
                        {
                            modAnalysisRoutines.EARSNetRoutines.RunExport(_combineFileFormat, _combineDataFiles, _outputFilePath, _outputFileName, EARSNetDataSource, EncryptPatientInformation, WHO_BloodCulture_ReportPeriodStartDate, WHO_BloodCulture_ReportPeriodEndDate, EARSNetDataYear);

                            break;
                        }

                    case var case3 when case3 == (DataFileFormats.EARSVet ?? ""):
                        {
                            // The EARS-Vet return code is kept in e.Result, and the completion
                            // handler checks its exact type before choosing a message.
                            e.Result = EARS_Vet.EARS_Vet_Export.EarsVetExport(_combineDataFiles, _outputFilePath, _outputFileName, EARS_Vet_DataYear, EARS_Vet_Partner);

                            break;
                        }

                    case var case4 when case4 == (DataFileFormats.WHO_IndividualStudy ?? ""):
                        {
                            // Writes the main line-listing file first, then a second file of
                            // sample statistics that is built with a separate set of macros.
                            IndividualExportType.IndividualExport(_combineDataFiles, EncryptPatientInformation, WHO_GLASS_LineListingDataYear, _outputFilePath, _outputFileName);

                            // The statistics file name is the output name plus an underscore and
                            // the localized suffix, keeping the original extension. For example,
                            // folder "C:\Out\" with name "study.txt" gives
                            // "C:\Out\study_<suffix>.txt". The folder is joined by plain
                            // concatenation, so it has to end with a separator already.
                            string s_outputFilePath = _outputFilePath + IO.Path.GetFileNameWithoutExtension(_outputFileName) + "_" + TorroTec.TorroTec_Resources.Resources.SampleStatistics + IO.Path.GetExtension(_outputFileName);
                            Output.RunExport(_combineDataFiles, WelveTec_Individual_SamplesMacros(_combineDataFiles), WHO_GLASS_LineListingDataYear, "", s_outputFilePath, "DS1");

                            break;
                        }

                    case var case5 when case5 == (DataFileFormats.GLASS_Fungi ?? ""):
                        {
                            FungalExportType.FungalExport(_combineDataFiles, EncryptPatientInformation, WHO_GLASS_LineListingDataYear, _outputFilePath, _outputFileName, WHO_BloodCulture_ReportPeriodStartDate, WHO_BloodCulture_ReportPeriodEndDate);

                            string s_outputFilePath = _outputFilePath + IO.Path.GetFileNameWithoutExtension(_outputFileName) + "_" + TorroTec.TorroTec_Resources.Resources.SampleStatistics + IO.Path.GetExtension(_outputFileName);
                            // Same statistics export as the individual study, with fungal macros
                            // and an extra true flag that the individual case does not pass.
                            Output.RunExport(_combineDataFiles, WelveTec_Fungal_SamplesMacros(_combineDataFiles), WHO_GLASS_LineListingDataYear, "", s_outputFilePath, "DS1", true);

                            break;
                        }

                    case var case6 when case6 == (DataFileFormats.DalmeRix ?? ""):
                        {
                            DalmeRix.Library.CommonRoutines.RunExport(_combineDataFiles, _outputFilePath, _outputFileName, DalmeRixMonth, DalmeRixHashPatientID, DalmeRixHashSpecimenNumber, DalmeRixFacilityCodeOverride);

                            break;
                        }

                    case var case7 when case7 == (DataFileFormats.GLASS ?? ""):
                        {
                            // When the DHIS2 option is checked, RIS and sample output go to
                            // GUID-named files in the temporary folder. Each file is registered in
                            // Globals.s_tempFiles by its bare name, and only after that is the
                            // field turned into a full path. The completion handler later passes
                            // these fields to the validation form.
                            if (GLASS_ExportToDHIS2Checkbox.Checked)
                            {
                                GlassRisFile = Guid.NewGuid().ToString();
                                TorroTec.FileHelper.AddTempFile(GlassRisFile, Globals.s_tempFiles, Globals.TemporaryFilesPath);
                                GlassRisFile = Globals.TemporaryFilesPath + GlassRisFile;

                                GlassSampleFile = Guid.NewGuid().ToString();
                                TorroTec.FileHelper.AddTempFile(GlassSampleFile, Globals.s_tempFiles, Globals.TemporaryFilesPath);
                                GlassSampleFile = Globals.TemporaryFilesPath + GlassSampleFile;
                            }

                            // Runs the GLASS export. Its SQLite database,
                            // GlassFiles.SQLiteDatabase, is what the completion handler checks to
                            // decide whether the run produced anything.
                            CALNEVIO.GLASS.Output.RunExport(_combineDataFiles, GlassFiles, GlassSelectedYear, GlassRisFile, GlassSampleFile, GlassDataSetValue, GlassUseDateFilter);

                            if (GLASS_ExportToDHIS2Checkbox.Checked)
                            {
                                // Removes a metadata file left by an earlier run before the DHIS2
                                // generators below are called. The blank check guards against an
                                // unset option.
                                if (!string.IsNullOrWhiteSpace(_glassDhis2Options.MetadataFileName) && IO.File.Exists(_glassDhis2Options.MetadataFileName))
                                {
                                    IO.File.Delete(_glassDhis2Options.MetadataFileName);
                                }

                                // Each DHIS2 generator runs only if the GLASS export actually
                                // wrote the matching temp file. A missing RIS or sample file just
                                // skips that step.
                                if (!string.IsNullOrEmpty(GlassRisFile) && IO.File.Exists(GlassRisFile))
                                {
                                    TorroTec.DHIS2.Library.GenerateGLASS_RIS_Export(GlassRisFile, _glassDhis2Options, Globals.s_allOrganismsTable, Globals.s_antibioticsTable, Globals.s_specimens, Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode);
                                }

                                if (!string.IsNullOrEmpty(GlassSampleFile) && IO.File.Exists(GlassSampleFile))
                                {
                                    TorroTec.DHIS2.Library.GenerateGLASS_SamplesExport(GlassSampleFile, _glassDhis2Options, Globals.s_allOrganismsTable, Globals.s_specimens, Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode);
                                }
                            }

                            break;
                        }

                    case var case8 when case8 == (DataFileFormats.Text ?? ""):
                        {
                            TextExport.RunExport(_combineDataFiles, _outputFilePath, _outputFileName, EncryptPatientInformation, TextExport_HorizontalAntimicrobialResults, ExportOptions_TestInterpretations, TextExport_EnforceCodeLists);

                            break;
                        }

                    case var case9 when case9 == (DataFileFormats.DHIS2 ?? ""):
                        {
                            // File.Exists returns false for a null or empty path, so no separate
                            // blank check is needed here. This case uses the global DHIS2 options,
                            // not the GLASS-specific ones.
                            if (IO.File.Exists(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName))
                            {
                                IO.File.Delete(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName);
                            }

                            // No return code is stored for DHIS2, so on completion this format
                            // always gets the generic success message unless the run was
                            // cancelled.
                            DHIS2_Export.RunExport(_combineDataFiles, EncryptPatientInformation, ExportOptions_TestInterpretations);

                            break;
                        }

                    case var case10 when case10 == (DataFileFormats.CALTELIO_Study ?? ""):
                        {
                            // The report file name carries a timestamp in year-month-day
                            // hour-minute-second form. It uses hyphens between hours, minutes and
                            // seconds because colons are not allowed in Windows file names.
                            CALTELIO.Export.ExportToEGASP(_combineDataFiles, CALTELIO_ReportPeriodStartDate, CALTELIO_ReportPeriodEndDate, _outputFilePath, _outputFileName, _outputFilePath, $"EGASP - {TorroTec.TorroTec_Resources.Resources.DataCheckAndMonitoringReport} {DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss")}.xlsx", true);

                            break;
                        }

                    case var case11 when case11 == (DataFileFormats.TelviRen_Model_A ?? ""):
                    case var case12 when case12 == (DataFileFormats.TelviRen_Model_B ?? ""):
                        {
                            // One exporter serves both models: the boolean argument is true only
                            // for Model A. The data check report goes into the same folder as the
                            // export, with a timestamped name.
                            var retVal = PrilaLia_Exports.ExportToPrilaLia(_combineDataFiles, _outputFilePath, _outputFileName, (_combineFileFormat ?? "") == (DataFileFormats.TelviRen_Model_A ?? ""), TelviRen_DataYear, TelviRen_ApplyDataYearFilter, TelviRen_DataRepresentativeness, TelviRen_ApplyDataRepresentativenessFilter, TelviRen_SurveillanceProgram, TelviRen_ApplySurveillanceProgramFilter, TelviRen_UseClinicalBreakpoints, TelviRen_GenerateFeedbackReport, _outputFilePath, $"{_combineFileFormat} - {TorroTec.TorroTec_Resources.Resources.DataCheckAndMonitoringReport} {DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss")}.xlsx");

                            // The return code is stored before suppression runs, so a failure
                            // during suppression still leaves the export's own code for the
                            // completion handler.
                            e.Result = retVal;

                            // Remove records failing validation, unless user requested otherwise
                            if (retVal == TelviRen.Constants.ReturnCodes.Success && TelviRen_SuppressInvalidRecords)
                            {
                                // The scratch SQLite file gets a GUID name. It is created by its
                                // full path but registered, filled and checked by its bare name,
                                // while the file generators further down receive the full path
                                // again.
                                string tempDbName = $"{Guid.NewGuid()}.sqlite";

                                SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + tempDbName);
                                FileHelper.AddTempFile(tempDbName, Globals.s_tempFiles, Globals.TemporaryFilesPath);

                                var outputFilePath = _outputFilePath + _outputFileName;
                                // The sanitized file sits next to the export as "<name>_VALID.csv"
                                // whatever the original extension is. For example,
                                // "C:\Out\farm.txt" becomes "C:\Out\farm_VALID.csv". The
                                // completion handler rebuilds this same path to show the file, so
                                // both places must change together.
                                outputFilePath = IO.Path.GetDirectoryName(outputFilePath) + IO.Path.DirectorySeparatorChar + $"{IO.Path.GetFileNameWithoutExtension(outputFilePath)}_VALID.csv";

                                if ((_combineFileFormat ?? "") == (DataFileFormats.TelviRen_Model_A ?? ""))
                                {
                                    // The Model A export is loaded into a table,
                                    // SuppressInvalidData works on that table, and the _VALID file
                                    // is generated from it only when the second item of the result
                                    // is above zero.
                                    Suppression.TransferModelA_DataFileToDatabaseTable(tempDbName, _outputFilePath + _outputFileName, TelviRen_GenerateFeedbackReport);

                                    var result = CALNEVIO.TelviRen.Model_A.DataCheckAndMonitoringReport.SuppressInvalidData(tempDbName, TelviRen_SurveillanceProgram, TelviRen_DataYear);

                                    if (result.Item2 > 0)
                                        Suppression.GenerateModelA_FileFromTable(Globals.TemporaryFilesPath + tempDbName, outputFilePath);
                                }
                                else // Model B
                                {
                                    Suppression.TransferModelB_DataFileToDatabaseTable(tempDbName, _outputFilePath + _outputFileName);

                                    // Model B follows the same load, suppress and regenerate order
                                    // as Model A, but SuppressInvalidData takes no data year.
                                    var result = CALNEVIO.TelviRen.Model_B.DataCheckAndMonitoringReport.SuppressInvalidData(tempDbName, TelviRen_SurveillanceProgram);

                                    if (result.Item2 > 0)
                                        Suppression.GenerateModelB_FileFromTable(Globals.TemporaryFilesPath + tempDbName, outputFilePath);
                                }
                            }

                            break;
                        }

                    case var case13 when case13 == (DataFileFormats.AMRIS ?? ""):
                        {
                            // retVal starts as Success. If AMRIS_ExportType matches none of the
                            // three cases, no export runs and the completion handler still reports
                            // success.
                            CALNEVIO.AMRIS.Constants.ReturnCodes retVal = CALNEVIO.AMRIS.Constants.ReturnCodes.Success;

                            switch (AMRIS_ExportType)
                            {
                                case var case14 when case14 == CALNEVIO.AMRIS.Constants.ExportTypes.Human:
                                    {
                                        // The three branches differ only in the record type given
                                        // as the generic argument. That type picks the human,
                                        // animal or environmental layout.
                                        retVal = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.HumanRecord>(_combineDataFiles, _outputFilePath, _outputFileName, AMRIS_UseClinicalBreakpoints, AMRIS_LaboratoryName);

                                        break;
                                    }

                                case var case15 when case15 == CALNEVIO.AMRIS.Constants.ExportTypes.Animal:
                                    {
                                        retVal = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.AnimalRecord>(_combineDataFiles, _outputFilePath, _outputFileName, AMRIS_UseClinicalBreakpoints, AMRIS_LaboratoryName);

                                        break;
                                    }

                                case var case16 when case16 == CALNEVIO.AMRIS.Constants.ExportTypes.Environmental:
                                    {
                                        retVal = CALNEVIO.AMRIS.AMRIS_RecordBase.GenerateCommonExport<CALNEVIO.AMRIS.EnvironmentalRecord>(_combineDataFiles, _outputFilePath, _outputFileName, AMRIS_UseClinicalBreakpoints, AMRIS_LaboratoryName);

                                        break;
                                    }
                            }

                            e.Result = retVal;

                            break;
                        }

                    case var case17 when case17 == (DataFileFormats.GARRARIX ?? ""):
                        {
                            // GARRARIX receives only the output folder, not a file name. Its return
                            // codes include a folder that is missing or not empty, and the
                            // completion handler maps each of these to its own message.
                            CALNEVIO.GARRARIX.PublicConstants.ReturnCodes retVal = CALNEVIO.GARRARIX.Export.GenerateExport(_combineDataFiles, _outputFilePath, GARRARIX_PlannedDeliveryDate, GARRARIX_LabID, GARRARIX_LabName, true, GARRARIX_IncludeBacteremia, GARRARIX_IncludeCDiff, GARRARIX_DeliveryNumber, GARRARIX_StartDate, GARRARIX_EndDate);

                            e.Result = retVal;

                            break;
                        }

                    case var case18 when case18 == (DataFileFormats.INFECT_AMR ?? ""):
                        {
                            CALNEVIO.INFECT_AMR.ReturnCodes retVal = CALNEVIO.INFECT_AMR.Export.GenerateExport(_combineDataFiles, _outputFilePath, _outputFileName, INFECT_AMR_Region);

                            e.Result = retVal;

                            break;
                        }

                    default:
                        {
                            // Formats without a dedicated exporter are combined into one output
                            // file. The first entry of _combineDataFiles is skipped, so only the
                            // remaining entries are merged. The output table is emptied first, and
                            // the laboratory's protection settings are applied when
                            // EncryptPatientInformation is set. The CAPTURA format alone turns on
                            // combineCaptureAndPass2.
                            FileNameInfo outputFileInfo = new FileNameInfo(_outputFilePath + _outputFileName);
                            List<FileNameInfo> copy_filesToCombine = _combineDataFiles.Skip(1).ToList();
                            int recordsExported = ManipulationLibraryExtension.MergeMultiple(copy_filesToCombine, outputFileInfo, hashPatientInfo: EncryptPatientInformation, saltString: Globals.Laboratory.EncryptionSettings.SecretWord, encryptedTextFields: Globals.Laboratory.EncryptionSettings.EncryptedFields, deletedTextFields: Globals.Laboratory.EncryptionSettings.DeletedFields, hashOutputLength: Globals.Laboratory.EncryptionSettings.EncryptedFieldLength, includeUnderscores: Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue, hexOutput: Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue, ageOption: Globals.Laboratory.EncryptionSettings.AgeProtection, dobOption: Globals.Laboratory.EncryptionSettings.DateOfBirthProtection, otherDateOption: Globals.Laboratory.EncryptionSettings.OtherDateProtection, addOrSubtractDays: Globals.Laboratory.EncryptionSettings.AddOrSubtractDays, addDays: Globals.Laboratory.EncryptionSettings.AddDays, shiftByDays: Globals.Laboratory.EncryptionSettings.ShiftDays, useCapturaRules: (_combineFileFormat ?? "") == (DataFileFormats.CAPTURA ?? ""));

                            // The record count is reported only when the run was not cancelled.
                            // The null-conditional call means an unsubscribed event does nothing.
                            if (!Globals.CancelAnalysis)
                                CombineReportProgress?.Invoke(recordsExported);

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                bool rethrow = false;
                modMiscellaneous.SystemErrorHandler(ex, "RunProcess", s_moduleName, false, ref rethrow);
            }
        }

        /// <summary>
        /// RunWorkerCompleted handler. Handlers are detached and the worker is disposed and cleared
        /// first, so Cancel_Button_Click afterwards sees no worker and closes the form. Clearing
        /// the field also leaves nothing attached that could fire these handlers again.
        /// </summary>
        private void WorkerThreadCompleted(object s, RunWorkerCompletedEventArgs e)
        {
            if (WorkerThread is object)
            {
                WorkerThread.DoWork -= RunProcess;
                WorkerThread.RunWorkerCompleted -= WorkerThreadCompleted;
                WorkerThread.Dispose();
                WorkerThread = null;
            }

            // If the form was closed during the export, no UI work is done. Otherwise BeginInvoke
            // queues the messages on the form's thread, and this handler returns before any dialog
            // opens.
            if (!IsDisposed)
            {
                BeginInvoke((Action)(() =>
                {
                    System.Media.SystemSounds.Beep.Play();

                    // After a cancellation only the beep and the re-enabling of controls happen,
                    // and no result message is shown.
                    if (!Globals.CancelAnalysis)
                    {
                        switch (_combineFileFormat ?? "")
                        {
                            // These four formats leave no return code. An output file that is
                            // missing means no records were exported.
                            case var case19 when case19 == (TorroTec.DataFileFormats.EARSNetCAESAR ?? ""):
                            case var case20 when case20 == (TorroTec.DataFileFormats.GLASS_Fungi ?? ""):
                            case var case21 when case21 == (TorroTec.DataFileFormats.WHO_IndividualStudy ?? ""):
                            case var case22 when case22 == (TorroTec.DataFileFormats.PAHO_ReLAVRA ?? ""):
                                {
                                    bool fileCheckOption = false;

                                    if (!modDatabaseTools.FileExists(_outputFilePath, _outputFileName, false, ref fileCheckOption))
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.NoRecordsWereFound, TorroTec.TorroTec_Resources.Resources.AnalysisFinished, MessageBoxButtons.OK);
                                        // Leaves this case without showing a report. Controls are
                                        // still re-enabled after the switch.
                                        break;
                                    }

                                    if ((_combineFileFormat ?? "") == (TorroTec.DataFileFormats.EARSNetCAESAR ?? ""))
                                    {
                                        try
                                        {
                                            // For EARS-Net the finished file is scanned into a
                                            // report that is shown as a modal child. The path
                                            // fields go by reference, so any change the scan makes
                                            // to them carries back into the form.
                                            using (StandardReportOutput standardReportOutput = new StandardReportOutput(StandardReportOutput.SpecialReportTypes.EARSNet))
                                            {
                                                Form parentForm = this;
                                                OutputModes outputMode = OutputModes.Screen;
                                                string reportPath = "";
                                                string reportFileName = "";
                                                bool scanOption1 = true;
                                                bool scanOption2 = true;
                                                bool scanOption3 = true;
                                                bool scanOption4 = true;
                                                bool scanOption5 = true;
                                                bool scanOption6 = true;
                                                bool scanOption7 = true;
                                                bool scanOption8 = true;

                                                modScanData.ScanEARS_NetDataFile(ref parentForm, standardReportOutput, ref _outputFilePath, ref _outputFileName, ref outputMode, ref reportPath, ref reportFileName, ref scanOption1, ref scanOption2, ref scanOption3, ref scanOption4, ref scanOption5, ref scanOption6, ref scanOption7, ref scanOption8);
                                                FormHelper.ShowModalChild(this, standardReportOutput, false);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            bool rethrow = false;
                                            modMiscellaneous.SystemErrorHandler(ex, "WorkerThreadCompleted", s_moduleName, false, ref rethrow);
                                        }
                                    }
                                    else
                                    {
                                        // Individual study, GLASS fungi and ReLAVRA only confirm
                                        // success, with no report.
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                    }

                                    break;
                                }

                            case var case23 when case23 == (TorroTec.DataFileFormats.GLASS ?? ""):
                                {
                                    // The GLASS database is the evidence of output. If it is
                                    // missing, the message points the user to the data year, since
                                    // no results were produced.
                                    if (IO.File.Exists(GlassFiles.SQLiteDatabase))
                                    {
                                        if (MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombinedShowValidationForm, TorroTec.TorroTec_Resources.Resources.TheConversionHasBeenCompleted, MessageBoxButtons.YesNo) == DialogResult.Yes)
                                        {
                                            try
                                            {
                                                // The validation form receives the temp RIS and
                                                // sample paths too. These are the GUID files only
                                                // when the DHIS2 option was checked in RunProcess.
                                                using (var validationForm = new ValidationForm(GlassFiles.SQLiteDatabase, GlassRisFile, GlassSampleFile))
                                                {
                                                    FormHelper.ShowModalChild(this, validationForm, false);
                                                }
                                            }

                                            catch (Exception ex)
                                            {
                                                bool rethrow = false;
                                                modMiscellaneous.SystemErrorHandler(ex, "WorkerThreadCompleted", s_moduleName, false, ref rethrow);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.PleaseEnsureYouHaveSelectedTheYearCorrespondingToYourData, TorroTec.TorroTec_Resources.Resources.TheAnalysisProducedNoResults, MessageBoxButtons.OK);
                                    }
                                }

                                break;

                            case var case24 when case24 == (TorroTec.DataFileFormats.TelviRen_Model_A ?? ""):
                            case var case25 when case25 == (TorroTec.DataFileFormats.TelviRen_Model_B ?? ""):
                                {
                                    // The exact type check catches a null result, which is what
                                    // remains when RunProcess swallowed an exception, and also a
                                    // code of another type. Both lead to the generic conversion
                                    // error.
                                    if (e.Result != null && e.Result.GetType() == typeof(TelviRen.Constants.ReturnCodes))
                                    {
                                        var retValue = (TelviRen.Constants.ReturnCodes)e.Result;

                                        if (retValue == TelviRen.Constants.ReturnCodes.Success)
                                        {
                                            if (MessageBox.Show($"{TorroTec.Properties.Resources.NonTranslatedResources.PrilaLia} - {TorroTec.TorroTec_Resources.Resources.DoYouWantToOpenTheFileNow}", TorroTec.TorroTec_Resources.Resources.TheFileWasSuccessfullyConverted, MessageBoxButtons.YesNo) == DialogResult.Yes)
                                            {
                                                using (var formOutputDisplay = new TelviRen.OutputDisplay(_outputFilePath + _outputFileName))
                                                {
                                                    FormHelper.ShowModalChild(this, formOutputDisplay, false);
                                                }

                                                // The sanitized file is offered only after the user
                                                // chose to view the main export, and only if
                                                // suppression was requested. Declining the first
                                                // prompt skips this one.
                                                if (TelviRen_SuppressInvalidRecords)
                                                {
                                                    if (MessageBox.Show($"{TorroTec.Properties.Resources.NonTranslatedResources.PrilaLia} - {TorroTec.TorroTec_Resources.Resources.DoYouWantToOpenTheFileNow}", TorroTec.TorroTec_Resources.Resources.SanitizedDataFile, MessageBoxButtons.YesNo) == DialogResult.Yes)
                                                    {
                                                        var outputFilePath = _outputFilePath + _outputFileName;
                                                        // Rebuilds the "<name>_VALID.csv" path exactly as
                                                        // RunProcess built it.
                                                        outputFilePath = IO.Path.GetDirectoryName(outputFilePath) + IO.Path.DirectorySeparatorChar + $"{IO.Path.GetFileNameWithoutExtension(outputFilePath)}_VALID.csv";

                                                        using (var formOutputDisplay = new TelviRen.OutputDisplay(outputFilePath))
                                                        {
                                                            FormHelper.ShowModalChild(this, formOutputDisplay, false);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            string caption;

                                            // Maps the PrilaLia failure code to a message. Codes not
                                            // listed here fall back to the generic error text.
                                            switch (retValue)
                                            {
                                                case TelviRen.Constants.ReturnCodes.NoIsolatesFound:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria;
                                                        break;
                                                    }

                                                case TelviRen.Constants.ReturnCodes.UnableToGenerateOutputFile:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.TheAnalysisFailedToGenerateAnOutputFile;
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.AnErrorHasOccured_;
                                                        break;
                                                    }
                                            }

                                            MessageBox.Show(caption);
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                                    }

                                    break;
                                }

                            case var case26 when case26 == (TorroTec.DataFileFormats.EARSVet ?? ""):
                                {
                                    // EARS-Vet: the result must be that module's return code.
                                    // AnalysisProducedNoResults gets the no-results text and any
                                    // other failure gets the processing error.
                                    if (e.Result != null && e.Result.GetType() == typeof(CALNEVIO.EARS_Vet.Constants.ReturnCodes))
                                    {
                                        var retValue = (CALNEVIO.EARS_Vet.Constants.ReturnCodes)e.Result;

                                        if (retValue == CALNEVIO.EARS_Vet.Constants.ReturnCodes.Success)
                                        {
                                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                        }
                                        else
                                        {
                                            string caption;

                                            if (retValue == CALNEVIO.EARS_Vet.Constants.ReturnCodes.AnalysisProducedNoResults)
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria;
                                            }
                                            else
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringProcessing;
                                            }

                                            MessageBox.Show(caption);
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                                    }

                                    break;
                                }

                            case var case27 when case27 == (TorroTec.DataFileFormats.AMRIS ?? ""):
                                {
                                    // AMRIS uses the same pattern. A code with no matching export
                                    // type still arrives here as Success.
                                    if (e.Result != null && e.Result.GetType() == typeof(CALNEVIO.AMRIS.Constants.ReturnCodes))
                                    {
                                        var retValue = (CALNEVIO.AMRIS.Constants.ReturnCodes)e.Result;

                                        if (retValue == CALNEVIO.AMRIS.Constants.ReturnCodes.Success)
                                        {
                                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                        }
                                        else
                                        {
                                            string caption;

                                            if (retValue == CALNEVIO.AMRIS.Constants.ReturnCodes.NoIsolatesFound)
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria;
                                            }
                                            else
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringProcessing;
                                            }

                                            MessageBox.Show(caption);
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                                    }

                                    break;
                                }

                            case var case28 when case28 == (TorroTec.DataFileFormats.GARRARIX ?? ""):
                                {
                                    // GARRARIX gives each failure its own caption and text and
                                    // shows them with an error icon, unlike the other formats.
                                    if (e.Result != null && e.Result.GetType() == typeof(CALNEVIO.GARRARIX.PublicConstants.ReturnCodes))
                                    {
                                        var retValue = (CALNEVIO.GARRARIX.PublicConstants.ReturnCodes)e.Result;

                                        if (retValue == CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.Success)
                                        {
                                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                        }
                                        else
                                        {
                                            string caption;
                                            string text;

                                            switch (retValue)
                                            {
                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryDoesNotExist:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.NewDataFile;
                                                        text = TorroTec.TorroTec_Resources.Resources.TheFolderWasNotFound;
                                                        break;
                                                    }

                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.OutputDirectoryIsNotEmpty:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.TheOutputDirectoryMustBeEmpty;
                                                        text = TorroTec.TorroTec_Resources.Resources.PleaseChooseAnEmptyDirectoryYouMayAlsoCreateANewDirectoryToUse;
                                                        break;
                                                    }

                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.NoIsolatesFound:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.NoResultsFound;
                                                        text = TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria;
                                                        break;
                                                    }

                                                case CALNEVIO.GARRARIX.PublicConstants.ReturnCodes.UnableToGenerateOutputFiles:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.AnErrorHasOccured_;
                                                        text = TorroTec.TorroTec_Resources.Resources.TheFileCouldNotBeCreated;
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        caption = TorroTec.TorroTec_Resources.Resources.AnErrorHasOccured_;
                                                        text = TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringProcessing;
                                                        break;
                                                    }
                                            }

                                            MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                                        }
                                    }
                                    else
                                    {
                                        MessageBox.Show(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringTheConversion);
                                    }

                                    break;
                                }

                            case var case29 when case29 == (TorroTec.DataFileFormats.INFECT_AMR ?? ""):
                                {
                                    // INFECT_AMR has no else branch. A missing or wrong-typed
                                    // result shows no message at all, and the controls are just
                                    // re-enabled.
                                    if (e.Result != null && e.Result.GetType() == typeof(CALNEVIO.INFECT_AMR.ReturnCodes))
                                    {
                                        var retValue = (CALNEVIO.INFECT_AMR.ReturnCodes)e.Result;

                                        if (retValue == CALNEVIO.INFECT_AMR.ReturnCodes.Success)
                                        {
                                            MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                        }
                                        else
                                        {
                                            string caption;

                                            if (retValue == CALNEVIO.INFECT_AMR.ReturnCodes.NoIsolatesFound)
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria;
                                            }
                                            else
                                            {
                                                caption = TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorDuringProcessing;
                                            }

                                            MessageBox.Show(caption);
                                        }
                                    }

                                    break;
                                }

                            // IXROVIO, text, DHIS2, EGASP and the plain merge leave no return code,
                            // so finishing without cancellation always shows the success message
                            // here.
                            default:
                                {
                                    MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheFilesWereSuccessfullyCombined);
                                    break;
                                }
                        }
                    }

                    // Runs inside the queued action after any modal dialogs have closed, whether
                    // or not the run was cancelled, so the controls stay disabled until the user
                    // has seen the outcome.
                    ToggleControls(true);
                }));
            }
        }

        /// <summary>
        /// Asks the user to confirm. On yes, it disables the Cancel button so the request cannot be
        /// repeated and sets Globals.s_userRequestedCancellation. It does not call CancelAsync on
        /// the worker, so the export stops only where running code reads that flag. It returns
        /// whether the user confirmed, though Cancel_Button_Click ignores the value.
        /// </summary>
        private bool AskCancel()
        {
            bool cancelChoice = MessageBox.Show(TorroTec.TorroTec_Resources.Resources.DoYouWantToCancelTheAnalysis, TorroTec.TorroTec_Resources.Resources.Cancel, MessageBoxButtons.YesNo) == DialogResult.Yes;

            if (cancelChoice)
            {
                Cancel_Button.Enabled = false;
                Globals.s_userRequestedCancellation = true;
            }

            return cancelChoice;
        }

        private void Cancel_Button_Click(object eventSender, EventArgs eventArgs)
        {
            // Prompting happens only while the worker exists, is busy and no cancellation is
            // already under way. In every other case, including after the completion handler has
            // cleared WorkerThread, the button closes the form.
            if (WorkerThread != null && WorkerThread.IsBusy && !Globals.CancelAnalysis)
            {
                AskCancel();
            }
            else
            {
                Close();
            }
        }
    }
}
