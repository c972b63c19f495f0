' Runs a save-as dialog built from drive, directory and file-list controls, a file-format combo
' and a name box. The caller must call GetOutputFileName before the form loads, because the load
' handler reads the stored output type ("GRAPH", "TABLE" or the CALNEVIO data format) to fill the
' format combo and the 1-based extension-pattern array. Picking a format changes the file list's
' filter. The directory, drive and file-list handlers keep those three controls pointing at the
' same folder. The OK handler turns the typed or picked name into a path, name and format, and
' closes only on acceptance, so afterwards the caller reads the outcome through
' RetrieveFormOptions.
Option Strict Off
Option Explicit On

Namespace CALNEVIO
Partial Friend Class frmSaveFileAs
    Inherits System.Windows.Forms.Form

    Private Const MODULE_NAME As String = "frmSaveFileAs"
    ''' <summary>
    ''' Output type set by GetOutputFileName; the load handler and the OK handler both branch on it,
    ''' so it must be set before the form loads.
    ''' </summary>
    Private m_OutputFileType As String
    Private m_OutputFileName As String
    Private m_OutputFilePath As String
    Private m_OutputFileFormat As String
    ''' <summary>
    ''' Path and name of a file the result may not match; the OK handler compares them, ignoring
    ''' case, only when an existing file is picked.
    ''' </summary>
    Private m_ForbiddenFilePath As String
    Private m_ForbiddenFileName As String
    ''' <summary>
    ''' Set to True only inside the OK handler; it decides whether the form closes and whether
    ''' RetrieveFormOptions hands back the stored values.
    ''' </summary>
    Private m_AcceptFileName As Boolean
    ''' <summary>
    ''' Filter patterns indexed from 1 with element 0 unused, so combo position i maps to element i
    ''' + 1 (for example, combo index 0 gives element 1, "*.jpg", for graphs).
    ''' </summary>
    Private m_DefaultFileExtension() As String

    ''' <summary>
    ''' Stores the output type and the forbidden path and name for later use by the load and OK
    ''' handlers. It does not read or write the path, name or format arguments. The result is
    ''' collected afterwards with RetrieveFormOptions.
    ''' </summary>
    Public Function GetOutputFileName(ByRef TheOutputFilePath As String, ByRef TheOutputFileName As String, ByRef TheOutputFileType As String, ByRef TheOutputFileFormat As String, _
                                        ByRef TheForbiddenFilePath As String, ByRef TheForbiddenFileName As String) As Boolean
        'UPGRADE_NOTE: Os was upgraded to Os_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Static Os_Renamed As Boolean

        ' The static flag makes a nested call return at once while an earlier call is still
        ' running. Both the normal path and the error path reach PROC_EXIT, which clears the flag
        ' again.
        If Os_Renamed Then Exit Function
        Os_Renamed = True

        On Error GoTo PROC_ERR

        m_OutputFileType = TheOutputFileType
        m_ForbiddenFilePath = TheForbiddenFilePath
        m_ForbiddenFileName = TheForbiddenFileName

PROC_EXIT:
        Os_Renamed = False
        Exit Function
PROC_ERR:
        errMsg(Err, "GetOutputFileName", MODULE_NAME, False, False)
        Resume PROC_EXIT

    End Function

    Public Sub RetrieveFormOptions(ByRef filePath As String, ByRef fileName As String, ByRef fileFormat As String, ByRef acceptFileName As Boolean)
    
        ' Only an accepted name passes through. On cancel, on an empty entry or on a rejection,
        ' the caller gets three empty strings and False.
        If m_AcceptFileName Then
            filePath = m_OutputFilePath
            fileName = m_OutputFileName
            fileFormat = m_OutputFileFormat
        Else
            filePath = String.Empty
            fileName = String.Empty
            fileFormat = String.Empty
        End If
        acceptFileName = m_AcceptFileName
        
    End Sub
    Private Sub cmbFileFormats_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFileFormats.SelectedIndexChanged
        
        'UPGRADE_ISSUE: Control cmbFileFormats.ListIndex was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1040E41C-9BCB-47DF-9669-8FE1E8E824D8"'
        On Error Resume Next

        ' Shifts by one because the pattern array starts at 1. Resume Next means an index with no
        ' matching element leaves the filter unchanged rather than raising an error.
        filFileList.Pattern = m_DefaultFileExtension(cmbFileFormats.SelectedIndex + 1)

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error GoTo PROC_ERR

        ' Clearing the stored path and name here guarantees that RetrieveFormOptions reports
        ' nothing after a cancel.
        m_AcceptFileName = False
        m_OutputFileName = String.Empty
        m_OutputFilePath = String.Empty
        Me.Close()
        Exit Sub

PROC_ERR:
        errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim isNoFile As Boolean
        Dim fileDefaultExtension As String = String.Empty
        Dim fileExtension As String = String.Empty

        On Error GoTo PROC_ERR

        ' Resets the outcome first, so any exit path that does not reach an accepted name leaves
        ' nothing stale behind from an earlier OK press.
        m_AcceptFileName = False
        m_OutputFilePath = String.Empty
        m_OutputFileName = String.Empty

        ' An empty name box does nothing and the dialog stays open.
        If txtFileName.Text = String.Empty Then
            m_AcceptFileName = False
            Exit Sub
        End If

        If m_OutputFileType = "GRAPH" Then
            'UPGRADE_ISSUE: Control cmbFileFormats.ListIndex was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1040E41C-9BCB-47DF-9669-8FE1E8E824D8"'
            Select Case cmbFileFormats.SelectedIndex
                ' These cases must follow the order in which the load handler adds the graph items
                ' to the combo, because the combo index alone chooses the format and extension.
                Case 0
                    m_OutputFileFormat = "JPG"
                    fileDefaultExtension = "jpg"
                Case 1
                    m_OutputFileFormat = "BMP"
                    fileDefaultExtension = "bmp"
                Case 2
                    m_OutputFileFormat = "EMF"
                    fileDefaultExtension = "emf"
                Case 3
                    m_OutputFileFormat = "GIF"
                    fileDefaultExtension = "gif"
                Case 4
                    m_OutputFileFormat = "PNG"
                    fileDefaultExtension = "png"
            End Select
        ElseIf m_OutputFileType = DataFileFormats.CALNEVIO Then
            m_OutputFileFormat = DataFileFormats.CALNEVIO
            ' The first CALNEVIO entry uses the laboratory code as the extension, matching the
            ' "*.<code>" filter added at load. The "*.*" entry adds no extension.
            If cmbFileFormats.SelectedIndex = 0 Then
                fileDefaultExtension = Laboratory.LaboratoryCode
            Else
                fileDefaultExtension = String.Empty
            End If
        Else
            'UPGRADE_ISSUE: Control cmbFileFormats.ListIndex was not upgraded. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1040E41C-9BCB-47DF-9669-8FE1E8E824D8"'
            Select Case cmbFileFormats.SelectedIndex
                ' These cases follow the order of the table items added at load. Index 3
                ' ("CALNEVIO (dBASE)") and index 4 (EARSS) set a format but no extension.
                Case 0
                    m_OutputFileFormat = DataFileFormats.Excel
                    fileDefaultExtension = "xls"
                Case 1
                    m_OutputFileFormat = DataFileFormats.Text
                    fileDefaultExtension = "txt"
                Case 2
                    m_OutputFileFormat = DataFileFormats.DBASEIII
                    fileDefaultExtension = "dbf"
                Case 3
                    m_OutputFileFormat = DataFileFormats.DBASEIII
                    fileDefaultExtension = String.Empty
                Case 4
                    m_OutputFileFormat = DataFileFormats.EARSS
                    fileDefaultExtension = String.Empty
                Case 5
                    m_OutputFileFormat = DataFileFormats.SaTScan
                    fileDefaultExtension = "cas"
                Case 6
                    m_OutputFileFormat = DataFileFormats.Text_CALNEVIO
                    fileDefaultExtension = "txt"
                Case 7
                    m_OutputFileFormat = DataFileFormats.CDC_HL7_ELR_V251
                    fileDefaultExtension = "txt"
                Case 8
                    m_OutputFileFormat = DataFileFormats.CALNEVIO_Denmark
                    fileDefaultExtension = "txt"
                Case 9
                    m_OutputFileFormat = DataFileFormats.CALSAZA
                    fileDefaultExtension = "txt"
            End Select
        End If

        'validate form entries
        'Determine if user provided a path and if it only contains path, ...
        If modDatabaseTools.IsDirectory(txtFileName.Text) Then
            'the specified file is a path
            dirFileDirectory.Path = txtFileName.Text 'new path
            ' When the entry names a folder, either absolute or relative to the listed folder, the
            ' dialog moves there, clears the box and stays open, so the next OK press supplies a
            ' file name.
            txtFileName.Text = String.Empty
            Exit Sub
        ElseIf modDatabaseTools.IsDirectory(FixPathName(filFileList.Path) & txtFileName.Text) Then
            'the specified file is a path
            dirFileDirectory.Path = FixPathName(filFileList.Path) & txtFileName.Text 'new path
            txtFileName.Text = String.Empty
            Exit Sub
        End If

        'If user did not indicate file extension, set the default
        If InStr(txtFileName.Text, ".") = 0 Then
            ' Adds the default extension only when the name has no dot at all; for example,
            ' "report" with Excel chosen becomes "report.xls". With an empty default, the name
            ' ends in a bare ".", and a name picked from the list already ends in a dot, so
            ' nothing is appended to it.
            txtFileName.Text = txtFileName.Text & "." & fileDefaultExtension
        End If
        ' Makes the highlighted folder in the directory list the current path. The directory
        ' change handler then moves the file list to that folder before the name is assigned to
        ' it.
        dirFileDirectory.Path = dirFileDirectory.DirList(dirFileDirectory.DirListIndex)
        ' Error 53 raised after this point is caught by the handler below, which sets isNoFile and
        ' resumes at the next line. That is how a typed name is told apart from an existing file.
        filFileList.FileName = txtFileName.Text

        If isNoFile Then
            'user typed in a new file name
            m_AcceptFileName = True
            ' A backslash or colon counts as the name carrying its own path. The helper splits it
            ' into the output path and name, and an empty name part rejects the entry.
            If InStr(txtFileName.Text, "\") <> 0 Or InStr(txtFileName.Text, ":") <> 0 Then
                'the specified file includes path
                modDatabaseTools.ExtractFileNamePath(txtFileName.Text, m_OutputFilePath, m_OutputFileName, Globals.ApplicationPath)
                If m_OutputFileName = String.Empty Then
                    m_AcceptFileName = False
                End If
            Else
                'the specified file in current path
                m_OutputFilePath = modDatabaseTools.FixPathName(dirFileDirectory.Path)
                m_OutputFileName = Trim(txtFileName.Text)
            End If
            'test that a name was typed in before OK button was selected
        ElseIf filFileList.FileName <> String.Empty Then
            'user selected a name from list box
            m_OutputFilePath = modDatabaseTools.FixPathName(filFileList.Path)
            m_OutputFileName = filFileList.FileName
            ' An existing file is rejected when its full path equals the forbidden one, ignoring
            ' case. For example, "C:\Data\" & "A.TXT" matches "c:\data\" & "a.txt".
            If UCase(m_OutputFilePath & m_OutputFileName) = UCase(m_ForbiddenFilePath & m_ForbiddenFileName) Then
                MsgBox(m_ForbiddenFilePath & m_ForbiddenFileName & vbCr & vbCr & ivDictTranslate("You cannot give the same name to both files."))
                m_AcceptFileName = False
                fileExtension = m_DefaultFileExtension(cmbFileFormats.SelectedIndex + 1)
            ElseIf FileHelper.ReplaceFile(m_OutputFilePath, m_OutputFileName, True) = False Then 'Allow user to replace this file
                m_AcceptFileName = False
                fileExtension = LCase(filFileList.Pattern)
            Else
                m_AcceptFileName = True
            End If
        Else
            'don't change after pressing OK
        End If

        ' Only acceptance closes the form. Otherwise the outcome is cleared, and the box shows the
        ' filter pattern (or nothing) fully selected, so typing replaces it.
        If m_AcceptFileName Then
            Me.Close()
        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object m_OutputFileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            m_OutputFileName = String.Empty
            m_OutputFilePath = String.Empty
            With txtFileName
                'UPGRADE_WARNING: Couldn't resolve default property of object fileExtension. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                .Text = fileExtension
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
PROC_EXIT:
        Exit Sub
PROC_ERR:
        ' Error 53 is treated as "the name is a new file" and processing continues. Any other
        ' error is reported, the name box is reset to the lowercased filter and focused, the
        ' outcome is cleared, and the form stays open.
        Select Case Err.Number
            Case 53 'File not found
                isNoFile = True
                Resume Next
            Case Else
                errMsg(Err, "cmdOK", MODULE_NAME, False, False)
                With txtFileName
                    .Text = LCase(filFileList.Pattern)
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                    .Focus()
                End With
            'UPGRADE_WARNING: Couldn't resolve default property of object m_OutputFileName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                m_OutputFileName = String.Empty
                m_OutputFilePath = String.Empty
        End Select

        Resume PROC_EXIT

    End Sub

    Private Sub dirFileDirectory_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dirFileDirectory.Change
        ' Keeps the file list and the folder label in step with every directory change, including
        ' changes made from code in the OK, drive and file-list handlers.
        filFileList.Path = dirFileDirectory.Path
        lblDirectoryName.Text = dirFileDirectory.Path

    End Sub
    Private Sub drvFileDrive_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles drvFileDrive.SelectedIndexChanged

        On Error GoTo DriveBox_Error

        ' A drive that cannot be opened puts the drive box back to the current folder's drive and
        ' beeps, so the three controls stay on a readable location.
        dirFileDirectory.Path = drvFileDrive.Drive

        Exit Sub

DriveBox_Error:

        'MAXIMUM RECURSION IS NO GOOD!!!

        drvFileDrive.Drive = dirFileDirectory.Path
        Beep()

    End Sub

    Private Sub filFileList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.SelectedIndexChanged
        ' Appending "." to a name without an extension stops the OK handler from adding the
        ' default extension to a file the user picked.
        If InStr(filFileList.FileName, ".") = 0 Then
            txtFileName.Text = filFileList.FileName & "."
        Else
            txtFileName.Text = filFileList.FileName
        End If

    End Sub
    Private Sub filFileList_PathChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.PathChange
        On Error GoTo Path_Error

        ' If the new path is rejected, the drive and file list are moved back to the directory
        ' list's folder.
        drvFileDrive.Drive = filFileList.Path
        dirFileDirectory.Path = filFileList.Path

PROC_EXIT:
        Exit Sub
Path_Error:
        drvFileDrive.Drive = dirFileDirectory.Path
        filFileList.Path = dirFileDirectory.Path

        Resume PROC_EXIT

    End Sub
    Private Sub filFileList_PatternChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles filFileList.PatternChange
        filFileList.Pattern = LCase(filFileList.Pattern)
    End Sub

    ''' <summary>
    ''' Runs only after GetOutputFileName has set the output type. It fills the combo and the
    ''' pattern array in the same order that the OK handler's Select Case expects, then selects the
    ''' first entry.
    ''' </summary>
    Private Sub frmSaveFileAs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo PROC_ERR

        ' Graphs and tables start in the current output folder. CALNEVIO files start in the data
        ' folder instead.
        m_OutputFilePath = CALNEVIO_Main.UsePath(s_applicationOutputPathCurrent)
        m_OutputFileName = String.Empty
        With cmbFileFormats
            'UPGRADE_WARNING: Couldn't resolve default property of object m_OutputFileType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Select Case m_OutputFileType
                Case "GRAPH"
                    dirFileDirectory.Path = m_OutputFilePath
                    drvFileDrive.Drive = m_OutputFilePath
                    lblDirectoryName.Text = dirFileDirectory.Path
                    ' Holds five graph patterns at elements 1 to 5; element 0 stays unused.
                    ReDim m_DefaultFileExtension(5)
                    .Items.Add("JPEG (*.jpg)")
                    m_DefaultFileExtension(1) = "*.jpg"
                    .Items.Add("Bitmap (*.bmp)")
                    m_DefaultFileExtension(2) = "*.bmp"
                    .Items.Add("Enhanced metafile (*.emf)")
                    m_DefaultFileExtension(3) = "*.emf"
                    .Items.Add("Graphic interchange format (*.gif)")
                    m_DefaultFileExtension(4) = "*.gif"
                    .Items.Add("Portable network graphics (*.png)")
                    m_DefaultFileExtension(5) = "*.png"
                Case "TABLE"
                    dirFileDirectory.Path = m_OutputFilePath
                    drvFileDrive.Drive = m_OutputFilePath
                    ReDim m_DefaultFileExtension(4)
                    .Items.Add("Microsoft Excel (*.xls)")
                    m_DefaultFileExtension(1) = "*.xls"
                    .Items.Add(ivDictTranslate("Text") & " (" & ivDictTranslate("Tab delimited") & ") (*.txt)")
                    m_DefaultFileExtension(2) = "*.txt"
                    .Items.Add("dBASE 3 (*.dbf)")
                    m_DefaultFileExtension(3) = "*.dbf"
                    ' Only studies 9 and 10 get the extra export formats. Preserve keeps the first
                    ' three patterns while the array grows.
                    If Globals.Analysis.Study = 9 Or Globals.Analysis.Study = 10 Then
                        ReDim Preserve m_DefaultFileExtension(9)
                        .Items.Add("CALNEVIO (dBASE)")
                        m_DefaultFileExtension(4) = "*.*"
                        .Items.Add(DataFileFormats.EARSS & " (*.*)")
                        m_DefaultFileExtension(5) = "*.*"
                        .Items.Add("SaTScan (*.cas)")
                        m_DefaultFileExtension(6) = "*.cas"
                        .Items.Add(ivDictTranslate("Text") & "-CALNEVIO (*.txt)")
                        m_DefaultFileExtension(7) = "*.txt"
                        .Items.Add("HL7 ELR v2.5.1 (*.txt)")
                        m_DefaultFileExtension(8) = "*.txt"
                    End If
                Case DataFileFormats.CALNEVIO
                    dirFileDirectory.Path = s_applicationDataPathCurrent
                    drvFileDrive.Drive = s_applicationDataPathCurrent
                    ReDim m_DefaultFileExtension(2)
                    .Items.Add("CALNEVIO (*." & Laboratory.LaboratoryCode & ")")
                    m_DefaultFileExtension(1) = "*." & Laboratory.LaboratoryCode
                    .Items.Add("CALNEVIO (*.*)")
                    m_DefaultFileExtension(2) = "*.*"
            End Select
            ' Selecting index 0 fires the combo's change handler, which applies the first pattern
            ' (element 1) to the file list.
            .SelectedIndex = 0
        End With

        txtFileName.Text = String.Empty

PROC_EXIT:
        Exit Sub

PROC_ERR:
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Resume PROC_EXIT

    End Sub

    Private Sub txtFileName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFileName.Enter
        With txtFileName
            .SelectionStart = 0
            .SelectionLength = Len(txtFileName.Text)
        End With
    End Sub

    Private Sub txtFileName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        ' Pressing Enter in the name box acts like the OK button. Any other key passes through
        ' unchanged.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            cmdOK_Click(cmdOK, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
End Namespace
