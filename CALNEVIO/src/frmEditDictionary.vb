' Opens the code list for one lab data field so its rows can be viewed, deleted and saved.
' LoadFileToGrid reads either a comma- or tab-delimited text file or a dBASE file into a table in
' the session's temporary Access database. That DAO recordset is then converted to a DataTable
' bound to DataGridView1. Deleting rows syncs the DataTable back into the same recordset and sets
' m_Dirty. SaveFileFromGrid rewrites the file in its original format from that recordset. On
' closing, the user is asked to save if m_Dirty is set, and a failed save keeps the form open.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports DAO
Namespace CALNEVIO
Friend Class frmEditDictionary
	Inherits System.Windows.Forms.Form
	
	Const MODULE_NAME As String = "frmEditDictionary"
    Public p_CodeListOrDictionary As String
    Public p_DictFieldName As String
    ''' <summary>
    ''' Read in Load as an index into s_labDataFields, so it must be set before the form is shown.
    ''' </summary>
    Public p_DictFieldNumber As Integer
    Public p_filePath As String
    Public p_fileName As String

    Public Property RecordsetChanged As Boolean = False    'Passed to the parent form so it knows to requery
    ''' <summary>
    ''' Code list taken from s_labDataFields in Load; its format string and file path drive both
    ''' loading and saving.
    ''' </summary>
    Private m_Dictionary As DictionaryInfo
    ''' <summary>
    ''' Set by row deletion and by the grid after-update handler, cleared only by a successful save,
    ''' and tested when the form closes.
    ''' </summary>
    Private m_Dirty As Boolean
    ''' <summary>
    ''' Column definitions are kept from index 1 upward and element 0 is never filled. Every loop
    ''' over this array starts at 1, and column i maps to recordset field i - 1.
    ''' </summary>
    Private m_GridDataFields() As DataField
    Private m_Table As New DataTable
    ''' <summary>
    ''' Temporary Access database holding DictGridTable. It stays open for the form's lifetime and
    ''' is closed in FormClosed.
    ''' </summary>
    Private m_dbBaclinkTempFile As Database
    ''' <summary>
    ''' Recordset over DictGridTable, shared by loading, deleting and saving as the copy of the rows
    ''' that is written back to disk.
    ''' </summary>
    Private m_rstGridList As Recordset

    '--------------------------------------------------------------------------------
    Private Function LoadFileToGrid(ByVal TheFilePath As String, ByVal TheFileName As String) As Boolean
        'Read all lines from the text file and place them in the grid

        On Error GoTo LoadTextFileToGrid_err
        Dim i As Integer
        Dim sBuffer As String
        Dim bSkipFirstLine As Boolean
        Dim hInputFile As Integer
        Dim sLine() As String
        Dim sCodes() As String
        Dim sDelimiter As String
        Dim bErr As Boolean
        Dim dbDBASE As Database = Nothing
        Dim rsDBASE As Recordset = Nothing

        bErr = False

        'Check if the file is still there
        If FileExists(TheFilePath, TheFileName, False, True) = False Then
            ' Missing file: the grid gets a bare two-column table, and ReDim to (0) makes the
            ' column-formatting loop below run zero times.
            m_Table = CreateEmptyGrid()
            ReDim m_GridDataFields(0)
            bErr = True
        End If

        ReDim sLine(0)
        ReDim sCodes(0)

        If bErr = False Then
            ' The format string selects the parser; any other value skips reading but still
            ' converts m_rstGridList below.
            Select Case m_Dictionary.DictFileFormat
                Case "TEXT-COMMA", "TEXT-TAB"
                    If m_Dictionary.DictFileFormat = "TEXT-COMMA" Then
                        sDelimiter = ","
                    Else
                        sDelimiter = vbTab
                    End If
                    hInputFile = FreeFile()
                    FileOpen(hInputFile, TheFilePath & TheFileName, OpenMode.Input)
                    ' The first non-blank line is the header; blank lines are skipped and do not
                    ' count as the header.
                    bSkipFirstLine = True
                    Do Until EOF(hInputFile)
                        sBuffer = LineInput(hInputFile)
                        sBuffer = Trim(sBuffer)
                        If sBuffer <> String.Empty Then
                            If bSkipFirstLine Then
                                'Parse the grid header
                                ParseDelimitedLine(sBuffer, sDelimiter, True, 0, sLine, 0, True)
                                'Populate the array with field properties which will determine how the grid will look
                                'Has to be consistent with code list definitions
                                ReDim m_GridDataFields(UBound(sLine))
                                For i = 1 To UBound(m_GridDataFields)
                                    ' Every text column becomes a 100-character text field, with
                                    ' its header label as the description.
                                    DefineDataField(i, m_GridDataFields, "Field" & i, 100, FieldTypes.Text, sLine(i), "", "", "", "", "", "", False, False, False, False)
                                Next

                                ' The table is built only after the header fixes the column count,
                                ' so data rows cannot be stored before a header line is seen.
                                CreateGridTable(m_dbBaclinkTempFile, m_rstGridList)
                                bSkipFirstLine = False
                            Else 'File has data
                                ParseDelimitedLine(sBuffer, sDelimiter, True, 0, sCodes, 0, True)
                                'Has to be > in case sLine is 'ID'
                                If UBound(sLine) >= UBound(sCodes) Then
                                    With m_rstGridList
                                        .AddNew()
                                        For i = 1 To UBound(sCodes)
                                            ' Left cuts each value to the field size, so a
                                            ' 120-character entry is stored as its first 100
                                            ' characters.
                                            .Fields(i - 1).Value = Left(sCodes(i), .Fields(i - 1).Size)
                                        Next
                                        .Update(UpdateTypeEnum.dbUpdateRegular, False)
                                    End With
                                Else
                                    If MsgBox(ivDictTranslate(sBuffer & vbCr & vbCr & "There is an error in the dictionary."), MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Do
                                End If
                            End If
                        End If
                    Loop
                    FileClose(hInputFile)
                Case DataFileFormats.DBASE
                    ' Opened read-only with mode 2, the same mode CreateGridTable passes for the
                    ' grid recordset.
                    OpenDatabaseFile(dbDBASE, rsDBASE, 2, TheFilePath, TheFileName, DataFileFormats.DBASEIII, True)

                    'DAO rs has a fields collection; 1st element starts with 0
                    ReDim m_GridDataFields(rsDBASE.Fields.Count)
                    For i = 1 To UBound(m_GridDataFields)
                        With m_GridDataFields(i)
                            ' The grid table copies the dBASE field size, name and type, so the
                            ' columns and their widths match the source file.
                            .dbLength = rsDBASE.Fields(i - 1).Size
                            .dbName = rsDBASE.Fields(i - 1).Name
                            .dbType = rsDBASE.Fields(i - 1).Type
                            .Description = rsDBASE.Fields(i - 1).Name
                        End With
                    Next
                    CreateGridTable(m_dbBaclinkTempFile, m_rstGridList)
                    With rsDBASE
                        Do Until .EOF
                            m_rstGridList.AddNew()
                            ' Values are copied by position, which relies on the grid table having
                            ' been built from these same fields in the same order.
                            For i = 0 To .Fields.Count - 1
                                m_rstGridList.Fields(i).Value = .Fields(i).Value
                            Next
                            m_rstGridList.Update(UpdateTypeEnum.dbUpdateRegular, False)
                            .MoveNext()
                        Loop
                        .Close()
                        dbDBASE.Close()
                        rsDBASE = Nothing
                        dbDBASE = Nothing
                    End With
            End Select

            m_Table = Nothing
            ' The grid cannot bind to a DAO recordset, so the rows are copied into a DataTable;
            ' later edits to it reach the recordset only through ConvertDataTableToDAORS.
            m_Table = ConvertDAORStoDataTable(m_rstGridList) 'Convert DAO rst to a data table so the grid can bind to it
        End If

        'Now position and populate the grid on the frame
        With DataGridView1
            .DataSource = m_Table
            .Visible = True
            .Height = Frame1.Height - 20
            .Width = Frame1.Width - 20
            .Top = Frame1.Top + 3
            .Left = Frame1.Left + 1

            For i = 1 To UBound(m_GridDataFields)
                With .Columns(i - 1)
                    ' Column i - 1 of the grid is described by m_GridDataFields(i) because of the
                    ' 1-based array.
                    .HeaderText = ivDictTranslate(m_GridDataFields(i).Description)
                    ' Columns matching the dictionary's description field, or containing
                    ' DESCRIPTION or NAME, get double width. On a 1000-pixel grid that is 300
                    ' pixels instead of 150.
                    If StrComp(m_Dictionary.DictFieldNameDescription, m_GridDataFields(i).Description, CompareMethod.Text) = 0 Or _
                        InStr(UCase(m_GridDataFields(i).Description), "DESCRIPTION") > 0 Or _
                        InStr(UCase(m_GridDataFields(i).Description), "NAME") > 0 Then
                        .Width = DataGridView1.Width * 0.3
                    Else
                        .Width = DataGridView1.Width * 0.15
                    End If
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
            Next

        End With

        Exit Function
' Open file and database handles are released before reporting. The function never sets its result
' to True, and Load does not check it.
LoadTextFileToGrid_err:
        If hInputFile <> 0 Then FileClose(hInputFile)
        If Not rsDBASE Is Nothing Then rsDBASE.Close()
        If Not dbDBASE Is Nothing Then dbDBASE.Close()
        errMsg(Err, "LoadTextFileToGrid", MODULE_NAME, False, False)
    End Function

    ''' <summary>
    ''' Fallback table bound when the dictionary file is missing, giving the user an empty
    ''' two-column grid.
    ''' </summary>
    Private Function CreateEmptyGrid() As DataTable
        'Used when dictionary is not available

        Dim dt As New DataTable

        'Add columns
        dt.Columns.Add("Description")
        dt.Columns.Add("Code")

        Return dt
    End Function

    Private Sub CreateGridTable(ByRef ThedbBaclinkTempFile As Database, ByRef TherstGridList As Recordset)
        ' Each step exits quietly on failure, which leaves the recordset unset for the caller to
        ' fail on later.
        If OpenAccessFile(Globals.TemporaryFilesPath, g_TempFileCalnevioSession, ThedbBaclinkTempFile, False) = False Then
            Exit Sub
        End If

        ' The table definition is taken from m_GridDataFields, so that array must be filled before
        ' this call.
        If CreateAccessTableDef(ThedbBaclinkTempFile, "DictGridTable", m_GridDataFields) = False Then Exit Sub
        If OpenAccessRecordset(ThedbBaclinkTempFile, TherstGridList, "DictGridTable", 2) = False Then Exit Sub
    End Sub

        ''' <summary>
        ''' Truncates or recreates the dictionary file and rewrites every row from m_rstGridList.
        ''' Only a run that reaches the end returns True, clears m_Dirty and sets RecordsetChanged
        ''' so the parent requeries.
        ''' </summary>
        Private Function SaveFileFromGrid() As Boolean
        Dim fileNum As Integer
        Dim i As Integer
        Dim sCodeField As String = String.Empty
        Dim dbDBASE As Database = Nothing
        Dim rsDBASE As Recordset = Nothing
        Dim sDelimiter As String = String.Empty

        On Error GoTo SaveTextFileFromGrid_err
        Select Case m_Dictionary.DictFileFormat
            Case "TEXT-COMMA", "TEXT-TAB"
                If m_Dictionary.DictFileFormat = "TEXT-TAB" Then
                    sDelimiter = vbTab
                Else
                    sDelimiter = ","
                End If
                fileNum = FreeFile()
                ' OpenMode.Output empties the existing file before the header is written.
                FileOpen(fileNum, m_Dictionary.DictFileInfo.FilePath & m_Dictionary.DictFileInfo.FileName, OpenMode.Output)
                'Write header
                For i = 1 To UBound(m_GridDataFields)
                    ' Labels are quoted with the comma rule even in tab files, while the chosen
                    ' delimiter separates them.
                    Print(fileNum, Quote(m_GridDataFields(i).Description, ","))   'The header always has commas
                    If i <> UBound(m_GridDataFields) Then Print(fileNum, sDelimiter) 'Code fields will have divider
                Next
                PrintLine(fileNum)

            Case DataFileFormats.DBASE
                With m_Dictionary
                    ' The dBASE file is recreated from the current column definitions, then opened
                    ' for writing with mode 1.
                    CreateDatabaseFile(.DictFileInfo.FilePath, .DictFileInfo.FileName, .DictFileFormat, m_GridDataFields, False)
                    OpenDatabaseFile(dbDBASE, rsDBASE, 1, .DictFileInfo.FilePath, .DictFileInfo.FileName, .DictFileFormat, False)
                End With
        End Select

        ' Pushes the grid's DataTable into the recordset first, so rows deleted in the grid are
        ' not written.
        ConvertDataTableToDAORS(m_Table, m_rstGridList)
        With m_rstGridList
            If .RecordCount > 0 Then
                .MoveFirst()
                Do Until .EOF
                    If m_Dictionary.DictFileFormat = DataFileFormats.DBASE Then
                        rsDBASE.AddNew()
                    End If
                    For i = 0 To .Fields.Count - 1
                        Select Case m_Dictionary.DictFileFormat
                            Case "TEXT-COMMA", "TEXT-TAB"
                                ' String.Format turns a Null field into an empty string before
                                ' quoting.
                                sCodeField = String.Format("{0}", .Fields(i).Value)
                                Print(fileNum, Quote(sCodeField, ","))
                                If i <> .Fields.Count - 1 Then Print(fileNum, sDelimiter)
                            Case DataFileFormats.DBASE
                                rsDBASE.Fields(i).Value = .Fields(i).Value
                        End Select
                    Next
                    Select Case m_Dictionary.DictFileFormat
                        Case "TEXT-COMMA", "TEXT-TAB"
                            PrintLine(fileNum)
                        Case Else
                            rsDBASE.Update(UpdateTypeEnum.dbUpdateRegular, False)
                    End Select
                    .MoveNext()
                Loop
                ' Moves back to the first record after writing, so the recordset is left at its
                ' start.
                .MoveFirst()
            End If
        End With

        Select Case m_Dictionary.DictFileFormat
            Case "TEXT-COMMA", "TEXT-TAB"
                FileClose(fileNum)

            Case Else
                rsDBASE.Close()
                dbDBASE.Close()
        End Select

        m_Dirty = False
        RecordsetChanged = True
        SaveFileFromGrid = True
        Exit Function
' Reports the error and returns False, which makes FormClosing keep the form open after a Yes
' answer.
SaveTextFileFromGrid_err:
        If fileNum <> 0 Then FileClose(fileNum)
        If Not rsDBASE Is Nothing Then rsDBASE.Close()
        If Not dbDBASE Is Nothing Then dbDBASE.Close()
        errMsg(Err, "SaveTextFileFromGrid", MODULE_NAME, False, False)
    End Function


    '--------------------------------------------------------------------------------
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' Buttons form a control array: index 0 saves and index 1 closes, which goes through
        ' FormClosing and its unsaved-changes prompt.
        Dim Index As Integer = cmdAction.GetIndex(eventSender)

        On Error GoTo cmdAction_Click_err
        Select Case Index
            Case 0 'Save
                SaveFileFromGrid()
            Case 1 'Close
                Me.Close()
        End Select

        Exit Sub
cmdAction_Click_err:
        errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub cmdGridAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGridAction.Click
        Dim Index As Integer = cmdGridAction.GetIndex(eventSender)

        ' Any error in deletion is ignored, so a failure partway leaves the grid as far as it got.
        On Error Resume Next
        Select Case Index
            Case 0

            Case 1 'Delete line
                With DataGridView1
                    If .Rows.Count < 1 Then Exit Sub
                    ' Full-row selection makes the current row count as selected, so only it is
                    ' removed when the user has not chosen rows.
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .Rows(.CurrentRow.Index).Selected = True
                    Dim iCountNum As Integer = .SelectedRows.Count
                    If iCountNum < 1 Then
                        MessageBox.Show("Please select the row you want to delete!")
                    Else
                        Dim result As Integer = MessageBox.Show("Do you want to delete this row?", "Delete row", MessageBoxButtons.YesNo)
                        If result = DialogResult.Yes Then
                            For Each row As DataGridViewRow In .SelectedRows
                                .Rows.Remove(row)
                            Next
                            ' Syncing right away keeps m_rstGridList in step with the grid, so a
                            ' later save omits the deleted rows.
                            ConvertDataTableToDAORS(m_Table, m_rstGridList)
                            m_Dirty = True
                            .SelectionMode = DataGridViewSelectionMode.CellSelect
                            .Refresh()
                            If .Rows.Count > 0 Then
                                ' Selection goes back to cell mode, and the first cell is put into
                                ' edit so the grid keeps focus. The grid must not be empty for
                                ' this.
                                .CurrentCell = .Rows(0).Cells(0)
                                .BeginEdit(True)
                            End If
                            Me.Cursor = Cursors.Arrow
                        Else
                            .SelectionMode = DataGridViewSelectionMode.CellSelect
                            .Refresh()
                            If .Rows.Count > 0 Then
                                .CurrentCell = .Rows(0).Cells(0)
                                .BeginEdit(True)
                            End If
                            Me.Cursor = Cursors.Arrow
                            Exit Sub
                        End If
                    End If
                End With
            Case Else
        End Select
    End Sub

    Private Sub frmEditDictionary_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sCodeField As String
        Dim lCodeFieldNumber As Integer

        On Error GoTo Form_Load_err
        sCodeField = p_DictFieldName
        lCodeFieldNumber = p_DictFieldNumber

        ' p_DictFieldNumber must be set before the form loads; it selects the code list in
        ' s_labDataFields.
        m_Dictionary = s_labDataFields(lCodeFieldNumber).CodeList
        ' Delete stays disabled until the load shows at least one row.
        cmdGridAction(1).Enabled = False
        Me.Text = ivDictTranslate(Me.Text) & "      " & m_Dictionary.DictFileInfo.FileName

        LoadFileToGrid(m_Dictionary.DictFileInfo.FilePath, m_Dictionary.DictFileInfo.FileName)

        ' Sizes the form from the primary screen. On 1920x1080 it sits 216 pixels from the top and
        ' is 1728 by 648.
        Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.2
        Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left + 100
        Me.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.9
        Me.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.6

        ' Frame and grid are sized after the form, because LoadFileToGrid placed the grid using
        ' the frame's earlier size.
        Frame1.Width = Me.Width - 30
        Frame1.Height = Me.Height - 85
        With DataGridView1
            .Top = Frame1.Top - 20
            .Width = Frame1.Width - 19
            .Height = Frame1.Height - 22
            If .Rows.Count > 0 Then cmdGridAction(1).Enabled = True
        End With
        Exit Sub
Form_Load_err:
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub frmEditDictionary_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The decision is worked out in a local and written back once at the end. This leaves the
        ' close allowed unless a branch sets Cancel.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        'This event handles tests whether to close
        'Close window even if dictionary cannot be loaded

        On Error Resume Next
        If m_Dirty Then
            Select Case MsgBox(ivDictTranslate("Do you want to save the changes?"), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    ' After Yes, the form closes only if the save succeeds.
                    If Not SaveFileFromGrid() Then Cancel = True
                Case MsgBoxResult.No
                    'do nothing
                Case MsgBoxResult.Cancel
                    Cancel = True
            End Select
        End If

        eventArgs.Cancel = Cancel
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub frmEditDictionary_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        With DataGridView1
            ' The grid is unbound before the table is released, then the recordset is closed
            ' before the database that holds it.
            .DataSource = Nothing
        End With

        m_Table = Nothing
        If Not m_rstGridList Is Nothing Then m_rstGridList.Close()
        If Not m_dbBaclinkTempFile Is Nothing Then m_dbBaclinkTempFile.Close()
    End Sub
    Private Sub tdbgGridList_AfterUpdate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Any committed grid edit marks the form dirty, so closing will ask about saving.
        m_Dirty = True
    End Sub

    Private Sub tdbgGridList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Entering the grid enables Delete, since it may now hold a current row.
        cmdGridAction(1).Enabled = True
    End Sub
End Class
End Namespace
