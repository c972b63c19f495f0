Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Namespace CALNEVIO
''' <summary>
''' Shows the field list of a dBase III data file in a grid, and can copy its records into a new
''' file.
''' </summary>
Friend Class frmDataFileEditStructure
	Inherits System.Windows.Forms.Form

    Private Const MODULE_NAME As String = "frmDataFileEditStructure"

    'File to modify
    Private m_DataFilePath As String
    Private m_DataFileName As String

    'Recordset to perform changes in the form grid (records are read ONLY to create the m_Table datatable, that will contain all changes to the structure applied by the user)
    Private m_rstGridList As DAO.Recordset
    Private m_DataFieldsOriginal() As DataField

    'Names of the fields as retrieved from __StructExt.stdb -> TableField (names of the fields field)
    Private m_TableFieldNames() As String

    Private m_EditTableMode As Boolean
    Private m_EditingFieldName As Boolean
    Private m_FieldColumnCurrentValue As String
    Private m_IfChangeLength As Boolean
    Private m_IfDeleteField As Boolean

    'This DaTaTable will hold all changes to the structure made by the user
    Private m_Table As New DataTable

    'Temporery database for cretion of charts and grids
    Private dbConfigTempFile As DAO.Database = Nothing

    ''' <summary>
    ''' Reads the structure of the given file and fills the grid from a temporary Access recordset.
    ''' Errors are reported through errMsg and end the load.
    ''' </summary>
    Public Sub LoadDataFileEditStructure(ByRef TheFilePath As String, ByRef TheFileName As String)

        Dim NumFields As Integer
        Dim i As Integer
        Dim dbTemp As DAO.Database = Nothing
        Dim rstTemp As DAO.Recordset = Nothing
        Dim ColFieldNamesNew As New Collection
        Dim FieldNameInfoNew() As DataField = {}
        Dim CaptionAux As String = String.Empty

        ' Static flag that blocks a second call while a load is still running; it is cleared only
        ' at ExitSub, which the error handler also reaches.
        Static EnterFlag As Boolean
        If EnterFlag Then Exit Sub
        EnterFlag = True

        On Error GoTo ErrHand

        m_DataFilePath = TheFilePath
        m_DataFileName = TheFileName

        '----------------
        'Resize the form
        '----------------

        Me.Width = Screen.PrimaryScreen.Bounds.Width * 0.7
        ' The form is sized from the primary screen; a 1920x1080 screen gives about 1344x540.
        Me.Height = Screen.PrimaryScreen.Bounds.Height * 0.5

        Frame1.Width = Me.Width - 30
        Frame1.Height = Me.Height - 115
        Frame1.Left = 6
        cmdAction(1).Top = Frame1.Bottom + 10
        ' The two bottom buttons are placed from the form's centre, with Cancel following 20
        ' pixels to the right.
        cmdAction(1).Left = me.width / 2 - 215

        cmdAction(2).Top = cmdAction(1).Top
        cmdAction(2).Left = cmdAction(1).Right + 20

        ' The buttons share Frame1 with the grid, so they are brought to the front to stay visible
        ' after the grid is resized.
        cmdAction(0).BringToFront()
        ' Move down starts at the horizontal centre of the Save as button, and Move up is placed
        ' one button width plus 10 to its left.
        cmdMoveUpDown(1).Left = cmdAction(1).Left + cmdAction(1).Width / 2
        cmdMoveUpDown(0).Left = cmdMoveUpDown(1).Left - (cmdMoveUpDown(1).Width + 10)

        cmdAction(0).Left = cmdMoveUpDown(1).Right + 10

        cmdMoveUpDown(0).BringToFront()
        cmdMoveUpDown(1).BringToFront()

        cmdAction(0).Enabled = False
        cmdMoveUpDown(0).Enabled = False
        cmdMoveUpDown(1).Enabled = False

        '---

        'Read the file structure
        If (Not OpenDatabaseFile(dbTemp, rstTemp, 1, m_DataFilePath, m_DataFileName, DataFileFormats.DBASEIII, False)) = True Then GoTo ExitSub
        GetDBaseFileStructure(rstTemp, m_DataFieldsOriginal, NumFields)
        rstTemp.Close()
        dbTemp.Close()
        rstTemp = Nothing
        dbTemp = Nothing

        'Get field names (retrieve from __StructExt.stdb)
        If UBound(m_DataFieldsOriginal) > 0 Then
            ' Only read when the file has at least one field; m_DataFieldsOriginal is used from
            ' index 1.
            ReadDataFieldNames(ColFieldNamesNew, FieldNameInfoNew)
        End If

        '-----------------------------------
        'Create data file grid recordset
        '-----------------------------------

        Dim TableInfo(6) As DataField

        'WARNING!!
        'Don't change the order of the fields in the data file grid recordset definition, because it is used in the code!!!

        For i = 1 To UBound(TableInfo)

            With TableInfo(i)

                'In the form Masks, for each field is associated a cell-combo where the item-data of each item indicates the corresponding field grid subform index.
                'Therefore if you change the following order modify also item-data for the cell-combos
                Select Case i

                    Case 1
                        .dbName = "FIELDNUM"
                        .dbType = FieldTypes.Numeric
                        .dbLength = 3
                        .Description = "Field number"

                    Case 2
                        .dbName = "FIELDDESC"
                        .dbType = FieldTypes.Text
                        .dbLength = 40
                        .Description = "Description"

                    Case 3
                        .dbName = "FIELDTYPE"
                        .dbType = FieldTypes.Text
                        .dbLength = 10
                        .Description = "Type"

                    Case 4
                        .dbName = "FIELDNAME"
                        .dbType = FieldTypes.Text
                        .dbLength = 10
                        .Description = "Field name"

                    Case 5
                        .dbName = "FIELDLEN"
                        .dbType = FieldTypes.Text
                        .dbLength = 3
                        .Description = "Length"

                    Case 6
                        .dbName = "DELETE"
                        .dbType = FieldTypes.Text
                        .dbLength = 3
                        .Description = "Delete field"

                End Select

            End With

        Next 'i

        'Create Access database file and grid recorset.
        If CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False) = True Then

            CreateGridRecordset(dbConfigTempFile, m_rstGridList, "Grid List", TableInfo)
            With m_rstGridList

                'WARNING!! This loop where is populated a Dao.Recordset, the ivDictTranslate() function applied to the Field_LabelOverride value it is very time consuming
                'That is why, I have decided to make just one time translation for each field
                'the other option is to update duplicate record MANY times (records is the number of fields in the file) with update.

                For i = 1 To UBound(m_DataFieldsOriginal)

                    .AddNew()

                    ' A field name missing from ColFieldNamesNew gets the default "0", so entry 0
                    ' of FieldNameInfoNew supplies the description; an empty translation falls
                    ' back to the dbName on the next line.
                    CaptionAux = ivDictTranslate(FieldNameInfoNew(Val(GetCollectionItem(ColFieldNamesNew, m_DataFieldsOriginal(i).dbName, "0"))).Description)
                    If CaptionAux = String.Empty Then CaptionAux = m_DataFieldsOriginal(i).dbName

                    ' Field number is the 1-based position in the original file. The DELETE column
                    ' (field 5) is not set here.
                    .Fields(0).Value = i
                    ' Each value is cut to the column size set in TableInfo. For example, a
                    ' translated caption of 50 characters keeps its first 40, and the length text
                    ' keeps at most 3 characters.
                    .Fields(1).Value = VB.Left(CaptionAux, .Fields(1).Size)
                    .Fields(2).Value = VB.Left(m_DataFieldsOriginal(i).dbType, .Fields(2).Size)
                    .Fields(3).Value = VB.Left(m_DataFieldsOriginal(i).dbName, .Fields(3).Size)
                    .Fields(4).Value = VB.Left(CStr(m_DataFieldsOriginal(i).dbLength), .Fields(4).Size)

                    .Update()

                Next 'i

            End With

            'Convert grid recordset to table
            m_Table = Nothing
            ' Grid edits go to this DataTable, not to m_rstGridList.
            m_Table = ConvertDAORStoDataTable(m_rstGridList)

        End If

        RetrieveTableFieldNames()

        'Load the grid from the table
        With DataGridView1

            ' Clearing the source first makes the grid rebuild its columns from the new table.
            .DataSource = Nothing
            .DataSource = m_Table
            .Visible = True

            'The properties of the grid control are different from the subforms of the VB6 form (ex. aligment, font, caption )!

            .Height = Frame1.Height - 60
            .Width = Frame1.Width - 15
            ' The grid sits inside Frame1, so this is frame-relative; with Frame1.Top = 27 the
            ' grid starts at 18.
            .Top = Frame1.Top - 9
            .Left = Frame1.Left + 1

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True

            ' Grid column i shows TableInfo(i + 1), so this Select must follow the TableInfo
            ' order. Only name, length and delete stay editable.
            For i = 0 To UBound(TableInfo) - 1
                Select Case i
                    Case 0
                        .Columns(i).HeaderText = ivDictTranslate("Field number")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' The widths add up to 0.95 of the grid width; on a 1000-pixel grid they
                        ' are 100, 280, 100, 270, 100 and 100.
                        .Columns(i).Width = .Width * 0.1
                        .Columns(i).ReadOnly = True
                    Case 1
                        .Columns(i).HeaderText = ivDictTranslate("Description")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Columns(i).Width = .Width * 0.28
                        .Columns(i).ReadOnly = True
                    Case 2
                        .Columns(i).HeaderText = ivDictTranslate("Type")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Columns(i).Width = .Width * 0.1
                        .Columns(i).ReadOnly = True
                    Case 3
                        .Columns(i).HeaderText = ivDictTranslate("Field name")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .Columns(i).Width = .Width * 0.27
                    Case 4
                        .Columns(i).HeaderText = ivDictTranslate("Length")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Columns(i).Width = .Width * 0.1
                    Case 5
                        .Columns(i).HeaderText = ivDictTranslate("Delete field")
                        .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Columns(i).Width = .Width * 0.1
                End Select
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(i).HeaderCell.Style.WrapMode = DataGridViewTriState.True

            Next 'i

            ' AllowUserToAddRows is False, so there is no placeholder row and Rows.Count equals
            ' the field count. Moving needs at least two fields.
            If .Rows.Count > 1 Then
                cmdMoveUpDown(0).Enabled = True
                cmdMoveUpDown(1).Enabled = True
            End If

            cmdMoveUpDown(0).Top = .Bottom + 7
            cmdMoveUpDown(1).Top = cmdMoveUpDown(0).Top
            cmdAction(0).Top = cmdMoveUpDown(0).Top

        End With 'DataGridView1

        ExitSub:

        EnterFlag = False
        Exit Sub

        'Errors
        ErrHand:
        errMsg(Err, "LoadDataFileEditStructure", MODULE_NAME, False, False)
        Resume ExitSub

    End Sub

    Private Sub Cleanup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        'Close the recordset that holds the files record
        CloseGridRecordset(dbConfigTempFile, m_rstGridList)
        ' The grid recordset and its database are closed first, because Kill cannot delete a file
        ' that is still open.
        If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) = True Then Kill(g_TemporaryFilesPath & g_TempFileCalnevioSession)
    End Sub

    Private Sub RetrieveTableFieldNames()

        On Error GoTo ErrHand

        ExitSub:
        Exit Sub

        ErrHand:
        errMsg(Err, "RetrieveTableFieldNames", MODULE_NAME, False, False)
        Resume ExitSub

    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)

        On Error GoTo ErrHand

        Select Case Index

            'Edit data file fields
            Case 0
                MessageBox.Show("                 TBD")

            'Save as button
            Case 1
                MessageBox.Show("                 TBD")
                
            'Cancel button
            Case 2
                Me.Close()

        End Select

        ExitSub:
        Exit Sub

        'Errors
        ErrHand:
        errMsg(Err, "cmdAction", MODULE_NAME, False, False)
        Resume ExitSub

    End Sub

    ''' <summary>
    ''' Creates the new file before opening the original, then copies each record, keeping only the
    ''' fields flagged in Arr_IfCopyField.
    ''' </summary>
    Private Sub SaveDataFileStructureChanges(ByRef TheNewFilePath As String, ByRef TheNewFileName As String)

        Dim InfoAux(0) As DataField
        Dim i As Integer
        Dim j As Integer
        Dim dbOriginalFile As DAO.Database = Nothing
        Dim rstOriginalFile As DAO.Recordset = Nothing
        Dim dbNewFile As DAO.Database = Nothing
        Dim rstNewFile As DAO.Recordset = Nothing
        Dim Arr_IfCopyField() As Boolean

        On Error GoTo ErrHand

        ' Sized to the original field count; ReDim leaves every entry False.
        ReDim Arr_IfCopyField(UBound(m_DataFieldsOriginal))

        '---------------------------------------------------
        'Create a new file with the new file field structure
        '---------------------------------------------------
        If Not CreateDatabaseFile(TheNewFilePath, TheNewFileName, DataFileFormats.DBASEIII, InfoAux, False) Then Exit Sub

        'N.B. First create the file and then open original file, otherwise when save as say yes to overwrite error is created: file exists but cannot be opened

        'Open the empty file
        If Not OpenDatabaseFile(dbNewFile, rstNewFile, 1, TheNewFilePath, TheNewFileName, DataFileFormats.DBASEIII, False) Then Exit Sub

        'Copy the records from the old file to the new file
        lblRecordCount.Visible = True
        If OpenDatabaseFile(dbOriginalFile, rstOriginalFile, 1, m_DataFilePath, m_DataFileName, DataFileFormats.DBASEIII, False) Then

            With rstOriginalFile

                'Right now, the Microsoft Jet database engine defines a table as a collection of records, although no order is guaranteed. In particular it isn't guaranteed that using the same Find criteria repeatedly will eventually find all the records in the table.
                'The first record in any order is unpredictable, and the last record may change as records are added or deleted. You must explicitly query for a specific record or use a BOF or EOF condition to determine whether any records exist.

                If .RecordCount >= 1 Then

                    .MoveFirst()
                    Do While Not .EOF

                        rstNewFile.AddNew()

                        j = 0
                        ' j counts only the fields being copied, so the new file gets them packed
                        ' in their original order. For example, copying original fields 1 and 3
                        ' writes them into new fields 0 and 1.
                        For i = 0 To rstOriginalFile.Fields.Count - 1 'In a recordset, fields always start in index 0

                            ' Arr_IfCopyField is indexed from 1 like m_DataFieldsOriginal, so
                            ' recordset field i is controlled by entry i + 1.
                            If Arr_IfCopyField(i + 1) = True Then 'i + 1 because fields begin in 1

                                j = j + 1
                                ' A null source value is skipped, which leaves that field of the
                                ' new record unset.
                                If Not IsDBNull(rstOriginalFile.Fields(i).Value) = True Then

                                    ' Dates are assigned as they are. Every other type goes
                                    ' through CStr and is cut to the target field size, so a
                                    ' shorter field in the new structure truncates rather than
                                    ' fails.
                                    If rstOriginalFile.Fields(i).Type = DAO.DataTypeEnum.dbDate Then
                                        rstNewFile.Fields(j - 1).Value = rstOriginalFile.Fields(i).Value
                                    Else
                                        rstNewFile.Fields(j - 1).Value = VB.Left(CStr(rstOriginalFile.Fields(i).Value), rstNewFile.Fields(j - 1).Size)
                                    End If

                                End If

                            End If

                        Next 'i

                        'Update new file
                        rstNewFile.Update()

                        'Display number of records processed
                        If rstNewFile.RecordCount Mod 100 = 0 Then
                            lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & CStr(rstNewFile.RecordCount)
                            Refresh()
                        End If

                        .MoveNext()

                    Loop

                End If

                .Close()
                dbOriginalFile.Close()

            End With

        End If

        ' Final count, since the last batch is usually not a multiple of 100.
        lblRecordCount.Text = ivDictTranslate("Number of isolates") & " = " & CStr(rstNewFile.RecordCount)
        Refresh()

        rstNewFile.Close()
        dbNewFile.Close()

        ExitSub:
        ' Make sure every file is closed, also after an error; closing one that is already closed
        ' is ignored.
        On Error Resume Next
        If Not rstOriginalFile Is Nothing Then rstOriginalFile.Close()
        If Not dbOriginalFile Is Nothing Then dbOriginalFile.Close()
        If Not rstNewFile Is Nothing Then rstNewFile.Close()
        If Not dbNewFile Is Nothing Then dbNewFile.Close()
        Exit Sub

        'Errors
        ErrHand:
        errMsg(Err, "SaveDataFileStructureChanges", MODULE_NAME, False, False)
        Resume ExitSub

    End Sub

    Private Sub cmdMoveUpDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUpDown.Click
        Dim Index As Integer = cmdMoveUpDown.GetIndex(eventSender)

        'Disable edit table mode
        m_EditTableMode = False

        MessageBox.Show("                 TBD")

    End Sub

    Private Sub frmDataFileEditStructure_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Save as stays disabled when the form opens.
        cmdAction(1).Enabled = False

        lblFileName.Text = ivDictTranslate("File name") & " = " & m_DataFilePath & m_DataFileName
        lblRecordCount.Visible = False
    End Sub

    Private Sub tdbgGridList_AfterUpdate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If m_EditTableMode = True Then

            ' Field names are reloaded only when a field name was edited in edit table mode.
            If m_EditingFieldName = True Then RetrieveTableFieldNames()

        End If

    End Sub

End Class
End Namespace
