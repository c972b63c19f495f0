' Sets up and tears down the form for combining, exporting or encrypting data files. It puts
' localized captions on the controls, fills the format and file type lists, sets defaults at load,
' and opens the encryption settings dialog. On load the form subscribes its message, progress and
' completion handlers to events raised by the analysis routines, the merge library extension and
' the EGASP export, so that background work can report back to this form. On close it removes the
' same subscriptions, unless a job is still running and the user chooses not to cancel it; in that
' case the close is stopped and the handlers stay attached.
Namespace CALNEVIO
Partial Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

    ''' <summary>
    ''' These auto-properties are neither read nor written by the routines here, so they begin at
    ''' their type defaults (Nothing, False or 0).
    ''' </summary>
    Private Property GlassRisFile As String
    Private Property GlassSampleFile As String
    Private Property GlassDataSetValue As String
    Private Property GlassUseDateFilter As Boolean
    Private Property WHO_GLASS_LineListingDataYear As Integer

    Private Property TextExport_HorizontalAntimicrobialResults As Boolean
    Private Property ExportOptions_TestInterpretations As Boolean 'function of Testing Interpretations check box
    Private Property ExportLabFieldNames As String() 'not all have synonyms
    Private Property ExportFieldTypes As String()
    Private Property ExportFieldLengths As Integer()
    Private Property ExportFieldDescriptions As String()

#Region "Used to support a background thread for processing"
    'run a worker thread to do the analysis while the main UI thread does not freeze

    'create an event that will pass back data analysis progress to this form
#End Region

    ''' <summary>
    ''' Overrides the template hook to give each control its caption from the shared resource
    ''' tables. Several controls share one resource string, such as the three Browse buttons and the
    ''' matching specimen-type check boxes for RIS and sample statistics.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()
        Me.Text = TorroTec.TorroTec_Resources.Resources.CombineExportOrEncryptDataFiles
        Me.StopAnalysisButton.Text = TorroTec.TorroTec_Resources.Resources.Cancel1
        Me.DalmeRix_YearLabel.Text = TorroTec.TorroTec_Resources.Resources.Year
        Me.DalmeRix_MonthLabel.Text = TorroTec.TorroTec_Resources.Resources.Month
        Me.RIS_Anorectal.Text = TorroTec.TorroTec_Resources.Resources.Anorectal
        Me.RIS_Blood.Text = TorroTec.TorroTec_Resources.Resources.Blood
        Me.RIS_CSF.Text = TorroTec.TorroTec_Resources.Resources.CerebrospinalFluid
        Me.RIS_LowerRespiratoryTract.Text = TorroTec.TorroTec_Resources.Resources.LowerRespiratoryTract
        Me.RIS_Pharyngeal.Text = TorroTec.TorroTec_Resources.Resources.Pharyngeal
        Me.RIS_Stool.Text = TorroTec.TorroTec_Resources.Resources.Stool
        Me.RIS_Urine.Text = TorroTec.TorroTec_Resources.Resources.Urine
        Me.RIS_Urogenital.Text = TorroTec.TorroTec_Resources.Resources.Urogenital
        Me.BrowseRISFile.Text = TorroTec.TorroTec_Resources.Resources.Browse1
        Me.BrowseSamplesFile.Text = TorroTec.TorroTec_Resources.Resources.Browse1
        Me.SampleAnorectal.Text = TorroTec.TorroTec_Resources.Resources.Anorectal
        Me.SampleBlood.Text = TorroTec.TorroTec_Resources.Resources.Blood
        Me.SampleCSF.Text = TorroTec.TorroTec_Resources.Resources.CerebrospinalFluid
        Me.SampleLowerResp.Text = TorroTec.TorroTec_Resources.Resources.LowerRespiratoryTract
        Me.SamplePharyngeal.Text = TorroTec.TorroTec_Resources.Resources.Pharyngeal
        Me.SampleStool.Text = TorroTec.TorroTec_Resources.Resources.Stool
        Me.SampleUrine.Text = TorroTec.TorroTec_Resources.Resources.Urine
        Me.SampleUrogenital.Text = TorroTec.TorroTec_Resources.Resources.Urogenital
        Me.EnableSampleStatisticsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.SampleStatistics
        Me.EnableRISCheckbox.Text = TorroTec.TorroTec_Resources.Resources.RISstatistics
        Me.GLASS_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear
        Me.EncryptPatientInformationCheckbox.Text = TorroTec.TorroTec_Resources.Resources.EncryptPatientInformation1
        Me.BrowseFilesButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1
        ' The EARSNet_CAESAR name comes from the non-translated table and is joined to the
        ' translated data source word, so only the second half changes with the interface
        ' language.
        Me.EARSNetDataSourceLabel.Text = TorroTec.TorroTec_Resources.NonTranslatedResources.EARSNet_CAESAR & " - " & TorroTec.TorroTec_Resources.Resources.DataSource
        Me.SaveAsTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.SaveAsType1
        Me.NewDataFileLabel.Text = TorroTec.TorroTec_Resources.Resources.NewDataFile1
        Me.SelectFilesButton.Text = TorroTec.TorroTec_Resources.Resources.DataFiles1
        Me.Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Exit1
        Me.MergeDataFilesButton.Text = TorroTec.TorroTec_Resources.Resources.Combine1
        Me.IndicateFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.IndicateTheFormatForTheNewDataFile
        Me.SelectDataFileLabel.Text = TorroTec.TorroTec_Resources.Resources.SelectTheCALNEVIODataFilesToCombine
        Me.SummaryProgressMessageLabel.Text = TorroTec.TorroTec_Resources.Resources.DataFile
        Me.NumberOfRecordsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfRecords
        Me.GLASS_DataSetLabel.Text = TorroTec.TorroTec_Resources.Resources.DataSetColon
        Me.HashDalmeRixPatientID.Text = TorroTec.TorroTec_Resources.Resources.EncryptIdentificationNumber
        Me.HashDalmeRixSpecimenNumber.Text = TorroTec.TorroTec_Resources.Resources.EncryptSpecimenNumber
        Me.DalmeRixFacilityCodeOverrideLabel.Text = TorroTec.TorroTec_Resources.Resources.FacilityCodeOverride
        Me.UseDalmeRixDateRangeCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseADateFilter
        Me.GLASS_UseDateFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseADateFilter
        Me.ConfigureEncryptionSettingsButton.Text = TorroTec.TorroTec_Resources.Resources.Configuration
        Me.ExportDates_ReportPeriodStartDateLabel.Text = TorroTec.TorroTec_Resources.Resources.ReportingPeriodStartDate
        Me.ExportDates_ReportPeriodEndDateLabel.Text = TorroTec.TorroTec_Resources.Resources.ReportingPeriodEndDate
        Me.ExportOptions_HorizontalVerticalGroupBox.Text = TorroTec.TorroTec_Resources.Resources.AntimicrobialTestResults
        Me.ExportOptions_HorizontalAntimicrobialsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Horizontal
        Me.ExportOptions_VerticalAntimicrobialsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Vertical
        Me.ExportOptions_MeasurementsAndInterpretationsGroupBox.Text = TorroTec.TorroTec_Resources.Resources.MeasurementsAndInterpretations
        Me.ExportOptions_TestResultsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.TestResults
        Me.ExportOptions_TestInterpretationsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.TestInterpretations
        Me.ExportOptions_OrganismsButton.Text = TorroTec.TorroTec_Resources.Resources.Organisms1
        Me.ExportOptions_IsolatesButton.Text = TorroTec.TorroTec_Resources.Resources.Isolates1
        Me.GLASS_ExportToDHIS2Checkbox.Text = TorroTec.TorroTec_Resources.Resources.ExportToDHIS2
        Me.EGASP_InstructionsLabel.Text = TorroTec.TorroTec_Resources.Resources.EGASP_Instructions
        Me.PrilaLia_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear
        Me.PrilaLia_ApplyDataYearFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter
        Me.PrilaLia_DataRepresentativenessLabel.Text = TorroTec.TorroTec_Resources.Resources.DataRepresentativeness
        Me.PrilaLia_ApplyDataRepFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter
        Me.PrilaLia_SurveillanceProgramLabel.Text = TorroTec.TorroTec_Resources.Resources.SurveillanceProgram
        Me.PrilaLia_ApplySurvProgFilterCheckbox.Text = TorroTec.TorroTec_Resources.Resources.IncludeInIsolateFilter
        Me.WelveTecs_DataYearLabel.Text = TorroTec.TorroTec_Resources.Resources.DataYear
    End Sub

    ''' <summary>
    ''' Subscribes before any job can be started from this form, so no message, progress or
    ''' completion event is missed. Every AddHandler here has a matching RemoveHandler in
    ''' CancelThreadOnFormClose. HandleSummaryProgressMessage serves three message sources and
    ''' HandleAnalysisProgress serves two, so one status label and one progress bar report whichever
    ''' job is running.
    ''' </summary>
    Private Sub CombineExportOrEncryptFilesForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'handle incoming messages to display to the user
        AddHandler modAnalysisRoutines.ReportSummaryProgressMessage, AddressOf HandleSummaryProgressMessage

        'handle incoming events to indicate this form's progress bar being updated
        AddHandler modAnalysisRoutines.ReportProgress, AddressOf HandleAnalysisProgress

        'create an event routine for when the thread has completed its processing
        AddHandler modAnalysisRoutines.ReportCompletion, AddressOf AnalysisReportCompletionHandler

        'handle incoming messages to display to the user
        AddHandler CALNEVIO.DataManipulationExtension.ManipulationLibraryExtension.MergeDataFileUpdate, AddressOf HandleSummaryProgressMessage

        'handle incoming events to indicate this form's progress bar being updated
        AddHandler CALNEVIO.DataManipulationExtension.ManipulationLibraryExtension.MergeProgressUpdate, AddressOf HandleAnalysisProgress

        'handle incoming messages to display to the user for WHO EGASP Export routines
        AddHandler CALNEVIO.CALTELIO.Export.ReportSummaryProgressMessage, AddressOf HandleSummaryProgressMessage

        ' Input files are treated as CALNEVIO format until something else sets this.
        Me.m_InputDataFileFormat = TorroTec.DataFileFormats.CALNEVIO

        ' Both file name boxes start blank, so the user must pick an output file and a RIS file.
        Me.OutputFile1TextBox.Text = String.Empty
        Me.RISFileNameTextBox.Text = String.Empty

        ' Replaces the list of files to combine with a one-element array (index 0 only), which
        ' drops any earlier selection.
        ReDim Me.m_CombineDataFiles(0)

        ' The four setup calls prepare the GLASS, WelveTec, DalmeRix and PrilaLia option controls
        ' before the format list is filled and its default is chosen.
        Me.SetupGlassOptions()

        Me.SetupWelveTecOptions()

        Me.SetupDalmeRixOptions()

        Me.SetupPrilaLia_Options()

        ' Each item is a KeyValuePair: DisplayMember shows the Key text, while the Value holds the
        ' format identifier that tells the exports apart. Some entries, such as CALNEVIO and
        ' DHIS2, use the same constant for both.
        Me.CombineFileFormatComboBox.DisplayMember = "Key"
        Me.CombineFileFormatComboBox.ValueMember = "Value"
        Me.CombineFileFormatComboBox.Items.AddRange({
            New KeyValuePair(Of String, String)(TorroTec.DataFileFormats.CALNEVIO, TorroTec.DataFileFormats.CALNEVIO),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.EARSNet_CAESAR, TorroTec.DataFileFormats.EARSNetCAESAR),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.EARSVet, TorroTec.DataFileFormats.EARSVet),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.GLASS & "-" & TorroTec.TorroTec_Resources.Resources.AMR_Abbreviation, TorroTec.DataFileFormats.GLASS),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.GLASS & "-" & TorroTec.TorroTec_Resources.Resources.Fungi, TorroTec.DataFileFormats.GLASS_Fungi),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.GLASS & "-" & TorroTec.TorroTec_Resources.Resources.Individual, TorroTec.DataFileFormats.WHO_IndividualStudy),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.WHO_Abbreviation & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.GLASS & "-" & TorroTec.TorroTec_Resources.NonTranslatedResources.EGASP, TorroTec.DataFileFormats.CALTELIO_Study),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.PAHO_BloodCultureStudy, TorroTec.DataFileFormats.PAHO_BloodCultureStudy),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.QUARIVAN & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.PrilaLia & " - " & TorroTec.TorroTec_Resources.Resources.OptionA, TorroTec.DataFileFormats.TelviRen_Model_A),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.QUARIVAN & " " & TorroTec.TorroTec_Resources.NonTranslatedResources.PrilaLia & " - " & TorroTec.TorroTec_Resources.Resources.OptionB, TorroTec.DataFileFormats.TelviRen_Model_B),
            New KeyValuePair(Of String, String)(TorroTec.DataFileFormats.CALNEVIO & " (" & TorroTec.TorroTec_Resources.NonTranslatedResources.FlemingFund & "-" & TorroTec.DataFileFormats.CAPTURA & ")", TorroTec.DataFileFormats.CAPTURA),
            New KeyValuePair(Of String, String)(TorroTec.DataFileFormats.DalmeRix & " (CALSAZA)", TorroTec.DataFileFormats.DalmeRix),
            New KeyValuePair(Of String, String)(TorroTec.DataFileFormats.DHIS2, TorroTec.DataFileFormats.DHIS2),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.Text, TorroTec.DataFileFormats.Text)})
        ' Index 0 is the CALNEVIO entry, so CALNEVIO is the default format. Reordering the list above
        ' changes the default.
        Me.CombineFileFormatComboBox.SelectedIndex = 0

        ' Uses the same Key/Value pattern for the output file type, where the Value is a file
        ' extension constant; setting index 0 makes SQLite the default.
        Me.OutputFileTypeComboBox.DisplayMember = "Key"
        Me.OutputFileTypeComboBox.ValueMember = "Value"
        Me.OutputFileTypeComboBox.Items.AddRange({
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.SQLite, TorroTec.FileExtensions.SQLite),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.dBASE, TorroTec.FileExtensions.dBASE),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.NonTranslatedResources.Access, TorroTec.FileExtensions.Access),
            New KeyValuePair(Of String, String)(TorroTec.TorroTec_Resources.Resources.Text, TorroTec.FileExtensions.Text)})
        Me.OutputFileTypeComboBox.SelectedIndex = 0

        'initialize the form
        Me.SummaryProgressMessageLabel.Text = String.Empty
        ' Clears the record count and the data source label and box, so the form opens with no
        ' leftover status.
        Me.NumberOfRecordsLabel.Text = String.Empty
        Me.EARSNetDataSourceLabel.Text = String.Empty
        Me.EARSNetDataSourceTextBox.Text = String.Empty

        ' Sets the cancel button caption to Exit, the same text ApplyTranslations assigns.
        Me.Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Exit1

        'Prepopulate report period start and end date with previous calendar year
        Dim _PrevCalYear As Integer = Date.Now.Year - 1
        'start date at beginning of previous calendar year
        Dim _StartDate As DateTime = New Date(_PrevCalYear, 1, 1)
        'end date at end of previous calendar year
        Dim _EndDate As DateTime = New Date(_PrevCalYear, 12, 31)

        ' Worked example: if the clock reads year N, the start picker gets 1 January of N-1 and
        ' the end picker gets 31 December of N-1, which covers one whole calendar year. The user
        ' can change either date afterward.
        Me.ExportDates_ReportPeriodStartDatePicker.Value = _StartDate
        Me.ExportDates_ReportPeriodEndDatePicker.Value = _EndDate

    End Sub

    ''' <summary>
    ''' Handles the form's Closing event. If a worker exists, reports that it is busy and no cancel
    ''' has yet been requested, the user is asked whether to cancel. A negative answer sets e.Cancel
    ''' and the form stays open. If CancelAnalysis is already True, or no worker is busy, the close
    ''' goes ahead without asking and every event subscription made at load is removed.
    ''' </summary>
    Private Sub CancelThreadOnFormClose(ByVal s As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Not Me.WorkerThread Is Nothing Then
            If Me.WorkerThread.IsBusy AndAlso CancelAnalysis = False Then
                If Not AskCancel() Then
                    e.Cancel = True
                    ' Leaving before the RemoveHandler calls matters: the job keeps running and
                    ' still needs this form's message, progress and completion handlers.
                    Exit Sub
                End If
            End If
        End If

        'remove the handle incoming messages to display to the user
        RemoveHandler modAnalysisRoutines.ReportSummaryProgressMessage, AddressOf HandleSummaryProgressMessage

        'remove the handle incoming events to indicate this form's progress bar being updated
        RemoveHandler modAnalysisRoutines.ReportProgress, AddressOf HandleAnalysisProgress

        'remove create an event routine for when the thread has completed its processing
        RemoveHandler modAnalysisRoutines.ReportCompletion, AddressOf AnalysisReportCompletionHandler

        'remove the handle incoming messages to display to the user
        RemoveHandler CALNEVIO.DataManipulationExtension.ManipulationLibraryExtension.MergeDataFileUpdate, AddressOf HandleSummaryProgressMessage

        'remove the handle incoming events to indicate this form's progress bar being updated
        RemoveHandler CALNEVIO.DataManipulationExtension.ManipulationLibraryExtension.MergeProgressUpdate, AddressOf HandleAnalysisProgress

        'remove the handle incoming messages used for WHO EGASP Exports
        RemoveHandler CALNEVIO.CALTELIO.Export.ReportSummaryProgressMessage, AddressOf HandleSummaryProgressMessage

    End Sub

    ''' <summary>
    ''' Opens the data protection dialog, seeded with the lab data fields and the current encryption
    ''' settings, as a modal child centred on this form.
    ''' </summary>
    Private Sub ConfigureEncryptionSettingsButton_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ConfigureEncryptionSettingsButton.Click
        Using _EncryptionSettings As New DataProtectionConfiguration(LabDataFields, Laboratory.EncryptionSettings)
            If TorroTec.FormHelper.ShowModalChild(Me, _EncryptionSettings, False, FormStartPosition.CenterParent) = Windows.Forms.DialogResult.OK Then
                ' Only an OK result copies the dialog's options back to
                ' Laboratory.EncryptionSettings and writes the configuration file; any other
                ' result leaves both unchanged. The options are read before the Using block
                ' disposes the dialog.
                Laboratory.EncryptionSettings = _EncryptionSettings.RetrieveFormOptions
                SaveConfigurationFile(False)
            End If
        End Using
    End Sub
End Class
End Namespace
