' Edits one list of name and code pairs, either institutions or departments, chosen when the form
' is constructed. On load it copies entries 1 onward of the global Institutions or Departments
' array into a two-column scratch DAO recordset. That recordset is then turned into a DataTable
' bound to the grid. Saving reverses the path: the DataTable is written back to the recordset, and
' the global array is rebuilt from the rows that are not blank, leaving slot 0 unused. OK and
' Delete both save, Cancel closes without saving, and the Closing handler closes the recordset.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Namespace CALNEVIO
Friend Class frmDepartmentInstitutionList
    Inherits System.Windows.Forms.Form
    Private Const MODULE_NAME As String = "frmDepartmentInstitutionList"
    '* FrmDepartmentInstitutionList
    '********************************************************************************
    '*
    Private CancelChanges As Boolean
    ''' <summary>
    ''' Reset at the start of each saveData call and set only when saving throws; cmdOK_Click reads
    ''' it to decide whether the form may close.
    ''' </summary>
    Private m_SaveFailed As Boolean
    Public Enum EditorModes
        Institution = 0
        Department = 1
    End Enum
    ''' <summary>
    ''' Set only in the constructor, so every handler can branch on it knowing it is either
    ''' Institution or Department.
    ''' </summary>
    Private ReadOnly EditorMode As EditorModes

    Private m_CurrentSortField As String
    Private m_IfCurrentSortAscending As Boolean

    ''' <summary>
    ''' Bound to the grid as its data source, so user edits live here until saveData copies them
    ''' back into rstGridList.
    ''' </summary>
    Private m_dTable As New DataTable

    'Definitions for DAO recordset displayed in this form
    Dim dbConfigTempFile As DAO.Database
    ''' <summary>
    ''' Scratch recordset inside dbConfigTempFile, created in LoadForm and released in CleanupGrid
    ''' when the form closes.
    ''' </summary>
    Dim rstGridList As DAO.Recordset
    Dim RecordsetName As String

    Public Sub New(ByVal SelectedEditorMode As EditorModes)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' An enum value outside the two defined members, such as an integer 5 cast to EditorModes,
        ' is rejected with an ArgumentException carrying a translated message.
        If SelectedEditorMode = EditorModes.Institution OrElse SelectedEditorMode = EditorModes.Department Then

            EditorMode = SelectedEditorMode
        Else
            Throw New ArgumentException(String.Format("{0}: '{1}'", _
                                                      ivDictTranslate("Selected editor mode is not supported"), _
                                                      SelectedEditorMode))
        End If

    End Sub

    '*************************************************************************
    '*
    Private Sub LoadForm(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        'Define recordset name for this form
        RecordsetName = "SecondGridList"

        'GridHeaders
        Dim GridHeaders(2) As DataField

        ' Only indices 1 and 2 are filled; AdjustGridGeneralGV maps grid column i to GridHeaders(i
        ' + 1), so Text must stay at 1 and Code at 2.
        With GridHeaders(1)
            .dbName = "Text"
            .dbLength = 80
            If EditorMode = EditorModes.Institution Then
                .Description = "Institution"                'Institution name
                Me.Text = "Institution" 'form text
            Else
                .Description = "Department"                'Department name
                Me.Text = "Department" 'form text
            End If
            .dbType = FieldTypes.Text
        End With

        With GridHeaders(2)

            .dbName = "Code"
            .Description = "Code"                     'Department code
            'set length according to lab data field code length

            If EditorMode = EditorModes.Institution Then 'institution code
                ' The default of 3 is kept unless a lab data field named INSTITUT is found, in
                ' which case that field's length is used instead.
                .dbLength = 3               'default length for this field
                For i = 1 To g_LabDataFields.Count - 1
                    'if code is found then use defined length
                    If g_LabDataFields(i).dbName = "INSTITUT" Then
                        .dbLength = g_LabDataFields(i).dbLength
                        Exit For
                    End If
                Next
            ElseIf EditorMode = EditorModes.Department Then 'departmetn code
                ' Same lookup as for institutions: 6 stays unless a lab data field named
                ' DEPARTMENT supplies its own length.
                .dbLength = 6               'default length for this field
                For i = 1 To g_LabDataFields.Count - 1
                    'if code is found then use defined length
                    If g_LabDataFields(i).dbName = "DEPARTMENT" Then
                        .dbLength = g_LabDataFields(i).dbLength
                        Exit For
                    End If
                Next
            End If
            .dbType = FieldTypes.Text
        End With

        'Create recordset for this form
        CreateGridRecordset(dbConfigTempFile, rstGridList, RecordsetName, GridHeaders)

        ' Looping from 1 to Count - 1 skips slot 0 of the global array, matching saveData, which
        ' fills entries from index 1.
        Dim lRecordCount As Integer = -1
        If EditorMode = EditorModes.Institution Then
            lRecordCount = Institutions.Count
        ElseIf EditorMode = EditorModes.Department Then
            lRecordCount = Departments.Count
        End If

        With rstGridList
            For iRecord = 1 To lRecordCount - 1
                .AddNew()
                Select Case EditorMode
                    Case EditorModes.Institution
                        ' Names longer than the Text column are cut to its length: a 95-character
                        ' name is stored as its first 80 characters. Math.Min keeps Substring from
                        ' throwing on shorter names. Departments load their TextDisplay value
                        ' rather than Text.
                        .Fields("Text").Value = Institutions(iRecord).Text.Substring(0, Math.Min(GridHeaders(1).dbLength, Institutions(iRecord).Text.Length))
                        .Fields("Code").Value = Institutions(iRecord).Code
                    Case EditorModes.Department
                        .Fields("Text").Value = Departments(iRecord).TextDisplay.Substring(0, Math.Min(GridHeaders(1).dbLength, Departments(iRecord).TextDisplay.Length))
                        .Fields("Code").Value = Departments(iRecord).Code
                End Select
                .Update()
            Next iRecord

        End With

        ' Moving to the first record is done only when records exist, because positioning on an
        ' empty DAO recordset raises an error.
        If rstGridList.RecordCount > 0 Then
            rstGridList.MoveFirst()
        End If

        'Populate and resize grid
        AdjustGridGeneralGV(dbConfigTempFile.Name, rstGridList.Name, GridHeaders)

        'Select Text property, set cursor on grid
        PrimaryDataGrid.Select()

ErrorHandlerExit:
        Exit Sub
ErrorHandler:
        ' Any load failure is reported and the form stays open with whatever was loaded before the
        ' error.
        ErrMsg(Err, "LoadDepartmentInstitutionForm", MODULE_NAME, False, False)
        Resume ErrorHandlerExit
    End Sub

    Private Sub CleanupGrid(ByVal s As Object, ByVal e As System.EventArgs) Handles Me.Closing
        'This sub is used to clean up any resources opened from this form.
        'It is called when the form is closing
        CloseGridRecordset(dbConfigTempFile, rstGridList)
    End Sub

    '*************************************************************************
    '*
    Private Sub AdjustGridGeneralGV(ByRef dbName As String, ByRef rstName As String, ByRef GridHeaders() As DataField)
        Try
            ' The grid binds to a DataTable copy rather than the recordset itself, so nothing
            ' changes in rstGridList until saveData converts the table back.
            m_dTable = ConvertDAORStoDataTable(rstGridList)

            With PrimaryDataGrid
                .DataSource = m_dTable
                ' The new-row line at the bottom of the grid is how users add entries; an
                ' untouched new row is dropped by saveData because both of its cells are blank.
                .AllowUserToAddRows = True

                'Code Columns
                If RecordsetName = "SecondGridList" Then    'departments or institutions form
                    Dim iColumn As Integer
                    For iColumn = 0 To (.Columns.Count - 1)


                        With .Columns(iColumn)
                            ' The header of column i comes from GridHeaders(i + 1), so the
                            ' DataTable's column order must match the recordset field order, Text
                            ' then Code.
                            .HeaderText = ivDictTranslate(GridHeaders(iColumn + 1).Description)     'name of the column

                            If iColumn = 0 Then
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            Else
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            End If

                            'align headers
                            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        End With 'datagridview1.columns(0)
                    Next iColumn
                End If

                ' Rows can be removed only through the delete button, which confirms with the user
                ' and saves right away.
                .AllowUserToDeleteRows = False
                .AllowUserToResizeColumns = True
                .ReadOnly = False


            End With  'datagridview1

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            ErrMsg(Err, "AdjustGridGeneralGV", MODULE_NAME, False, False)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrHandler

        CancelChanges = True
        Me.Close()

ErrHandlerExit:
        Exit Sub
ErrHandler:
        ErrMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
        Resume ErrHandlerExit
    End Sub

    Private Sub cmdDeleteDepartment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteDepartment.Click
        On Error GoTo ErrHandler

        Dim iRowSelected As Integer
        Dim iTotalRows As Integer
        ' Switching to full-row selection and selecting the current row makes SelectedRows hold
        ' exactly that row for the steps below.
        PrimaryDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        PrimaryDataGrid.Rows(PrimaryDataGrid.CurrentRow.Index).Selected = True 'select full line

        iRowSelected = PrimaryDataGrid.SelectedRows.Item(0).Index
        iTotalRows = PrimaryDataGrid.SelectedRows.Count

        'return if no row is selected
        If iTotalRows < 1 Then
            MessageBox.Show("No record has been selected.")         'no row selected
            GoTo ErrHandlerExit
        End If

        Dim Result As Integer = MessageBox.Show("Do you want to delete this row?", "Delete Location", MessageBoxButtons.YesNo)
        If Result = DialogResult.Yes Then           'user clicked YES
            ' Removing a row from the bound grid also removes it from m_dTable. The saveData call
            ' that follows writes the deletion into the global array at once, so Cancel does not
            ' undo it.
            For Each row As DataGridViewRow In PrimaryDataGrid.SelectedRows()
                PrimaryDataGrid.Rows.Remove(row)    'delete it
            Next row
        Else
            GoTo ErrHandlerExit                     'user clicked no, do not update dgv
        End If

        saveData()
        Cursor = Cursors.Arrow

ErrHandlerExit:
        PrimaryDataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
        ' Returns to cell selection and places the cursor on the first cell at the old row index,
        ' which after a delete is the row that followed the removed one.
        PrimaryDataGrid.CurrentCell = PrimaryDataGrid.Rows(iRowSelected).Cells(0)       'set focus
        PrimaryDataGrid.CurrentCell.Selected = True                                     'select first cell

        Exit Sub
ErrHandler:
        ErrMsg(Err, "cmdDeleteDepartment_Click", MODULE_NAME, False, False)
        Resume ErrHandlerExit
    End Sub

    '*************************************************************************************************************

    Private Sub saveData()
        Dim lTextLength As Integer
        m_SaveFailed = False
        Try
            ConvertDataTableToDAORS(m_dTable, rstGridList)      'get data back

            With rstGridList
                Dim sName As String, sCode As String
                ' Moving to the last record makes DAO report the full RecordCount. The BOF and EOF
                ' guard skips this on an empty recordset, where the move would fail.
                If Not (.BOF And .EOF) Then .MoveLast(0)

                If EditorMode = EditorModes.Institution Then
                    ' The array is sized to the full record count before blank rows are filtered
                    ' out. It is trimmed to the real count at NothingToSave.
                    ReDim Institutions(0 To .RecordCount)
                Else
                    ReDim Departments(0 To .RecordCount)
                End If

                ' With no records, lTextLength stays 0, so the array is cut down to slot 0 alone.
                If .RecordCount < 1 Then GoTo NothingToSave

                .MoveFirst()
                lTextLength = 0
                Dim bDepartmentFound As Boolean    '   Department flag
                While Not .EOF
                    sName = Trim$(String.Format("{0}", .Fields("Text").Value))
                    sCode = Trim$(String.Format("{0}", .Fields("Code").Value))
                    'Assign values to the array
                    If sName <> "" Or sCode <> "" Then       'something is different
                        lTextLength = lTextLength + 1
                        Select Case EditorMode
                            Case EditorModes.Institution
                                Institutions(lTextLength).Text = sName
                                Institutions(lTextLength).Code = sCode
                            Case EditorModes.Department
                                With Departments(lTextLength)
                                    .Text = sName
                                    .TextDisplay = sName
                                    .Code = sCode

                                    ' Text first defaults to the displayed name. If that name
                                    ' equals the TextDisplay of an entry in DepartmentsDefault,
                                    ' searched from index 1, Text takes that entry's Text instead.
                                    bDepartmentFound = False
                                    Dim iIndex As Integer
                                    For iIndex = 1 To UBound(DepartmentsDefault)           'search national
                                        If sName = DepartmentsDefault(iIndex).TextDisplay Then
                                            .Text = DepartmentsDefault(iIndex).Text
                                            bDepartmentFound = True
                                            Exit For
                                        End If
                                    Next
                                End With
                        End Select
                    End If      'sName<>"" or sCode<>""
                    .MoveNext()
                End While
            End With

NothingToSave:
            If EditorMode = EditorModes.Institution Then
                ' Preserve keeps the entries already filled while dropping the extra slots left by
                ' skipped blank rows.
                ReDim Preserve Institutions(0 To lTextLength)
            Else
                ReDim Preserve Departments(0 To lTextLength)
            End If

        Catch ex As Exception
            ' Marking the failure keeps cmdOK_Click from closing the form, so the user's grid
            ' edits are not lost.
            m_SaveFailed = True
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)

            ErrMsg(Err, "saveData", MODULE_NAME, False, False)
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo ErrHandler
        ' The form closes only if saveData finished without setting m_SaveFailed.
        saveData()
        If Not m_SaveFailed Then Me.Close()
ErrHandlerExit:
        Exit Sub
ErrHandler:
        Select Case Err.Number
            ' Error number 3021 is passed over with Resume Next, continuing at the statement after
            ' the failing one. Any other error is reported and the form stays open.
            Case 3021
                Resume Next
            Case Else
        End Select
        ErrMsg(Err, "cmdOK", MODULE_NAME, False, False)
        Resume ErrHandlerExit
    End Sub

    Private Sub frmDepartmentInstitutionList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The instruction label is set per editor mode, using the same mode that LoadForm uses to
        ' fill the grid.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        With Me.lblInstructions
            Select Case Me.EditorMode
                Case EditorModes.Department
                    .Text = ivDictTranslate("Indicate the names and codes of the departments in your institution.")

                Case EditorModes.Institution
                    .Text = ivDictTranslate("Indicate the names and codes of the institutions which send specimens to your laboratory.")

            End Select
        End With
    End Sub
End Class
End Namespace
