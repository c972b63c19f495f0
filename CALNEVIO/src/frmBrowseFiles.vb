' Runs a file-picking dialog that builds a list of data files for analysis or combining, using
' drive, folder and file-list controls on the left and two index-aligned list boxes on the right.
' The caller passes the task, the format and the current file array to LoadBrowseFiles before the
' form loads, the Load handler fills the lists from that array, and the FormClosed handler
' rebuilds the array from the lists so RetrieveFormOptions can hand it back. Files are added
' through AddDataFilesToList, which calls AddFileToListAndDisplay and AddFileToList to check each
' one against the chosen format before it is listed.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic

Namespace CALNEVIO
Friend Class frmBrowseFiles

    Inherits System.Windows.Forms.Form
    Private Const MODULE_NAME As String = "frmAnalyzeFileBrowse"

    ''' <summary>
    ''' Set while code changes filFileList selections itself, so filFileList_SelectedIndexChanged
    ''' ignores those changes and leaves txtAnalysisFile alone.
    ''' </summary>
    Private SkipFileListClick As Boolean

    ''' <summary>
    ''' Used from index 1 up: the Load handler reads entries 1 to UBound, and FormClosed fills
    ''' entries 1 to the list count, so slot 0 is never filled here.
    ''' </summary>
    Private m_DataFiles() As FileName
    ''' <summary>
    ''' Starting folder for the file list; filFileList_PathChange updates it, so RetrieveFormOptions
    ''' returns the folder last browsed.
    ''' </summary>
    Private m_DefaultPath As String
    ''' <summary>
    ''' Either "ANALYSIS" or "COMBINE" as checked by LoadBrowseFiles and AddFileToList; it changes
    ''' the instructions and whether invalid dBASE files are kept.
    ''' </summary>
    Private m_FileTask As String
    ''' <summary>
    ''' Chooses the entries in cmbFileTypes, the file pattern and which validity check AddFileToList
    ''' applies.
    ''' </summary>
    Private m_FileFormat As String
    ''' <summary>
    ''' Set by AddFileToList when an EARSS or TESSy file fails its check, because that path leaves
    ''' DbFile filled; AddFileToListAndDisplay resets it before each call and skips listing when it
    ''' is True.
    ''' </summary>
    Private m_invalid As Boolean = False

    ''' <summary>
    ''' Returns True only when the first line of the file matches the format: for EARSS the
    ''' tab-separated field at index 15 must be one of the listed codes (case-insensitive), and for
    ''' TESSY-EARSS some comma-separated field from index 1 onward must read RECORDID. Any other
    ''' format, a file whose first line feed lies beyond the first 1000 characters, or an error
    ''' gives False.
    ''' </summary>
    Private Function CheckValidEarssOrTessyFile(ByRef TheFilePath As String, ByRef TheFileName As String, ByRef TheFileFormat As String) As Boolean

        Dim icnt As Integer
        Dim intFile As Integer

        Dim strLine As String = String.Empty
        Dim strHeader As String = String.Empty
        Dim strItems() As String = New String() {}

        Dim InStrPos As Integer
        Dim sEARSSstatus As String = String.Empty

        Dim isValid As Boolean

        On Error GoTo ErrHandler
        isValid = False

        intFile = FreeFile()
        ' The buffer's length sets how many bytes FileGet reads, so only the first 1000 characters
        ' of the file are examined.
        strLine = Space(1000)
        FileOpen(intFile, TheFilePath & TheFileName, OpenMode.Binary)
        FileGet(intFile, strLine, , False)
        FileClose(intFile)

        ' Without a line feed inside the buffer there is no complete header line, and isValid
        ' stays False.
        InStrPos = InStr(strLine, vbLf)
        If InStrPos > 0 Then
            strHeader = Strings.Left(strLine, InStrPos - 1)
            Select Case TheFileFormat
                Case DataFileFormats.EARSS
                    Call ParseDelimitedLine(strHeader, vbTab, False, 0, strItems, 0, True)
                    sEARSSstatus = String.Empty
                    ' Guards against header lines with fewer than 16 fields, which would otherwise
                    ' make strItems(15) raise an error.
                    If UBound(strItems) >= 15 Then
                        sEARSSstatus = LCase(strItems(15))
                    End If
                    Select Case LCase(sEARSSstatus)
                        Case "sau", "spn", "efa", "efm", "ent", "eco", "kpn"
                            isValid = True
                    End Select
                Case "TESSY-EARSS"
                    Call ParseDelimitedLine(strHeader, ",", False, 0, strItems, 0, True)
                    ' Stops at the first RECORDID column; the case of the header text does not
                    ' matter because each item is upper-cased first.
                    For icnt = 1 To UBound(strItems)
                        Select Case UCase(strItems(icnt))
                            Case "RECORDID"
                                isValid = True
                                Exit For
                        End Select
                    Next icnt
            End Select
        End If
        CheckValidEarssOrTessyFile = isValid

ExitHere:
        Exit Function
' Closes the file handle before reporting, so a read error does not leave the file open; the
' function result keeps its default of False.
ErrHandler:
        FileClose(intFile)
        errMsg(Err(), "frmBrowseFiles", MODULE_NAME, False, False)
        GoTo ExitHere
        Resume

    End Function

    ''' <summary>
    ''' Must be called before the form is shown, since frmBrowseFiles_Load reads the array, path and
    ''' format stored here. The static flag makes a nested call return at once while an earlier one
    ''' is still running.
    ''' </summary>
    Public Sub LoadBrowseFiles(ByRef TheTask As String, ByRef TheFileFormat As String, _
    ByRef dataFiles() As FileName, ByRef TheDefaultPath As String)
        Static alreadyLoading As Boolean

        If alreadyLoading Then
            Exit Sub
        End If

        alreadyLoading = True
        On Error GoTo ErrHandler

        m_FileFormat = TheFileFormat
        m_DefaultPath = TheDefaultPath
        m_DataFiles = dataFiles
        m_FileTask = TheTask

        Select Case m_FileTask
            Case "ANALYSIS"
            Case "COMBINE"
                ' Combining has no separate-analyses option, so the check box is hidden and the
                ' instruction text is replaced.
                chkSeparateAnalyses.Visible = False
                lblInstructions(0).Text = ivDictTranslate("Select the data files that you want to combine.")
        End Select

ExitHere:
        alreadyLoading = False
        Exit Sub
ErrHandler:
        errMsg(Err(), "frmBrowseFiles", MODULE_NAME, False, False)
        Resume ExitHere
        Resume

    End Sub

    ''' <summary>
    ''' Copies the array rebuilt by frmBrowseFiles_FormClosed, so it gives the final list only when
    ''' called after the form has closed.
    ''' </summary>
    Public Sub RetrieveFormOptions(ByRef DataFiles() As FileName, ByRef DefaultPath As String)
        DataFiles = m_DataFiles.ToArray()
        DefaultPath = m_DefaultPath

    End Sub


    ''' <summary>
    ''' The list index must match the order in which frmBrowseFiles_Load fills cmbFileTypes.
    ''' CALNEVIO has three entries and the other formats have two, with "All files" always last.
    ''' </summary>
    Private Sub cmbFileTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFileTypes.SelectedIndexChanged
        ' Each index maps to the pattern of the matching combo entry; for CALNEVIO the first
        ' pattern uses the laboratory code as the extension, so code "abc" gives "*.abc".
        Dim cmbIndex As Integer

        ' Errors from an unexpected index or a pattern the file list rejects are ignored, leaving
        ' the previous pattern in place.
        On Error Resume Next

        cmbIndex = cmbFileTypes.SelectedIndex

        Select Case m_FileFormat
            Case DataFileFormats.CALNEVIO
                Select Case cmbIndex
                    Case 0
                        txtAnalysisFile.Text = "*." & Laboratory.LaboratoryCode
                    Case 1
                        txtAnalysisFile.Text = "*.dbf"
                    Case 2
                        txtAnalysisFile.Text = "*.*"
                End Select
            Case DataFileFormats.EARSS
                Select Case cmbIndex
                    Case 0
                        txtAnalysisFile.Text = "*.txt"
                    Case 1
                        txtAnalysisFile.Text = "*.*"
                End Select
            Case "TESSY-EARSS"
                Select Case cmbIndex
                    Case 0
                        txtAnalysisFile.Text = "*.csv"
                    Case 1
                        txtAnalysisFile.Text = "*.*"
                End Select
        End Select

        ' Assigning a wildcard name to the file list makes it take that text as its Pattern, and
        ' the text box then shows the pattern the list actually uses, fully selected so typing
        ' replaces it.
        filFileList.FileName = txtAnalysisFile.Text
        With txtAnalysisFile
            .Text = filFileList.Pattern
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    'Clear the GUI and underlying file structures of listed files.
    Private Sub cmdClearList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearList.Click

        ' Both lists are cleared together because they stay aligned by index: entry n of
        ' lstAnalysisPaths is the folder of entry n of lstAnalysisFiles.
        lstAnalysisFiles.Items.Clear()
        lstAnalysisPaths.Items.Clear()
        FileHelper.CleanUpTemporaryAnalysisFiles()

    End Sub

    'Remove selected file(s) from the list
    Private Sub cmdFileMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFileMoveLeft.Click
        Dim itemIndex As Integer

        ' SelectedIndex is -1 when nothing is selected, in which case nothing is removed.
        itemIndex = lstAnalysisFiles.SelectedIndex

        If itemIndex >= 0 Then
            ' The path is removed at the same index first so the two lists stay aligned.
            lstAnalysisPaths.Items.RemoveAt(itemIndex)
            With lstAnalysisFiles
                .Items.RemoveAt(itemIndex)
                ' Keeps a selection near the removed entry; with five items and index 2 removed,
                ' four remain and index 2 is selected again, and when the list becomes empty the
                ' index set is -1.
                If itemIndex < .Items.Count - 1 Then
                    .SelectedIndex = itemIndex
                Else
                    .SelectedIndex = .Items.Count - 1
                End If
            End With
        End If

    End Sub

    'Clicking on the add files button moves selected file to the new location.
    Private Sub cmdFileMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFileMoveRight.Click

        ' Passes the form's format so the added files are checked against the same format the
        ' dialog was opened with.
        AddDataFilesToList(m_FileFormat)

    End Sub

    'Close file dialog
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmdSaveDataFileList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveDataFileList.Click
        Dim icnt As Integer

        Dim strItem As String
        Dim intFile As Integer
        Dim strFilePath As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim bFileExists As Boolean

        On Error GoTo ErrHandler

        ' Both name variables start empty and nothing here sets them, so this test returns before
        ' any file is written.
        If strFileName = String.Empty Then
            Exit Sub
        End If

        ' When the target exists the user is asked through ReplaceFile, and declining leaves the
        ' old file unchanged.
        If FileExists(strFilePath, strFileName, True, bFileExists) Then
            bFileExists = True
            If Not ReplaceFile(strFilePath, strFileName, bFileExists) Then Exit Sub
        End If

        intFile = FreeFile()
        FileOpen(intFile, strFileName, OpenMode.Output)

        For icnt = 1 To lstAnalysisFiles.Items.Count
            ' Each output line joins the folder from lstAnalysisPaths and the entry from
            ' lstAnalysisFiles at the same index, relying on the two lists staying aligned.
            strItem = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(lstAnalysisPaths, icnt - 1) & Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(lstAnalysisFiles, icnt - 1)
            PrintLine(intFile, strItem)
        Next icnt

        FileClose(intFile)

        cmdClose.Focus()
        Exit Sub
ErrHandler:
        errMsg(Err(), "cmdSaveDataFileList", MODULE_NAME, False, False)
        Exit Sub

    End Sub

    Private Sub dirFileDirectory_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dirFileDirectory.Change

        ' Keeps the file list and the folder label following the folder chosen in the directory
        ' control.
        filFileList.Path = dirFileDirectory.Path
        lblDirectoryName.Text = dirFileDirectory.Path

    End Sub

    Private Sub drvFileDrive_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles drvFileDrive.SelectedIndexChanged

        On Error GoTo ErrHandler

        ' Setting the folder to the chosen drive can fail, for example when the drive is not
        ' ready, which jumps to the handler.
        dirFileDirectory.Path = drvFileDrive.Drive

        Exit Sub
ErrHandler:
        ' Puts the drive control back to the drive of the last valid folder and beeps, so the
        ' controls do not point at an unusable drive.
        drvFileDrive.Drive = dirFileDirectory.Path
        Beep()

    End Sub

    'When file list clicked, change the file or path name.
    Private Sub filFileList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.SelectedIndexChanged
        Dim TheFirstFileSelected As Integer = -1
        Dim icnt As Integer
        Dim TheFilesSelected As Integer

        ' Skipped while code itself is changing selections, as in ClearFileListSelections and the
        ' multi-select loop of AddDataFilesToList.
        If SkipFileListClick Then Exit Sub

        With filFileList
            ' Counting stops at two, since the only thing needed is whether exactly one file is
            ' selected.
            For icnt = 0 To .Items.Count - 1
                If .GetSelected(icnt) Then
                    If TheFirstFileSelected = -1 Then TheFirstFileSelected = icnt
                    TheFilesSelected = TheFilesSelected + 1
                    If TheFilesSelected > 1 Then
                        Exit For
                    End If
                End If
            Next icnt
        End With

        ' With none or several files selected the text box is cleared; with exactly one it shows
        ' that file's name, so Enter or the add button acts on it.
        If TheFilesSelected <> 1 Then
            txtAnalysisFile.Text = String.Empty
        Else
            txtAnalysisFile.Text = filFileList.Items(TheFirstFileSelected)
        End If

    End Sub

    Private Sub filFileList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.DoubleClick

        ' Copies the clicked file into the text box so AddDataFilesToList sees a single file, then
        ' clears it once the file is added.
        txtAnalysisFile.Text = filFileList.FileName
        cmdFileMoveRight_Click(cmdFileMoveRight, New System.EventArgs())
        txtAnalysisFile.Text = String.Empty

    End Sub

    Private Sub filFileList_PathChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.PathChange

        ' Keeps the directory, drive, pattern text and stored default path in step whenever the
        ' file list moves to another folder, including moves caused by typing a path in
        ' txtAnalysisFile.
        dirFileDirectory.Path = filFileList.Path
        drvFileDrive.Drive = filFileList.Path
        txtAnalysisFile.Text = filFileList.Pattern
        m_DefaultPath = filFileList.Path

    End Sub

    Private Sub frmBrowseFiles_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim icount As Integer
        Dim pair As KeyValuePair(Of String, String)

        On Error GoTo ErrHandler
        Refresh()

        ' CInt of True is -1, so Abs turns True into 1 (Checked) and False into 0 (Unchecked).
        chkSeparateAnalyses.CheckState = Math.Abs(CInt(g_Analysis.SeparateFileUser))
        lstAnalysisFiles.Items.Clear()
        lstAnalysisPaths.Items.Clear()
        ' Items are key/value pairs of display name and DbFile; DisplayMember shows only the key,
        ' while FormClosed reads both back.
        lstAnalysisFiles.DisplayMember = "Key"

        ' Starts at 1 to match the array's use of slot 0 as unused; each display entry gets its
        ' folder added at the same index in lstAnalysisPaths.
        For icount = 1 To UBound(m_DataFiles)
            pair = New KeyValuePair(Of String, String)(m_DataFiles(icount).DisplayName, m_DataFiles(icount).DbFile)
            lstAnalysisFiles.Items.Add(pair)
            lstAnalysisPaths.Items.Add(m_DataFiles(icount).FilePath)
        Next icount

        ' With no stored path the dialog opens in the application data folder returned by UsePath.
        If m_DefaultPath = String.Empty Then
            filFileList.Path = UsePath(g_ApplicationDataPathCurrent)
        Else
            filFileList.Path = m_DefaultPath
        End If
        lblDirectoryName.Text = dirFileDirectory.Path

        ' Entries are added in the order cmbFileTypes_SelectedIndexChanged expects, with "All
        ' files" last for every format; setting index 0 raises that handler and applies the first
        ' pattern.
        With cmbFileTypes
            .Items.Clear()
            Select Case m_FileFormat
                Case DataFileFormats.CALNEVIO
                    .Items.Add(Laboratory.LaboratoryCode & " " & ivDictTranslate("files") & " (*." & Laboratory.LaboratoryCode & ")")
                    .Items.Add(ivDictTranslate("dBASE files") & " (*.dbf)")
                Case DataFileFormats.EARSS
                    .Items.Add(ivDictTranslate("Text files") & " (*.txt)")
                Case "TESSY-EARSS"
                    .Items.Add(ivDictTranslate("CSV files") & " (*.csv)")
            End Select
            .Items.Add(ivDictTranslate("All files") & " (*.*)")
            .SelectedIndex = 0
        End With

        Refresh()

ExitHere:
        Exit Sub
' Each failing statement is skipped and loading continues, so one failure does not stop the rest
' of the form from being filled.
ErrHandler:
        Resume Next

    End Sub

    ''' <summary>
    ''' Rebuilds the array from the two lists after the user closes the dialog, so entries added or
    ''' removed here replace what LoadBrowseFiles received.
    ''' </summary>
    Private Sub frmBrowseFiles_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim icount As Integer
        Dim intRow As Integer
        Dim Item As Object
        Dim ptrItem As KeyValuePair(Of String, String)

        intRow = lstAnalysisFiles.Items.Count()
        ' ReDim gives indices 0 to intRow; only 1 to intRow are filled, which keeps the 1-based
        ' use of the array, and an empty list leaves a single unused slot 0.
        ReDim m_DataFiles(intRow)

        For icount = 1 To intRow
            Item = lstAnalysisFiles.Items(icount - 1)

            ' Items added by this form are key/value pairs; any other item is taken as a plain
            ' string and used as both the display name and DbFile.
            If Item.GetType Is GetType(KeyValuePair(Of String, String)) Then
                ptrItem = CType(Item, KeyValuePair(Of String, String))
                m_DataFiles(icount).DisplayName = ptrItem.Key
                m_DataFiles(icount).DbFile = ptrItem.Value
            Else
                m_DataFiles(icount).DbFile = CType(Item, String)
                m_DataFiles(icount).DisplayName = CType(Item, String)
            End If

            m_DataFiles(icount).FilePath = CType(lstAnalysisPaths.Items.Item(icount - 1), String)
            ' DisplayPath comes from FileHelper.FindOriginalDirectory using the stored folder and
            ' DbFile.
            m_DataFiles(icount).DisplayPath = FileHelper.FindOriginalDirectory(m_DataFiles(icount).FilePath, m_DataFiles(icount).DbFile)
        Next icount

        ' Writes the check box back to the shared analysis settings; when the box is hidden for
        ' COMBINE it still holds the value set during Load.
        If chkSeparateAnalyses.CheckState = CheckState.Checked Then
            g_Analysis.SeparateFileUser = True
        Else
            g_Analysis.SeparateFileUser = False
        End If

    End Sub

    Private Sub lstAnalysisFiles_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAnalysisFiles.DoubleClick
        ' Double-clicking an entry removes it, the same as the remove button.
        cmdFileMoveLeft_Click(cmdFileMoveLeft, New System.EventArgs())

    End Sub

    Private Sub txtAnalysisFile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAnalysisFile.Enter

        ' Selecting the whole text on entry lets a new name or pattern replace it by typing.
        With txtAnalysisFile
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    Private Sub txtAnalysisFile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAnalysisFile.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        On Error GoTo ErrHandler

        ' Any key typed clears the file list selection, so AddDataFilesToList then reads the typed
        ' text rather than selected files.
        ClearFileListSelections()

        Select Case KeyAscii

            'User pressed ENTER
            Case 13
                ' Setting the key to 0 makes ExitHere mark the key as handled, so Enter does not
                ' reach the text box.
                KeyAscii = 0

                'Empty entry means do nothing.
                If Trim(txtAnalysisFile.Text) = String.Empty Then GoTo ExitHere

                'Check if a full path name was entered.
                'If so, use the proper directory and display the proper file type.
                filFileList.FileName = txtAnalysisFile.Text
                ' A folder path or a wildcard makes the file list change folder or pattern instead
                ' of naming a file, so the text box is set back to the current pattern and nothing
                ' is added.
                If IsDirectory((txtAnalysisFile.Text)) Or InStr(txtAnalysisFile.Text, "*") <> 0 Or InStr(txtAnalysisFile.Text, "?") <> 0 Then
                    With txtAnalysisFile
                        .Text = filFileList.Pattern
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                    End With
                    GoTo ExitHere

                End If

                ' An empty FileName after assignment means the text did not name a file the list
                ' could accept, so the entry is treated as invalid.
                If filFileList.FileName = String.Empty Then

                    'Invalid selection
                    With txtAnalysisFile
                        .Text = filFileList.Pattern
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                    End With
                Else
                    'Display the file name in the right list box.
                    If Trim(txtAnalysisFile.Text) <> String.Empty Then
                        ' Adds the typed file through the same checks as the add button, then
                        ' clears the text for the next entry.
                        AddDataFilesToList(m_FileFormat)
                        txtAnalysisFile.Text = String.Empty
                    End If
                End If
        End Select
        GoTo ExitHere
ErrHandler:
        ' Error 53 is the runtime's "file not found" error, and it is passed over without a
        ' message; any other error is reported and the text box is reset to the current pattern.
        Select Case Err().Number
            Case 53
            Case Else
                errMsg(Err(), "txtAnalysisFile", MODULE_NAME, False, False)
                With txtAnalysisFile
                    .Text = filFileList.Pattern
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                KeyAscii = 0
        End Select
        GoTo ExitHere
        Resume

ExitHere:
        ' Writes the possibly changed key back; a key of 0 is marked handled so the text box does
        ' not receive it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    'Save multiple items from the filFileList control into the lstAnalysisFiles list.
    Private Sub AddDataFilesToList(ByRef TheFileFormat As String)

        Dim icnt As Integer
        Dim bMultiselected As Boolean, bFirstSelected As Boolean, bCancelReading As Boolean
        Dim strFile As String = String.Empty
        Dim strPath As String = String.Empty
        Dim fileSource As FileName = New FileName()

        On Error GoTo ErrHandler

        'Determine if multiple selected
        With filFileList
            ' Only whether a second selected item exists matters, so the loop stops at the second
            ' one.
            For icnt = 0 To .Items.Count - 1
                If .GetSelected(icnt) Then
                    If bFirstSelected Then
                        bMultiselected = True
                        Exit For
                    End If
                    bFirstSelected = True
                End If
            Next icnt
        End With

        ' With one or no file selected, the text box decides what is added; with several, each
        ' selected item is added in turn.
        If bMultiselected = False Then
            strFile = Trim(txtAnalysisFile.Text)
            If Trim(strFile) <> String.Empty Then
                strFile = Trim(strFile)
                ' A wildcard or backslash means the text may hold a path, so ExtractFileNamePath
                ' splits it into folder and file, using the current folder as the base.
                If InStr(strFile, "*") <> 0 Or InStr(strFile, "\") <> 0 Then
                    strPath = FixPathName((filFileList.Path))
                    ExtractFileNamePath(strFile, fileSource.FilePath, fileSource.DbFile, strPath)
                Else
                    fileSource.DbFile = strFile
                    fileSource.FilePath = FixPathName((filFileList.Path))
                End If
                AddFileToListAndDisplay(fileSource, TheFileFormat, bMultiselected, bCancelReading)
                ClearFileListSelections()
            End If
        Else
            ' Suppresses the file list handler while the loop deselects items, so txtAnalysisFile
            ' is not rewritten at each step.
            SkipFileListClick = True

            With filFileList
                For icnt = 0 To .Items.Count - 1
                    If .GetSelected(icnt) Then
                        fileSource.DbFile = .Items(icnt)
                        fileSource.FilePath = FixPathName(.Path)

                        'Display the file name in the right list box.
                        AddFileToListAndDisplay(fileSource, TheFileFormat, bMultiselected, bCancelReading)
                        ' The user chose No at the "continue reading" prompt; the remaining
                        ' selected files stay selected and are not added.
                        If bCancelReading Then
                            Exit For
                        End If
                        ' Deselecting each file after it is handled shows which ones were
                        ' processed if the loop stops early.
                        .SetSelected(icnt, False)
                    End If
                Next icnt
            End With
            SkipFileListClick = False
        End If

        ' Leaves the current pattern in the text box, ready for the next entry.
        txtAnalysisFile.Text = filFileList.Pattern
        Exit Sub

ErrHandler:
        errMsg(Err(), "AddDataFilesToList", MODULE_NAME, False, False)
        Exit Sub

    End Sub

    Private Sub ClearFileListSelections()
        Dim icnt As Integer

        ' Raises the skip flag so the deselection loop does not trigger
        ' filFileList_SelectedIndexChanged for each item.
        SkipFileListClick = True
        With filFileList
            For icnt = 0 To .Items.Count - 1
                .SetSelected(icnt, False)
            Next
        End With
        SkipFileListClick = False

    End Sub

    ''' <summary>
    ''' Lists a file only when AddFileToList leaves DbFile filled and did not flag it invalid; a
    ''' rejected or missing file changes neither list, so the two lists stay aligned.
    ''' </summary>
    Private Sub AddFileToListAndDisplay(ByRef fileInfo As FileName, ByVal TheFileFormat As String, ByVal IfMultiFile As Boolean, ByRef IfCancelReading As Boolean)

        ' Reset before each check, so one invalid EARSS or TESSy file does not block the files
        ' that follow.
        m_invalid = False

        Dim FileSelected As String = AddFileToList(fileInfo, TheFileFormat, IfMultiFile, IfCancelReading)

        'Clear the text box to accept new input.
        'Add the file to the analysis file listbox.
        'Use file only for display in the list to avoid dialog box width errors.
        If fileInfo.DbFile <> "" And Not m_invalid Then
            With lstAnalysisFiles
                ' The display text is the file name as it stood before AddFileToList changed
                ' fileInfo, while Value holds the DbFile that AddFileToList left in fileInfo,
                ' which can differ for CALNEVIO and dBASE input.
                .Items.Add(New KeyValuePair(Of String, String)(FileSelected, fileInfo.DbFile))
                .DisplayMember = "Key"
                .SelectedIndex = .Items.Count - 1
            End With
            ' The folder is added right after its entry so both lists keep the same indices.
            lstAnalysisPaths.Items.Add(fileInfo.FilePath)
            txtAnalysisFile.Text = String.Empty
        End If

    End Sub

    'Select one or more files and move them to the list box of files to be analyzed.
    Private Function AddFileToList(ByRef fileInfo As FileName, ByVal TheFileFormat As String, ByVal IfMultiFiles As Boolean, ByRef IfCancelReading As Boolean) As String

        Dim FileListCsv(-1) As String
        Dim FileListPaths(-1) As String
        Dim TheMessage As String = String.Empty

        Dim bIsFileInputOK As Boolean

        ' Kept before fileInfo can be changed below, so the list shows the name the user chose.
        AddFileToList = fileInfo.DbFile

        Select Case TheFileFormat
            Case DataFileFormats.CALNEVIO, DataFileFormats.DBASE
                ' CALNEVIO and dBASE entries are first passed through
                ' FileHelper.CreateDbfFileMapping and then checked with CheckValidDataFile.
                If FileExists(fileInfo.FilePath, fileInfo.DbFile, True, False) Then
                    ' Make sure user hasn't selected a dbn or dbc file
                    fileInfo = FileHelper.CreateDbfFileMapping(fileInfo, False)
                    If Not CheckValidDataFile(fileInfo.FilePath, fileInfo.DbFile, TheFileFormat) Then
                        'See if it's possibly a file list file; an ascii file containing one file name per line.
                        If m_FileTask = "COMBINE" And TheFileFormat = DataFileFormats.DBASE Then
                            Exit Select
                        End If
                        ' A file that is not valid data may be a list of file names;
                        ' AddFileListFiles then adds its entries straight into both list boxes.
                        If CheckValidFileListFile(fileInfo.FilePath, fileInfo.DbFile) Then
                            ReDim FileListCsv(0)
                            ReDim FileListPaths(0)
                            AddFileListFiles(fileInfo.FilePath, fileInfo.DbFile, (filFileList.Path), FileListCsv, FileListPaths, True, lstAnalysisFiles, lstAnalysisPaths, IfCancelReading, True)
                            txtAnalysisFile.Text = String.Empty
                        Else
                            ' Several files are being added, so the user may go on with the rest
                            ' or stop; a single file only gets an OK message.
                            If IfMultiFiles Then
                                Select Case MsgBox("File name = " & fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & "This is not a valid CALNEVIO data file." & vbCr & ivDictTranslate("Do you want to continue reading the data files?"), MsgBoxStyle.YesNo, Nothing)
                                    Case MsgBoxResult.Yes
                                        IfCancelReading = False
                                    Case MsgBoxResult.No
                                        IfCancelReading = True
                                End Select
                            Else
                                Call MsgBox(fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & _
                                ivDictTranslate("This is not a valid CALNEVIO data file.") & _
                                "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, _
                                Nothing)
                            End If
                            fileInfo.DbFile = String.Empty
                        End If


                    End If
                Else
                    ' Limits each part to 255 characters before it is shown in the message box.
                    fileInfo.FilePath = Strings.Left(fileInfo.FilePath, 255)
                    fileInfo.DbFile = Strings.Left(fileInfo.DbFile, 255)
                    If IfMultiFiles Then
                        Select Case MsgBox("File name = " & fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & "The file was not found." & vbCr & ivDictTranslate("Do you want to continue reading the data files?"), MsgBoxStyle.YesNo, Nothing)
                            Case MsgBoxResult.Yes
                                IfCancelReading = False
                            Case MsgBoxResult.No
                                IfCancelReading = True
                        End Select
                    Else
                        Call MsgBox(fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & _
                        ivDictTranslate("The file was not found.") & _
                        "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, _
                        Nothing)
                    End If
                    fileInfo.DbFile = String.Empty
                End If
            ' EARSS and TESSY-EARSS files use the header check in CheckValidEarssOrTessyFile
            ' instead of the CALNEVIO data check.
            Case DataFileFormats.EARSS, "TESSY-EARSS"
                If FileExists(fileInfo.FilePath, fileInfo.DbFile, True, False) Then
                    bIsFileInputOK = CheckValidEarssOrTessyFile(fileInfo.FilePath, fileInfo.DbFile, TheFileFormat)
                    If Not bIsFileInputOK Then
                        Select Case TheFileFormat
                            Case DataFileFormats.EARSS
                                TheMessage = "This is not a valid EARSS data file."
                            Case "TESSY-EARSS"
                                TheMessage = "This is not a valid TESSy data file."
                        End Select
                        Call MsgBox(fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & _
              ivDictTranslate(TheMessage) & _
              "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, _
              Nothing)
                        ' This branch does not clear DbFile, so AddFileToListAndDisplay relies on
                        ' m_invalid to skip the file.
                        m_invalid = True
                        Exit Select
                    End If
                Else
                    Call MsgBox(fileInfo.FilePath & fileInfo.DbFile & "" & vbCr & "" & vbCr & _
          ivDictTranslate("The file was not found.") & _
          "  " & ivDictTranslate("Please re-enter."), MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, _
          Nothing)
                    fileInfo.DbFile = String.Empty
                End If
        End Select

    End Function

    'Accept Enter as a mouse click.
    Private Sub filFileList_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles filFileList.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            ' Enter in the file list acts like a double-click, adding the highlighted file, and is
            ' then marked handled so the list ignores it.
            Case 13 'Enter
                filFileList_DoubleClick(filFileList, New System.EventArgs())
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
End Class
End Namespace
