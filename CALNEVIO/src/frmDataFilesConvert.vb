' Converts one data file into a new file in one of two modes chosen by LoadConvertDataFile. HASH
' mode hands the file to HashDataFile or HashDataFileADO along with an identifier length and a
' secret word. UPDATE mode reads an older line-based file record by record into a new dBASE III
' table. The user picks input and output paths through the browse buttons or by typing, and
' choosing an input proposes an output name in the same folder. cmdConvertDataFile_Click validates
' both paths and the input type, then calls ConvertDataFile, which reports progress through the
' private ReportProgress event while m_ConversionRunning and m_UserCancel link it with the Cancel
' button.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Friend Class frmDataFilesConvert
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Passed to errMsg by each error handler in this form so reported errors carry this label.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmConvertDataFile"
	
	''' <summary>
	''' Holds "HASH" or "UPDATE" once LoadConvertDataFile runs with Index 0 or 1. It picks the
	''' output-name rule, the input type check and the branch in ConvertDataFile. If it is left
	''' unset, no case in ConvertDataFile matches and the conversion returns False.
	''' </summary>
	Private m_ConversionTask As String
	''' <summary>
	''' True only while cmdConvertDataFile_Click is inside its ConvertDataFile call. While it is
	''' True, Cancel asks for confirmation instead of closing the form.
	''' </summary>
	Private m_ConversionRunning As Boolean
	''' <summary>
	''' Set by Cancel after a Yes answer. ConvertDataFile checks it after each UPDATE record and
	''' after hashing, and a True value also suppresses the error message at the end of
	''' cmdConvertDataFile_Click.
	''' </summary>
	Private m_UserCancel As Boolean

	' Fires a request to update record count
    Private Event ReportProgress(ByVal progressCount As Long)

    ''' <summary>
    ''' Runs synchronously each time ConvertDataFile raises ReportProgress, which happens every 100
    ''' UPDATE records; a count of 300 shows the translated caption followed by " = 300".
    ''' </summary>
    Private Sub HandleProgress(ByVal progressCount As Long) Handles Me.ReportProgress
        lblRecordCount.Text = String.Format("{0} = {1}", ivDictTranslate("Number of isolates"), progressCount)
    End Sub

	''' <summary>
	''' Index 0 selects HASH, hides the update labels and moves the hash labels and frame onto their
	''' positions. Index 1 selects UPDATE and only hides the hash labels. Any other Index leaves the
	''' task and layout as they were, so this call is needed before conversion.
	''' </summary>
	Public Sub LoadConvertDataFile(ByRef Index As Integer)
		' The static flag persists between calls, so a nested call made while one is still running
		' returns at once. It is cleared at the exit label, including after an error.
		Static IsFormReentered As Boolean
		
		If IsFormReentered Then
			Exit Sub
		End If
		IsFormReentered = True
		
		On Error GoTo ErrHandler
		
		Select Case Index
			Case 0
				m_ConversionTask = "HASH"
                Me.Text = ivDictTranslate("Encrypt patient information")
                lblUpdate1.Visible = False
                lblUpdate2.Visible = False
                lblHash1.Left = lblUpdate1.Left
                lblHash1.Top = lblUpdate1.Top
                lblHash2.Left = lblUpdate2.Left
                lblHash2.Top = lblUpdate2.Top
                lblFile1.Text = DataFileFormats.CALNEVIO
                lblFile2.Text = ivDictTranslate("New data file")
                fraHash.Left = fraUpdate.Left
                fraHash.Top = (fraUpdate.Top)
                fraHash.Visible = True
                fraUpdate.Visible = False

			Case 1
				m_ConversionTask = "UPDATE"
                Me.Text = ivDictTranslate("Update CALNEVIO for DOS data files")
                lblHash1.Visible = False
                lblHash2.Visible = False
		End Select
		
Exit_LoadConvertDataFile: 
		IsFormReentered = False
		Exit Sub
ErrHandler: 
        errMsg(Err, "LoadConvertDataFile", MODULE_NAME, False, False)
		Resume Exit_LoadConvertDataFile
		
	End Sub
	
	''' <summary>
	''' Index 0 browses for the input with an Open dialog, and any other index picks the output with
	''' a Save dialog. Both filter on the laboratory code, so code ABC gives the pattern
	''' "(*.abc)|*.ABC" followed by an all-files entry.
	''' </summary>
	Private Sub cmdBrowseFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseFiles.Click
		
		Dim Cancel As Boolean

		Dim Index As Integer = cmdBrowseFiles.GetIndex(eventSender)

        Dim Path As String = String.Empty
        Dim FileName As String = String.Empty
        Dim NewPath As String = String.Empty
        Dim NewFileName As String = String.Empty

        On Error GoTo ErrHandler

        If Index = 0 Then
            With CommonDialogBoxOpen
                .Filter = Globals.Laboratory.LaboratoryCode & " " & ivDictTranslate("files") & " (*." & Microsoft.VisualBasic.LCase$(Globals.Laboratory.LaboratoryCode) & ")|*." & Globals.Laboratory.LaboratoryCode & "|" & ivDictTranslate("All files") & " (*.*)|*.*"
                .InitialDirectory = s_commonDialogPath
                .FileName = txtFileNameAndPath(Index).Text
                .ShowReadOnly = False
                .ShowDialog()
                ' An empty FileName after the dialog ends the handler, leaving both boxes and
                ' s_commonDialogPath untouched.
                If .FileName = String.Empty Then
                    Cancel = True
                End If
                If Cancel Then
                    Exit Sub
                End If
                ExtractFileNamePath(.FileName, Path, FileName, s_commonDialogPath)
            End With
        Else
            With CommonDialogBoxSave
                .Filter = Globals.Laboratory.LaboratoryCode & " " & ivDictTranslate("files") & " (*." & Microsoft.VisualBasic.LCase$(Globals.Laboratory.LaboratoryCode) & ")|*." & Globals.Laboratory.LaboratoryCode & "|" & ivDictTranslate("All files") & " (*.*)|*.*"
                .InitialDirectory = s_commonDialogPath
                .FileName = txtFileNameAndPath(Index).Text
                .ShowDialog()
                If .FileName = String.Empty Then
                    Cancel = True
                End If
                If Cancel Then
                    Exit Sub
                End If
                ExtractFileNamePath(.FileName, Path, FileName, s_commonDialogPath)
            End With
        End If

		' Remembered so the next dialog of either kind opens in the folder just chosen.
		s_commonDialogPath = Path
		
		txtFileNameAndPath(Index).Text = Microsoft.VisualBasic.LCase$(Path & FileName)
		
		' Choosing an input also proposes an output in the same folder. UPDATE replaces the first
		' character with W, so abcd.xyz becomes Wbcd.xyz and then wbcd.xyz after lower-casing.
		' HASH uses AddDollarSign instead.
		If Index = 0 Then
            If FileName <> String.Empty And Path <> String.Empty Then
                NewPath = Path
                Select Case m_ConversionTask
                    Case "UPDATE"
                        NewFileName = "W" & Mid(FileName, 2)
                    Case Else
                        NewFileName = AddDollarSign(FileName)
                End Select
                txtFileNameAndPath(1).Text = Microsoft.VisualBasic.LCase$(NewPath & NewFileName)
            End If
        End If

        Exit Sub
ErrHandler: 
		' Error number 2 is treated like a cancelled dialog, and execution resumes at the
		' statement after the failing one. Any other error is reported and the handler ends.
		Select Case Err.Number
			Case 2
				Cancel = True
				Resume Next
		End Select
		
        errMsg(Err, "cmdBrowseFiles", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub
	
	''' <summary>
	''' While a conversion runs, a Yes answer only sets m_UserCancel, which ConvertDataFile polls,
	''' and No leaves the conversion running. Otherwise the form closes.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error GoTo ErrHandler

        ' Cancel conversion if it is running, otherwise cancel window
		If m_ConversionRunning Then
			Select Case MsgBox("Do you want to cancel the conversion?", MsgBoxStyle.YesNo)
				Case MsgBoxResult.Yes
					m_UserCancel = True
				Case MsgBoxResult.No
			End Select
		Else
			Me.Close()
		End If
		
		Exit Sub
ErrHandler: 
        errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
	End Sub
	
	Private Sub cmdConvertDataFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConvertDataFile.Click
		
		Dim Cancel As Boolean
        Dim Success As Boolean
        Dim WasFileFound As Boolean
        Dim ResultCode As Boolean
        ' A static re-entry guard, as in LoadConvertDataFile. Every path after it is set,
        ' including errors via Skip_Convert, falls through ProcessConversion, where it is cleared.
        Static IsFormReentered As Boolean

		If IsFormReentered Then
			Exit Sub
		End If
		IsFormReentered = True

        Dim FileName As String = String.Empty
        Dim SelectedFile As String = String.Empty
        Dim Path As String = String.Empty
        Dim DataFileType As String = String.Empty
        Dim NewPath As String = String.Empty
        Dim NewSelectedFile As String = String.Empty
        Dim NewFileName As String = String.Empty
        Dim IdentifierLength As Integer
        Dim SecretWord As String = String.Empty
		
        On Error GoTo ErrHandler

        SelectedFile = Trim(txtFileNameAndPath(0).Text)

		' An empty input path skips everything and goes to the common ending.
		If SelectedFile = String.Empty Then
			GoTo ProcessConversion
		End If

        ' The current application data path is passed to ExtractFileNamePath, and the box is
        ' rewritten with the path and name it returns.
        ExtractFileNamePath(SelectedFile, Path, FileName, CALNEVIO_Main.UsePath(s_applicationDataPathCurrent))
        txtFileNameAndPath(0).Text = Path & FileName

        If Not FileExists(Path, FileName, True, False) Then
            MsgBox(Path & FileName & vbCrLf & ivDictTranslate("The file was Not found.") & "  " & ivDictTranslate("Please re-enter."))
            Cancel = True
        Else
            ' The input type must match the task. UPDATE rejects a file reported as DBASE, HASH
            ' accepts only DBASE, and a file that CheckValidDataFile rejects is refused for both
            ' tasks.
            If CheckValidDataFile(Path, FileName, DataFileType) Then
                Select Case m_ConversionTask
                    Case "UPDATE"
                        If DataFileType = DataFileFormats.DBASE Then
                            MsgBox(Path & FileName & vbCrLf & vbCrLf & ivDictTranslate("This file does not have the CALNEVIO for DOS data Structure.") & vbCrLf & ivDictTranslate("Please re-enter."), MsgBoxStyle.Exclamation)
                            Cancel = True
                        End If
                    Case "HASH"
                        If DataFileType <> DataFileFormats.DBASE Then
                            MsgBox(Path & FileName & vbCrLf & vbCrLf & ivDictTranslate("This file does not have the CALNEVIO data Structure.") & vbCrLf & ivDictTranslate("Please re-enter."), MsgBoxStyle.Exclamation)
                            Cancel = True
                        End If
                End Select
            Else
                MsgBox(Path & FileName & vbCrLf & vbCrLf & ivDictTranslate("This is not a valid CALNEVIO data file.") & "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.Exclamation)
                Cancel = True
            End If
        End If

        ' set the focus back to the file name
        With txtFileNameAndPath(0)
            ' On rejection the whole input text is selected and focused so the user can retype it.
            If Cancel Then
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
                .Focus()
                GoTo ProcessConversion
            End If
        End With

		NewSelectedFile = Trim(txtFileNameAndPath(1).Text)
        If NewSelectedFile = String.Empty Then
            GoTo ProcessConversion
        End If

        ExtractFileNamePath(NewSelectedFile, NewPath, NewFileName, CALNEVIO_Main.UsePath(s_applicationDataPathCurrent))
        txtFileNameAndPath(1).Text = NewPath & NewFileName

		' The comparison ignores case, so ABC.X and abc.x count as the same file and are refused.
		If UCase$(Path & FileName) = UCase$(NewPath & NewFileName) Then
            MsgBox(Path & FileName & vbCr & vbCr & ivDictTranslate("You cannot give the same name to both files."))
			GoTo ProcessConversion
		End If

        ' An existing output file is passed to FileHelper.ReplaceFile with ResultCode True, and a
        ' False return skips the conversion.
        If FileExists(NewPath, NewFileName, True, WasFileFound) Then
            ResultCode = True
            If Not FileHelper.ReplaceFile(NewPath, NewFileName, ResultCode) Then
                GoTo Skip_Convert
            End If
        End If
        ' WasFileFound is filled by the FileExists call above, and a True value skips the
        ' conversion.
        If WasFileFound Then
            GoTo Skip_Convert
        End If

        ' Val keeps leading digits, so "12x" gives 12, while "" or "abc" give 0, which falls back
        ' to a length of 10.
        IdentifierLength = Val(txtIdentifierLength.Text)
        If IdentifierLength <= 0 Then
            IdentifierLength = 10
            txtIdentifierLength.Text = CStr(txtIdentifierLength.Text)
        End If
        SecretWord = Trim(txtSecretWord.Text)

        ' Set before the call so that Cancel asks instead of closing. This also clears any cancel
        ' left over from an earlier run.
        m_ConversionRunning = True
        m_UserCancel = False
        Success = ConvertDataFile(m_ConversionTask, _
                                  Path, FileName, _
                                  NewPath, NewFileName, _
                                  IdentifierLength, SecretWord)

' Both labels share one ending. Every early jump leaves Success False, so the closing message
' reports an error unless m_UserCancel is set.
Skip_Convert:
ProcessConversion:
        ' Both flags are cleared before the result message, so from here on Cancel closes the form
        ' again.
        IsFormReentered = False
        m_ConversionRunning = False

        If Success Then
            MsgBox(ivDictTranslate("The file was successfully converted."), MsgBoxStyle.Information)
        Else
            If Not m_UserCancel Then
                MsgBox(ivDictTranslate("There was an error during the conversion."), MsgBoxStyle.Exclamation)
            End If
        End If

        Exit Sub
ErrHandler: 
        errMsg(Err, "cmdConvertDataFile", MODULE_NAME, False, False)

        Success = False
        Resume Skip_Convert
    End Sub
	
    ''' <summary>
    ''' Resets both paths and the count, and shows the warning that separate DOS result files are
    ''' not merged. It then defaults the identifier length to 10 and lays out the hash controls.
    ''' </summary>
    Private Sub frmDataFilesConvert_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        txtFileNameAndPath(0).Text = String.Empty
        txtFileNameAndPath(1).Text = String.Empty
        lblRecordCount.Text = String.Empty
        lblNote1.Text = ivDictTranslate("Warning") & ":  " & _
            ivDictTranslate("In CALNEVIO for DOS, results from disk diffusion, MIC, and Etest were saved in separate files.") & "  " & _
            ivDictTranslate("In CALNEVIO, all results are saved in one file.")
        lblNote2.Text = ivDictTranslate("However, this conversion routine does not permit the combination of the DOS files into one file.") & "  " & _
            ivDictTranslate("Convert each file separately, and give a distinct name to each new file.")
        txtIdentifierLength.Text = CStr(10)
        txtSecretWord.Text = String.Empty

        ' Fixed form size from which the frame widths follow; for example, Frame1 becomes 670 wide
        ' and Label1 655. The controls below are stacked a few pixels under the one above.
        Me.Height = 425
        Me.Width = 700
        Frame1.Width = Me.Width - 30
        fraHash.Width = Frame1.Width
        fraHash.Height = Frame1.Height + 10
        lblHash1.Height = 30
        Label1.Width = fraHash.Width - 15
        lblHash1.Width = Label1.Width
        Label1.Left = fraHash.Left + 3
        txtIdentifierLength.Top = Label1.Bottom + 3
        Label2.Top = txtIdentifierLength.Top
        Label3.Top = Label2.Bottom + 3
        txtSecretWord.Top = Label3.Top
        Label4.Top = Label3.Top
        Label7.Top = Label3.Bottom + 5
        Label8.Top = Label7.Bottom + 2

        ' Keeps the repositioned hash-mode controls in front of sibling controls that now overlap
        ' them.
        Label2.BringToFront()
        Label3.BringToFront()
        Label7.BringToFront()
        txtIdentifierLength.BringToFront()
        txtSecretWord.BringToFront()
        Label8.BringToFront()
    End Sub
	
    ''' <summary>
    ''' Convert is enabled only while both boxes hold text. The output box is trimmed first, so
    ''' spaces alone keep the button disabled, but the input box is not trimmed.
    ''' </summary>
    Private Sub txtFileNameAndPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileNameAndPath.TextChanged
		
        Dim Index As Integer = txtFileNameAndPath.GetIndex(eventSender)
		
        If txtFileNameAndPath(0).Text <> String.Empty And Trim(txtFileNameAndPath(1).Text) <> String.Empty Then
            cmdConvertDataFile.Enabled = True
        Else
            cmdConvertDataFile.Enabled = False
        End If

    End Sub
	
	''' <summary>
	''' Leaving the input box proposes the output name with the same rule as cmdBrowseFiles_Click.
	''' Here, though, the typed path is resolved with the application data path and
	''' s_commonDialogPath stays unchanged.
	''' </summary>
	Private Sub txtFileNameAndPath_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileNameAndPath.Leave
		
        Dim Index As Integer = txtFileNameAndPath.GetIndex(eventSender)
        Dim NewPath As String = String.Empty
        Dim Path As String = String.Empty
        Dim FileName As String = String.Empty
        Dim NewFileName As String = String.Empty
		
        If Index = 0 Then
            With txtFileNameAndPath(0)
                ExtractFileNamePath(.Text, Path, FileName, CALNEVIO_Main.UsePath(s_applicationDataPathCurrent))

                If FileName <> String.Empty And Path <> String.Empty Then
                    NewPath = Path
                    Select Case m_ConversionTask
                        Case "UPDATE"
                            NewFileName = "W" & Mid(FileName, 2)
                        Case Else
                            NewFileName = AddDollarSign(FileName)
                    End Select
                    txtFileNameAndPath(1).Text = Microsoft.VisualBasic.LCase$(NewPath & NewFileName)
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when UPDATE finished without a cancel, or when the hash routine returned
    ''' True and no cancel was requested. The ByRef parameters are not reassigned here.
    ''' </summary>
    Private Function ConvertDataFile(ByRef TheConversionTask As String, _
                                     ByRef OldPath As String, ByRef OldName As String, _
                                     ByRef NewPath As String, ByRef NewName As String, _
                                     ByRef TheIdentifierLength As Integer, ByRef TheSecretWord As String) As Boolean

        Dim ReturnValue As Boolean
        Dim FileNumber As Integer
        Dim DataFileType As Integer
        Dim Record As String = String.Empty
        Dim RawValue As String = String.Empty
        Dim RawValueStartPosition() As String = {}
        Dim RawValueLength() As Integer = {}
        Dim DataFieldArray() As DataField = {}
        Dim DrugArray() As CurrentDrug = {}
        Dim DatabaseConnection As DAO.Database = Nothing
        Dim DatabaseRecordset As DAO.Recordset = Nothing
        Dim NewArray() As DataField = {}

        On Error GoTo ErrHandler

        ' first, reset label display in form to empty string
        lblRecordCount.Text = String.Empty
        ' Lets the cleared label repaint before the long-running work starts.
        Application.DoEvents()

        ' SELECT CASE conversion routine
        Select Case TheConversionTask
            Case "UPDATE"
                ' UPDATE reads the old file as text lines and writes each line into a new dBASE
                ' III table whose fields come from s_labDataFields via AdjustNumberOfFields.
                FileNumber = FreeFile()
                FileOpen(FileNumber, OldPath & OldName, OpenMode.Input)

                AdjustNumberOfFields(s_labDataFields, NewArray)

                If Not CreateDatabaseFile(NewPath, NewName, DataFileFormats.DBASEIII, NewArray, True) Then
                    ReturnValue = False
                    GoTo Exit_ConvertDataFile
                End If

                If Not OpenDatabaseFile(DatabaseConnection, DatabaseRecordset, 1, NewPath, NewName, DataFileFormats.DBASEIII, False) Then
                    ReturnValue = False
                    GoTo Exit_ConvertDataFile
                End If

                ' For each line, UpdateAsciiRecord receives the line and DataFileType.
                ' ConvertOldDataStructure then maps the line into the new row using that type, and
                ' Update saves the row.
                Do While Not EOF(FileNumber)
                    Record = LineInput(FileNumber)
                    UpdateAsciiRecord(Record, DataFileType)
                    DatabaseRecordset.AddNew()
                    ConvertOldDataStructure(DatabaseRecordset, Record, DataFileType)
                    DatabaseRecordset.Update(1)
                    ' Progress fires at counts 100, 200, 300 and so on, and the final total is
                    ' written directly after the loop.
                    If DatabaseRecordset.RecordCount Mod 100 = 0 Then
                        RaiseEvent ReportProgress(DatabaseRecordset.RecordCount)
                    End If
                    ' The cancel flag is checked only after a row is saved, so the row in progress
                    ' is always completed.
                    If m_UserCancel Then Exit Do
                Loop ' Loop for each record

                lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & CStr(DatabaseRecordset.RecordCount)

                Me.Refresh()
                DatabaseRecordset.Close()
                DatabaseConnection.Close()
                ' On cancel the partial output file is deleted and the count label is blanked.
                If Not m_UserCancel Then
                    ReturnValue = True
                Else
                    ReturnValue = False
                    lblRecordCount.Text = String.Empty
                    If FileExists(NewPath, NewName, True, False) Then Kill(NewPath & NewName)
                End If
            Case "HASH"
                ' g_UseADO chooses between the ADO and DAO hashing routines. The form itself is
                ' passed in, and only the DAO branch clears temporary files afterwards.
                If g_UseADO Then
                    ReturnValue = HashDataFileADO(OldPath, OldName, NewPath, NewName, True, _
                                                  TheIdentifierLength, TheSecretWord, Me)
                Else
                    ReturnValue = HashDataFile(OldPath, OldName, NewPath, NewName, True, _
                                               TheIdentifierLength, TheSecretWord, Me)
                    FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath)
                End If
                ' A cancel requested during hashing overrides the routine's own result.
                If m_UserCancel Then
                    ReturnValue = False
                End If
        End Select

' Only UPDATE opened a text file, so only UPDATE closes FileNumber here. The error path also
' arrives at this label.
Exit_ConvertDataFile:
        ' SELECT CASE conversion routine
        Select Case TheConversionTask
            Case "UPDATE"
                FileClose(FileNumber)
        End Select

        Return ReturnValue

' Errors are reported, and the function returns ReturnValue as it stood, which is False unless it
' was already set.
ErrHandler:
        errMsg(Err, "ConvertDataFile", MODULE_NAME, False, False)
        GoTo Exit_ConvertDataFile
        Resume
    End Function

End Class
End Namespace
