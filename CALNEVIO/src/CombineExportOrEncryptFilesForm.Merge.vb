' Validates the chosen output format and its options on the UI thread, copies the control values
' it needs into form fields, then starts a BackgroundWorker whose DoWork handler is RunProcess.
' RunProcess sets the worker thread's cultures and dispatches on m_CombineFileFormat to one export
' routine; formats without their own case have their input files merged into one. The two methods
' share state only through fields such as m_CombineFileFormat, m_OutputFilePath, m_OutputFileName
' and the per-format option fields, so each must be set before RunWorkerAsync is called. Controls
' are disabled at the start and re-enabled before every early exit, and WorkerThreadCompleted
' receives e.Result, which only the EARSVet and TelviRen cases set.
Imports System.ComponentModel
Imports CALNEVIO.DataManipulationExtension
Imports CALNEVIO.GLASS.Library
Imports CALNEVIO.GLASS.Output
Imports TorroTec

Namespace CALNEVIO
Partial Class CombineExportOrEncryptFilesForm
    Inherits FormTemplate

    Private Sub MergeDataFilesButton_Click(eventSender As Object, eventArgs As EventArgs) Handles MergeDataFilesButton.Click
        Dim DuplicateFileName As Boolean

        ' Controls stay disabled while validation runs; every Exit Sub below is preceded by
        ' ToggleControls(True), and any new early exit must do the same or the form stays locked.
        ToggleControls(False)

        ' Reset before the run so a cancel from an earlier run cannot suppress the
        ' CombineReportProgress event that RunProcess raises at the end of a merge.
        CancelAnalysis = False

        ' The duplicate-name check and the merge both skip the first entry of m_CombineDataFiles,
        ' so a count of one means no input files were chosen.
        If m_CombineDataFiles.Count = 1 Then
            MessageBox.Show(TorroTec_Resources.YouHaveNotEnteredAnyDataFilesToAnalyze)
            ToggleControls(True)
            Exit Sub
        End If

        ' Fills m_OutputFilePath and m_OutputFileName from the output text box; the two are later
        ' joined by plain concatenation to form the full output path.
        ExtractFileNamePath(OutputFile1TextBox.Text, m_OutputFilePath, m_OutputFileName, CALNEVIO_Main.UsePath(ApplicationDataPathCurrent))

        Dim FileFormatItem = CType(CombineFileFormatComboBox.SelectedItem, KeyValuePair(Of String, String))

        ' The combo item's Value is the format key compared against the DataFileFormats constants
        ' here and in RunProcess.
        m_CombineFileFormat = FileFormatItem.Value

        ' The extension is only appended when the typed output name has none; formats not listed
        ' in the Select, such as DalmeRix, leave it empty, so nothing is appended for them.
        Dim FileTypeText As String = String.Empty
        Select Case m_CombineFileFormat
            Case DataFileFormats.EARSNetCAESAR, DataFileFormats.WHO_IndividualStudy
                FileTypeText = FileExtensions.CSV
            Case DataFileFormats.GLASS_Fungi, DataFileFormats.PAHO_BloodCultureStudy, DataFileFormats.GLASS, DataFileFormats.Text, DataFileFormats.EARSVet
                FileTypeText = FileExtensions.Text
            Case DataFileFormats.CALNEVIO, DataFileFormats.CAPTURA
                Dim DataTableFormatItem = CType(OutputFileTypeComboBox.SelectedItem, KeyValuePair(Of String, String))
                FileTypeText = DataTableFormatItem.Value
            Case DataFileFormats.DHIS2
                FileTypeText = FileExtensions.CSV
            Case DataFileFormats.CALTELIO_Study
                FileTypeText = FileExtensions.Excel
            Case DataFileFormats.TelviRen_Model_A, DataFileFormats.TelviRen_Model_B
                FileTypeText = FileExtensions.CSV
        End Select

        ' Only GLASS_Fungi and CALTELIO_Study are checked here; both later copy these picker dates
        ' into their report period fields.
        If (m_CombineFileFormat = DataFileFormats.GLASS_Fungi OrElse m_CombineFileFormat = DataFileFormats.CALTELIO_Study) _
            AndAlso (ExportDates_ReportPeriodStartDatePicker.Value > ExportDates_ReportPeriodEndDatePicker.Value) Then
            MessageBox.Show(TorroTec_Resources.TheEndDateCannotPrecedeTheStartDate)
            ToggleControls(True)
            Exit Sub
        End If

        ' These two formats need a specimen date column. The search skips the first entry of
        ' LabDataFields, so a specimen date field in that position does not count.
        If (m_CombineFileFormat = DataFileFormats.GLASS_Fungi OrElse m_CombineFileFormat = DataFileFormats.CALTELIO_Study) _
            AndAlso Not LabDataFields.Skip(1).Any(Function(f) f.dbName = CommonFields.Specimen.SpecimenDate) Then
            MessageBox.Show(TorroTec_Resources.ARequiredFieldIsMissing & vbNewLine & TorroTec_Resources.SpecimenDate, TorroTec_Resources._Error, MessageBoxButtons.OK)
            ToggleControls(True)
            Exit Sub
        End If

        ' DHIS2 takes its output settings from the dialog below, so the output file name checks in
        ' the next branch are not applied to it.
        If m_CombineFileFormat = DataFileFormats.DHIS2 Then

            DHIS2.Options.Initailize(AnalysisExportFiles.DHIS2_Options)

            Using JsonFileFrom As New DHIS2AdditionalInputDialog(AnalysisExportFiles.DHIS2_Options, DocumentOutputEnum.Summary_Statistics,
                                                                  ApplicationOutputPathCurrent,
                                                                  "",
                                                                  "",
                                                                  "",
                                                                  My.Settings.DHIS2_ParentUID,
                                                                  My.Settings.DHIS2_ParentLevel)

                ' Cancelling the dialog aborts the whole run before any worker is started.
                Dim Result As DialogResult = FormHelper.ShowModalChild(Me, JsonFileFrom, False, FormStartPosition.CenterParent)

                If Result = DialogResult.OK Then
                    JsonFileFrom.RetrieveFormOptions(AnalysisExportFiles.DHIS2_Options)
                    ' The parent organisation unit values are saved to settings because the
                    ' constructor above reads them back, so the next dialog opens with the same
                    ' values.
                    My.Settings.DHIS2_ParentUID = AnalysisExportFiles.DHIS2_Options.ParentOrgUnitID
                    My.Settings.DHIS2_ParentLevel = AnalysisExportFiles.DHIS2_Options.ParentOrgUnitLevel
                    My.Settings.Save()
                Else
                    ToggleControls(True)
                    Exit Sub
                End If
            End Using

            EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked

        ElseIf m_CombineFileFormat <> DataFileFormats.GLASS Then

            ' An empty output name is rejected for every format other than DHIS2 and GLASS, which
            ' have their own output settings.
            If String.IsNullOrEmpty(m_OutputFileName) Then
                MessageBox.Show(TorroTec_Resources.YouHaveNotIndicatedTheNameOfTheOutputFile)
                ToggleControls(True)
                Exit Sub
            Else
                ' Any dot counts as an extension: "merged" becomes "merged" followed by
                ' FileTypeText, while "merged.v2" is left unchanged.
                If Not m_OutputFileName.Contains(".") Then
                    m_OutputFileName = $"{m_OutputFileName}{FileTypeText}"
                End If
            End If

            ' Writes the completed path back so the user sees the name that will actually be
            ' written.
            OutputFile1TextBox.Text = $"{m_OutputFilePath}{m_OutputFileName}"

            For Each InputFile As FileName In m_CombineDataFiles.Skip(1)
                ' The comparison ignores case, so an input named C:\Data\A.txt blocks an output of
                ' c:\data\a.TXT and the merge cannot overwrite one of its own inputs.
                If InputFile.FullPath.ToLowerInvariant = (m_OutputFilePath & m_OutputFileName).ToLowerInvariant Then
                    MessageBox.Show(TorroTec_Resources.PleaseChooseADifferentFileName)
                    ToggleControls(True)
                    Exit Sub
                End If
            Next

            ' AndAlso binds tighter than OrElse, so this reads (not CALTELIO_Study and the file
            ' exists and the user declines replacement) or DuplicateFileName. For CALTELIO_Study
            ' FileExists is never called, DuplicateFileName keeps its False default, and an
            ' existing file is expected, because it is the template checked below.
            If m_CombineFileFormat <> DataFileFormats.CALTELIO_Study AndAlso
                (FileExists(m_OutputFilePath, m_OutputFileName, True, DuplicateFileName) AndAlso Not FileHelper.ReplaceFile(m_OutputFilePath, m_OutputFileName, True)) _
                OrElse DuplicateFileName _
                        Then
                ToggleControls(True)
                Exit Sub

            Else
                ' Each branch copies the controls its format needs into fields that RunProcess
                ' reads on the worker thread.
                If m_CombineFileFormat = DataFileFormats.EARSNetCAESAR OrElse
                    m_CombineFileFormat = DataFileFormats.PAHO_BloodCultureStudy Then

                    EARSNetDataSource = EARSNetDataSourceTextBox.Text
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked

                    If m_CombineFileFormat = DataFileFormats.PAHO_BloodCultureStudy Then
                        WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date
                        WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date
                    End If
                ElseIf m_CombineFileFormat = DataFileFormats.WHO_IndividualStudy OrElse m_CombineFileFormat = DataFileFormats.GLASS_Fungi Then
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked
                    ' DirectCast requires the selected item to be a boxed Integer; any other item
                    ' type throws here.
                    WHO_GLASS_LineListingDataYear = DirectCast(WelveTecs_DataYearSelection.SelectedItem, Integer)

                    If m_CombineFileFormat = DataFileFormats.GLASS_Fungi Then
                        WHO_BloodCulture_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date
                        WHO_BloodCulture_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date
                    End If
                ElseIf m_CombineFileFormat = DataFileFormats.CALTELIO_Study Then
                    ' For CALTELIO_Study the output path must name an existing workbook that
                    ' passes the template check; the export writes into that file.
                    If Not System.IO.File.Exists(m_OutputFilePath & m_OutputFileName) OrElse
                        Not CALTELIO.Export.CheckExcelInputTemplate(m_OutputFilePath & m_OutputFileName) Then
                        MessageBox.Show(TorroTec_Resources.YouMustChooseAnEgaspExcelTemplateFile)
                        ToggleControls(True)
                        Exit Sub
                    End If

                    CALTELIO_ReportPeriodStartDate = ExportDates_ReportPeriodStartDatePicker.Value.Date
                    CALTELIO_ReportPeriodEndDate = ExportDates_ReportPeriodEndDatePicker.Value.Date
                ElseIf m_CombineFileFormat = DataFileFormats.DalmeRix Then

                    ' A blank override means "keep the facility code"; anything else must pass
                    ' both the regex and the integer parse below.
                    Dim InputFacilityCodeOverride = DalmeRixFacilityCodeOverrideTextBox.Text.Trim

                    If String.IsNullOrWhiteSpace(InputFacilityCodeOverride) Then
                        DalmeRixFacilityCodeOverride = DalmeRix.Library.CommonRoutines.DoNotOverrideFacilityCode

                    Else
                        ' The regex runs first, so Integer.TryParse only runs, and only writes
                        ' DalmeRixFacilityCodeOverride through its ByRef argument, for input the
                        ' pattern accepts.
                        If Not (DalmeRixFacilityCodeRegex.IsMatch(InputFacilityCodeOverride) AndAlso
                                Integer.TryParse(InputFacilityCodeOverride, DalmeRixFacilityCodeOverride)) Then
                            MessageBox.Show(TorroTec_Resources.TheFacilityCodeMustBeFourOrFiveNumericDigits)
                            ToggleControls(True)
                            Exit Sub
                        End If
                    End If

                    ' Date.MinValue is passed as the month when the date range option is
                    ' unchecked.
                    DalmeRixMonth = If(UseDalmeRixDateRangeCheckbox.Checked,
                                         ExtractDateFromDalmeRixOptions(),
                                         Date.MinValue)
                    DalmeRixHashPatientID = HashDalmeRixPatientID.Checked
                    DalmeRixHashSpecimenNumber = HashDalmeRixSpecimenNumber.Checked

                ElseIf m_CombineFileFormat = DataFileFormats.Text Then
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked
                    TextExport_HorizontalAntimicrobialResults = ExportOptions_HorizontalAntimicrobialsRadioButton.Checked
                    ExportOptions_TestInterpretations = ExportOptions_TestInterpretationsRadioButton.Checked
                ElseIf m_CombineFileFormat = DataFileFormats.TelviRen_Model_A OrElse m_CombineFileFormat = DataFileFormats.TelviRen_Model_B Then
                    ' NullSafeInt turns a missing selection into -1, so TelviRen_DataYear is -1
                    ' when no year is chosen.
                    TelviRen_DataYear = DatabaseHelper.NullSafeInt(PrilaLia_DataYear.SelectedItem, -1)
                    TelviRen_ApplyDataYearFilter = PrilaLia_ApplyDataYearFilterCheckbox.Checked
                    TelviRen_DataRepresentativeness = DatabaseHelper.NullSafeString(PrilaLia_DataRepresentativenessDropDown.SelectedValue)
                    TelviRen_ApplyDataRepresentativenessFilter = PrilaLia_ApplyDataRepFilterCheckbox.Checked
                    TelviRen_SurveillanceProgram = DatabaseHelper.NullSafeString(PrilaLia_SurveillanceProgramDropDown.SelectedValue)
                    TelviRen_ApplySurveillanceProgramFilter = PrilaLia_ApplySurvProgFilterCheckbox.Checked
                ElseIf m_CombineFileFormat <> DataFileFormats.EARSVet Then
                    EncryptPatientInformation = EncryptPatientInformationCheckbox.Checked
                End If

            End If
        Else
            ' In case of GLASS, validate options before executing the export in the background thread
            If GLASS_ExportToDHIS2Checkbox.Checked Then

                ' The GLASS DHIS2 options are separate from AnalysisExportFiles.DHIS2_Options used
                ' by the plain DHIS2 format above.
                DHIS2.Options.Initailize(GLASS_DHIS2_Options)

                'Generate the output file names from the input, with proper extension
                GLASS_DHIS2_Options.OutputFileName1 = RISFileNameTextBox.Text.Replace(FileExtensions.Text, FileExtensions.CSV)
                ' Replace swaps every occurrence of the text extension in the name, not only a
                ' trailing one.
                GLASS_DHIS2_Options.OutputFileName2 = SamplesFileNameTextBox.Text.Replace(FileExtensions.Text, FileExtensions.CSV)
                GLASS_DHIS2_Options.MetadataFileName = ApplicationOutputPathCurrent & "DHIS2_GLASS_Metadata.json"

                Using JsonFileFrom As New DHIS2AdditionalInputDialog(GLASS_DHIS2_Options, DocumentOutputEnum.GLASS_Statistics,
                                                                ApplicationOutputPathCurrent,
                                                                TorroTec_Resources.RISstatistics,
                                                                TorroTec_Resources.SampleStatistics,
                                                                "",
                                                                My.Settings.DHIS2_ParentUID,
                                                                My.Settings.DHIS2_ParentLevel)

                    Dim Result As DialogResult = FormHelper.ShowModalChild(Me, JsonFileFrom, False, FormStartPosition.CenterParent)

                    If Result = DialogResult.OK Then
                        JsonFileFrom.RetrieveFormOptions(GLASS_DHIS2_Options)
                        ' Taken from the dialog, but RunProcess replaces both names with temporary
                        ' files when DHIS2 export is checked.
                        GlassRisFile = GLASS_DHIS2_Options.OutputFileName1
                        GlassSampleFile = GLASS_DHIS2_Options.OutputFileName2
                        My.Settings.DHIS2_ParentUID = GLASS_DHIS2_Options.ParentOrgUnitID
                        My.Settings.DHIS2_ParentLevel = GLASS_DHIS2_Options.ParentOrgUnitLevel
                        My.Settings.Save()
                    Else
                        ToggleControls(True)
                        Exit Sub
                    End If
                End Using
            Else
                ' Without DHIS2, the RIS and samples statistics are written straight to the names
                ' typed in the two text boxes.
                GlassRisFile = RISFileNameTextBox.Text
                GlassSampleFile = SamplesFileNameTextBox.Text
            End If

            GlassSelectedMacroList = GetSelectedMacros()

            ' Built here on the UI thread from the full list, and later passed to RunExport in
            ' place of the macro lists the other GLASS-style cases build.
            GlassFiles = MacroPreparation.CreateReportAndMacros(m_CombineDataFiles, GlassSelectedMacroList)

            GlassSelectedYear = GetSelectedYear()
            ' SelectedIndex is zero-based, so the first data set gives "DS1" and the third gives
            ' "DS3"; with no selection, SelectedIndex is -1 and the value becomes "DS0".
            GlassDataSetValue = $"DS{GLASSDataSet.SelectedIndex + 1}"
            GlassUseDateFilter = GLASS_UseDateFilterCheckbox.Checked

            ' The argument is True only when files are written directly rather than sent to DHIS2.
            If Not CheckGlassOptionValidity(Not GLASS_ExportToDHIS2Checkbox.Checked) Then
                MessageBox.Show(TorroTec_Resources.OneOrMoreGlassOptionsAreNotCorrectlyConfigured)
                ToggleControls(True)
                Exit Sub
            Else
                ' AndAlso binds tighter than OrElse, so each prompt appears only when its panel is
                ' enabled, DHIS2 is off and the file already exists. Because OrElse
                ' short-circuits, answering No for the RIS file skips the samples prompt and the
                ' run stops.
                If RISPanel.Enabled AndAlso Not GLASS_ExportToDHIS2Checkbox.Checked AndAlso System.IO.File.Exists(GlassRisFile) AndAlso
                    MessageBox.Show(TorroTec_Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec_Resources.RISstatistics, MessageBoxButtons.YesNo) = DialogResult.No _
                    OrElse
                   SamplesPanel.Enabled AndAlso Not GLASS_ExportToDHIS2Checkbox.Checked AndAlso System.IO.File.Exists(GlassSampleFile) AndAlso
                   MessageBox.Show(TorroTec_Resources.AreYouSureThatYouWantToReplaceTheFile, TorroTec_Resources.SampleStatistics, MessageBoxButtons.YesNo) = DialogResult.No Then
                    ToggleControls(True)
                    Exit Sub
                End If
            End If
        End If

        ' A new worker is created and wired on each click, so the two handlers belong to this run
        ' only.
        WorkerThread = New BackgroundWorker()

        AddHandler WorkerThread.DoWork, AddressOf RunProcess
        AddHandler WorkerThread.RunWorkerCompleted, AddressOf WorkerThreadCompleted
        ' The culture and UI culture are passed to the worker so that dates, numbers and resource
        ' strings there match the form.
        WorkerThread.RunWorkerAsync(New Globalization.CultureInfo() {Application.CurrentCulture, System.Threading.Thread.CurrentThread.CurrentUICulture})
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Exceptions are caught and reported here, so the completed handler
    ''' runs with no error set, and e.Result stays Nothing unless one of the two cases that set it
    ''' finished.
    ''' </summary>
    Private Sub RunProcess(s As Object, e As DoWorkEventArgs)
        Try

            ' The array order matches RunWorkerAsync: index 0 is the culture, index 1 is the UI
            ' culture.
            Dim Cultures = CType(e.Argument, Globalization.CultureInfo())
            System.Threading.Thread.CurrentThread.CurrentCulture = Cultures(0)
            System.Threading.Thread.CurrentThread.CurrentUICulture = Cultures(1)

            Select Case m_CombineFileFormat
                Case DataFileFormats.EARSNetCAESAR, DataFileFormats.PAHO_BloodCultureStudy
                    EARSNetRoutines.RunExport(m_CombineFileFormat, m_CombineDataFiles, m_OutputFilePath, m_OutputFileName,
                                              EARSNetDataSource, EncryptPatientInformation, WHO_BloodCulture_ReportPeriodStartDate, WHO_BloodCulture_ReportPeriodEndDate)

                Case DataFileFormats.EARSVet
                    ' Only this branch and the PrilaLia branch set e.Result. All others leave it
                    ' Nothing for WorkerThreadCompleted.
                    e.Result = EARS_Vet.EARS_Vet_Export.EarsVetExport(m_CombineDataFiles, m_OutputFilePath, m_OutputFileName)

                Case DataFileFormats.WHO_IndividualStudy

                    WelveTecExports.IndividualExport.IndividualStudy_Export(m_CombineDataFiles, EncryptPatientInformation,
                                                                                   WHO_GLASS_LineListingDataYear, m_OutputFilePath, m_OutputFileName)

                    Dim AllMacros = WelveTec_Individual_SamplesMacros(m_CombineDataFiles)

                    ' The samples file sits next to the main output. For path C:\out\ and name
                    ' study.csv it is C:\out\study_ followed by the SampleStatistics resource text
                    ' and .csv.
                    Dim SamplesFile = m_OutputFilePath & IO.Path.GetFileNameWithoutExtension(m_OutputFileName) & "_" &
                                  TorroTec_Resources.SampleStatistics & IO.Path.GetExtension(m_OutputFileName)

                    ' The RIS path is passed empty and the data set is fixed to "DS1"; the seventh
                    ' argument sits where the GLASS case passes GlassUseDateFilter, here False.
                    RunExport(m_CombineDataFiles, AllMacros, WHO_GLASS_LineListingDataYear,
                              String.Empty, SamplesFile, "DS1", False, Nothing, Nothing, -1, False)

                Case DataFileFormats.GLASS_Fungi

                    WelveTecExports.FungalExport.GLASS_FungalISPRA_Export(m_CombineDataFiles, EncryptPatientInformation, WHO_GLASS_LineListingDataYear,
                                                                     m_OutputFilePath, m_OutputFileName, WHO_BloodCulture_ReportPeriodStartDate, WHO_BloodCulture_ReportPeriodEndDate)

                    Dim AllMacros = WelveTec_Fungal_SamplesMacros(m_CombineDataFiles)

                    Dim SamplesFile = m_OutputFilePath & IO.Path.GetFileNameWithoutExtension(m_OutputFileName) & "_" &
                                  TorroTec_Resources.SampleStatistics & IO.Path.GetExtension(m_OutputFileName)

                    ' Same call as the individual study except the seventh argument, which is True
                    ' for this format.
                    RunExport(m_CombineDataFiles, AllMacros, WHO_GLASS_LineListingDataYear,
                              String.Empty, SamplesFile, "DS1", True, Nothing, Nothing, -1, False)
                Case DataFileFormats.DalmeRix
                    DalmeRix.Library.CommonRoutines.RunExport(m_CombineDataFiles, m_OutputFilePath, m_OutputFileName, DalmeRixMonth,
                                                               DalmeRixHashPatientID, DalmeRixHashSpecimenNumber, DalmeRixFacilityCodeOverride)

                Case DataFileFormats.GLASS
                    If GLASS_ExportToDHIS2Checkbox.Checked Then
                        ' With DHIS2 export on, the GLASS statistics go to GUID-named temporary
                        ' files. Each name is registered with AddTempFile before the folder is
                        ' prepended, then becomes a full path under TemporaryFilesPath.
                        GlassRisFile = Guid.NewGuid.ToString()
                        FileHelper.AddTempFile(GlassRisFile, TempFiles, TemporaryFilesPath, Nothing, False)
                        GlassRisFile = TemporaryFilesPath & GlassRisFile

                        GlassSampleFile = Guid.NewGuid.ToString()
                        FileHelper.AddTempFile(GlassSampleFile, TempFiles, TemporaryFilesPath, Nothing, False)
                        GlassSampleFile = TemporaryFilesPath & GlassSampleFile
                    End If

                    RunExport(m_CombineDataFiles, GlassFiles, GlassSelectedYear,
                              GlassRisFile, GlassSampleFile, GlassDataSetValue, GlassUseDateFilter, Nothing, Nothing, -1, False)

                    If GLASS_ExportToDHIS2Checkbox.Checked Then

                        ' Any metadata file already at the configured path is deleted before the
                        ' DHIS2 exports run.
                        If Not String.IsNullOrWhiteSpace(GLASS_DHIS2_Options.MetadataFileName) AndAlso System.IO.File.Exists(GLASS_DHIS2_Options.MetadataFileName) Then
                            System.IO.File.Delete(GLASS_DHIS2_Options.MetadataFileName)
                        End If

                        ' The DHIS2 files are only produced from statistics files that RunExport
                        ' actually wrote; a missing RIS or samples file just skips that export.
                        If Not String.IsNullOrEmpty(GlassRisFile) AndAlso System.IO.File.Exists(GlassRisFile) Then
                            DHIS2.Library.GenerateGLASS_RIS_Export(GlassRisFile, GLASS_DHIS2_Options, AllOrganismsTable, AntibioticsTable,
                                                                        Specimens, Laboratory.CountryCode, Laboratory.LaboratoryCode)
                        End If

                        If Not String.IsNullOrEmpty(GlassSampleFile) AndAlso System.IO.File.Exists(GlassSampleFile) Then
                            DHIS2.Library.GenerateGLASS_SamplesExport(GlassSampleFile, GLASS_DHIS2_Options, AllOrganismsTable, Specimens,
                                                                                Laboratory.CountryCode, Laboratory.LaboratoryCode)
                        End If
                    End If

                Case DataFileFormats.Text
                    TextExport.RunExport(m_CombineDataFiles, m_OutputFilePath, m_OutputFileName, EncryptPatientInformation, TextExport_HorizontalAntimicrobialResults,
                                      ExportOptions_TestInterpretations)

                Case DataFileFormats.DHIS2
                    ' As for GLASS, an existing metadata file is removed before DHIS2_Export runs.
                    If System.IO.File.Exists(AnalysisExportFiles.DHIS2_Options.MetadataFileName) Then
                        System.IO.File.Delete(AnalysisExportFiles.DHIS2_Options.MetadataFileName)
                    End If

                    DHIS2_Export.RunExport(m_CombineDataFiles, EncryptPatientInformation, ExportOptions_TestInterpretations)

                Case DataFileFormats.CALTELIO_Study
                    CALTELIO.Export.ExportToEGASP(m_CombineDataFiles, CALTELIO_ReportPeriodStartDate, CALTELIO_ReportPeriodEndDate,
                                    m_OutputFilePath, m_OutputFileName, m_OutputFilePath,
                                    $"EGASP - {TorroTec_Resources.DataCheckAndMonitoringReport} {DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss")}.xlsx", True)

                Case DataFileFormats.TelviRen_Model_A, DataFileFormats.TelviRen_Model_B

                    ' The same routine serves both models; the boolean is True for Model_A and
                    ' False for Model_B.
                    e.Result = TelviRen.Library.Exports.ExportToPrilaLia(m_CombineDataFiles, m_OutputFilePath, m_OutputFileName, m_CombineFileFormat = DataFileFormats.TelviRen_Model_A,
                                                          TelviRen_DataYear, TelviRen_ApplyDataYearFilter,
                                                          TelviRen_DataRepresentativeness, TelviRen_ApplyDataRepresentativenessFilter,
                                                          TelviRen_SurveillanceProgram, TelviRen_ApplySurveillanceProgramFilter)
                Case Else
                    ' Reached for CALNEVIO, CAPTURA and any format without its own case: the input
                    ' files are merged into one. The last argument is True only for CAPTURA.
                    Dim MergedFile = New FileName(m_OutputFilePath & m_OutputFileName)

                    ' The first list entry is skipped as elsewhere. All protection settings come
                    ' from Laboratory.EncryptionSettings, and EncryptPatientInformation decides
                    ' whether they apply.
                    Dim ReturnValue = m_CombineDataFiles.Skip(1).ToList().MergeMultiple(MergedFile, Nothing, Nothing, True,
                                                      EncryptPatientInformation,
                                                      Laboratory.EncryptionSettings.SecretWord,
                                                      Laboratory.EncryptionSettings.EncryptedFields,
                                                      Laboratory.EncryptionSettings.DeletedFields,
                                                      Laboratory.EncryptionSettings.EncryptedFieldLength,
                                                      Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue,
                                                      Laboratory.EncryptionSettings.HexadecimalProtectedValue,
                                                      Laboratory.EncryptionSettings.AgeProtection,
                                                      Laboratory.EncryptionSettings.DateOfBirthProtection,
                                                      Laboratory.EncryptionSettings.OtherDateProtection,
                                                      Laboratory.EncryptionSettings.AddOrSubtractDays,
                                                      Laboratory.EncryptionSettings.AddDays,
                                                      Laboratory.EncryptionSettings.ShiftDays,
                                                      (m_CombineFileFormat = DataFileFormats.CAPTURA))

                    ' A cancelled run ends without raising the progress event, so listeners do not
                    ' receive the merge result.
                    If Not CancelAnalysis Then
                        RaiseEvent CombineReportProgress(ReturnValue)
                    End If
            End Select

        Catch ex As Exception
            ' The exception is handled and not rethrown, so a failed export still completes the
            ' worker normally.
            SystemErrorHandler(ex, "RunProcess", MODULE_NAME, False, False, False)
        End Try
    End Sub
End Class
End Namespace
