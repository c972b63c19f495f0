' Compares the field layout of a dBASE III data file with the laboratory field configuration in
' g_LabDataFields and lets the user fix the file before data entry. LoadCompareFieldDefinitions
' must run first: it builds three grids, calls FindFileDifferences to fill the shared index
' arrays, and binds each grid to a DataTable created from a recordset in a temporary session
' Access file. DisplayFieldDifferences then fills the rows, and those rows map one to one to the
' index arrays. A modify button rebuilds the data file through a temporary file, replaces the
' original and reruns the comparison. The action buttons set m_ProceedToDataEntry, which
' RetrieveFormOptions passes back to the caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Namespace CALNEVIO
Friend Class frmCompareFieldDefinitions
	Inherits System.Windows.Forms.Form

    Private Const MODULE_NAME As String = "frmCompareFieldDefinitions"

    Private m_DataFilePath As String
    Private m_DataFileName As String
    Private m_ProceedToDataEntry As Boolean
    ''' <summary>
    ''' Field definitions read from the data file by FindFileDifferences, addressed through the
    ''' positions stored in m_LabMissingDataFileField and in row 0 of m_DifferentFieldLengths.
    ''' </summary>
    Private m_DataFileFields() As DataField
    ''' <summary>
    ''' Positions in g_LabDataFields of lab fields that the data file lacks. Only slots 1 to UBound
    ''' are used, so UBound &gt; 0 means at least one field is missing.
    ''' </summary>
    Private m_DataFileMissingLabField() As Integer
    ''' <summary>
    ''' Positions of data file fields that the lab configuration lacks, with the same 1-based
    ''' convention. cmdModifyFieldList_Click also uses these positions as indices into the structure
    ''' it re-reads from the file, so both must list the fields in the same order.
    ''' </summary>
    Private m_LabMissingDataFileField() As Integer
    ''' <summary>
    ''' Two-row table of length mismatches: row 0 holds the data file field position and row 1 the
    ''' g_LabDataFields position. Columns start at 1, so UBound(..., 2) is the mismatch count, and
    ''' the (0, 0) shape means none until FindFileDifferences fills it.
    ''' </summary>
    Private m_DifferentFieldLengths(0, 0) As Integer
    ''' <summary>
    ''' One flag per grid 0 to 2, set in LoadCompareFieldDefinitions. A flag is True only when that
    ''' category has entries, and it decides whether the grid is filled and its frame shown.
    ''' </summary>
    Private m_DisplayGrid() As Boolean
    ''' <summary>
    ''' Tables bound to the three grids, with the same index as the grid. A table is created only
    ''' for a grid that is displayed.
    ''' </summary>
    Private ReadOnly m_Table(2) As DataTable
    Private ReadOnly m_DGV As New List(Of DataGridView)
    Private ReadOnly m_lbl As New List(Of Label)
    ''' <summary>
    ''' Text of the printed report. PrintFieldDiscrepancies replaces it on each print.
    ''' </summary>
    Private sb As New System.Text.StringBuilder

    ''' <summary>
    ''' Rebuilds the rows of each displayed grid from the shared index arrays. Row N of a grid
    ''' corresponds to slot N of its array, and cmdModifyFieldList_Click depends on that order when
    ''' it reads back the ticked rows. Every row starts ticked.
    ''' </summary>
    Private Sub DisplayFieldDifferences()

        On Error GoTo DisplayFieldDifferences_Error


        Dim rowIndex As Integer
        Dim FieldDefinitions As Collection
        Dim LabFieldDefinitions() As DataField
        FieldDefinitions = New Collection
        ReDim LabFieldDefinitions(0)
        ' Descriptions for data file fields are looked up only when grid 1 has entries.
        ' FieldDefinitions maps a field name to its position in LabFieldDefinitions.
        If UBound(m_LabMissingDataFileField) > 0 Then ReadDataFieldNames(FieldDefinitions, LabFieldDefinitions)
        For LI As Integer = 0 To 2
            If m_DisplayGrid(LI) Then

                m_Table(LI).Rows.Clear()
                Select Case LI
                    Case 0
                        For rowIndex = 1 To UBound(m_DataFileMissingLabField)
                            Dim row As DataRow = m_Table(LI).NewRow
                            ' Grid 0 lists lab fields, so the translated description and name come
                            ' straight from g_LabDataFields.
                            Dim Description As String = ivFieldDictTranslate(g_LabDataFields(m_DataFileMissingLabField(rowIndex)).Description)
                            row("ADDREMOVE") = True
                            row("DESCRIPT") = Description
                            row("FIELDNAME") = g_LabDataFields(m_DataFileMissingLabField(rowIndex)).dbName
                            m_Table(LI).Rows.Add(row)
                        Next rowIndex
                    Case 1
                        For rowIndex = 1 To UBound(m_LabMissingDataFileField)
                            Dim row As DataRow = m_Table(LI).NewRow
                            Dim Description As String
                            Dim tempVal As String
                            row("ADDREMOVE") = True
                            ' The "0" default makes Val return 0 for a name missing from the
                            ' collection, so slot 0 of LabFieldDefinitions is read.
                            tempVal = GetCollectionItem(FieldDefinitions, m_DataFileFields(m_LabMissingDataFileField(rowIndex)).dbName, "0")
                            Description = ivFieldDictTranslate(LabFieldDefinitions(Val(tempVal)).Description)
                            ' When no translated description is found, the raw field name is
                            ' shown, so the column is never left blank.
                            If Description = vbNullString Then
                                Description = m_DataFileFields(m_LabMissingDataFileField(rowIndex)).dbName
                            End If
                            row("DESCRIPT") = Description
                            row("FIELDNAME") = m_DataFileFields(m_LabMissingDataFileField(rowIndex)).dbName
                            m_Table(LI).Rows.Add(row)
                        Next rowIndex
                    Case Is = 2
                        Dim Description As String
                        ' Each column of m_DifferentFieldLengths gives one row that shows both
                        ' lengths. Example: column 1 = (3, 7) shows the length of data file field
                        ' 3 beside that of lab field 7.
                        For rowIndex = 1 To UBound(m_DifferentFieldLengths, 2)
                            Dim row As DataRow = m_Table(LI).NewRow
                            row("MODIFY") = True
                            Description = ivFieldDictTranslate(g_LabDataFields(m_DifferentFieldLengths(1, rowIndex)).Description)
                            row("DESCRIPT") = Description
                            row("FILELENGTH") = m_DataFileFields(m_DifferentFieldLengths(0, rowIndex)).dbLength
                            row("LABLENGTH") = g_LabDataFields(m_DifferentFieldLengths(1, rowIndex)).dbLength
                            m_Table(LI).Rows.Add(row)
                        Next rowIndex
                End Select
                m_DGV(LI).Refresh()
                ' The modify button for a grid is enabled only when that grid has rows.
                cmdModifyFieldList(LI).Enabled = (m_DGV(LI).Rows.Count > 0)
            End If
        Next LI

DisplayFieldDifferences_Resume:

        Exit Sub

DisplayFieldDifferences_Error:

        ' Errors are reported without ending the program, and the grids keep whatever rows were
        ' already added.
        Call errMsg(Err, "DisplayFieldDifferences", MODULE_NAME, False, False)
        GoTo DisplayFieldDifferences_Resume

    End Sub

    ''' <summary>
    ''' Prints the same three lists as fixed-width text. The report is built in sb, written to
    ''' mytemp.txt in DataEntryFileInfo.FilePath, read back through PrintHelper to the printer, and
    ''' the file is deleted in Finally. Each column is padded and cut with VB.Left(s &amp; Space(n),
    ''' n). Example: a 10-character name gets 10 spaces to reach 20, and a 25-character name is cut
    ''' to 20.
    ''' </summary>
    Private Sub PrintFieldDiscrepancies()

        Dim i As Integer
        Dim FieldDefinitions As Collection
        Dim LabFieldDefinitions() As DataField
        Dim sName As String = String.Empty
        Dim sDescription As String = String.Empty
        Dim dbDescription1 As String
        Dim dbDescription2 As Integer
        Dim dbDescription3 As Integer
        Dim DataFileFont As FontInfo
        Try
            ' These calls set g_PrinterAnalysisFont. The pages themselves are drawn with the
            ' Courier New font created below, and its fixed width keeps the padded columns lined
            ' up.
            DefineFont(DataFileFont, "LINEPRINTER", 8, g_LanguageCharacterSet, False, False, False)
            SetPrinterFont(g_PrinterAnalysisFont, DataFileFont)
            FieldDefinitions = New Collection
            ReDim LabFieldDefinitions(0)
            ' Same name-to-description lookup as in DisplayFieldDifferences, needed only for the
            ' second section.
            If UBound(m_LabMissingDataFileField) > 0 Then ReadDataFieldNames(FieldDefinitions, LabFieldDefinitions)
            sb = New System.Text.StringBuilder
            ' Header line: a date and time stamp, then the laboratory name.
            sb.Append(vbTab & vbTab & vbTab & Date.Now.ToString("d-MMM-yyyy   HH:mm"))
            sb.Append(Environment.NewLine)
            sb.Append(ivDictTranslate("Laboratory") & " = " & Laboratory.LaboratoryName)

            ' A section is written only when its array has at least one entry at slot 1 or higher.
            If UBound(m_DataFileMissingLabField) > 0 Then
                sb.Append(Environment.NewLine)
                sb.Append(Environment.NewLine)
                sb.Append(ivDictTranslate("The data file is missing the following fields"))
                sb.Append(Environment.NewLine)
                sb.Append(VB.Left(ivDictTranslate("Field name") & Space(20), 20) & vbTab & ivDictTranslate("Field description"))
                sb.Append(Environment.NewLine)

                For i = 1 To UBound(m_DataFileMissingLabField)
                    sName = g_LabDataFields(m_DataFileMissingLabField(i)).dbName
                    sDescription = ivFieldDictTranslate(g_LabDataFields(m_DataFileMissingLabField(i)).Description)
                    sb.Append(VB.Left(sName & Space(20), 20) & vbTab & VB.Left(sDescription & Space(50), 50))
                    sb.Append(Environment.NewLine)
                Next i

            End If

            If UBound(m_LabMissingDataFileField) > 0 Then
                sb.Append(Environment.NewLine)
                sb.Append(ivDictTranslate("The laboratory configuration is missing the following fields"))
                sb.Append(Environment.NewLine)
                sb.Append(VB.Left(ivDictTranslate("Field name") & Space(20), 20) & vbTab & VB.Left(ivDictTranslate("Field description") & Space(30), 30))
                sb.Append(Environment.NewLine)

                For i = 1 To UBound(m_LabMissingDataFileField)
                    sName = m_DataFileFields(m_LabMissingDataFileField(i)).dbName
                    ' Unknown names fall back to slot 0 of LabFieldDefinitions, and an empty
                    ' description falls back to the field name, as on screen.
                    sDescription = ivFieldDictTranslate(LabFieldDefinitions(Val(GetCollectionItem(FieldDefinitions, m_DataFileFields(m_LabMissingDataFileField(i)).dbName, "0"))).Description)
                    If sDescription = vbNullString Then
                        sDescription = m_DataFileFields(m_LabMissingDataFileField(i)).dbName
                    End If
                    sb.Append(VB.Left(sName & Space(20), 20) & vbTab & VB.Left(sDescription & Space(50), 50))
                    sb.Append(Environment.NewLine)
                Next i

            End If

            If UBound(m_DifferentFieldLengths, 2) > 0 Then
                sb.Append(Environment.NewLine)
                sb.Append(ivDictTranslate("The fields do not have the same length"))
                sb.Append(Environment.NewLine)
                sb.Append(VB.Left(ivDictTranslate("Field name") & Space(20), 20) & vbTab & VB.Left(ivDictTranslate("Field description") & Space(30), 30) & vbTab & VB.Left(ivDictTranslate("Data file") & Space(20), 20) & vbTab & _
                ivDictTranslate("Laboratory"))
                sb.Append(Environment.NewLine)

                For i = 1 To UBound(m_DifferentFieldLengths, 2)
                    sName = g_LabDataFields(m_DifferentFieldLengths(1, i)).dbName
                    dbDescription1 = ivFieldDictTranslate(g_LabDataFields(m_DifferentFieldLengths(1, i)).Description)
                    dbDescription2 = m_DataFileFields(m_DifferentFieldLengths(0, i)).dbLength
                    dbDescription3 = g_LabDataFields(m_DifferentFieldLengths(1, i)).dbLength
                    ' The two lengths follow the name and description columns, each preceded by
                    ' three spaces so the numbers sit under their headers.
                    sb.Append(VB.Left(sName & Space(20), 20) & vbTab & _
                        VB.Left(dbDescription1 & Space(30), 30) & vbTab & _
                        "   " & VB.Left(dbDescription2 & Space(20), 20) & vbTab & "   " & dbDescription3)
                    sb.Append(Environment.NewLine)
                Next i

                sb.Append(Environment.NewLine)
            End If

            ' The report goes through a file so that PrintHelper can read it line by line from a
            ' StreamReader.
            Using outfile As New IO.StreamWriter(DataEntryFileInfo.FilePath & "mytemp.txt")
                outfile.Write(sb.ToString)
            End Using
            Using sr As New IO.StreamReader(DataEntryFileInfo.FilePath & "mytemp.txt")
                Using printFont As New System.Drawing.Font("Courier New", 8)
                    Using pd As New Printing.PrintDocument
                        Dim myPrinter As New PrintHelper(printFont, sr)
                        ' pd.Print raises PrintPage for each page, and the PrintHelper handler
                        ' draws the text read from sr with printFont.
                        AddHandler pd.PrintPage, AddressOf myPrinter.Print_This_Page
                        pd.Print()
                    End Using
                End Using
            End Using

        Catch exc As Exception
            Me.Cursor = Cursors.Arrow
            MessageBox.Show(exc.Message.ToString & Environment.NewLine & _
                            "Source:  " & exc.Source.ToString)
            Call errMsg(Err, "DisplayFieldDifferences", MODULE_NAME, False, False)
        Finally
            ' Runs whether printing succeeded or failed, so the temporary report never stays on
            ' disk.
            If IO.File.Exists(DataEntryFileInfo.FilePath & "mytemp.txt") Then IO.File.Delete(DataEntryFileInfo.FilePath & "mytemp.txt")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the three action buttons. Every branch closes the form, including print; after a
    ''' print, m_ProceedToDataEntry keeps its earlier value.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click

        Dim Index As Integer = cmdAction.GetIndex(eventSender)

        Select Case Index
            Case 0 ' continue with data entry
                m_ProceedToDataEntry = True
            Case 1  ' cancel
                m_ProceedToDataEntry = False
            Case 2  ' print
                Call PrintFieldDiscrepancies()
        End Select
        Me.Close()

    End Sub

    ''' <summary>
    ''' Applies the ticked rows of one grid to the data file: Index 0 adds lab fields, 1 removes
    ''' data file fields, 2 changes field lengths. The new structure is written to a temporary dBASE
    ''' file, every record is copied into it, and the temporary file replaces the original. The
    ''' comparison then reruns, and the grids are refreshed or the form closes.
    ''' </summary>
    Private Sub cmdModifyFieldList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModifyFieldList.Click

        Dim Index As Integer = cmdModifyFieldList.GetIndex(eventSender)
        Dim i As Integer
        Dim FileFields() As DataField = {}
        Dim FieldList() As DataField = {}
        Dim LabDataFields() As DataField = {}
        Dim Message As String = String.Empty
        Dim FileID As Integer
        Dim DataFileDB As DAO.Database = Nothing
        Dim DataFileRecordset() As DAO.Recordset = {Nothing}
        Dim AddedFileDB As DAO.Database = Nothing
        Dim AddedFileRecordset As DAO.Recordset = Nothing
        Dim LastName As String = String.Empty
        Dim FieldCount As Integer
        Dim TempFields() As DataField = {}
        Dim SuccessfulModification As Boolean
        Dim LabFieldPosition As Integer
        Dim TemporaryFileName As String = String.Empty
        Dim FieldAdded() As Boolean = {}
        Dim FieldChanged() As Boolean = {}
        Dim LabFieldLength() As Integer = {}
        Dim RemovedCount As Integer
        Dim FileLab As Boolean

        ' Confirm modification of field list
        On Error GoTo cmdModifyFieldList_Click_Error

        Message = String.Empty
        Select Case Index
            Case 0 ' Add missing field
                Message = ivDictTranslate("Do you want to add the missing fields to the data file?")
            Case 1 ' Remove fields from the data file:
                Message = ivDictTranslate("Do you want to remove the fields from the data file?")
                Message = Message & VB.vbCr & VB.vbCr & ivDictTranslate("Warning") & "   " & ivDictTranslate("You will lose all information saved in the deleted fields.")
            Case 2 'Modify the lengths of the data file
                Message = ivDictTranslate("Do you want to modify the lengths of the fields in the data file?")
                Message = Message & VB.vbCr & VB.vbCr & ivDictTranslate("Warning") & "   " & ivDictTranslate("If you shorten a field, you may lose information saved in those fields.")
        End Select

        ' Two confirmations are required, both with Cancel as the default button. Cancelling at
        ' either step exits before the file is opened, so nothing changes.
        Select Case MsgBox(ivDictTranslate("Warning") & ": #1" & VB.vbCr & VB.vbCr & ivDictTranslate(Message), MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2)
            Case MsgBoxResult.Cancel
                m_ProceedToDataEntry = False
                Exit Sub
            Case MsgBoxResult.Ok
                Select Case MsgBox(ivDictTranslate("Warning") & ": #2" & VB.vbCr & VB.vbCr & ivDictTranslate(Message), MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2)
                    Case MsgBoxResult.Cancel
                        m_ProceedToDataEntry = False
                        Exit Sub
                    Case MsgBoxResult.Ok
                        ' The original file is opened only to read its structure and is closed
                        ' again before the rebuild, which opens it once more as the copy source.
                        If OpenDatabaseFile(DataFileDB, DataFileRecordset(0), 1, m_DataFilePath, m_DataFileName, DataFileFormats.DBASEIII, False) Then
                            ' Get existing field structure in the data file
                            ReDim FileFields(0)
                            Call GetDBaseFileStructure(DataFileRecordset(0), FileFields, FieldCount)
                            DataFileRecordset(0).Close()
                            DataFileDB.Close()
                            ' FieldAdded is sized to the file's field count. Only the remove
                            ' branch sets entries; there they mark fields to skip during the
                            ' record copy. For adds and length changes every entry stays False, so
                            ' every existing field is copied.
                            ReDim FieldAdded(UBound(FileFields))

                            Select Case Index
                                Case 0 ' Add missing fields
                                    ReDim FieldList(UBound(g_LabDataFields))
                                    LabFieldPosition = 0
                                    FileID = 0
                                    ' Row order matches m_DataFileMissingLabField. Example:
                                    ' missing lab fields at positions 4, 9 and 12 with the second
                                    ' row unticked give FieldList(1) = field 4, FieldList(2) =
                                    ' field 12 and FileID = 2.
                                    For Each row As DataRow In m_Table(0).Rows
                                        LabFieldPosition = LabFieldPosition + 1
                                        If CBool(row("ADDREMOVE")) = True Then
                                            FileID = FileID + 1
                                            FieldList(FileID) = g_LabDataFields(m_DataFileMissingLabField(LabFieldPosition))
                                        End If
                                    Next row
                                    ' Trims FieldList to the ticked count. Slot 0 stays unused, as
                                    ' in the other field lists.
                                    ReDim Preserve FieldList(FileID)
                                    ' On a failed merge the code jumps straight to MergeErrExit
                                    ' with SuccessfulModification still False. The original file
                                    ' is kept and the failure message is shown.
                                    If Not MergeFieldDefinitions(FileFields, FieldList, TempFields) Then
                                        SuccessfulModification = False
                                        GoTo MergeErrExit
                                    End If

                                Case 1 ' Remove fields from data file

                                    LabFieldPosition = 0
                                    For Each row As DataRow In m_Table(1).Rows
                                        LabFieldPosition = LabFieldPosition + 1
                                        If CBool(row("ADDREMOVE")) = True Then
                                            ' Row N maps to m_LabMissingDataFileField(N), which
                                            ' gives the position in the file structure to drop.
                                            FieldAdded(m_LabMissingDataFileField(LabFieldPosition)) = True
                                        End If
                                    Next row

                                    ' Determine which fields were not removed (to be added to the temporary recordset)
                                    ReDim TempFields(UBound(FileFields))
                                    ' RemovedCount counts the fields that are kept. Example: with
                                    ' 5 fields and fields 2 and 4 marked, TempFields(1 to 3)
                                    ' becomes fields 1, 3 and 5.
                                    For i = 1 To UBound(FileFields)
                                        If Not FieldAdded(i) Then
                                            RemovedCount = RemovedCount + 1
                                            TempFields(RemovedCount) = FileFields(i)
                                        End If
                                    Next i
                                    ReDim Preserve TempFields(RemovedCount)

                                Case 2 'Modify the lengths of the data file

                                    LabFieldPosition = 0
                                    ReDim FieldChanged(UBound(FileFields))
                                    ReDim LabFieldLength(UBound(FileFields))
                                    For Each row As DataRow In m_Table(2).Rows
                                        LabFieldPosition = LabFieldPosition + 1
                                        If CBool(row("MODIFY")) = True Then
                                            ' Row N maps to column N of m_DifferentFieldLengths:
                                            ' row 0 gives the file field to change, and row 1
                                            ' gives the lab field whose length it takes. Example:
                                            ' column (3, 7) sets file field 3 to the length of lab
                                            ' field 7.
                                            FieldChanged(m_DifferentFieldLengths(0, LabFieldPosition)) = True
                                            LabFieldLength(m_DifferentFieldLengths(0, LabFieldPosition)) = g_LabDataFields(m_DifferentFieldLengths(1, LabFieldPosition)).dbLength
                                        End If
                                    Next row

                                    ' Every field is kept in its place, and only the ticked ones
                                    ' take the lab length.
                                    ReDim TempFields(UBound(FileFields))
                                    For i = 1 To UBound(FileFields)
                                        TempFields(i) = FileFields(i)
                                        If FieldChanged(i) Then
                                            TempFields(i).dbLength = LabFieldLength(i)
                                        End If
                                    Next i
                            End Select

                            ' CREATE A NEW DATABASE WITH THE NEW FIELD STRUCTURE
                            TemporaryFileName = UniqueTempFilename(m_DataFilePath)

                            ' The definition list given to CreateDatabaseFile is the one
                            ' AdjustNumberOfFields produces from TempFields.
                            AdjustNumberOfFields(TempFields, LabDataFields)
                            If Not CreateDatabaseFile(m_DataFilePath, TemporaryFileName, DataFileFormats.DBASEIII, LabDataFields, False) Then
                                Exit Sub
                            End If

                            ' Open the new temporary database and recordset
                            If Not OpenDatabaseFile(AddedFileDB, AddedFileRecordset, 1, m_DataFilePath, TemporaryFileName, DataFileFormats.DBASEIII, False) Then
                                Exit Sub
                            End If

                            ' Open the old database and recordset
                            If OpenDatabaseFile(DataFileDB, DataFileRecordset(0), 1, m_DataFilePath, m_DataFileName, DataFileFormats.DBASEIII, False) Then
                                ' Transfer information from old database and recordset to the new database and recordset
                                With DataFileRecordset(0)
                                    ' Copies record by record, matching fields by name. Fields
                                    ' marked in FieldAdded are skipped. Null values are left
                                    ' unset, as are the newly added fields.
                                    If .RecordCount >= 1 Then
                                        .MoveFirst()
                                        Do While Not .EOF
                                            AddedFileRecordset.AddNew()
                                            FieldCount = .Fields.Count
                                            For i = 1 To FieldCount

                                                LastName = CStr(.Fields(i - 1).Name)
                                                If Not FieldAdded(i) Then
                                                    If Not IsDBNull(.Fields(LastName).Value) Then
                                                        ' Dates are written in their string form. Other
                                                        ' non-text types are copied as they are. Text is cut
                                                        ' to the target field size, so shortening a field
                                                        ' cuts values: "ABCDEFGH" into a size-5 field
                                                        ' becomes "ABCDE".
                                                        If .Fields(LastName).Type = DAO.DataTypeEnum.dbDate Then
                                                            AddedFileRecordset.Fields(LastName).Value = String.Format("{0}", .Fields(LastName).Value)
                                                        ElseIf .Fields(LastName).Type <> DAO.DataTypeEnum.dbText Then
                                                            AddedFileRecordset.Fields(LastName).Value = .Fields(LastName).Value
                                                        Else
                                                            AddedFileRecordset.Fields(LastName).Value = VB.Left(CStr(.Fields(LastName).Value), AddedFileRecordset.Fields(LastName).Size)
                                                        End If
                                                    End If
                                                End If
                                            Next i
                                            AddedFileRecordset.Update(DAO.UpdateCriteriaEnum.dbUpdateRegular, False)
                                            ' The progress label is redrawn only every 100
                                            ' records, to limit screen updates during large
                                            ' copies.
                                            If AddedFileRecordset.RecordCount Mod 100 = 0 Then
                                                Me.lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & AddedFileRecordset.RecordCount
                                                Me.Refresh()
                                            End If
                                            .MoveNext()
                                        Loop
                                    End If
                                    .Close()
                                    DataFileDB.Close()
                                    ' Success is recorded only once the whole copy has finished.
                                    ' The replacement below happens only in that case.
                                    SuccessfulModification = True
                                End With
                            End If
                            Me.lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & AddedFileRecordset.RecordCount
                            Me.Refresh()
                            AddedFileRecordset.Close()
                            AddedFileDB.Close()
                        End If
                End Select
        End Select

MergeErrExit:
        ' COPY TEMPORARY FILE TO THE ACTUAL RESPONSE FILE USED
        If SuccessfulModification Then

            ' The original is deleted and the rebuilt file is renamed to take its place. Both
            ' files are closed by this point.
            System.IO.File.Delete(m_DataFilePath & m_DataFileName)
            System.IO.File.Move(m_DataFilePath & TemporaryFileName, m_DataFilePath & m_DataFileName)
            m_ProceedToDataEntry = True
            Select Case Index
                Case 0
                    MsgBox(ivDictTranslate("The additional fields have been added to the data file."), MsgBoxStyle.Information)
                Case 1
                    MsgBox(ivDictTranslate("The fields have been removed from the data file."), MsgBoxStyle.Information)
                Case 2
                    MsgBox(ivDictTranslate("The field lengths have been modified."), MsgBoxStyle.Information)

            End Select

        Else

            MsgBox(ivDictTranslate("It was not possible to make the changes to the data file."), MsgBoxStyle.Exclamation)
            m_ProceedToDataEntry = False

        End If

        ' Re-reads the rebuilt file into the shared arrays. When FindFileDifferences returns True
        ' the grids are refilled; otherwise the form closes.
        If FindFileDifferences(g_LabDataFields, m_DataFilePath, m_DataFileName, m_DataFileFields, m_DataFileMissingLabField, m_LabMissingDataFileField, m_DifferentFieldLengths, FileLab) Then DisplayFieldDifferences() Else Me.Close()


cmdModifyFieldList_Click_Resume:

        Exit Sub

cmdModifyFieldList_Click_Error:

        Call errMsg(Err, "cmdModifyFieldList", MODULE_NAME, False, False)
        ' Errors go to the cleanup block instead of the normal exit, so any DAO objects still open
        ' are closed.
        Resume cmdModifyFieldList_Click_Cleanup

cmdModifyFieldList_Click_Cleanup:
        ' Cleanup errors are ignored, so a close that fails does not stop the remaining steps.
        On Error Resume Next
        If AddedFileRecordset IsNot Nothing Then AddedFileRecordset.Close()
        If AddedFileDB IsNot Nothing Then AddedFileDB.Close()
        If DataFileRecordset(0) IsNot Nothing Then DataFileRecordset(0).Close()
        If DataFileDB IsNot Nothing Then DataFileDB.Close()
        ' The temporary file is deleted only when a name was generated and the original data file
        ' still exists.
        If TemporaryFileName <> String.Empty AndAlso System.IO.File.Exists(m_DataFilePath & m_DataFileName) Then System.IO.File.Delete(m_DataFilePath & TemporaryFileName)

    End Sub

    ''' <summary>
    ''' Sizes the form to the first frame, which LoadCompareFieldDefinitions widens to fit its grid
    ''' and label.
    ''' </summary>
    Private Sub frmCompareFieldDefinitions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        Me.lblRecordCount.Text = String.Empty
        Me.Width = fraDataFields(0).Width + 40

    End Sub

    ''' <summary>
    ''' Builds the three grids and their labels, computes the differences, creates the grid tables,
    ''' fills them and lays out the visible frames. The Static ReEntrance flag makes a nested call
    ''' return at once, and both the normal and the error paths clear it.
    ''' </summary>
    Public Sub LoadCompareFieldDefinitions(ByRef TheDataFilePath As String, ByRef TheDataFileName As String)

        Static ReEntrance As Boolean
        Dim i As Integer
        Dim FileLab As Boolean
        Dim sKey As String
        Dim FieldCount As Integer
        Dim db As DAO.Database = Nothing
        Dim rs() As DAO.Recordset = {Nothing}
        Dim GridListFields() As DataField = {Nothing}

        ' Prevent re-entrance to this procedure.
        If ReEntrance Then
            Exit Sub
        Else
            ReEntrance = True
        End If

        ' Load fields with incorrect lengths
        On Error GoTo LoadCompareFieldDefinitions_Error

        ' Each grid is 30 percent of the primary screen width. Example: on a 1920-pixel screen a
        ' grid is 576 px wide, and with the 280-px label and 30 px of margin its frame becomes 886
        ' px wide.
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        For i = 0 To 2
            Dim dg As New DataGridView
            Dim l As New Label
            m_DGV.Add(dg)
            m_lbl.Add(l)
            dg.Visible = True
            l.Visible = True
            Dim f As GroupBox = fraDataFields(CShort(i))

            m_DGV(i).Parent = fraDataFields(CShort(i))
            m_lbl(i).Parent = fraDataFields(CShort(i))
            m_lbl(i).Top = 12
            m_lbl(i).Left = 8
            m_lbl(i).Width = 280
            m_lbl(i).Height = 40
            Select Case i
                Case 0 : m_lbl(i).Text = "The data file is missing the following fields."
                Case 1 : m_lbl(i).Text = "The laboratory configuration is missing the following fields."
                Case Else : m_lbl(i).Text = "The fields do not have the same length."
            End Select
            If CBool(m_DGV(i).Width <> screenWidth * 0.3) Then m_DGV(i).Width = CInt(screenWidth * 0.3)
            If CBool(m_DGV(i).Height <> f.Height - 20) Then m_DGV(i).Height = f.Height - 20

            m_DGV(i).Top = m_lbl(i).Top
            ' The grid sits 5 px to the right of its label and lines up with the label's top.
            m_DGV(i).Left = m_lbl(i).Right + 5

            fraDataFields(CShort(i)).Width = m_DGV(i).Width + m_lbl(i).Width + 30

            m_DGV(i).AllowUserToAddRows = False
            m_DGV(i).BringToFront()
            f = Nothing
        Next i

        m_DataFilePath = TheDataFilePath
        m_DataFileName = TheDataFileName

        ' Fills m_DataFileFields and the three index arrays that every other method reads. The
        ' return value is not used here.
        Call FindFileDifferences(g_LabDataFields, m_DataFilePath, m_DataFileName, m_DataFileFields, m_DataFileMissingLabField, m_LabMissingDataFileField, m_DifferentFieldLengths, FileLab)
        ' Creates the session Access file that holds the grid recordsets. The Cleanup handler
        ' deletes it when the form closes.
        CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False)

        ' Provide Access to the GridList tables
        ReDim rs(2)

        ReDim m_DisplayGrid(2)

        For i = 0 To 2

            m_DisplayGrid(i) = False
            Select Case i
                Case 0
                    ' A grid is shown only when its array has entries beyond slot 0. For the
                    ' length grid that is the second dimension.
                    If UBound(m_DataFileMissingLabField) > 0 Then m_DisplayGrid(i) = True
                Case 1
                    If UBound(m_LabMissingDataFileField) > 0 Then m_DisplayGrid(i) = True
                Case 2
                    If UBound(m_DifferentFieldLengths, 2) > 0 Then m_DisplayGrid(i) = True
            End Select

            If m_DisplayGrid(i) Then

                ' Each grid gets its own recordset key, "GridList" followed by the grid index.
                sKey = "GridList" & CStr(i)
                Select Case i
                    Case 0, 1
                        ' Column definitions start at slot 1. Their order sets the column order
                        ' and header text. DisplayFieldDifferences writes the columns in upper
                        ' case, which DataTable name lookup accepts because it falls back to
                        ' case-insensitive matching.
                        ReDim GridListFields(3)
                        For FieldCount = 1 To UBound(GridListFields)
                            With GridListFields(FieldCount)
                                Select Case FieldCount
                                    Case 1
                                        .dbName = "AddRemove"
                                        .dbLength = 1
                                        .dbType = FieldTypes.Boolean_
                                        If i = 0 Then .Description = ivDictTranslate("Add") Else .Description = ivDictTranslate("Remove")
                                    Case 2
                                        .dbName = "Descript"
                                        .dbLength = 60
                                        .dbType = FieldTypes.Text
                                        .Description = ivDictTranslate("Description")
                                    Case 3
                                        .dbName = "FieldName"
                                        .dbLength = 10
                                        .dbType = FieldTypes.Text
                                        .Description = "Field name"
                                End Select
                            End With
                        Next FieldCount
                    Case 2
                        ' The length grid has four columns: a modify tick, the description and the
                        ' two lengths.
                        ReDim GridListFields(4)
                        For FieldCount = 1 To UBound(GridListFields)
                            With GridListFields(FieldCount)
                                Select Case FieldCount
                                    Case 1
                                        .dbName = "Modify"
                                        .dbLength = 1
                                        .Description = ivDictTranslate("Modify")
                                        .dbType = FieldTypes.Boolean_
                                    Case 2 : .dbName = "Descript"
                                        .dbLength = 30
                                        .Description = ivDictTranslate("Description")
                                        .dbType = FieldTypes.Text
                                    Case 3 : .dbName = "FileLength"
                                        .dbLength = 3
                                        .Description = ivDictTranslate("Data file")
                                        .dbType = FieldTypes.Text
                                    Case 4 : .dbName = "LabLength"
                                        .dbLength = 3
                                        .Description = ivDictTranslate("Laboratory")
                                        .dbType = FieldTypes.Text
                                End Select
                            End With
                        Next FieldCount
                End Select
                ' Creates the recordset for this grid in db using these column definitions.
                CreateGridRecordset(db, rs(i), sKey, GridListFields)

                m_Table(i) = New DataTable
                ' The grid is bound to the DataTable, and the DAO recordset is closed once the
                ' table has been built from it.
                m_Table(i) = ConvertDAORStoDataTable(rs(i))
                m_DGV(i).DataSource = m_Table(i)

                rs(i).Close()

                Select Case i
                    Case 0, 1
                        For FieldCount = 0 To m_Table(i).Columns.Count - 1
                            With m_DGV(i).Columns(FieldCount)
                                ' Grid columns count from 0 and the definitions from 1, hence the
                                ' offset.
                                .HeaderText = GridListFields(FieldCount + 1).Description
                                Select Case FieldCount
                                    Case 0
                                        ' The tick column takes 20 percent of the grid width, and
                                        ' the other columns share the rest. Example: in a 576-px
                                        ' grid, column 0 is 115 px and each of the other two is
                                        ' CInt(461 / 2) = 230 px.
                                        .Width = CInt(m_DGV(i).Width * 0.2)
                                        .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .Width = CInt((m_DGV(i).Width - m_DGV(i).Columns(0).Width) / 2)
                                        .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                                .HeaderCell.Style.WrapMode = DataGridViewTriState.True
                            End With
                        Next FieldCount
                    Case 2
                        For FieldCount = 0 To m_Table(i).Columns.Count - 1
                            With m_DGV(i).Columns(FieldCount)
                                .HeaderText = GridListFields(FieldCount + 1).Description
                                Select Case FieldCount
                                    Case 0
                                        .Width = CInt(m_DGV(i).Width * 0.2)
                                        .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case 1
                                        .Width = CInt((m_DGV(i).Width - m_DGV(i).Columns(0).Width) / 2)
                                        .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    Case Else
                                        ' In the length grid the two length columns each take a
                                        ' third of what remains. Example: with 461 px remaining,
                                        ' each is CInt(153.67) = 154 px.
                                        .Width = CInt((m_DGV(i).Width - m_DGV(i).Columns(0).Width) / 3)
                                        .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                                .HeaderCell.Style.WrapMode = DataGridViewTriState.True
                            End With
                        Next FieldCount
                End Select

            End If
        Next i
        db.Close()

        'fill the data into the grids and resize.
        DisplayFieldDifferences()

        Dim yPos As Integer = 0
        ' Stacks the visible frames from the top of frame 0 downward, 110 twips apart, working in
        ' twips and converting back to pixels. Example at 15 twips per pixel: a frame at 10 px
        ' with a height of 200 px gives yPos = 150 + 3000 + 110 = 3260 twips, about 217 px, for
        ' the next frame.
        For i = 0 To 2
            If m_DisplayGrid(i) Then
                With fraDataFields(CShort(i))
                    If yPos = 0 Then
                        .Top = fraDataFields(0).Top
                    Else
                        .Top = CInt(VB6.TwipsToPixelsY(yPos))
                    End If
                    yPos = CInt(VB6.PixelsToTwipsY(.Top) + VB6.PixelsToTwipsY(.Height) + 110)

                    fraDataFields(CShort(i)).Visible = m_DisplayGrid(i)
                End With
            Else
                fraDataFields(CShort(i)).Visible = False
            End If
        Next i

        ' The record count label goes below the last visible frame, and the form height leaves 500
        ' twips beneath it.
        lblRecordCount.Top = CInt(VB6.TwipsToPixelsY(yPos))
        Me.Height = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblRecordCount.Top) + VB6.PixelsToTwipsY(lblRecordCount.Height + 10) + 500))

        For i = 0 To 2
            ' Right-aligns each action button with the right edge of frame 0.
            cmdAction(CShort(i)).Left = fraDataFields(0).Right - cmdAction(CShort(i)).Width
        Next i

        ' Leaving the form without a choice means no data entry, until a button or a successful
        ' modification sets the flag.
        m_ProceedToDataEntry = False

LoadCompareFieldDefinitions_Resume:

        ReEntrance = False
        Exit Sub

LoadCompareFieldDefinitions_Error:

        Call errMsg(Err, "LoadCompareFieldDefinitions", MODULE_NAME, False, False)
        Resume LoadCompareFieldDefinitions_Resume

    End Sub

    ''' <summary>
    ''' Returns through the ByRef argument whether the user chose to go on to data entry.
    ''' </summary>
    Public Sub RetrieveFormOptions(ByRef ProceedToDataEntry As Boolean)

        ProceedToDataEntry = m_ProceedToDataEntry

    End Sub

    ''' <summary>
    ''' Deletes the session Access file created in LoadCompareFieldDefinitions, if it exists.
    ''' </summary>
    Private Sub Cleanup(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        'remove the temporary file
        If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, False, False) Then Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
    End Sub
End Class
End Namespace
