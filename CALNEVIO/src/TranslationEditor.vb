' Edits one translation list by copying a tab-delimited text file into a temporary DAO database
' and showing it in a DataGridView. The caller passes the list kind and the alternate-language
' column to LoadFormLanguageTranslate before the form loads. Load then picks the file for that
' kind and creates a table named Translation in a fresh temporary Access file. It stores one
' record for each line after the header and binds a query over that table to the grid through
' LoadMessagesToGrid. Resize re-lays out the grid, Exit may ask to save, and Closing releases the
' database and deletes the temporary file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports ADODB
Imports System.Windows.Forms.DataVisualization.Charting

Namespace CALNEVIO
''' <summary>
''' Form whose state (list kind, alternate-language column, open database and recordset) is shared
''' by Load, the grid helpers and Closing, so they must run in that order.
''' </summary>
Friend Class TranslationEditor
    Inherits System.Windows.Forms.Form

#Region "Constants"
    ''' <summary>
    ''' Module label passed to errMsg by every error handler, together with the failing procedure's
    ''' name.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmLanguageTranslate"
#End Region

#Region "Variables"
    Private m_TranslationFile As String
    Private m_TranslationPath As String
    ''' <summary>
    ''' List kind: 1 means the SPCLISTE.TXT code list with four fields per record, and 0 or 2 to 6
    ''' mean two-column message files chosen in Load.
    ''' </summary>
    Private locTranslationList As Integer
    ''' <summary>
    ''' Alternate-language position used to index the parsed line: column locAlternateLanguage + 1
    ''' for two-column kinds, and columns locAlternateLanguage * 2 and * 2 + 1 for kind 1.
    ''' </summary>
    Private locAlternateLanguage As Integer
    ''' <summary>
    ''' Temporary database and its dynaset over the Translation table; both are opened in Load and
    ''' closed in Cleanup.
    ''' </summary>
    Private dbLanguage As DAO.Database
    Private rstLanguage As DAO.Recordset
    Private EditingGrid As Boolean
    ''' <summary>
    ''' Set in Load to True only for kind 1.
    ''' </summary>
    Private ProtectSecondColumn As Boolean
    ''' <summary>
    ''' Checked by Exit to decide whether to offer a save, and reset to False at the end of a save.
    ''' </summary>
    Private ChangedFlag As Boolean
    Private ReadOnly myDAODBEngine_definst As DAO.DBEngine = New DAO.DBEngine
    ''' <summary>
    ''' Grid data source; LoadMessagesToGrid replaces it on every reload.
    ''' </summary>
    Private m_Table As DataTable = New DataTable
#End Region

    ''' <summary>
    ''' Must run before the form's Load event, because Load reads both stored values. The ByRef
    ''' arguments are only read here.
    ''' </summary>
    Public Sub LoadFormLanguageTranslate(ByRef TranslationList As Integer, ByRef AlternateLanguage As Integer)

        ' Static flag that lives across calls, so a nested call made while one is running returns
        ' at once instead of overwriting the stored values.
        Static Entering As Boolean

        If Entering Then Exit Sub
        Entering = True

        On Error GoTo ErrorHandler

        locTranslationList = TranslationList
        locAlternateLanguage = AlternateLanguage

ExitProc:
        Entering = False
        Exit Sub

ErrorHandler:
        errMsg(Err, "LoadFormLanguageTranslate", MODULE_NAME, False, False)
        Resume ExitProc

    End Sub

    ''' <summary>
    ''' Closing handler. It also runs after mnuExit_Click calls Me.Close, so the database is
    ''' released and its file removed however the form is closed.
    ''' </summary>
    Private Sub Cleanup(ByVal s As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closing

        'Close recordset and free memory. Both stay Nothing when the temporary database could not be created.
        If rstLanguage IsNot Nothing Then rstLanguage.Close()

        'Close database and free memory.
        If dbLanguage IsNot Nothing Then dbLanguage.Close()

        ' The temporary file is deleted only after the database is closed above, because the open
        ' handle would otherwise keep the file in use.
        If FileExists(Globals.TemporaryFilesPath, g_TempFileTranslationDictionarySession, True, False) Then File.Delete(Globals.TemporaryFilesPath & g_TempFileTranslationDictionarySession)
    End Sub

    ''' <summary>
    ''' Lays the grid out against the form size and the list kind. Resize calls it only once the
    ''' grid has columns, and LoadMessagesToGrid calls it after each rebind.
    ''' </summary>
    Private Sub ReadjustGrid()

        Dim i As Integer

        On Error GoTo ErrorHandler

        With DataGridView1
            .Visible = True
            .Height = Me.Height - 140
            .Width = Me.Width - 30
            .Top = Me.Top + 85
            .Left = Me.Left + 12
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True

            ' Kind 0 wraps long message text and stretches the instruction labels to the grid
            ' width. Every other kind hides them and moves the grid to the top.
            If locTranslationList = 0 Then
                .DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True
                lblMessage_1.Width = .Width
                lblMessage_2.Width = .Width
                fraInstructions.Width = .Width
            Else
                lblMessage_1.Visible = False
                lblMessage_2.Visible = False
                fraInstructions.Visible = False
                .Top = 0
            End If

            ' The first column holds the source text or code, so it is always read-only and
            ' greyed.
            .Columns(0).ReadOnly = True
            .Columns(0).DefaultCellStyle.BackColor = Drawing.Color.LightGray

            ' Kind 1 shows its columns as code/text pairs. With a 1200-pixel form and four
            ' columns, columns 0 and 2 get 300 pixels and are centred, while columns 1 and 3 get
            ' 400. Integer division leaves an odd last column at its default width.
            If locTranslationList = 1 Then
                For i = 0 To .Columns.Count \ 2 - 1
                    .Columns(i * 2).Width = Me.Width / 4
                    .Columns(i * 2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(i * 2 + 1).Width = Me.Width / 3
                Next i
            Else
                ' Two-column kinds give each column half the form width.
                For i = 0 To .Columns.Count - 1
                    .Columns(i).Width = Me.Width / 2
                Next i
            End If

        End With

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "ReadjustGrid", MODULE_NAME, False, False)
        Resume ExitProc
        Resume

    End Sub

    ''' <summary>
    ''' Offered by mnuSave and by the Exit prompt; it reports the feature as pending.
    ''' </summary>
    Private Sub SaveLanguageDictionary()

        Dim lngTranslationFile As Integer
        Dim strOriginalString As String
        Dim lngFieldCount As Integer
        Dim I As Integer
        Dim lngWriteFile As Integer
        Dim strHeader As String
        Dim arrLine(0) As Object

        On Error GoTo ErrorHandler

        MessageBox.Show("                 TBD")

        Exit Sub

        lngTranslationFile = FreeFile

        FileOpen(lngTranslationFile, m_TranslationPath & m_TranslationFile, OpenMode.Input)

        'Parse header information.
        strHeader = LineInput(lngTranslationFile)

        lngWriteFile = FreeFile

        FileOpen(lngWriteFile, Globals.TemporaryFilesPath & g_TempFileTranslationsSession, OpenMode.Output)

        PrintLine(lngWriteFile, strHeader)

        With rstLanguage
            If .RecordCount > 0 Then

                .MoveFirst()

                Do While Not .EOF

                    'Parse original line.
                    strOriginalString = LineInput(lngTranslationFile)

                    ParseDelimitedLine(strOriginalString, vbTab, False, lngFieldCount, arrLine, 0, True)

                    Select Case locTranslationList
                        Case 0, 2, 3, 4, 5, 6
                            For I = 1 To lngFieldCount
                                Select Case I
                                    ' The replaced column is the same one Load read the
                                    ' translation from, so the write mirrors the read column for
                                    ' column.
                                    Case locAlternateLanguage + 1
                                        Print(lngWriteFile, String.Format("{0}", .Fields(1).Value))
                                    Case Else
                                        Print(lngWriteFile, arrLine(I))
                                End Select
                                If I <> lngFieldCount Then
                                    Print(lngWriteFile, vbTab)
                                Else
                                    PrintLine(lngWriteFile)
                                End If
                            Next I
                        Case 1
                            For I = 1 To lngFieldCount
                                Select Case I
                                    ' For kind 1 the alternate pair sits at columns 2n and 2n + 1,
                                    ' matching how Load filled Fields(2) and Fields(3).
                                    Case locAlternateLanguage * 2
                                        Print(lngWriteFile, Strings.Left(String.Format("{0}", .Fields(2).Value), .Fields(2).Size))
                                    Case locAlternateLanguage * 2 + 1
                                        Print(lngWriteFile, Strings.Left(String.Format("{0}", .Fields(3).Value), .Fields(3).Size))
                                    Case Else
                                        Print(lngWriteFile, arrLine(I))
                                End Select
                                If I <> lngFieldCount Then
                                    Print(lngWriteFile, vbTab)
                                Else
                                    PrintLine(lngWriteFile)
                                End If
                            Next I
                    End Select

                    .MoveNext()
                Loop

                FileClose(lngTranslationFile)
                FileClose(lngWriteFile)

            End If
        End With

        Kill(m_TranslationPath & m_TranslationFile)

        Rename(Globals.TemporaryFilesPath & g_TempFileTranslationsSession, m_TranslationPath & m_TranslationFile)

        Refresh()

        SetGlobalVariablesWithLanguage()

        ChangedFlag = False

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "SaveLanguageDictionary", MODULE_NAME, False, False)

        ' Kind 1 is excluded here.
        If locTranslationList <> 1 Then
            FileClose(lngTranslationFile)
            FileClose(lngWriteFile)
        End If

        Resume ExitProc
        Resume

    End Sub

    ''' <summary>
    ''' Builds the session data. It picks the source file, creates an empty Access file, and defines
    ''' the Translation table for the list kind. It then adds one record for each data line and
    ''' shows the full list in the grid.
    ''' </summary>
    Private Sub Translat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lngTranslationFile As Integer
        Dim strOriginalString As String = String.Empty
        Dim strBufferString As String = String.Empty
        Dim strTranslatedString As String = String.Empty
        Dim lngFieldCount As Integer
        Dim dbsLanguage As DAO.Database
        Dim tblLanguage As DAO.TableDef
        Dim fldLanguage As DAO.Field
        Dim idxTranslation As Integer
        Dim English_Long As String = String.Empty
        Dim Language_Long As String = String.Empty
        Dim English_Short As String = String.Empty
        Dim Language_Short As String = String.Empty
        Dim arrString() As String

        On Error GoTo ErrorHandler

        ' Kinds 0 and 2 to 6 map to a fixed file name under the language path. Kind 1 always uses
        ' SPCLISTE.TXT under the code path.
        If locTranslationList <> 1 Then

            Select Case locTranslationList
                Case 0 : m_TranslationFile = "langmess.txt"
                Case 1
                Case 2 : m_TranslationFile = "langabx.txt"
                Case 3 : m_TranslationFile = "langdata.txt"
                Case 4 : m_TranslationFile = "langcoun.txt"
                Case 5 : m_TranslationFile = "langorg.txt"
                Case 6 : m_TranslationFile = "langexp.txt"
            End Select

            m_TranslationPath = CALNEVIO_Main.FindFilePath(s_applicationLanguagePath, m_TranslationFile)

            'No need to check if file exists or not because the user has already been asked
            'if they want to create a new file or cancel.

            ProtectSecondColumn = False

        Else
            m_TranslationPath = CALNEVIO_Main.FindFilePath(s_applicationCodePath, "SPCLISTE.TXT")
            m_TranslationFile = "SPCLISTE.TXT"
            ProtectSecondColumn = True
        End If

        ' If the temporary file cannot be created, rstLanguage stays Nothing. The first AddNew
        ' then raises an error, which the handler reports before the form is left empty.
        If CreateAccessFile(Globals.TemporaryFilesPath, g_TempFileTranslationDictionarySession, False) Then

            'Open database.
            dbLanguage = myDAODBEngine_definst.OpenDatabase(Globals.TemporaryFilesPath & g_TempFileTranslationDictionarySession)

            'Create table.
            tblLanguage = dbLanguage.CreateTableDef("Translation")

            'Create appropriate fields.
            With tblLanguage
                Select Case locTranslationList
                    ' Two-column kinds store English and translation text up to 255 characters
                    ' each.
                    Case 0, 2, 3, 4, 5, 6
                        fldLanguage = .CreateField("English", DAO.DataTypeEnum.dbText, 255)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                        fldLanguage = .CreateField("Translation", DAO.DataTypeEnum.dbText, 255)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                    ' Kind 1 stores two short codes and two 40-character texts, in the order Code
                    ' 1, English, Code 2, Translation.
                    Case 1
                        fldLanguage = .CreateField("Code 1", DAO.DataTypeEnum.dbText, 2)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                        fldLanguage = .CreateField("English", DAO.DataTypeEnum.dbText, 40)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                        fldLanguage = .CreateField("Code 2", DAO.DataTypeEnum.dbText, 2)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                        fldLanguage = .CreateField("Translation", DAO.DataTypeEnum.dbText, 40)
                        fldLanguage.AllowZeroLength = True
                        .Fields.Append(fldLanguage)
                End Select
            End With

            'Append Table to databases
            dbLanguage.TableDefs.Append(tblLanguage)

            'Open recordset
            rstLanguage = dbLanguage.OpenRecordset("Translation", DAO.RecordsetTypeEnum.dbOpenDynaset)

        End If

        'Start reading translation file.
        ReDim arrString(-1)

        lngTranslationFile = FreeFile

        ' The first line is a header and is read only to skip it. Every later line becomes exactly
        ' one record, including blank ones.
        FileOpen(lngTranslationFile, m_TranslationPath & m_TranslationFile, OpenMode.Input)

        'Parse header information.
        strBufferString = LineInput(lngTranslationFile)

        With rstLanguage

            Do While Not EOF(lngTranslationFile)

                'Parse original line.
                strOriginalString = LineInput(lngTranslationFile)

                ' The field count is reset before each parse, and parsed fields are read from
                ' index 1, so index 0 is never used.
                lngFieldCount = 0
                ParseDelimitedLine(strOriginalString, vbTab, False, lngFieldCount, arrString, 0, True)

                'Prepare record.
                .AddNew()

                Select Case locTranslationList
                    Case 0, 2, 3, 4, 5, 6
                        ' Values are cut to the field sizes defined above so that Update does not
                        ' fail on long text.
                        strTranslatedString = Strings.Left(arrString(1), 255)
                        If Strings.Right(Language_Long, 1) = Strings.Chr(133) Then Language_Long = Strings.Left(Language_Long, Len(Language_Long) - 1) & "..." '133 = Ellipsis character

                        ' With locAlternateLanguage = 2, the translation comes from parsed field
                        ' 3, the column after the English text in field 1.
                        Language_Long = Strings.Left(arrString(locAlternateLanguage + 1), 255)

                        ' Only kind 2 falls back to the English text when the translation column
                        ' is empty.
                        If locTranslationList = 2 And Language_Long = String.Empty Then
                            Language_Long = strTranslatedString
                        End If
                        .Fields(0).Value = strTranslatedString
                        .Fields(1).Value = Language_Long
                    Case 1
                        ' With locAlternateLanguage = 2, Code 1 and English come from fields 2 and
                        ' 3, and the alternate code and text come from fields 4 and 5.
                        strTranslatedString = Strings.Left(arrString(2), 3)
                        Language_Long = Strings.Left(arrString(3), 40) '40 = Size of Field.
                        Language_Short = Strings.Left(arrString(locAlternateLanguage * 2), 3)
                        English_Long = Strings.Left(arrString(locAlternateLanguage * 2 + 1), 40)
                        .Fields(0).Value = strTranslatedString
                        .Fields(1).Value = Language_Long
                        .Fields(2).Value = Language_Short
                        .Fields(3).Value = English_Long
                End Select

                'Write record.
                .Update()
            Loop
        End With

        FileClose(lngTranslationFile)

        ' The grid starts on the full list (index 0), and the first menu entry is ticked to match.
        mnuShowMessages_1.Checked = True
        idxTranslation = 0

        LoadMessagesToGrid(idxTranslation)

        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "Form_Load", MODULE_NAME, False, False)

        Resume ExitProc
        Resume

    End Sub

    Private Sub Translat2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The designer sizes the form before the grid has its columns (Load gives them).
        If DataGridView1.Columns.Count > 0 Then ReadjustGrid()

    End Sub

    ''' <summary>
    ''' Index 0 selects every record. Index 1 selects only untranslated records, where either
    ''' alternate field is empty for kind 1, or the Translation field is empty otherwise.
    ''' </summary>
    Private Sub LoadMessagesToGrid(ByRef Index As Integer)

        Dim SQLString As String = String.Empty
        Dim qdf As DAO.QueryDef = Nothing
        Dim rst As DAO.Recordset = Nothing

        On Error GoTo ErrorHandler

        'Setup SQL string based on List command in Display menu.

        Select Case Index
            Case 0
                SQLString = "SELECT * FROM " & rstLanguage.Name
            Case 1
                If locTranslationList = 1 Then
                    SQLString = "SELECT * FROM " & rstLanguage.Name & " WHERE [" & rstLanguage.Fields(2).Name & "] = '' OR [" & rstLanguage.Fields(3).Name & "] = ''"
                Else
                    SQLString = "SELECT * FROM " & rstLanguage.Name & " WHERE [" & rstLanguage.Fields(1).Name & "] = ''"
                End If
        End Select

        'Create and open recordset.
        qdf = dbLanguage.CreateQueryDef("SelectRecords", SQLString)
        rst = dbLanguage.OpenRecordset("SelectRecords", DAO.RecordsetTypeEnum.dbOpenDynaset)

        With rst
            ' Moving to the last record and back makes RecordCount the full total before
            ' conversion. On an empty result both moves are skipped, because they would fail
            ' there.
            If Not .RecordCount = 0 Then
                .MoveLast()
                .MoveFirst()
            End If
        End With
        ' The previous DataTable is dropped and the grid is rebound to a new copy, so grid edits
        ' are not written back to the DAO table.
        m_Table = Nothing
        m_Table = ConvertDAORStoDataTable(rst)
        DataGridView1.DataSource = m_Table
        ReadjustGrid()
        dbLanguage.QueryDefs.Delete("SelectRecords")
ExitProc:
        ' Lets the rebound grid paint before control returns, on both the normal and the error
        ' path.
        System.Windows.Forms.Application.DoEvents()

        Exit Sub

ErrorHandler:
        errMsg(Err, "LoadMessagesToGrid", MODULE_NAME, False, False)
        Resume ExitProc
        Resume

    End Sub

    ''' <summary>
    ''' The two list menu entries are mutually exclusive checks, and each click sets one and clears
    ''' the other.
    ''' </summary>
    Private Sub mnuShowMessages_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowMessages_1.Click
        mnuShowMessages_1.Checked = True
        mnuShowMessages_2.Checked = False
    End Sub

    Private Sub mnuShowMessages_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowMessages_2.Click
        mnuShowMessages_1.Checked = False
        mnuShowMessages_2.Checked = True
    End Sub

    Private Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        SaveLanguageDictionary()
    End Sub

    Private Sub mnuPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaste.Click

        On Error GoTo ErrorHandler

        MessageBox.Show("                 TBD")

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuPaste_Click", MODULE_NAME, False, False)
        Resume ExitProc

    End Sub

    Private Sub mnuFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFind.Click

        On Error GoTo ErrorHandler

        MessageBox.Show("                 TBD")

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuFind_Click", MODULE_NAME, False, False)
        Resume ExitProc

    End Sub

    Private Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click

        ' The save prompt appears only when ChangedFlag is set. A No answer, or any other result,
        ' closes without saving.
        If ChangedFlag Then
            Select Case querySave(Me.Text)
                Case DialogResult.Yes
                    SaveLanguageDictionary()
                Case DialogResult.No
            End Select
        End If

        ' Closing the form fires Cleanup, which releases the temporary database.
        Me.Close()

    End Sub

    Private Sub mnuCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopy.Click

        On Error GoTo ErrorHandler

        MessageBox.Show("                 TBD")

ExitProc:
        Exit Sub

ErrorHandler:
        errMsg(Err, "mnuCopy_Click", MODULE_NAME, False, False)
        Resume ExitProc

    End Sub


End Class
End Namespace
