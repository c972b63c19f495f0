' Lets the user edit the clinical report layout on a working copy, then save it, discard it, or
' print a sample page with it. On load, the form copies s_clinicalReportFormat into
' s_clinicalReportFormatTemporary, and the reports-per-page combo edits only that copy. OK copies
' it back and saves the configuration. The sample print builds a temporary dBASE III database with
' one invented record per report. It renders each record through PrintClinicalReport into one
' StringBuilder, writes that text to a file and sends the file to the printer. The section buttons
' open the header, data and footer editors as modal child forms.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing

Namespace CALNEVIO
Friend Class frmDataEntryReportFormat
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Passed to errMsg so that logged errors name this form.
	''' </summary>
	Const MODULE_NAME As String = "frmDataEntryReportFormat"

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' The position in the cmdAction control array chooses the action: 0 commits and saves, 1
        ' closes, 2 prints a sample.
        Dim Index As Short = cmdAction.GetIndex(eventSender)
        ' Any runtime error in this handler is logged by errMsg, and execution then resumes at the
        ' statement after the one that failed.
        On Error GoTo ErrorHandler

        'UPGRADE_WARNING: Couldn't resolve default property of object s_clinicalReportFormatTemporary.NumberOfReportsPerPage. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        s_clinicalReportFormatTemporary.NumberOfReportsPerPage = Val(cmbNumReportsPerPage.Text)

        ' The combo value has already been copied into the working format above, so every branch,
        ' including the sample print, sees the current selection.
        Select Case Index
            Case 0
                'UPGRADE_WARNING: Couldn't resolve default property of object s_clinicalReportFormatTemporary.NumberOfReportsPerPage. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                s_clinicalReportFormatTemporary.NumberOfReportsPerPage = Val(cmbNumReportsPerPage.Text)
                ' The edited copy becomes the active format before the configuration save runs and
                ' the form closes.
                s_clinicalReportFormat = s_clinicalReportFormatTemporary
                SaveConfigurationFile()
                Me.Close()
            ' Closes without assigning s_clinicalReportFormat or saving the file.
            Case 1
                Me.Close()
            Case 2
                ' The print routine sizes its sample table from s_clinicalReportFormat, so the
                ' edited format is swapped in for the print and the previous one put back
                ' afterwards.
                Dim tempClinicalReportFormat As ClinicalReportFormat = s_clinicalReportFormat
                s_clinicalReportFormat = s_clinicalReportFormatTemporary
                PrintSampleClinicalReport()
                s_clinicalReportFormat = tempClinicalReportFormat
        End Select

        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdActionClick", MODULE_NAME, False, False)
        ' Resume Next continues past the failing line, so a failed save can still reach Me.Close.
        Resume Next
    End Sub

    Private Sub PrintSampleClinicalReport()
        Dim tempIsOpen As Boolean
        Dim tempSampleAge As Integer
        Dim clsFd As Integer
        Dim tempLabDataFields() As DataField = {}
        Dim tempDatabase As DAO.Database = Nothing
        Dim tempRecordset As DAO.Recordset = Nothing
        Dim tempReportCounter As Integer
        Dim tempSampleSpecimen As String = String.Empty
        Dim tempSampleOrganism As String = String.Empty
        Dim tempSampleSex As String = String.Empty
        Dim tempSampleSpecID As String = String.Empty
        Dim tempValidEntryField(,) As Integer = New Integer(0, 0) {}
        Dim tempExpertRules_ORG_1() As ExpertRule = {}
        Dim tempExpertRules_ANT_1() As ExpertRule = {}
        Dim tempExpertRules_ANT_2() As ExpertRule = {}
        Dim tempStringBuilder As New StringBuilder
        Try
            Dim tempOtherInfo() As DataFieldOtherInfo

            ' tempLabDataFields is read below from index 1 for recordset field 0, so field clsFd
            ' maps to entry clsFd + 1, and tempOtherInfo is sized to match.
            AdjustNumberOfFields(s_labDataFields, tempLabDataFields)
            ReDim tempOtherInfo(UBound(tempLabDataFields))
            'Create temporary session database for sample report
            If CreateDatabaseFile(Globals.TemporaryFilesPath, g_TempFileSampleReportDataSession, DataFileFormats.DBASEIII, tempLabDataFields, False) Then
                ' tempIsOpen records whether the recordset and database need closing after
                ' printing.
                If OpenDatabaseFile(tempDatabase, tempRecordset, 1, Globals.TemporaryFilesPath, g_TempFileSampleReportDataSession, DataFileFormats.DBASEIII, False) Then
                    tempIsOpen = True
                    With tempRecordset
                        'Create sample databases for reports
                        For tempReportCounter = 1 To s_clinicalReportFormat.NumberOfReportsPerPage
                            .AddNew()
                            For clsFd = 0 To .Fields.Count - 1
                                ' The sample values depend only on tempReportCounter, so they are
                                ' the same for every field of one record. After the loop,
                                ' tempSampleAge holds the last record's age: 8 when three reports
                                ' are printed, 0 when two and 5 when one. That single value is
                                ' passed for every record printed.
                                Select Case tempReportCounter
                                    Case 1
                                        tempSampleOrganism = "eco"
                                        tempSampleSex = "m"
                                        tempSampleSpecimen = "bl"
                                        tempSampleSpecID = "12"
                                        tempSampleAge = 5
                                    Case 2
                                        tempSampleOrganism = "sau"
                                        tempSampleSex = "f"
                                        tempSampleSpecimen = "ur"
                                        tempSampleSpecID = "11"
                                        tempSampleAge = 0 ' = "Neonato"
                                    Case 3
                                        tempSampleOrganism = "pae"
                                        tempSampleSex = "m"
                                        tempSampleSpecimen = "qc"
                                        tempSampleSpecID = "99"
                                        tempSampleAge = 8
                                    Case Else
                                        tempSampleOrganism = "eco"
                                        tempSampleSex = "f"
                                        tempSampleSpecimen = "bl"
                                        tempSampleSpecID = "12"
                                        tempSampleAge = 5
                                End Select
                                Select Case tempLabDataFields((clsFd + 1)).dbType
                                    Case FieldTypes.Text
                                        Select Case tempLabDataFields((clsFd + 1)).dbName
                                            Case "ORGANISM"
                                                .Fields(clsFd).Value = tempSampleOrganism
                                            Case "SPEC_TYPE"
                                                .Fields(clsFd).Value = tempSampleSpecimen
                                            Case "SPEC_CODE"
                                                .Fields(clsFd).Value = tempSampleSpecID
                                            Case "SEX"
                                                .Fields(clsFd).Value = tempSampleSex
                                            Case Else
                                                ' Other text fields are filled with underscores to
                                                ' their full declared size; a size-10 field shows
                                                ' ten underscores, which makes the column width
                                                ' visible on the sample.
                                                .Fields(clsFd).Value = New String("_"c, .Fields(clsFd).Size)
                                        End Select
                                    Case FieldTypes.Date_
                                        .Fields(clsFd).Value = DateTime.Now.Date
                                    Case FieldTypes.Antibiotic
                                        ' Antibiotic fields are told apart by the sixth character
                                        ' of the field name: "D" gets the value "6", and any other
                                        ' character gets ">256".
                                        Select Case UCase(Mid(.Fields(clsFd).Name, 6, 1))
                                            Case "D"
                                                .Fields(clsFd).Value = "6"
                                            Case Else
                                                .Fields(clsFd).Value = ">256"
                                        End Select
                                    Case Else
                                End Select
                            Next clsFd
                            ' Commits the new record before the next AddNew starts another.
                            .Update(, False)
                        Next tempReportCounter
                    End With
                End If
            End If

            'Report breakpoints
            Dim tempDrugs() As Drug = {}
            Dim tempCurrDrugs() As CurrentDrug = {}
            Dim tempSpecialBreakpoints() As SpecialBreakpoint = {}
            Dim tempSpecialBreakpointRecord() As CurrentDrug = {}
            Dim tempStdDrVersions() As String = {}
            Dim tempDrgMask As New Collection
            Dim tempOrganismLabel As Integer
            ReDim tempDrugs(1)
            ReDim tempCurrDrugs(1)
            ReDim tempSpecialBreakpoints(0)
            ReDim tempSpecialBreakpointRecord(0)

            ReDim tempExpertRules_ORG_1(0)
            ReDim tempValidEntryField(0, 0)
            ReDim tempExpertRules_ANT_1(0)
            ReDim tempExpertRules_ANT_2(0)

            ' The drug arrays are used from index 1 upward, matching the loop below.
            tempDrugs = s_labDrugs.ToArray()
            ReDim tempCurrDrugs(UBound(tempDrugs))
            ReDim tempValidEntryField(0, UBound(tempDrugs))
            ' At most eight drugs are printed. With an upper bound of 20, Preserve keeps entries 0
            ' to 8 of tempDrugs, and the two companion arrays are recreated at the same size.
            If Not (UBound(tempDrugs) < 8) Then
                ReDim Preserve tempDrugs(8)
                ReDim tempCurrDrugs(8)
                ReDim tempValidEntryField(0, 8)
            End If

            ' Each sample drug uses its default low and high breakpoints, and its valid-entry flag
            ' is set to 0.
            For clsFd = 1 To UBound(tempDrugs)
                tempCurrDrugs(clsFd).LowBreakPoint = tempDrugs(clsFd).LowBreakpointDefault
                tempCurrDrugs(clsFd).HighBreakPoint = tempDrugs(clsFd).HighBreakpointDefault
                tempValidEntryField(0, clsFd) = 0
            Next clsFd

            With tempRecordset
                ' If the database could not be created or opened, tempRecordset is still Nothing
                ' here, so this call throws and control passes to the Catch block.
                .MoveFirst()
                While Not .EOF
                    ' Each call appends one rendered report to tempStringBuilder. Every call uses
                    ' the edited working format, not the active one.
                    PrintClinicalReport(s_clinicalReportFormatTemporary, False, tempRecordset, tempLabDataFields, tempOtherInfo, tempDrugs, tempCurrDrugs, tempSpecialBreakpoints, tempSpecialBreakpointRecord, tempStdDrVersions, tempDrgMask, tempOrganismLabel, tempExpertRules_ORG_1, tempExpertRules_ANT_1, tempExpertRules_ANT_2, False, tempValidEntryField, tempSampleAge, tempStringBuilder)
                    .MoveNext()
                End While
            End With

            '======================================================================================
            'To avoid excess blank pages because CALNEVIO will always put new line at end of each page due to 'ff' at the end of each report page
            tempStringBuilder.Append(Environment.NewLine)
            If File.Exists(DataEntryFileInfo.FilePath & "\~mytemp.txt") Then File.Delete(DataEntryFileInfo.FilePath & "~mytemp.txt")
            ' The whole sample text goes to a file in the data-entry folder, and that file is read
            ' back as the stream PrintHelper consumes page by page.
            Using outfile As StreamWriter = New StreamWriter(DataEntryFileInfo.FilePath & "~myrptTemp.txt")
                outfile.Write(tempStringBuilder.ToString())
            End Using

            Using filestr As StreamReader = New StreamReader(DataEntryFileInfo.FilePath & "~myrptTemp.txt")
                ' Uses the configured printer report font name at a fixed 6-point size.
                Using prtFont As Font = New Font(s_printerReportFont.TheFontName.ToString(), 6)
                    Using pd As New PrintDocument()
                        Dim data As New PrintHelper(prtFont, filestr)
                        ' PrintDocument.Print raises PrintPage once per page until the handler
                        ' stops setting HasMorePages.
                        AddHandler pd.PrintPage, AddressOf data.Print_This_Page
                        pd.Print()
                    End Using
                End Using
            End Using
            '======================================================================================

            If tempIsOpen Then
                ' The recordset and database are closed before their file is deleted below.
                tempRecordset.Close()
                tempDatabase.Close()
            End If
            'Delete temporary session database for sample report
            If FileExists(Globals.TemporaryFilesPath, g_TempFileSampleReportDataSession, False, False) Then
                ' Removes the temporary session database so the next sample print creates it again
                ' from scratch.
                File.Delete(Globals.TemporaryFilesPath & g_TempFileSampleReportDataSession)
            End If
        Catch ex As Exception
            ' Restores the normal cursor, shows the exception message and its source to the user,
            ' and then logs the error through errMsg.
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
            System.Windows.Forms.MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " + ex.Source.ToString)
            errMsg(Err, "PrintSampleClinicalReport", MODULE_NAME, False, False)
        Finally
            ' Runs whether printing succeeded or threw.
            If System.IO.File.Exists(DataEntryFileInfo.FilePath & "\~mytemp.txt") Then
                System.IO.File.Delete(DataEntryFileInfo.FilePath & "~mytemp.txt")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The index in the cmdEditSectionFormat control array picks the header, data or footer editor.
    ''' Using disposes the child form once its modal display returns.
    ''' </summary>
    Private Sub cmdEditSectionFormat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditSectionFormat.Click
        Dim Index As Short = cmdEditSectionFormat.GetIndex(eventSender)
        Select Case Index
            Case 0
                Using frmChild As New frmDataEntryReportHeader
                    FormHelper.ShowModalChild(Me, frmChild)
                End Using

            Case 1
                Using frmChild As New frmDataEntryReportData
                    FormHelper.ShowModalChild(Me, frmChild)
                End Using

            Case 2
                Using frmChild As New frmDataEntryReportFooter
                    FormHelper.ShowModalChild(Me, frmChild)
                End Using
        End Select
    End Sub

    Private Sub frmDataEntryReportFormat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim tempCurrentNumberOfReportsPerPage As Integer
        On Error GoTo ErrorHandler

        'UPGRADE_WARNING: Couldn't resolve default property of object s_clinicalReportFormatTemporary. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        s_clinicalReportFormatTemporary = s_clinicalReportFormat
        ' The count is read from the working copy before ReadConfigurationFile runs, so the combo
        ' starts from the format as it stood when the form opened.
        tempCurrentNumberOfReportsPerPage = s_clinicalReportFormatTemporary.NumberOfReportsPerPage

        'Get configuration variables
        ReadConfigurationFile()

        With cmbNumReportsPerPage
            .Items.Clear()
            ' Only 1, 2 and 3 reports per page are offered.
            For clsAddCmbItem As Integer = 1 To 3
                .Items.Add(CStr(clsAddCmbItem))
            Next clsAddCmbItem

            ' An out-of-range count, such as 0 or 5, is shown as 2.
            If (tempCurrentNumberOfReportsPerPage >= 1) And (tempCurrentNumberOfReportsPerPage <= 3) Then
                .Text = CStr(tempCurrentNumberOfReportsPerPage)
            Else
                .Text = CStr(2)
            End If
        End With
        Exit Sub

ErrorHandler:
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs on every close, whichever button was used, and removes the valid-entries pick list file
    ''' from the temporary folder.
    ''' </summary>
    Private Sub frmDataEntryReportFormat_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'Delete temporary pick list file
        If FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, True, False) Then
            File.Delete(Globals.TemporaryFilesPath & Globals.TempFileValidEntriesSession)
        End If
    End Sub

End Class
End Namespace
