' Runs the combine/export form's background work cycle and builds its format-specific options. The
' worker thread raises progress and completion callbacks, and each one is handed to the UI thread
' with BeginInvoke. Cancel requests set the shared CancelAnalysis flag instead of stopping the
' thread. Changing the output format resets every option control to one baseline, then shows and
' stacks only the panels that format needs. GLASS and DalmeRix helpers fill their year, month and
' data-set lists and derive default file names. The GLASS helpers also turn the checked specimen
' boxes into a macro list and check it before export.
Option Strict On
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports CALNEVIO.DalmeRix.Library.DataFiles
Imports CALNEVIO.GLASS.Library
Imports CALNEVIO.GLASS.Library.Samples
Imports CALNEVIO.EGASP.Library.DataFiles
Imports CALNEVIO.DHIS2.Library.DataFiles
Imports TorroTec
Imports TorroTec.TorroTec_Resources

Namespace CALNEVIO
Partial Friend Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

    ''' <summary>
    ''' Unhooks both worker handlers, disposes the worker and clears the field, then queues
    ''' FinishWork on the UI thread. BeginInvoke only posts the call, so this handler returns before
    ''' FinishWork runs.
    ''' </summary>
    Private Sub WorkerThreadCompleted(s As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If (WorkerThread IsNot Nothing) Then
            RemoveHandler WorkerThread.DoWork, AddressOf Me.RunProcess
            RemoveHandler WorkerThread.RunWorkerCompleted, AddressOf Me.WorkerThreadCompleted
            WorkerThread.Dispose()
            ' Clearing the field is what makes the Cancel and Stop handlers treat the form as idle
            ' from now on.
            WorkerThread = Nothing
        End If
        ' BeginInvoke needs a live window handle, so nothing is queued once the form has been
        ' disposed.
        If (Not Me.IsDisposed) Then
            BeginInvoke(Sub() FinishWork(e))
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes. In that case it disables the Cancel button and
    ''' sets CancelAnalysis, so neither button asks again while the worker winds down. The callers
    ''' in this file ignore the return value.
    ''' </summary>
    Private Function AskCancel() As Boolean
        If MessageBox.Show(Resources.DoYouWantToCancelTheAnalysis, Resources.Cancel, _
                 MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Cancel_Button.Enabled = False
            CancelAnalysis = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Asks for confirmation only while a worker is running and no cancel has been confirmed yet.
    ''' In every other state the click closes the form.
    ''' </summary>
    Private Sub Cancel_Button_Click(eventSender As System.Object, eventArgs As System.EventArgs) _
        Handles Cancel_Button.Click

        If WorkerThread IsNot Nothing AndAlso WorkerThread.IsBusy AndAlso
          Not CancelAnalysis Then
            AskCancel()
        Else
            'Not analyzing, can just close form
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same check as the Cancel button, but it never closes the form; when nothing is running the
    ''' click does nothing.
    ''' </summary>
    Private Sub StopAnalysisButton_Click(eventSender As Object, eventArgs As EventArgs) _
            Handles StopAnalysisButton.Click

        If WorkerThread IsNot Nothing AndAlso WorkerThread.IsBusy AndAlso
           Not CancelAnalysis Then
            AskCancel()
        End If

    End Sub

    ''' <summary>
    ''' Progress events come from the worker thread, so each update is posted to the UI thread with
    ''' BeginInvoke rather than touching controls directly; the worker does not wait for the label
    ''' to refresh.
    ''' </summary>
    Private Sub HandleCombineReportProgress(progressCount As Long) Handles Me.CombineReportProgress
        If Not Me.IsDisposed Then
            BeginInvoke(Sub() UpdateAnalysisTotalLabel(progressCount))
        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, unlike the handler above, so it must be attached to its event
    ''' explicitly; it marshals the message to the UI thread the same way.
    ''' </summary>
    Private Sub HandleSummaryProgressMessage(summaryProgressMessage As String)
        If Not Me.IsDisposed Then
            BeginInvoke(Sub() UpdateSummaryReportProgress(summaryProgressMessage))
        End If
    End Sub

    ''' <summary>
    ''' Posts file name and count to the UI thread. The analyzingData flag goes along so
    ''' UpdateAnalysisProgress can tell the two progress phases apart.
    ''' </summary>
    Private Sub HandleAnalysisProgress(analyzingData As Boolean, fileName As String, progressCount As Long)
        If Not Me.IsDisposed Then
            BeginInvoke(Sub() UpdateAnalysisProgress(analyzingData, fileName, progressCount))
        End If

    End Sub

    ''' <summary>
    ''' Only the total reaches AnalysisReportComplete; the analyzingData argument is not passed on.
    ''' </summary>
    Private Sub AnalysisReportCompletionHandler(analyzingData As Boolean, total As Long)
        If Not Me.IsDisposed Then
            BeginInvoke(Sub() AnalysisReportComplete(total))
        End If
    End Sub

    ''' <summary>
    ''' Every change first puts all format-specific controls back to one baseline. Panels are
    ''' hidden, the single output file box and Browse button are shown, and the encryption checkbox
    ''' is hidden but enabled. The Select Case then only switches on and positions what the chosen
    ''' format needs, so a new format case can assume this starting state.
    ''' </summary>
    Private Sub CombineFileFormatComboBox_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) _
        Handles CombineFileFormatComboBox.SelectedIndexChanged
        EGASP_Panel.Visible = False
        PrilaLia_Panel.Visible = False
        GlassOptionsPanel.Visible = False
        WelveTecs_DataYearPanel.Visible = False
        BrowseFilesButton.Enabled = True
        BrowseFilesButton.Visible = True
        OutputFile1TextBox.Enabled = True
        OutputFile1TextBox.Visible = True
        NewDataFileLabel.Visible = True
        DalmeRix_Panel.Visible = False
        EARSNetDataSourceLabel.Visible = False
        EARSNetDataSourceTextBox.Visible = False
        ' The reset to Enabled undoes the lock applied by the CAPTURA case. Checked is not reset,
        ' so the encryption choice carries over unless the new format's case sets it.
        EncryptPatientInformationCheckbox.Enabled = True
        EncryptPatientInformationCheckbox.Visible = False
        ConfigureEncryptionSettingsButton.Visible = False
        ExportDatesPanel.Visible = False
        ExportOptionsPanel.Visible = False
        ' Undoes the lock applied by the DHIS2 case.
        ExportOptions_HorizontalVerticalGroupBox.Enabled = True
        OutputFileTypeComboBox.Enabled = True
        OutputFileTypeComboBox.Visible = False
        ExportOptionsPanel.Visible = False

        'Warnings of data file type or option change will already have been given so delete file here
        OutputFile1TextBox.Text = String.Empty

        ' The combo box holds key/value pairs, and only Value is compared with the DataFileFormats
        ' constants below.
        Dim selectedFormat As KeyValuePair(Of String, String) = CType(CombineFileFormatComboBox.SelectedItem, KeyValuePair(Of String, String))
        Select Case selectedFormat.Value
            Case DataFileFormats.EARSNetCAESAR, DataFileFormats.PAHO_BloodCultureStudy
                ' The two-letter ISO code found here drives both the TESSy data source lookup and
                ' the default encryption choice below. The local country code is written back to
                ' the laboratory settings after the lookup.
                Dim countryCode As String = Globals.Laboratory.CountryCode
                Dim useCodesDefaultedIfNotFound As Boolean = True
                Dim isoCode As String _
                    = GetIsoCountryCode2Letter(countryCode, useCodesDefaultedIfNotFound)
                Globals.Laboratory.CountryCode = countryCode
                Dim countryCodeIso2 As String = isoCode

                ' Only EARS-Net CAESAR shows the data source box; PAHO blood culture shares just
                ' the encryption checkbox setup.
                If selectedFormat.Value = DataFileFormats.EARSNetCAESAR Then
                    EARSNetDataSourceLabel.Text = _
                    NonTranslatedResources.EARSNet_CAESAR & TextConstants.HyphenSpacer & Resources.DataSource
                    EARSNetDataSourceLabel.Visible = True
                    EARSNetDataSourceTextBox.Visible = True
                    Dim dataSource As String
                    dataSource = GetTessyDataSource(countryCodeIso2)
                    EARSNetDataSourceTextBox.Text = dataSource
                End If

                EncryptPatientInformationCheckbox.Text = Resources.EncryptSpecimenNumber
                EncryptPatientInformationCheckbox.Visible = True
                ' Encryption defaults on only when the ISO code is "DK" or "SI". Any other code,
                ' including one the lookup could not match, leaves it unchecked.
                EncryptPatientInformationCheckbox.Checked =
                    {"DK", "SI"}.Contains(countryCodeIso2)

            Case DataFileFormats.EARSVet
                'No options for this format

            Case DataFileFormats.WHO_IndividualStudy, DataFileFormats.GLASS_Fungi
                EncryptPatientInformationCheckbox.Text = Resources.EncryptSpecimenNumber
                EncryptPatientInformationCheckbox.Visible = True
                EncryptPatientInformationCheckbox.Checked = True

                ' The panels are chained by position. WelveTecs_DataYearPanel must be
                ' placed before ExportDatesPanel, which is laid out from its Bottom.
                WelveTecs_DataYearPanel.Left = EncryptPatientInformationCheckbox.Left - 3
                ' A 5-pixel gap below the checkbox; the dates panel for GLASS Fungi is then
                ' stacked below this panel's Bottom.
                WelveTecs_DataYearPanel.Top = EncryptPatientInformationCheckbox.Bottom + 5
                WelveTecs_DataYearPanel.Visible = True

                If selectedFormat.Value = DataFileFormats.GLASS_Fungi Then
                    ' The report period defaults to the whole previous calendar year: in year Y it
                    ' runs from 1 January to 31 December of Y-1.
                    Dim previousYear As Integer = Date.Now.Year - 1
                    ExportDates_ReportPeriodStartDatePicker.Value = New Date(previousYear, 1, 1)
                    ExportDates_ReportPeriodEndDatePicker.Value = New Date(previousYear, 12, 31)

                    ExportDatesPanel.Left = WelveTecs_DataYearPanel.Left - 3
                    ExportDatesPanel.Top = WelveTecs_DataYearPanel.Bottom + 5
                    ExportDatesPanel.Visible = True
                End If

            Case DataFileFormats.CALTELIO_Study
                ' The start is the first day of last month and the end is today. AddMonths rolls
                ' the year back, so in January the start is 1 December of the previous year.
                Dim lastMonth As Date = Date.Now.AddMonths(-1)
                ExportDates_ReportPeriodStartDatePicker.Value = New Date(lastMonth.Year, lastMonth.Month, 1)
                ExportDates_ReportPeriodEndDatePicker.Value = Date.Now.Date

                ExportDatesPanel.Left = EncryptPatientInformationCheckbox.Left - 3
                ' The dates panel takes the checkbox's own Top, filling the spot of the checkbox
                ' that stays hidden for this format. EGASP_Panel is then stacked under the dates
                ' panel.
                ExportDatesPanel.Top = EncryptPatientInformationCheckbox.Top
                ExportDatesPanel.Visible = True


                EGASP_Panel.Left = ExportDatesPanel.Left
                EGASP_Panel.Top = ExportDatesPanel.Bottom + 5
                EGASP_Panel.Visible = True

            ' GLASS writes separate RIS and Sample files named in its own panel, so the single
            ' output file controls are hidden.
            Case DataFileFormats.GLASS
                OutputFile1TextBox.Visible = False
                BrowseFilesButton.Visible = False
                NewDataFileLabel.Visible = False

                GlassOptionsPanel.Left = SaveAsTypeLabel.Left
                GlassOptionsPanel.Top = SaveAsTypeLabel.Bottom + 20
                GlassOptionsPanel.Visible = True

                ' Defaults are filled in only when a box is empty, so names the user picked
                ' survive switching formats. GlassOptionChanged overwrites them when the year or
                ' data set changes.
                If String.IsNullOrEmpty(SamplesFileNameTextBox.Text) Then
                    SamplesFileNameTextBox.Text =
                        GetDefaultSampleFileName()
                End If

                If String.IsNullOrEmpty(RISFileNameTextBox.Text) Then
                    RISFileNameTextBox.Text =
                        GetDefaultRisFileName()
                End If


            Case DataFileFormats.DalmeRix
                DalmeRix_Panel.Left = OutputFile1TextBox.Left
                DalmeRix_Panel.Top = OutputFile1TextBox.Bottom + 5
                DalmeRix_Panel.Visible = True
                DalmeRix_Panel.Enabled = True

            ' DHIS2 disables the horizontal/vertical choice and rebuilds the export field arrays.
            ' ReDim without Preserve drops earlier contents, so picking the format again starts
            ' from one-element arrays before PutDataFieldInfoInArrays is given LabDataFields.
            Case DataFileFormats.DHIS2
                ExportOptionsPanel.Left = SaveAsTypeLabel.Left
                ExportOptionsPanel.Top = SaveAsTypeLabel.Bottom + 10
                ExportOptionsPanel.Visible = True

                EncryptPatientInformationCheckbox.Text = Resources.EncryptPatientInformation1
                EncryptPatientInformationCheckbox.Visible = True
                ConfigureEncryptionSettingsButton.Visible = True

                ExportOptions_HorizontalVerticalGroupBox.Enabled = False

                ' The Text case below repeats this initialize-and-reset sequence; keep the two in
                ' step.
                InitializeAnalysis(Analysis, AnalysisOptions, AnalysisAlerts, AnalysisExportFiles, AnalysisClusterDetectionOptions)
                ReDim ExportLabFieldNames(0)
                ReDim ExportFieldTypes(0)
                ReDim ExportFieldLengths(0)
                ReDim ExportFieldDescriptions(0)
                PutDataFieldInfoInArrays(LabDataFields, ExportLabFieldNames, ExportFieldTypes,
                         ExportFieldLengths, ExportFieldDescriptions)


            Case DataFileFormats.CALNEVIO
                EncryptPatientInformationCheckbox.Text = Resources.EncryptPatientInformation1
                EncryptPatientInformationCheckbox.Visible = True
                ConfigureEncryptionSettingsButton.Visible = True
                OutputFileTypeComboBox.Visible = True

            ' CAPTURA forces encryption on and locks the checkbox. Only the baseline reset at the
            ' top re-enables it, and Checked stays True after switching away.
            Case DataFileFormats.CAPTURA
                EncryptPatientInformationCheckbox.Text = Resources.EncryptPatientInformation1
                EncryptPatientInformationCheckbox.Visible = True
                EncryptPatientInformationCheckbox.Checked = True
                EncryptPatientInformationCheckbox.Enabled = False
                ConfigureEncryptionSettingsButton.Visible = True
                OutputFileTypeComboBox.Visible = True

            ' Unlike DHIS2, the export options sit directly under the encryption checkbox here,
            ' and the horizontal/vertical group stays enabled.
            Case DataFileFormats.Text
                ExportOptionsPanel.Left = EncryptPatientInformationCheckbox.Left
                ExportOptionsPanel.Top = EncryptPatientInformationCheckbox.Bottom
                ExportOptionsPanel.Visible = True

                EncryptPatientInformationCheckbox.Text = Resources.EncryptPatientInformation1
                EncryptPatientInformationCheckbox.Visible = True
                ConfigureEncryptionSettingsButton.Visible = True
                InitializeAnalysis(Analysis, AnalysisOptions, AnalysisAlerts, AnalysisExportFiles, AnalysisClusterDetectionOptions)
                ReDim ExportLabFieldNames(0)
                ReDim ExportFieldTypes(0)
                ReDim ExportFieldLengths(0)
                ReDim ExportFieldDescriptions(0)
                PutDataFieldInfoInArrays(LabDataFields, ExportLabFieldNames, ExportFieldTypes,
                                         ExportFieldLengths, ExportFieldDescriptions)

            ' The encryption controls are hidden explicitly, and PrilaLia_Panel takes the
            ' checkbox's position.
            Case DataFileFormats.TelviRen_Model_A, DataFileFormats.TelviRen_Model_B
                EncryptPatientInformationCheckbox.Visible = False
                ConfigureEncryptionSettingsButton.Visible = False
                OutputFileTypeComboBox.Visible = False

                PrilaLia_Panel.Left = EncryptPatientInformationCheckbox.Left
                PrilaLia_Panel.Top = EncryptPatientInformationCheckbox.Top
                PrilaLia_Panel.Visible = True

        End Select
    End Sub

    ''' <summary>
    ''' The configure button is usable only while encryption is on. The Checked assignments in the
    ''' format handler raise this event whenever they change the value, so the button follows
    ''' automatically.
    ''' </summary>
    Private Sub EncryptPatientInformationCheckbox_CheckedChanged(sender As Object, e As EventArgs) _
        Handles EncryptPatientInformationCheckbox.CheckedChanged
        Dim cb As CheckBox = DirectCast(sender, CheckBox)
        ConfigureEncryptionSettingsButton.Enabled = cb.Checked
    End Sub

    ''' <summary>
    ''' Copies a text file line by line with the legacy VB file functions, writing each line back
    ''' with CR LF. Path and name are joined by plain concatenation, so each path must end with a
    ''' separator. The ByRef arguments are only read. Returns True on success; on any error it shows
    ''' the message, closes the file numbers it holds and returns False.
    ''' </summary>
    Private Function ConvertFile_CarriageReturns(ByRef OriginalFilePath As String,
                                                 ByRef OriginalFileName As String,
                                                 ByRef NewFilePath As String,
                                                 ByRef NewFileName As String) As Boolean

        Dim TemporaryField As String
        Dim i As Integer
        Dim FileNumber As Integer
        On Error GoTo ErrorHandler


        ' FreeFile gives the next unused file number. The second call comes after the first
        ' FileOpen, so the two numbers differ.
        FileNumber = FreeFile()

        FileOpen(FileNumber, OriginalFilePath & OriginalFileName, OpenMode.Input)

        i = FreeFile()

        ' A file opened in Binary mode is not truncated, so any old target is deleted first.
        ' Otherwise a shorter result would leave old bytes at the end.
        If IO.File.Exists(NewFilePath & NewFileName) Then IO.File.Delete(NewFilePath & NewFileName)
        FileOpen(i, NewFilePath & NewFileName, OpenMode.Binary)

        Do While Not EOF(FileNumber)
            TemporaryField = LineInput(FileNumber)
            ' LineInput returns the line without its terminator. Any bare line feed left inside it
            ' becomes CR LF, and CR LF is appended after each line.
            TemporaryField = TemporaryField.Replace(vbLf, vbCrLf) & vbCrLf
            FilePut(i, TemporaryField, , False)
        Loop

        FileClose(i)

        FileClose(FileNumber)

        ConvertFile_CarriageReturns = True

        Exit Function

' Both numbers are 0 until FreeFile assigns them, and the guards skip closing a number that was
' never obtained.
ErrorHandler:
        MsgBox("Error:  " & Err.Description & vbCrLf & "Number: " & CStr(Err.Number))
        If i > 0 Then FileClose(i)
        If FileNumber > 0 Then FileClose(FileNumber)
        ConvertFile_CarriageReturns = False

    End Function

    ''' <summary>
    ''' Seeds the save dialog with the current Sample file name, or the default name when the box is
    ''' empty. Cancelling leaves the box unchanged. Finally restores the arrow cursor even if the
    ''' dialog throws.
    ''' </summary>
    Private Sub BrowseForSamplesFile(s As Object, e As EventArgs) Handles BrowseSamplesFile.Click
        Try
            Cursor = Cursors.WaitCursor
            Using fileDialog As SaveFileDialog = GenerateDefaultSaveFileDialog()
                If Not String.IsNullOrEmpty(SamplesFileNameTextBox.Text) Then
                    fileDialog.FileName = SamplesFileNameTextBox.Text
                Else
                    fileDialog.FileName = GetDefaultSampleFileName()
                End If

                If fileDialog.ShowDialog() = DialogResult.OK Then
                    SamplesFileNameTextBox.Text = fileDialog.FileName
                End If
            End Using

        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub ToggleSamplesPanel(s As Object, e As System.EventArgs) Handles EnableSampleStatisticsCheckbox.CheckedChanged
        SamplesPanel.Enabled = EnableSampleStatisticsCheckbox.Checked
    End Sub

    ''' <summary>
    ''' Same pattern as the Sample file browse, for the RIS file name.
    ''' </summary>
    Private Sub BrowseForRisFile(s As Object, e As EventArgs) Handles BrowseRISFile.Click
        Try
            Cursor = Cursors.WaitCursor
            Using fileDialog As SaveFileDialog = GenerateDefaultSaveFileDialog()
                If Not String.IsNullOrEmpty(RISFileNameTextBox.Text) Then
                    fileDialog.FileName = RISFileNameTextBox.Text
                Else
                    fileDialog.FileName = GetDefaultRisFileName()
                End If

                If fileDialog.ShowDialog() = DialogResult.OK Then
                    RISFileNameTextBox.Text = fileDialog.FileName
                End If
            End Using

        Finally
            Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub ToggleRISPanel(s As Object, e As System.EventArgs) Handles EnableRISCheckbox.CheckedChanged
        RISPanel.Enabled = EnableRISCheckbox.Checked
    End Sub

    ''' <summary>
    ''' Fills the year list from 50 years back to 5 ahead, 56 entries, and preselects last year. For
    ''' current year Y the list is Y-50 to Y+5 with Y-1 selected. Data sets 1 to 5 are listed with
    ''' the first selected. Both selections raise GlassOptionChanged.
    ''' </summary>
    Private Sub SetupGlassOptions()
        Dim today As Date = DateTime.Now
        Me.DataYear.Items.Clear()
        For i = -50 To 5
            Me.DataYear.Items.Add(today.AddYears(i).ToString("yyyy"))
        Next
        ' Formatted with the current culture's "yyyy", the same format and culture GetSelectedYear
        ' parses with.
        Me.DataYear.SelectedItem = today.AddYears(-1).ToString("yyyy")

        Me.GLASSDataSet.Items.Clear()
        For i = 1 To 5
            Me.GLASSDataSet.Items.Add($"{Resources.DataSet} {i}")
        Next
        Me.GLASSDataSet.SelectedIndex = 0
    End Sub

    Private Function GetDefaultRisFileName() As String
        ' The output path is joined by concatenation, so it must end with a separator, and
        ' GetFullPath makes a relative one absolute. For country code C, year Y and data set index
        ' 2, the name is GLASS-C-Y-DS3-RIS.txt, since the index is zero-based.
        Dim risFile As String = $"{ApplicationOutputPathCurrent}GLASS-{Globals.Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-RIS.txt"
        Return IO.Path.GetFullPath(risFile)
    End Function

    Private Function GetDefaultSampleFileName() As String
        ' Same pattern as the RIS name, ending in -Sample.txt; keep the two formats in step.
        Dim sampleFile As String = $"{ApplicationOutputPathCurrent}GLASS-{Globals.Laboratory.CountryCode}-{DataYear.SelectedItem}-DS{GLASSDataSet.SelectedIndex + 1}-Sample.txt"
        Return IO.Path.GetFullPath(sampleFile)
    End Function

    ''' <summary>
    ''' Lists RIS macros first, then Sample macros, each in a fixed specimen order. A group adds
    ''' nothing while its enable checkbox is cleared, even if its specimen boxes are checked. The
    ''' list is empty when nothing applies.
    ''' </summary>
    Private Function GetSelectedMacros() As List(Of String)
        Dim macroList As New List(Of String)

        With macroList
            If Me.EnableRISCheckbox.Checked Then
                If Me.RIS_Anorectal.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Anorectal)
                End If
                If Me.RIS_Blood.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Blood)
                End If
                If Me.RIS_CSF.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_CerebrospinalFluid)
                End If
                If Me.RIS_LowerRespiratoryTract.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_LowerRespiratoryTract)
                End If
                If Me.RIS_Pharyngeal.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Pharyngeal)
                End If
                If Me.RIS_Stool.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Stool)
                End If
                If Me.RIS_Urine.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Urine)
                End If
                If Me.RIS_Urogenital.Checked Then
                    .Add(MacroTemplates.GLASS_RIS_Urogenital)
                End If
            End If

            If Me.EnableSampleStatisticsCheckbox.Checked Then
                If Me.SampleAnorectal.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Anorectal)
                End If
                If Me.SampleBlood.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Blood)
                End If
                If Me.SampleCSF.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_CerebrospinalFluid)
                End If
                If Me.SampleLowerResp.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_LowerRespiratoryTract)
                End If
                If Me.SamplePharyngeal.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Pharyngeal)
                End If
                If Me.SampleStool.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Stool)
                End If
                If Me.SampleUrine.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Urine)
                End If
                If Me.SampleUrogenital.Checked Then
                    .Add(MacroTemplates.GLASS_Samples_Urogenital)
                End If
            End If
        End With

        Return macroList

    End Function

    ''' <summary>
    ''' Checks the GlassSelectedMacroList, GlassRisFile and GlassSampleFile fields rather than the
    ''' controls, so those must be filled first. Each enabled group needs at least one of its own
    ''' macros, plus a file name when checkFileNames is set. For example, RIS enabled with only
    ''' Blood and a RIS file name passes. Enabling samples with no sample macro fails.
    ''' </summary>
    Private Function CheckGlassOptionValidity(checkFileNames As Boolean) As Boolean
        If GlassSelectedMacroList IsNot Nothing AndAlso GlassSelectedMacroList.Count > 0 Then
            Dim hasSomethingToExport As Boolean = False
            If Me.EnableRISCheckbox.Checked Then
                ' Passes when any macro in the list equals one of the eight RIS templates.
                If GlassSelectedMacroList.Exists(Function(m) {MacroTemplates.GLASS_RIS_Anorectal, MacroTemplates.GLASS_RIS_Blood,
                                                                   MacroTemplates.GLASS_RIS_CerebrospinalFluid, MacroTemplates.GLASS_RIS_LowerRespiratoryTract,
                                                                   MacroTemplates.GLASS_RIS_Pharyngeal, MacroTemplates.GLASS_RIS_Stool, MacroTemplates.GLASS_RIS_Urine,
                                                                   MacroTemplates.GLASS_RIS_Urogenital}.Any(Function(macro) macro = m)) Then
                    If checkFileNames AndAlso String.IsNullOrEmpty(GlassRisFile) Then
                        Return False
                    Else
                        hasSomethingToExport = True
                    End If
                Else
                    Return False
                End If
            End If

            If Me.EnableSampleStatisticsCheckbox.Checked Then
                If GlassSelectedMacroList.Exists(Function(m) {MacroTemplates.GLASS_Samples_Anorectal, MacroTemplates.GLASS_Samples_Blood, MacroTemplates.GLASS_Samples_CerebrospinalFluid,
                                                                        MacroTemplates.GLASS_Samples_LowerRespiratoryTract,
                                                                        MacroTemplates.GLASS_Samples_Pharyngeal, MacroTemplates.GLASS_Samples_Stool, MacroTemplates.GLASS_Samples_Urine,
                                                                        MacroTemplates.GLASS_Samples_Urogenital}.Any(Function(macro) macro = m)) Then
                    If checkFileNames AndAlso String.IsNullOrEmpty(GlassSampleFile) Then
                        Return False
                    Else
                        hasSomethingToExport = True
                    End If
                Else
                    Return False
                End If
            End If

            ' False when neither group is enabled, even with a non-empty macro list.
            Return hasSomethingToExport
        End If

        Return False
    End Function

    ''' <summary>
    ''' A new year or data set regenerates both default names, replacing any typed ones, but only
    ''' while GLASS is the selected format.
    ''' </summary>
    Private Sub GlassOptionChanged(s As Object, e As EventArgs) Handles GLASSDataSet.SelectedValueChanged, DataYear.SelectedValueChanged
        Dim selectedItem As Object = Me.CombineFileFormatComboBox.SelectedItem
        If selectedItem IsNot Nothing Then
            If CType(selectedItem, KeyValuePair(Of String, String)).Value = DataFileFormats.GLASS Then
                RISFileNameTextBox.Text = Me.GetDefaultRisFileName()
                SamplesFileNameTextBox.Text = Me.GetDefaultSampleFileName()
            End If
        End If

    End Sub

    ''' <summary>
    ''' While DHIS2 export is checked, the file name boxes and their browse buttons are disabled;
    ''' their text is kept.
    ''' </summary>
    Private Sub GLASS_ExportToDHIS2Checkbox_CheckedChanged(sender As Object, e As EventArgs) Handles GLASS_ExportToDHIS2Checkbox.CheckedChanged
        Dim checkBox As CheckBox = DirectCast(sender, CheckBox)
        Me.RISFileNameTextBox.Enabled = Not checkBox.Checked
        Me.BrowseRISFile.Enabled = Not checkBox.Checked
        Me.SamplesFileNameTextBox.Enabled = Not checkBox.Checked
        Me.BrowseSamplesFile.Enabled = Not checkBox.Checked
    End Sub

    ''' <summary>
    ''' Binds month and year lists to DataTables with text and value columns. The 2015 date only
    ''' produces each localized month name, with values 1 to 12. Years run from 50 back to 2 ahead,
    ''' 53 entries. Both lists default to last month and its year, so in January they select
    ''' December and the previous year.
    ''' </summary>
    Private Sub SetupDalmeRixOptions()
        Dim today As DateTime = DateTime.Now
        Dim reportingDefault As DateTime = today.AddMonths(-1)

        DalmeRix_Month.Items.Clear()
        Dim monthdt As New DataTable()
        ' Columns added without a type hold strings, which is why ExtractDateFromDalmeRixOptions
        ' parses the selected values.
        monthdt.Columns.Add(New DataColumn("Text"))
        monthdt.Columns.Add(New DataColumn("Value"))
        Dim yeardt As DataTable

        For i = 1 To 12
            Dim monthVal As DateTime = New DateTime(2015, i, 1)
            monthdt.Rows.Add(monthVal.ToString("MMMM", CultureInfo.CurrentCulture), i)
        Next
        DalmeRix_Month.DataSource = monthdt
        DalmeRix_Month.DisplayMember = "Text"
        DalmeRix_Month.ValueMember = "Value"
        DalmeRix_Month.SelectedValue = reportingDefault.Month

        DalmeRix_Year.Items.Clear()
        yeardt = New DataTable()
        yeardt.Columns.Add("Text")
        yeardt.Columns.Add("Value")
        For i = -50 To 2
            Dim yearVal As DateTime = New DateTime(today.AddYears(i).Year, 1, 1)
            yeardt.Rows.Add(yearVal.ToInvarientString("yyyy"), yearVal.Year)
        Next
        DalmeRix_Year.DataSource = yeardt
        DalmeRix_Year.DisplayMember = "Text"
        DalmeRix_Year.ValueMember = "Value"
        DalmeRix_Year.SelectedValue = reportingDefault.Year
    End Sub

    ''' <summary>
    ''' Builds the first day of the selected month and year, so month value 3 and year Y give 1
    ''' March Y. Both lists need a selection, or SelectedValue is Nothing.
    ''' </summary>
    Private Function ExtractDateFromDalmeRixOptions() As DateTime
        Dim spanYear As Integer = Integer.Parse(DalmeRix_Year.SelectedValue.ToString())
        Dim spanMonth As Integer = Integer.Parse(DalmeRix_Month.SelectedValue.ToString())
        Return New DateTime(spanYear, spanMonth, 1)
    End Function
    ''' <summary>
    ''' Parses the selected year text back with the same "yyyy" format and current culture used to
    ''' build the list. A selection is required, since SelectedItem is read directly.
    ''' </summary>
    Private Function GetSelectedYear() As Integer
        Dim dateFormat As String = "yyyy"
        Dim selectedDate As DateTime = DateTime.ParseExact(DataYear.SelectedItem.ToString(), dateFormat, Thread.CurrentThread.CurrentCulture)
        Return selectedDate.Year
    End Function

    Private Sub UseDalmeRixDateRangeCheckbox_CheckedChanged(sender As Object, e As EventArgs) _
                Handles UseDalmeRixDateRangeCheckbox.CheckedChanged
        Dim cb As CheckBox = DirectCast(sender, CheckBox)
        ' The IXROVIO-Net date panel can be edited only while the date-range option is checked.
        DalmeRix_DatePanel.Enabled = cb.Checked
    End Sub


End Class
End Namespace
