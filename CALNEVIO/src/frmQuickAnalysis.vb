' Lets the user pick a quick analysis report, the data files, an optional date criterion and an
' output destination, and then runs that analysis. The report list starts with fixed entries
' (CALNEVIO standard, then EARS-Net while m_QuickTessyEarss is set), followed by saved .rpt
' reports. m_ReportFileNames runs parallel to that list, shifted by the number of fixed entries,
' so every handler that reads the list converts its index before looking up a file. The file and
' criteria arrays are 1-based with slot 0 unused; the load handler sizes them, finds the date
' columns and builds the initial lists. cmdBeginAnalysis_Click then passes those arrays, the
' chosen report and the export target to the shared analysis routines.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmQuickAnalysis
	Inherits System.Windows.Forms.Form
    '**********************************************************************************
    '   Module:     frmAnalysisQuick
    '
    '   Descript:   This form allows users to retrieve a quick analysis configuration,
    '               by selecting a saved set of standard or custom reports.
    '********************************************************************************
	
    Const MODULE_NAME As String = "frmAnalysisQuick"
	
    ''' <summary>
    ''' Slot 0 is left empty and files start at index 1, so UBound = 0 means no data file has been
    ''' chosen yet.
    ''' </summary>
    Private m_QuickAnalysisFiles() As FileName 'Input files
    ''' <summary>
    ''' Either just slot 0 (no criterion) or slots 0..1, where slot 1 holds the single date-range
    ''' criterion built in cmdDateCriteria_Click.
    ''' </summary>
    Private m_QuickAnalysisCriteria() As Criteria 'Query criteria for all files
	
    Private m_UserCancel As Boolean 'User has chosen to cancel the current analysis
    Private m_ABORT As Boolean 'An error has occured, reset all variables
	
    Private m_OutputFileName As String 'Defines the path of the current output file
    Private m_OutputFilePath As String 'Defines the path of the current output file
    ''' <summary>
    ''' Set by lstReports_SelectedIndexChanged to "TESSY-EARSS", the CDA format or empty. The
    ''' output-destination handler reads it to decide whether "screen" still needs a file name.
    ''' </summary>
    Private m_OutputFileFormat As String
	
    ''' <summary>
    ''' Slot 0 is a placeholder, and saved reports start at 1. With the EARS-Net layout, list index
    ''' n maps to slot n-1 (item 0 is Standard, item 1 is EARS-Net); otherwise list index n maps to
    ''' slot n.
    ''' </summary>
    Private m_ReportFileNames() As FileName
    Private m_CurrentReportPath As String
	
    ''' <summary>
    ''' 0 filters on the specimen date column; any other value filters on the data-entry date
    ''' column.
    ''' </summary>
    Private m_DateFieldOption As Integer 'Criteria associated with date specifications
    ''' <summary>
    ''' 0 means no date criterion, so m_QuickAnalysisCriteria is cut back to slot 0.
    ''' </summary>
    Private m_DateCriteriaOption As Integer 'Option for criteria look
    Private m_RangeStartDate As Date
    Private m_RangeEndDate As Date
    Private m_DaysPriorToToday As Integer

    ''' <summary>
    ''' Stays 0 when g_LabDataFields has no SPEC_DATE column, and any criterion built on it then
    ''' points at index 0.
    ''' </summary>
    Private m_SpecimenDateFieldNumber As Integer 'Actual column index of the specimen_date field
    Private m_DateDataEntryFieldNumber As Integer 'Actual column index of the first date_data_entry field

    ''' <summary>
    ''' These three flags decide which fixed entries head lstReports and therefore the offset into
    ''' m_ReportFileNames; the load handler sets them before the list is first built.
    ''' </summary>
    Private m_QuickPAHO As Boolean 'Initially enable "PAHO" Report
    Private m_QuickSaTScan As Boolean 'Initially enable "SaTScan" Report
    Private m_QuickTessyEarss As Boolean 'Initially enable "EARSS CDS" Report
	
    ''' <summary>
    ''' Rebuilds the destination combo for a report format. CDA gets a single CDA entry, TESSY-EARSS
    ''' gets Screen and Text, and all others get Screen, Excel and Access.
    ''' </summary>
    Private Sub FillOutputDestinations(ByRef TheQuickReportFormat As String)
        '************************************************************************************************
        'PURPOSE: Fills the Quick Analysis fraOutputDestinations.
        'REVISION: Ver 4.1
        '************************************************************************************************
        Dim iIndex As Integer 'Index from drop down
		
        With cmbOutputDestinations
            ' The previous index is kept so that the same position can be reselected after the
            ' items are rebuilt.
            iIndex = .SelectedIndex
            .Items.Clear()
            Select Case TheQuickReportFormat
                Case DataFileFormats.CDC_CDA_MDRO
                    .Items.Add("CDC NHSN CDA")
                Case "TESSY-EARSS"
                    .Items.Add(ivDictTranslate("Screen"))
                    .Items.Add(ivDictTranslate("Text"))
                Case Else
                    .Items.Add(ivDictTranslate("Screen"))
                    .Items.Add("Microsoft Excel")
                    .Items.Add("Microsoft Access")
            End Select
			
            'Select output destination
            If iIndex >= 0 And iIndex <= .Items.Count - 1 Then
                .SelectedIndex = iIndex
            Else
                .SelectedIndex = 0
            End If
        End With
		
    End Sub
	
    ''' <summary>
    ''' Refills lstDataFiles with an optional criterion line and a blank separator, followed by one
    ''' entry per chosen data file.
    ''' </summary>
    Private Sub UpdateDataFilesAndDates()
        '************************************************************************************************
        'PURPOSE: Displays the data files along with the date constraints, if any, selected.
        'REVISION: Ver 4.1
        '************************************************************************************************
        Dim iFile As Integer
        Dim thePair As Generic.KeyValuePair(Of String, String)
        With lstDataFiles
            .Items.Clear()
            ' File entries are KeyValuePairs, so DisplayMember "Key" shows the display name while
            ' the value carries the file name; the criterion and blank lines are plain strings.
            .DisplayMember = "Key"

            'Constraints
            If UBound(m_QuickAnalysisCriteria) > 0 Then
                ' Only slot 1 is read, because cmdDateCriteria_Click never builds more than one
                ' criterion.
                .Items.Add(ivDictTranslate(g_LabDataFields(m_QuickAnalysisCriteria(1).VariableFieldNumber).Description) & "=" & m_QuickAnalysisCriteria(1).DisplayTextEnglish)
                .Items.Add("")
            End If

            'File List
            For iFile = 1 To UBound(m_QuickAnalysisFiles)
                thePair = New Generic.KeyValuePair(Of String, String)(m_QuickAnalysisFiles(iFile).DisplayName, m_QuickAnalysisFiles(iFile).FileNam)
                .Items.Add(thePair)
            Next
        End With

    End Sub
	
    ''' <summary>
    ''' Rebuilds lstReports and m_ReportFileNames together from the .rpt files in the report folder,
    ''' then picks a selection. If TheCurrentReportFileName matches a file, that report is selected;
    ''' otherwise TheSpecialReport decides.
    ''' </summary>
    Private Sub UpdateReportList(ByRef TheCurrentReportPath As String, ByRef TheCurrentReportFileName As String, ByRef TheSpecialReport As String)
        '***********************************************************************************
        'PURPOSE: When a report has been updated, the list needs to be updated Also.
        'ACCEPTS: TheCurrentReportPath = the report path
        'RETURNS: TheCurrentReportFileName = the current file
        '        TheSpecialReport = if a report has been updated (that is not a standard report), added, or deleted
        'MODIFIED: July, 2001
        '***********************************************************************************
        On Error GoTo ErrHandler
        Dim iFile As Integer
        Dim ReportName As String
		
        lblReportPath.Text = TheCurrentReportPath
        lstReports.Items.Clear()
        ' m_ReportFileNames is reset to its placeholder slot so that its indices line up again
        ' with the fixed list entries added next.
        ReDim m_ReportFileNames(0)
		
        lstReports.Items.Add(ivDictTranslate("CALNEVIO Standard report"))
		
        If m_QuickPAHO Then
            lstReports.Items.Add(ivDictTranslate("WHO/PAHO Standard report"))
        End If
		
        If m_QuickSaTScan Then
            lstReports.Items.Add("SaTScan - Space-and-Time cluster alerts")
        End If
		
        If m_QuickTessyEarss Then
            lstReports.Items.Add("EARS-Net Data check and summary")
        End If
		

        ' The file list control is pointed at the report folder and filtered to *.rpt. Each file
        ' is then read through GetReportName to get the title shown to the user.
        With filReportFileList
            .Refresh()
            .Path = TheCurrentReportPath
            .Pattern = "*.rpt"
			
            'Just show the report name in the list, not the entire rpt file
            For iFile = 0 To .Items.Count - 1
                ReportName = GetReportName(TheCurrentReportPath, .Items(iFile))
                ' Files with no report name are skipped in both the list and the array, which
                ' keeps the two aligned.
                If ReportName <> vbNullString Then
                    lstReports.Items.Add(ReportName)
                    ReDim Preserve m_ReportFileNames(UBound(m_ReportFileNames) + 1)
                    m_ReportFileNames(UBound(m_ReportFileNames)).FilePath = m_CurrentReportPath
                    m_ReportFileNames(UBound(m_ReportFileNames)).FileNam = .Items(iFile)
                    ' The file name comparison is case-insensitive. Example with the EARS-Net
                    ' layout: the first saved report lands in slot 1, so UBound + 1 = 2 selects it
                    ' beneath Standard (0) and EARS-Net (1).
                    If UCase(TheCurrentReportFileName) = UCase(.Items(iFile)) Then
                        'Select the new report
                        If m_QuickTessyEarss Then
                            lstReports.SelectedIndex = (UBound(m_ReportFileNames) + 1)
                        Else
                            lstReports.SelectedIndex = UBound(m_ReportFileNames)
                        End If
                    End If
                End If
            Next
        End With


        ' An empty value keeps any selection made by a file-name match and falls back to the first
        ' item. "STANDARD" always forces item 0, and the SaTScan and PAHO cases force item 1.
        Select Case TheSpecialReport
            Case ""
                If lstReports.SelectedIndex = -1 Then
                    lstReports.SelectedIndex = 0
                End If
            Case "STANDARD"
                lstReports.SelectedIndex = 0
            Case DataFileFormats.SaTScan
                lstReports.SelectedIndex = 1
            Case "PAHO"
                lstReports.SelectedIndex = 1
        End Select

        Exit Sub
ErrHandler:
        errMsg(Err, "UpdateReportList", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub
	
    ''' <summary>
    ''' Index 0 is "screen" (or the single CDA entry), which only needs a file name for the CDA
    ''' format. Indexes 1 and 2 always need one, so they show the field and overwrite it with a
    ''' default name.
    ''' </summary>
    Private Sub cmbOutputDestinations_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbOutputDestinations.SelectedIndexChanged
        '***********************************************************************************
        'Purpose: Manages the output locations.
        'MODIFIED: January, 2001
        '***********************************************************************************
        Select Case cmbOutputDestinations.SelectedIndex
            Case 0 'Screen
                Select Case m_OutputFileFormat
                    Case DataFileFormats.CDC_CDA_MDRO
                        txtOutputFilename.Visible = True
                        lblFileName.Visible = True
                        cmdBrowse(1).Visible = True
                    Case Else
                        txtOutputFilename.Visible = False
                        lblFileName.Visible = False
                        cmdBrowse(1).Visible = False
                End Select

            Case 1, 2
                txtOutputFilename.Visible = True
                lblFileName.Visible = True
                cmdBrowse(1).Visible = True
                Call GetDefaultOutputFilename()
        End Select
    End Sub
	
    ''' <summary>
    ''' Builds an output path from the application output folder, the report title and today's date,
    ''' such as "Name-yyyy-MM-dd.xlsx". The name is written into the text box even while that box is
    ''' hidden.
    ''' </summary>
    Private Sub GetDefaultOutputFilename()
        '***********************************************************************************
        'Purpose: Insert a default filename and path of where to export the file
        'MODIFIED: July, 2001
        '***********************************************************************************
        Dim FileExtension As String
        Dim FileName As String
		
        FileExtension = String.Empty
        Select Case cmbOutputDestinations.SelectedIndex
            Case 1 'Microsoft Excel
                ' With Excel selected, list items 0 and 1 get a .txt extension and saved reports
                ' (index above 1) get .xlsx; when destination 0 is selected the extension stays
                ' empty.
                If lstReports.SelectedIndex > 1 Then
                    FileExtension = ".xlsx"
                Else
                    FileExtension = ".txt"
                End If
            Case 2 'Access
                FileExtension = ".mdb"
        End Select
		
        Select Case lstReports.SelectedIndex
            Case 0
                FileName = "CALNEVIO"
            Case Else
                FileName = lstReports.Text
        End Select

        txtOutputFilename.Text = UsePath(g_ApplicationOutputPathCurrent) & FileName & "-" & Date.Now.ToString("yyyy-MM-dd") & FileExtension
    End Sub
	
    Private m_re_EntraceFlag As Boolean
    ''' <summary>
    ''' Runs the selected report. It works out the report type and the export target, asks before
    ''' overwriting an existing output file, and hides the setup controls behind a cancel button. It
    ''' then dispatches to the standard, EARS-Net or saved-report routine and restores the form at
    ''' Analysis_Aborted.
    ''' </summary>
    Private Sub cmdBeginAnalysis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBeginAnalysis.Click
        '***********************************************************************************
        'Purpose: Perform an analysis based on the specifications provided in the Form.
        'NOTES: Note that here we want to divert control temporarily to frmExportFile in
        'order to ensure that the file name does not already exist before getting started
        'MODIFIED: Sept, 2001
        '***********************************************************************************
        On Error GoTo ErrHandler
        Dim iArray As Integer
        Dim iIndex As Integer 'User program response
		
        Dim ReportTitle As String = String.Empty
        Dim SaTScanFilePath As String = String.Empty
        Dim SaTScanFileName As String = String.Empty
        ' Filled only when the destination is a file (iIndex = 2); for screen output it is passed
        ' on to the analysis routines with its default contents.
        Dim ExportFiles As AnalysisExportFiles
		
        Dim ReportPath As String = String.Empty
        Dim ReportFileName As String = String.Empty
        Dim ReportFormat As String
        Dim OutputPath As String = String.Empty
        Dim SpecialReportType As String = String.Empty
		
        ' Guards against a second click starting another run while this one is still working.
        ' Every exit path through Analysis_Aborted clears the flag.
        If m_re_EntraceFlag Then Exit Sub
        m_re_EntraceFlag = True
		
        'Instantiate the Beginning of the Analysis
        If UBound(m_QuickAnalysisFiles) = 0 Then
            cmdSelectFiles.Focus()
            MsgBox(ivDictTranslate("You have not entered any data files to analyze."), MsgBoxStyle.Exclamation)
            GoTo Analysis_Aborted
        Else
            SpecialReportType = String.Empty  'CALNEVIO may send SATScan or Standard
            'Determine the Report Type to perform
            If m_QuickTessyEarss Then
                Select Case lstReports.SelectedIndex
                    Case 0
                        SpecialReportType = "STANDARD"
                    Case 1
                        SpecialReportType = "TESSY-EARSS"
                    Case Else
                        ReportPath = m_ReportFileNames(lstReports.SelectedIndex - 1).FilePath
                        ReportFileName = m_ReportFileNames(lstReports.SelectedIndex - 1).FileNam
                        ReportTitle = lstReports.Text
                        'Check if report is for NCHS
                        If InStr(UCase(ReportTitle), "CDA") > 0 Then
                            SpecialReportType = DataFileFormats.CDC_CDA_MDRO
                        End If
                End Select
            Else
                ' Without the EARS-Net item there is no shift, so list index n reads slot n
                ' directly.
                Select Case lstReports.SelectedIndex
                    Case 0
                        SpecialReportType = "STANDARD"
                    Case Else
                        ReportPath = m_ReportFileNames(lstReports.SelectedIndex).FilePath
                        ReportFileName = m_ReportFileNames(lstReports.SelectedIndex).FileNam
                End Select
            End If

            'Determine Output format and file
            OutputPath = String.Empty
            ' iIndex is the mode handed to the analysis routines: 2 writes an export file and 3
            ' shows results on screen. The combo index, not its text, picks the export format.
            Select Case cmbOutputDestinations.SelectedIndex
                Case 0 'Screen
                    Select Case SpecialReportType
                        Case DataFileFormats.CDC_CDA_MDRO
                            iIndex = 2 'Export file, do not close it.
                            OutputPath = DataFileFormats.CDC_CDA_MDRO
                        Case Else
                            iIndex = 3
                    End Select
                Case 1 'Microsoft Excel
                    iIndex = 2
                    OutputPath = DataFileFormats.Excel
                Case 2 'Access
                    iIndex = 2
                    OutputPath = DataFileFormats.Access
            End Select
			
            SaTScanFilePath = String.Empty
            SaTScanFileName = String.Empty
            If iIndex = 2 Then 'Export file
                ' Splits the typed output path into folder and file name, using the application
                ' output folder as the default. Only the first export file is used here.
                Call ExtractFileNamePath(txtOutputFilename.Text, SaTScanFilePath, SaTScanFileName, g_ApplicationOutputPathCurrent)
                ExportFiles.OutputFileFormat = OutputPath
                ExportFiles.FirstExportFilePath = SaTScanFilePath
                ExportFiles.FirstExportFileName = SaTScanFileName
                ExportFiles.SecondExportFileName = String.Empty
                ExportFiles.SecondExportFilePath = String.Empty

                ' If the file exists and the user declines to replace it, the run stops before any
                ' controls are hidden.
                If FileExists(ExportFiles.FirstExportFilePath, ExportFiles.FirstExportFileName, True, False) = True Then
                    'User will be asked whether to replace this file
                    If ReplaceFile(ExportFiles.FirstExportFilePath, ExportFiles.FirstExportFileName, True) = False Then
                        GoTo Analysis_Aborted
                    End If
                End If
            End If
        End If
		
        'Allow proper display for canceling the report
        fraReports.Visible = False
        fraDataFiles.Visible = False
        fraOutputDestinations.Visible = False
        cmdBeginAnalysis.Visible = False
        cmdExit.Visible = False
		
        For iArray = 0 To 1
            lblIntroduction(iArray).Visible = False
        Next
        cmdCancel.Visible = True
        Label1.Visible = True
        ' Centres the progress label vertically with a 40-pixel lift; for example, a form height
        ' of 400 puts it at 160.
        Label1.Top = CInt(Me.Height / 2 - 40)
        Label1.BringToFront()
		
        ' The cancel flag and cluster count are reset before each run. g_QuickAnalysisRunning
        ' tells the called routines to skip their prompts.
        g_CancelAnalysis = False
        g_SaTScanClusterCount = 0
        g_QuickAnalysisRunning = True 'Do not prompt user
		
        Select Case SpecialReportType
            Case "STANDARD", DataFileFormats.SaTScan, "PAHO"

                If g_CancelAnalysis = True Then
                    GoTo Analysis_Aborted
                End If
				
                ' For these report types the routine and its results form are used only for screen
                ' output; with a file destination nothing runs in this branch.
                If iIndex = 3 Then 'Only open form, when output is to the screen
                    Using dlg As New DataFields
                        QuickAnalysisSpecialReports(dlg, SpecialReportType, iIndex, ExportFiles, picMessageBox, cmdCancel, TextHeight("W", Control.DefaultFont), m_QuickAnalysisFiles, m_QuickAnalysisCriteria, ExportFiles, g_QuickAnalysisStandardOptions)
                        FormHelper.ShowModalChild(Me, dlg)
                    End Using
                End If

            Case "TESSY-EARSS"
                ' The EARS-Net scan reads only the first chosen data file,
                ' m_QuickAnalysisFiles(1), and shows the results form only for screen output.
                Using dlg As New DataFields
                    ScanTessyDataFile(Me, dlg, m_QuickAnalysisFiles(1).FilePath, m_QuickAnalysisFiles(1).FileNam, iIndex, ExportFiles.FirstExportFilePath, ExportFiles.FirstExportFileName, True, True, True, True, True, True, True, True)
                    If iIndex = 3 Then 'Only open form, when output is to the screen
                        FormHelper.ShowModalChild(Me, dlg)
                    End If
                End Using


            ' Saved .rpt reports, including CDA ones, go through QuickAnalysisReport with the
            ' report path and file chosen above.
            Case Else 'Otherwise, find the promt string and perform that analysis
                QuickAnalysisReport(iIndex, ExportFiles, picMessageBox, cmdCancel, TextHeight("W", Control.DefaultFont), m_QuickAnalysisFiles, m_QuickAnalysisCriteria, ReportPath, ReportFileName, g_QuickAnalysisStandardOptions)
        End Select
		
' Reached after a normal finish, a refusal or an error. It restores every control hidden above and
' clears the re-entry, running and cancel flags.
Analysis_Aborted:
        m_re_EntraceFlag = False
        g_QuickAnalysisRunning = False 'Allow user to call form
        fraReports.Visible = True
        fraDataFiles.Visible = True
        fraOutputDestinations.Visible = True
        cmdBeginAnalysis.Visible = True
        cmdExit.Visible = True
		
        For iArray = 0 To 1
            lblIntroduction(iArray).Visible = True
        Next
        cmdCancel.Visible = False
        picMessageBox.Visible = False
        Label1.Visible = False
		
        g_CancelAnalysis = False
        Exit Sub
' Errors are reported, and the flow then resumes at Analysis_Aborted so that the form is not left
' showing only the cancel button.
ErrHandler:
        Label1.Visible = False
        errMsg(Err, "cmdBeginAnalysis_Click", MODULE_NAME, False, False)
        m_ABORT = True
        m_re_EntraceFlag = False
        Resume Analysis_Aborted
        Resume

    End Sub
	
    ''' <summary>
    ''' Only sets g_CancelAnalysis when the user confirms; the running analysis must check that flag
    ''' to stop, and Analysis_Aborted clears it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        '**************************************************************************************
        'PURPOSE: Sets an internal variable that is checked at the beginning of loops.
        'MODIFIED: Aug, 2013
        '***********************************************************************************
        On Error GoTo ErrHandler
        Dim iMBoxResponse As MsgBoxResult
		
        iMBoxResponse = MsgBox("Do you want to cancel the analysis?", MsgBoxStyle.YesNo)

        If iMBoxResponse = MsgBoxResult.Yes Then
            g_CancelAnalysis = True
        End If

        Exit Sub
ErrHandler:
        errMsg(Err, "cmdExit_Click", MODULE_NAME, False, False)

    End Sub
	
    ''' <summary>
    ''' Opens the date-criteria dialog with the current settings, reads the choices back into the
    ''' same fields, and rebuilds the single criterion from them. Setting the option to 0 removes
    ''' the criterion.
    ''' </summary>
    Private Sub cmdDateCriteria_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDateCriteria.Click
        '***********************************************************************************
        'Purpose: To specify a date criteria to use for the quick analysis
        'Accepts: Nothing
        'Returns: Nothing
        'Modified: January, 2001
        '***********************************************************************************
        On Error GoTo ErrHandler
        Using dlg As New frmQuickAnalysisDateCriteria
            dlg.LoadForm(m_DateCriteriaOption, m_DateFieldOption, m_RangeStartDate, m_RangeEndDate, m_DaysPriorToToday)
            FormHelper.ShowModalChild(Me, dlg)
            dlg.RetrieveFormOptions(m_DateFieldOption, m_DateCriteriaOption, m_RangeStartDate, m_RangeEndDate, m_DaysPriorToToday)
        End Using

        If m_DateCriteriaOption = 0 Then 'No Criteria selected, delete criteria
            'Set initial criteria
            ReDim m_QuickAnalysisCriteria(0)
        Else
            'Set initial criteria
            ReDim m_QuickAnalysisCriteria(1)
            ' Builds the criterion in slot 1 from the chosen date column and range. Its display
            ' text follows the pattern "d-MMM-yyyy -- d-MMM-yyyy", and the English display text is
            ' kept as an identical copy.
            With m_QuickAnalysisCriteria(1)
                .ExcludeIsolate = False
                If m_DateFieldOption = 0 Then
                    .VariableFieldNumber = m_SpecimenDateFieldNumber
                Else
                    .VariableFieldNumber = m_DateDataEntryFieldNumber
                End If

                .StartDate = m_RangeStartDate
                .EndDate = m_RangeEndDate
                .DisplayText = .StartDate.ToString("d-MMM-yyyy") & " -- " & .EndDate.ToString("d-MMM-yyyy")
                .DisplayTextEnglish = .DisplayText
            End With
        End If
        UpdateDataFilesAndDates()

        Exit Sub
ErrHandler:
        errMsg(Err, "cmdDateCriteria_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        '***********************************************************************************
        'Purpose: Closes the Form.
        'MODIFIED: July, 2001
        '***********************************************************************************
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles the report button array by index: 0 creates, 1 edits, 2 deletes and 3 copies a
    ''' report. Every path finishes by rebuilding the report list so that the new, changed or next
    ''' remaining report is selected.
    ''' </summary>
    Private Sub cmdReports_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReports.Click
        '************************************************************************************************
        'Purpose: Manages the selection of reports attached to the Quick Analysis Form.
        'MODIFIED: Jan, 2001
        '************************************************************************************************
        Dim iArray As Integer = cmdReports.GetIndex(eventSender)
        On Error GoTo ErrHandler

        Dim iFreeFile1 As Integer
        Dim iFreeFile2 As Integer
		
        Dim sLine As String 'Default name of the copied report
		
        Dim sNewReportName As String 'Report Definition File
        Dim sCopiedReport As String 'User selected file to be copied
        Dim sCopiedReportPath As String 'User selected file to be copied
		
        Dim sReportPath As String 'Path to current report
        Dim sReportName As String 'File name of current report
        Dim sReportTitle As String 'Name of current report
		
        Dim iFindSlash As Integer
        Dim pos As Integer
        Dim i As Integer
		
        Dim bWriteFlag As Boolean
        Dim sLastRead As String
		
        sReportPath = m_CurrentReportPath
        sReportName = String.Empty
        sReportTitle = String.Empty
		
        Dim SpecialReportType As String = String.Empty
        Dim iReportFileIndex As Integer = 0

        ' For every button except New, the selected list item is mapped to its m_ReportFileNames
        ' slot (minus one in the EARS-Net layout). Fixed items leave the index at 0 and the path
        ' and name at their defaults.
        If iArray <> 0 Then
            If m_QuickTessyEarss Then
                Select Case lstReports.SelectedIndex
                    Case 0
                    Case 1
                    Case Else
                        iReportFileIndex = lstReports.SelectedIndex - 1
                        sReportPath = m_ReportFileNames(iReportFileIndex).FilePath
                        sReportName = m_ReportFileNames(iReportFileIndex).FileNam
                        sReportTitle = GetReportName(sReportPath, sReportName)
                End Select
            Else
                Select Case lstReports.SelectedIndex
                    Case 0
                    Case Else
                        iReportFileIndex = lstReports.SelectedIndex
                        sReportPath = m_ReportFileNames(iReportFileIndex).FilePath
                        sReportName = m_ReportFileNames(iReportFileIndex).FileNam
                        sReportTitle = GetReportName(sReportPath, sReportName)
                End Select
            End If
        End If
		
        Select Case iArray
            Case 0
                sReportPath = m_CurrentReportPath
                Using dlg As New CreateReport2
                    dlg.LoadForm("NEW", sReportPath, sReportName)
                    FormHelper.ShowModalChild(Me, dlg)
                    dlg.RetrieveFormOptions(sReportPath, sReportName)
                End Using
            Case 1
                'Edit an existing report
                If m_QuickTessyEarss Then
                    Select Case lstReports.SelectedIndex
                        Case 0
                            SpecialReportType = "STANDARD"
                            Using dlg As New frmQuickAnalysisStandardOptions
                                FormHelper.ShowModalChild(Me, dlg)
                            End Using
                        Case 1
                            SpecialReportType = "PAHO"
                        Case Else
                            'Edit an existing report
                            Using dlg As New CreateReport2
                                dlg.LoadForm("EDIT", sReportPath, sReportName)
                                FormHelper.ShowModalChild(Me, dlg)
                                dlg.RetrieveFormOptions(sReportPath, sReportName)
                            End Using
                    End Select
                Else
                    If lstReports.SelectedIndex = 0 Then
                        SpecialReportType = "STANDARD"
                        Using dlg As New frmQuickAnalysisStandardOptions
                            FormHelper.ShowModalChild(Me, dlg)
                        End Using
                        Exit Select
                    End If
                    Using dlg As New frmQuickAnalysisReports	'New sets of reports may be displayed on same screen
                        dlg.LoadForm("EDIT", sReportPath, sReportName)
                        FormHelper.ShowModalChild(Me, dlg)
                        dlg.RetrieveFormOptions(sReportPath, sReportName)
                    End Using
                End If
            ' After the delete, the next report is selected, or the previous one when the last was
            ' removed. If only one report existed, slot 0 supplies an empty path, and the
            ' empty-path fallback at Update_reportList then applies.
            Case 2 'Delete an existing report
                Select Case MsgBox(lstReports.Text & vbCr & vbCr & ivDictTranslate("Do you want to delete this report?"), MsgBoxStyle.OkCancel + MsgBoxStyle.Question)
                    Case MsgBoxResult.Ok
                        Kill(m_ReportFileNames(iReportFileIndex).FilePath & m_ReportFileNames(iReportFileIndex).FileNam)
                        If iReportFileIndex < UBound(m_ReportFileNames) Then
                            sReportPath = m_ReportFileNames(iReportFileIndex + 1).FilePath
                            sReportName = m_ReportFileNames(iReportFileIndex + 1).FileNam
                        Else
                            sReportPath = m_ReportFileNames(UBound(m_ReportFileNames) - 1).FilePath
                            sReportName = m_ReportFileNames(UBound(m_ReportFileNames) - 1).FileNam
                        End If
                    Case MsgBoxResult.Cancel
                        'Do nothing
                End Select
            ' Suggests a copy name from the title's last hyphen. "Summary" becomes "Summary-1" and
            ' "Summary-3" becomes "Summary-4". "Summary-9" becomes "Summary-9-1" because only
            ' suffixes below 9 are incremented, and "A-B" becomes "A-B-1" because "B" is not
            ' numeric.
            Case 3 'Copy an existing report
                'First form a default name for the copy
                iFindSlash = InStr(sReportTitle, "-")
                If iFindSlash = 0 Then
                    sLine = sReportTitle & "-1"
                Else
                    For i = Len(sReportTitle) To 1 Step -1
                        If Mid(sReportTitle, i, 1) = "-" Then
                            pos = i
                            Exit For
                        End If
                    Next
                    sCopiedReport = Mid(sReportTitle, pos + 1)
                    If IsNumeric(sCopiedReport) And Val(sCopiedReport) < 9 Then
                        sLine = Strings.Left(sReportTitle, pos - 1) & "-" & CStr(Val(sCopiedReport) + 1)
                    Else
                        sLine = sReportTitle & "-1"
                    End If
                End If
                
                sCopiedReport = InputBox(ivDictTranslate("What is the name of the new report?"), "Copy", sLine)
                ' An empty InputBox result (cancel or no text) skips the copy. The new file always
                ' goes into the same folder as the source report.
                If sCopiedReport <> vbNullString Then
                    sCopiedReportPath = sReportPath
                    sNewReportName = sCopiedReport & ".rpt"
                    g_CommonDialogPath = sCopiedReportPath
                    'First check if the file already exists
                    If UCase(sCopiedReportPath & sNewReportName) = UCase(sReportPath & sReportName) Then
                        MsgBox(sReportPath & sReportName & vbCr & vbCr & ivDictTranslate("You cannot give the same name to both files."))
                        Exit Select
                    End If

                    If FileExists(sCopiedReportPath, sNewReportName, True, False) = True Then
                        If ReplaceFile(sCopiedReportPath, sNewReportName, True) = False Then
                            Exit Select
                        End If
                    End If

                    iFreeFile1 = FreeFile()
                    FileOpen(iFreeFile1, sReportPath & sReportName, OpenMode.Input)
                    iFreeFile2 = FreeFile()
                    FileOpen(iFreeFile2, sCopiedReportPath & sNewReportName, OpenMode.Output)
                    ' The first line of the source file is replaced with a "Report name=" line
                    ' carrying the new title, and every later line is copied unchanged.
                    bWriteFlag = True
                    Do While Not EOF(iFreeFile1) 'Place all configurations into the data file
                        sLastRead = LineInput(iFreeFile1)
                        If bWriteFlag = False Then
                            PrintLine(iFreeFile2, sLastRead)
                        Else
                            PrintLine(iFreeFile2, "Report name=" & sCopiedReport)
                        End If
                        bWriteFlag = False
                    Loop
                    FileClose(iFreeFile2)
                    FileClose(iFreeFile1)

                    'Replace path and copied name with the new filename
                    sReportPath = sCopiedReportPath
                    sReportName = sNewReportName
                End If
        End Select
		
Update_reportList:
        ' An empty path (such as after deleting the only report) falls back to the current folder.
        ' Otherwise the folder used by the action becomes the current report folder.
        If sReportPath <> vbNullString Then
            m_CurrentReportPath = sReportPath
        Else
            sReportPath = m_CurrentReportPath
        End If
				
        UpdateReportList(sReportPath, sReportName, SpecialReportType)
		
        Exit Sub
' FileClose with no arguments closes every open file, so a copy that fails midway leaves no
' handles open; the list is then still refreshed.
ErrHandler:
        FileClose()
        errMsg(Err, "cmdReports_Click", MODULE_NAME, False, False)
        Resume Update_reportList
        Resume

    End Sub
	
    ''' <summary>
    ''' Passes the current file array to the browse dialog and reads the user's selection back into
    ''' it. The data file list is then redrawn, together with any date criterion.
    ''' </summary>
    Private Sub cmdSelectFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFiles.Click
        '***********************************************************************************
        'Purpose: Displays the form to manage data file selection.
        'MODIFIED: April 21, 2000
        '***********************************************************************************
        On Error GoTo ErrHandler
        Dim dataFormat As String = String.Empty

        ' A data format is passed only under the EARS-Net layout: list item 1 needs EARS-Net data
        ' and every other item CALNEVIO data.
        If m_QuickTessyEarss Then
            Select Case lstReports.SelectedIndex
                Case 1
                    dataFormat = "TESSY-EARSS"
                Case Else
                    dataFormat = DataFileFormats.CALNEVIO
            End Select
        End If

        Using dlg As New frmBrowseFiles
            dlg.LoadBrowseFiles("ANALYSIS", dataFormat, m_QuickAnalysisFiles, String.Empty)
            FormHelper.ShowModalChild(Me, dlg)
            dlg.RetrieveFormOptions(m_QuickAnalysisFiles, String.Empty)
        End Using

        Call UpdateDataFilesAndDates()

        Exit Sub
ErrHandler:
        errMsg(Err, "cmdSelectFiles_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Sets up the form state that the other handlers rely on. It enables the EARS-Net layout,
    ''' fills the default destinations and report list, and turns on every standard-report section.
    ''' It also finds the column indices the analysis and date criteria use, and sets the default
    ''' date settings.
    ''' </summary>
    Private Sub frmQuickAnalysis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '***********************************************************************************
        'Purpose: Setup the form for use.
        'MODIFIED: September 2000
        '***********************************************************************************
        Dim ReportPath As String
        Dim i As Integer
        Dim ColumnFieldname As String 'Used to deflect the dbname and fix translation issues with CDC names.
        ReDim m_QuickAnalysisFiles(0)
		
        m_QuickSaTScan = False
        m_QuickPAHO = False
        ' The fixed list entries depend on these flags, so they must be set before
        ' UpdateReportList runs below.
        m_QuickTessyEarss = True
		
        cmdCancel.SetBounds(cmdBeginAnalysis.Left, 0, 0, 0, Windows.Forms.BoundsSpecified.X)
		
        ReportPath = String.Empty
        ' An empty format takes the default branch, which offers Screen, Excel and Access.
        Call FillOutputDestinations(ReportPath)
		
        txtOutputFilename.Text = String.Empty
		
        m_CurrentReportPath = g_ApplicationMacroPathDefault
        Call UpdateReportList(m_CurrentReportPath, String.Empty, "STANDARD")
		
        With g_QuickAnalysisStandardOptions
            .SectionA = True
            .SectionB = True
            .SectionC = True
            .SectionD = True
            .SectionE = True
            .SectionF = True
            .SectionG = True
            .SectionH = True
            .SectionI = True
            .SectionJ = True
            ' The standard report's valid date range runs from 1 Jan 1980 to 31 Dec of the current
            ' year.
            .StartValidDate = DateSerial(1980, 1, 1)
            .EndValidDate = DateSerial(Date.Now.Year, 12, 31)
        End With

        Call InitializeAnalysis(g_Analysis, g_AnalysisOptions, g_AnalysisAlerts, g_AnalysisExportFiles, g_AnalysisClusterDetectionOptions)
        ' g_LabDataFields is scanned from index 1 for the organism and specimen-date columns used
        ' as cluster-alert row and column. The scan stops as soon as both are found.
        For i = 1 To UBound(g_LabDataFields)
            ColumnFieldname = g_LabDataFields(i).dbName
            Select Case ColumnFieldname
                Case "ORGANISM"
                    g_Analysis.ClusterAlertsRowVariable1 = i
                    g_Analysis.ClusterAlertsRowVariable2 = 0
                    g_Analysis.ClusterAlertsRowVariable3 = 0
                Case "SPEC_DATE" 'CRITICAL: Expecting
                    g_Analysis.ClusterAlertsColumnVariable = i
            End Select
            If g_Analysis.ClusterAlertsColumnVariable > 0 And g_Analysis.ClusterAlertsRowVariable1 > 0 Then
                Exit For
            End If
        Next
		
        ReDim m_QuickAnalysisCriteria(0)
        m_DateFieldOption = 0
        m_DateCriteriaOption = 0
        ' The default range is the last 30 days, ending today with the time removed; the relative
        ' option defaults to 7 days before today.
        m_RangeStartDate = Date.Now.AddDays(-30)
        m_RangeEndDate = Date.Now.Date
        m_DaysPriorToToday = 7
        m_SpecimenDateFieldNumber = 0
        m_DateDataEntryFieldNumber = 0
        ' This match is case-insensitive, unlike the scan above, and it stops early once both date
        ' columns are found.
        For i = 1 To UBound(g_LabDataFields)
            Select Case UCase(g_LabDataFields(i).dbName)
                Case "SPEC_DATE"
                    m_SpecimenDateFieldNumber = i
                Case "DATE_DATA"
                    m_DateDataEntryFieldNumber = i
            End Select

            If m_SpecimenDateFieldNumber > 0 And m_DateDataEntryFieldNumber > 0 Then
                Exit For
            End If
        Next

        fraReports.Top = lblIntroduction(1).Bottom - 5
        Me.Height = cmdBeginAnalysis.Bottom + 50
    End Sub

    ''' <summary>
    ''' Restores the main window's menus and clears the global section name when the form closes.
    ''' </summary>
    Private Sub frmQuickAnalysis_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '***********************************************************************************
        'Purpose: Offers a location to perform all unloading of form options.
        'MODIFIED: February, 2001
        '***********************************************************************************
        MDICalnevio.SetMenuVisibility(True)
        g_CalnevioSection = String.Empty

    End Sub
	
    ''' <summary>
    ''' Keeps the dependent controls in line with the selected report. It sets the output format,
    ''' rebuilds the destinations, suggests an output file name, and enables Edit, Delete and Copy
    ''' only where they apply.
    ''' </summary>
    Private Sub lstReports_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstReports.SelectedIndexChanged
        '************************************************************************************************
        'PURPOSE: When the focus changes in the reports list, change the report path to the selected report.
        'MODIFIED: April, 2000
        '************************************************************************************************
        Dim iReportIndexNumber As Integer

        ' The format is cleared first, so only the EARS-Net item and CDA-titled reports set a
        ' non-default format.
        m_OutputFileFormat = String.Empty
        If m_QuickTessyEarss Then
            Select Case lstReports.SelectedIndex
                Case 0 'CALNEVIO Standard
                    iReportIndexNumber = 0
                    cmdReports(1).Enabled = True
                Case 1 'TESSY CDS
                    iReportIndexNumber = 0
                    cmdReports(1).Enabled = False
                    m_OutputFileFormat = "TESSY-EARSS"
                Case Else 'Report
                    cmdReports(1).Enabled = True
                    ' A saved report maps to slot SelectedIndex - 1, so the first saved report
                    ' (list index 2) maps to slot 1. It counts as CDA if its title contains "CDA"
                    ' in any case.
                    iReportIndexNumber = lstReports.SelectedIndex - 1
                    If InStr(UCase(lstReports.Text), "CDA") > 0 Then
                        m_OutputFileFormat = DataFileFormats.CDC_CDA_MDRO
                    End If
            End Select
        End If
		
        Call FillOutputDestinations(m_OutputFileFormat)
        Call GetDefaultOutputFilename()

        ' Delete and Copy need a real file slot above the placeholder. iReportIndexNumber keeps
        ' its default of 0 outside the EARS-Net layout branch, so those buttons stay disabled
        ' there.
        cmdReports(2).Enabled = iReportIndexNumber > 0
        cmdReports(3).Enabled = iReportIndexNumber > 0

        If iReportIndexNumber > 0 Then
            lblReportPath.Text = m_ReportFileNames(iReportIndexNumber).FilePath & m_ReportFileNames(iReportIndexNumber).FileNam
        Else
            lblReportPath.Text = String.Empty
        End If
		
    End Sub
End Class
End Namespace
