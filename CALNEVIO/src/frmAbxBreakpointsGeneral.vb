Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.IO

Namespace CALNEVIO
''' <summary>
''' Dialog listing one test method's drugs with their breakpoints; the grid is edited in place and
''' OK writes the values back into s_labDrugs.
''' </summary>
Friend Class frmAbxBreakpointsGeneral
	Inherits System.Windows.Forms.Form
	'* File:        frmAbxBreakpoints.frm
	'* Part of:     CALNEVIO
	'*
	'* Function:    Display MIC/Disk Fusion drug dictionary breakpoints
	'*
	'* Created:     9/27/05
	'* Last update: 9/15/06
	Const MODULE_NAME As String = "frmAbxBreakpoints"
	
	''' <summary>
	''' 0 means disk diffusion and any other value uses the MIC layout; OK writes values back only
	''' for 0 and 1.
	''' </summary>
	Dim locTestMethod As Integer
	Dim dbConfigTempFile As DAO.Database
	Dim rstGridList As DAO.Recordset
	Dim rstGridListADO As ADODB.Recordset
	Dim RecordsetName As String

    ' datagridview variables
    Dim m_dTable As DataTable = New DataTable
    ''' <summary>
    ''' Set by CellBeginEdit and cleared by CellLeave, so the consistency check runs once per edit.
    ''' </summary>
    Dim m_editmode As Boolean = False
    Dim m_oldValue As String

	''' <summary>
	''' Index is the test method (0 = disk diffusion) and picks both the columns and which drugs are
	''' listed.
	''' </summary>
	Public Sub LoadGeneralBreakpointsForm(ByRef Index As Integer)
		
        Static inLoad As Boolean

		Dim T As String
		Dim i As Integer
		Dim aDataField() As DataField
		Dim LoBreak, HiBreak As String
		Dim dsCsv As DataSet
		Dim DtaTable As String


        ' Guards against re-entry; inLoad is cleared at CloseGeneralBreakpointsForm on both the
        ' normal and the error path.
        If inLoad Then Exit Sub
		inLoad = True
		
        T = ""
        dsCsv = New DataSet

        DtaTable = "DtaTable"

        On Error GoTo HandleError

        locTestMethod = Index
        RecordsetName = "Grid_List"

        If locTestMethod = 0 Then 'disk diffusion
            ' Element 0 is unused. The field order sets the grid column order, which
            ' AdjustGridGeneralGV and CellLeave rely on by position.
            ReDim aDataField(4)
            For i = 1 To UBound(aDataField)
                With aDataField(i)
                    Select Case i
                        Case 1
                            .dbName = "Antibiotic"
                            .dbLength = 60
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = "Antibiotic"

                        Case 2
                            .dbName = "R"
                            .dbLength = 2
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = ivDictTranslate("R") + "<="

                        Case 3
                            .dbName = "I"
                            .dbLength = 7
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = ivDictTranslate("I")

                        Case 4
                            .dbName = "S"
                            .dbLength = 2
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = ivDictTranslate("S") + ">="
                    End Select

                    aDataField(i).dbType = FieldTypes.Text
                End With
            Next

        Else ' MIC etc
            ReDim aDataField(3)
            For i = 1 To UBound(aDataField)
                With aDataField(i)
                    Select Case i
                        Case 1
                            .dbName = "Antibiotic"
                            .dbLength = 60
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = "Antibiotic"

                        Case 2
                            .dbName = "S"
                            .dbLength = 5
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = ivDictTranslate("S") + "<="

                        Case 3
                            .dbName = "R"
                            .dbLength = 5
                            'UPGRADE_WARNING: Couldn't resolve default property of object aDataField(i).Description. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Description = ivDictTranslate("R") + ">="
                    End Select

                    aDataField(i).dbType = FieldTypes.Text
                End With
            Next

        End If

        CreateGridRecordset(dbConfigTempFile, rstGridList, RecordsetName, aDataField)

        With rstGridList
            ' Rows are added in s_labDrugs order using the same filter the OK handler uses, so the
            ' two can be matched by position.
            For i = 1 To UBound(s_labDrugs)
                If s_mic(s_labDrugs(i).TestMethod) = locTestMethod Then

                    .AddNew()

                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Fields("Antibiotic").Value = s_labDrugs(i).DrugNameComplete

                    DisplayBreakpoints(locTestMethod, s_labDrugs(i).LowBreakpointDefault, s_labDrugs(i).HighBreakpointDefault, LoBreak, HiBreak, T)
                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Fields("R").Value = LoBreak
                    If locTestMethod = 0 Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Fields("I").Value = HiBreak
                    End If
                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Fields("S").Value = T
                    .Update()
                End If
            Next
        End With

        ' On an empty recordset DAO raises an error here, which goes to HandleError and skips the
        ' grid setup.
        rstGridList.MoveFirst()

        AdjustGridGeneralGV(dbConfigTempFile.Name, rstGridList.Name, aDataField)

        'disable editing changes for 1st column
        Me.DataGridView1.Columns(0).ReadOnly = True

        DataGridView1.Visible = True


CloseGeneralBreakpointsForm:
        inLoad = False
        Exit Sub
HandleError:
        errMsg(Err, "LoadGeneralBreakpointsForm", MODULE_NAME)
        Resume CloseGeneralBreakpointsForm

	End Sub

    Private Sub CleanupGrid(ByVal s As Object, ByVal e As System.EventArgs) Handles Me.Closing


        CloseGridRecordset(dbConfigTempFile, rstGridList)

    End Sub

    Private Sub AdjustGridGeneralGV(ByRef dbName As String, ByRef rstName As String, ByRef GridHeaders() As DataField)
        'Redraws grid with new column widths; use after Field deletion/insertion/...

        Dim i As Integer

        ' m_dTable is the table the grid edits, and the OK handler copies it back into
        ' rstGridList.
        Try : m_dTable = ConvertDAORStoDataTable(rstGridList)
            With DataGridView1

                'removes all data in datagridview
                .DataSource = Nothing

                fraGeneralBreakpoints.Width = Me.Width - 25
                fraGeneralBreakpoints.Height = Me.Height * 0.7

                .Height = fraGeneralBreakpoints.Height - 25
                .Width = fraGeneralBreakpoints.Width - 15
                .Top = fraGeneralBreakpoints.Top - 32
                .Left = fraGeneralBreakpoints.Left

                'prevent errors
                If Me.m_dTable.Rows.Count > 0 Then
                    'source for datagridview datasource property
                    Dim source As BindingSource = New BindingSource

                    'add data to BindingSource
                    source.DataSource = Me.m_dTable

                    .Rows.Clear()

                    'bind data to datagridview
                    .DataSource = source

                    ' turn off the ability to add new lines
                    .AllowUserToAddRows = False

                    ' Headers and widths are set only for the Grid_List recordset.
                    If RecordsetName = rstName Then
                        For i = 0 To .Columns.Count - 1

                            With .Columns.Item(i)
                                ' The columns are 0-based and the fields 1-based, so column i
                                ' shows field i+1.
                                .HeaderText = ivDictTranslate(GridHeaders(i + 1).Description)

                                If i = 0 Then
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    ' The first column takes 30% and each breakpoint column 20%,
                                    ' e.g. 30+3*20 = 90% of the width for disk diffusion and 70%
                                    ' for MIC.
                                    .Width = DataGridView1.Width * 0.3
                                Else
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    .Width = DataGridView1.Width * 0.2
                                End If

                                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            End With
                        Next
                    End If

                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToResizeColumns = True

                    .Visible = True

                    .ReadOnly = False
                Else
                    ' With no rows the grid is hidden instead of bound.
                    MessageBox.Show("No Data available!")
                    .Visible = False
                End If

            End With
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            errMsg(Err, "AdjustGridGeneralGV", MODULE_NAME)
        End Try
    End Sub

    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Short = cmdAction.GetIndex(eventSender)

        Dim i As Integer

        On Error GoTo Cmd_Error

        Select Case Index

            Case 0 'OK


                ' grid data to dao
                ConvertDataTableToDAORS(m_dTable, rstGridList)

                'process rstGridList
                With rstGridList
                    If .RecordCount > 0 Then
                        .MoveFirst()

                        ' The rows are walked in step with the filtered s_labDrugs entries.
                        ' MoveNext runs only on a match, so the row order must not change.
                        For i = 1 To UBound(s_labDrugs)
                            If s_mic(s_labDrugs(i).TestMethod) = locTestMethod Then
                                Select Case locTestMethod
                                    Case 0
                                        ' Stored low is R+1, e.g. R<=14 gives 15. An empty or null
                                        ' cell reads as 0 and gives 1, which the next line turns
                                        ' back into 0. A value beyond Short range raises an error
                                        ' and goes to Cmd_Error.
                                        s_labDrugs(i).LowBreakpointDefault = CShort(Val($"{.Fields("R").Value}")) + 1
                                        If s_labDrugs(i).LowBreakpointDefault = 1 Then s_labDrugs(i).LowBreakpointDefault = 0
                                        ' Stored high is S-1, e.g. S>=18 gives 17. An empty S gives
                                        ' -1, which is held at 0, as CellLeave does.
                                        s_labDrugs(i).HighBreakpointDefault = CShort(Val($"{.Fields("S").Value}")) - 1
                                        If s_labDrugs(i).HighBreakpointDefault = -1 Then s_labDrugs(i).HighBreakpointDefault = 0
                                    Case 1
                                        ' Val stops at a comma, so commas are turned into periods
                                        ' to read "0,5" as 0.5 and not 0.
                                        s_labDrugs(i).LowBreakpointDefault = Val(Replace($"{.Fields("S").Value}", ",", "."))
                                        s_labDrugs(i).HighBreakpointDefault = Val(Replace($"{.Fields("R").Value}", ",", "."))
                                End Select
                                .MoveNext()
                            End If
                        Next

                    End If

                End With

            ' Cancel falls through to Me.Close; Copy leaves the form open.
            Case 1 'Cancel
            Case 2 '"Copy"
                Exit Sub

            Case Else
                'do nothing
        End Select

        Me.Close()
        Exit Sub

Cmd_Error:
        errMsg(Err, "cmdAction_Click", MODULE_NAME)
        ' After an error the form stays open with its edits intact.
        On Error GoTo 0

    End Sub


    ''' <summary>
    ''' The buttons are placed from the form width, e.g. 1170 - 2*105 - 50 = 910 for OK, and Cancel
    ''' sits 10 pixels to its right.
    ''' </summary>
    Private Sub frmAbxBreakpointsGeneral_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Normal 'Necessary on big screen

        'UPGRADE_WARNING: Couldn't resolve default property of object cmdAction.Left. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        cmdAction(0).Left = Me.Width - (cmdAction(0).Width * 2) - 50
        cmdAction(1).Left = cmdAction(0).Left + cmdAction(0).Width + 10
    End Sub

    Private Sub DataGridView1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit
        Try : With DataGridView1
                If .Rows.Count < 1 Then Exit Sub

                ' Only columns 1 and 3 arm the check in CellLeave; edits in other columns are kept
                ' as typed.
                If e.ColumnIndex = 1 Or e.ColumnIndex = 3 Then
                    m_editmode = True
                End If

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellBeginEdit", MODULE_NAME)
        End Try
    End Sub

    Private Sub DataGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        Try : With DataGridView1
                If .Rows.Count < 1 Then Exit Sub

                ' The old value is captured only while an edit is armed.
                If m_editmode = False Then Exit Sub

                ' select current row
                .Item(e.ColumnIndex, .CurrentRow.Index).Selected = True

                m_oldValue = .SelectedCells.Item(0).Value.ToString

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellEnter", MODULE_NAME)
        End Try
    End Sub

    Private Sub DataGridView1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        Dim LoBreak As Single, HiBreak As Single 'breakpoint values in grid
        Dim lo As String, hi As String, T As String 'falsely entered original grid values
        Dim subT As String
        Dim BP As String
        ' The value 1 is the index of the first breakpoint column, since column 0 holds the drug
        ' name.
        Dim ColumnWidth As Integer = 1

        Try : With DataGridView1
                If .Rows.Count < 1 Then Exit Sub

                If m_editmode = False Then Exit Sub

                Select Case e.ColumnIndex

                    Case 0 'do nothing editing allowed yet
                    Case Else
                        lo = String.Empty
                        subT = String.Empty
                        hi = String.Empty
                        BP = String.Empty

                        ' Commits the typed text so the cell values read below include it.
                        .CommitEdit(DataGridViewDataErrorContexts.Commit)

                        With .Rows.Item(e.RowIndex)

                            'Define variables according to testing method
                            If locTestMethod = 0 Then

                                ' check values in grid being changed
                                If Not IsDBNull(.Cells(ColumnWidth).Value) Then
                                    ' Uses the same conversion as the OK handler: R 14 gives 15,
                                    ' and an empty R (0) gives 1, which is turned back into 0.
                                    LoBreak = Val(.Cells(ColumnWidth).Value) + 1
                                    If LoBreak = 1 Then LoBreak = 0
                                End If
                                If Not IsDBNull(.Cells(ColumnWidth + 2).Value) Then
                                    ' S 18 gives 17; an empty S (0) would give -1 and is held at
                                    ' 0.
                                    HiBreak = Val(.Cells(ColumnWidth + 2).Value) - 1
                                    If HiBreak = -1 Then HiBreak = 0
                                End If


                                ' BP names the breakpoint in the edited column, following the
                                ' field order in LoadGeneralBreakpointsForm.
                                Select Case e.ColumnIndex - ColumnWidth
                                    Case 0
                                        BP = "R"
                                    Case 1
                                        BP = "I"
                                    Case 2
                                        BP = "S"
                                End Select

                            Else ' other testingmethod

                                ' check values in grid being changed
                                If Not IsDBNull(.Cells(ColumnWidth).Value) Then
                                    LoBreak = Val(Replace($"{.Cells(ColumnWidth).Value}", ",", "."))
                                End If
                                If Not IsDBNull(.Cells(ColumnWidth + 1).Value) Then
                                    HiBreak = Val(Replace($"{.Cells(ColumnWidth + 1).Value}", ",", "."))
                                End If

                                Select Case e.ColumnIndex - ColumnWidth
                                    Case 0
                                        BP = "S"
                                    Case 1
                                        BP = "R"
                                End Select
                            End If

                            ' get entered values

                            T = .Cells.Item(e.ColumnIndex).Value.ToString

                            ' check current values in grid
                            CheckBreakpoints(locTestMethod, BP, T, LoBreak, HiBreak)

                            ' display values grid
                            DisplayBreakpoints(locTestMethod, LoBreak, HiBreak, lo, subT, hi)

                            'check for break
                            If locTestMethod = 0 Then
                                ' Uses the same output-to-column mapping as the load, so the whole
                                ' row is rewritten consistently.
                                .Cells.Item(ColumnWidth).Value = lo
                                .Cells.Item(ColumnWidth + 1).Value = subT
                                .Cells.Item(ColumnWidth + 2).Value = hi
                            Else
                                ' In the MIC layout S is column 1 and R is column 2.
                                .Cells.Item(ColumnWidth).Value = hi
                                .Cells.Item(ColumnWidth + 1).Value = lo
                            End If
                        End With

                        ' Disarms the check so leaving other cells does not recompute until the
                        ' next armed edit.
                        m_editmode = False
                End Select
            End With
        Catch ex As Exception
            ' Disarms the check so a failed recompute is not repeated on the next cell.
            m_editmode = False
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellLeave", MODULE_NAME)
        End Try

    End Sub

End Class
End Namespace
