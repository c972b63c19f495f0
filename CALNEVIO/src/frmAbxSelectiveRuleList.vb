' Lists the antibiotic selective-reporting rules that apply to one panel and lets the user add,
' edit, delete or copy them. LoadForm saves the current rules, fills a temporary DAO grid table
' through LoadRules and GetRuleTextForGrid, and binds a DataTable copy of it to the grid. Each
' button edits the shared g_ExpertRulesAbxReporting array and the grid recordset together, then
' rebinds the grid. Call LoadForm before showing the form and RetrieveFormOptions after it closes;
' after a cancel, the saved rules are put back.
Option Strict Off
Option Explicit On

Imports ADODB
Imports DAO

Namespace CALNEVIO
Friend Class frmAbxSelectiveRuleList
	Inherits System.Windows.Forms.Form

	Const MODULE_NAME As String = "frmAbxSelectiveRuleList"

	''' <summary>
	''' Rows shown in the grid come from m_rstGridList, a DAO recordset on the table named by
	''' m_rstGridListName; m_Table is the DataTable copy bound to DataGridView1.
	''' </summary>
	Private m_rstGridListADO As ADODB.Recordset
	Private m_rstGridListName As String
	Private m_CurrentPanelNumber As Integer
	''' <summary>
	''' Set only by the Cancel button; RetrieveFormOptions reads it to decide whether to restore the
	''' saved rules.
	''' </summary>
	Private m_Cancel As Boolean
	Private dbConfigTempFile As DAO.Database
	Private m_rstGridList As DAO.Recordset
	Private m_Table As New DataTable
    ''' <summary>
    ''' Snapshot taken in LoadForm and used by RetrieveFormOptions to undo all edits made while the
    ''' form was open.
    ''' </summary>
    Private l_AbxSelectiveReportingRulesUnchanged() As ExpertRule

	''' <summary>
	''' Builds the text for one grid column of one rule: 0 gives the isolate criteria, 1 the
	''' antibiotics to report, 2 the rule number, and any other index an empty string. On error it
	''' reports and returns whatever text was built so far.
	''' </summary>
	Private Function GetRuleTextForGrid(ByRef TheRuleNumber As Integer, ByRef TheFieldIndex As Integer, ByRef TheRules() As ExpertRule) As String
        On Error GoTo ErrHand

        Dim RuleText As String
        Dim CriteriaIndex, Index As Integer
        Dim AntibioticText As String
        With TheRules(TheRuleNumber)

            RuleText = String.Empty

            Select Case TheFieldIndex

                Case 0  'Criteria
                    RuleText = String.Empty

                    ' Criteria arrays start at 1, so an empty criteria list with UBound 0 adds
                    ' nothing here.
                    For CriteriaIndex = 1 To UBound(.Criteria)
                        With .Criteria(CriteriaIndex)
                            RuleText = RuleText & ivDictTranslate(g_LabDataFields(.VariableFieldNumber).Description) & ": "
                            RuleText = RuleText & .DisplayText
                            If .ExcludeIsolate = True Then
                                RuleText = RuleText & "  " & "(" & ivDictTranslate(g_IncludeExclude(1)) & ")"
                            End If
                            ' A comma follows each criterion except the last one, and also follows
                            ' the last one when the first drug criteria set has entries, so the
                            ' drug text that comes next is separated from it.
                            If CriteriaIndex <> UBound(TheRules(TheRuleNumber).Criteria) Or UBound(TheRules(TheRuleNumber).DrugCriteriaSets(1).DrugCriteria) > 0 Then
                                RuleText = RuleText & ", "
                            End If
                        End With
                    Next

                    'drug criteria 
                    With .DrugCriteriaSets(1)

                        ' Drug criteria from the first set are added as drug code plus display
                        ' text, again with ", " between entries but not after the last.
                        For CriteriaIndex = 1 To UBound(.DrugCriteriaAbridged)
                            With .DrugCriteriaAbridged(CriteriaIndex)
                                RuleText = RuleText & g_LabDrugs(.AntibioticNumber).DrugCodeCompleteDisplay & "" & .DisplayText

                                If .ExcludeIsolate = True Then
                                    RuleText = RuleText & "  " & "(" & ivDictTranslate(g_IncludeExclude(1)) & ")"
                                End If

                                If CriteriaIndex <> UBound(TheRules(TheRuleNumber).DrugCriteriaSets(1).DrugCriteriaAbridged) Then
                                    RuleText = RuleText & ", "
                                End If
                            End With
                        Next
                        ' When neither loop added any text, the rule has no criteria, and the
                        ' column shows the translated "All isolates".
                        If RuleText = String.Empty Then
                            RuleText = ivDictTranslate("All isolates")   ' when no criteria include all isolates
                        End If
                    End With

                Case 1 'Superceded antibiotic

                    RuleText = String.Empty

                    With TheRules(TheRuleNumber)
                        For Index = 1 To UBound(.AbxSelectiveReporting)
                            ' The negative values -2 and -1 show as the fixed texts "All first and
                            ' second line antibiotics" and "All antibiotics"; any other value is
                            ' used as an index into g_LabDrugs.
                            Select Case .AbxSelectiveReporting(Index)
                                Case -2
                                    AntibioticText = ivDictTranslate("All first and second line antibiotics")
                                Case -1
                                    AntibioticText = ivDictTranslate("All antibiotics")
                                Case Else
                                    AntibioticText = g_LabDrugs(.AbxSelectiveReporting(Index)).DrugCodeCompleteDisplay
                            End Select
                            RuleText = RuleText & AntibioticText
                            If Index < UBound(.AbxSelectiveReporting) Then
                                RuleText = RuleText & ", "
                            End If
                        Next

                        ' When AbxSelectiveReportingExclude is set, a translated "(Exclude)" is
                        ' added after the whole antibiotic list, for example "AMP, GEN (Exclude)".
                        RuleText = RuleText & IIf(.AbxSelectiveReportingExclude = False, "", " (" & ivDictTranslate("Exclude") & ")")

                    End With
                Case 2
                    RuleText = CStr(TheRuleNumber)

            End Select
        End With

ExitProcedure:
        GetRuleTextForGrid = RuleText
        Exit Function

ErrHand:
        errMsg(Err, "LoadPanelsForm", MODULE_NAME, False, False)
        Resume ExitProcedure
        Resume  'for debugging only
    End Function

	''' <summary>
	''' Fills and lays out the grid for the given panel. The static flag makes a nested call that
	''' arrives while a load is still running return at once; the flag is reset on the normal exit
	''' path.
	''' </summary>
	Public Sub LoadForm(ByRef TheCurrentPanelNumber As Integer)
		Static Re_EntryFlag As Boolean

		If Re_EntryFlag = True Then Exit Sub

		Re_EntryFlag = True

		On Error GoTo ErrHand

        m_CurrentPanelNumber = TheCurrentPanelNumber

        l_AbxSelectiveReportingRulesUnchanged = g_ExpertRulesAbxReporting.ToArray   'Save current settings
		m_rstGridListName = "Grid List rules"

		Dim Index, I As Integer
		' DataFields(3) declares four text fields, Column0 to Column3, each 200 characters long.
		' LoadRules fills every one of them through GetRuleTextForGrid.
		Dim DataFields(3) As DataField
		For I = 0 To UBound(DataFields)
			With DataFields(I)
				.dbName = "Column" & CStr(I)
				.dbType = FieldTypes.Text
				.dbLength = 200
			End With
		Next I
		CreateGridRecordset(dbConfigTempFile, m_rstGridList, m_rstGridListName, DataFields)

		LoadRules()
        m_Table = Nothing
        ' The grid binds to a DataTable built from the DAO recordset, so later recordset changes
        ' appear only after this conversion is repeated.
        m_Table = ConvertDAORStoDataTable(m_rstGridList)

        With DataGridView1
            .DataSource = Nothing
            .DataSource = m_Table
            .Visible = True
            .Height = fraExpertRules.Height - 25
            .Width = fraExpertRules.Width - 15
            .Top = fraExpertRules.Top - 22
            .Left = fraExpertRules.Left + 1
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            With Me.DataGridView1
                ' The loop covers the first three columns, 0 to 2. Columns 0 and 1 get 42% and 50%
                ' of the grid width; a grid 800 pixels wide gives 336 and 400.
                For Index = 0 To UBound(DataFields) - 1
                    Select Case Index
                        Case 0 : .Columns(Index).HeaderText = ivDictTranslate("Isolate criteria")

                        Case 1 : .Columns(Index).HeaderText = ivDictTranslate("Antibiotics for the clinical report")

                        Case 2 : .Columns(Index).HeaderText = "Rule number"
                            .Visible = False
                    End Select
                    .Columns(Index).ReadOnly = True
                    .Columns(Index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Select Case Index
                        Case 0
                            .Columns(Index).Width = CInt(.Width * 0.42)
                        Case 1
                            .Columns(Index).Width = CInt(.Width * 0.5)
                    End Select

                    .Columns(Index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(Index).HeaderCell.Style.WrapMode = DataGridViewTriState.True

                Next Index
                ' The last column is hidden. The button handlers read the rule number from this
                ' last column.
                .Columns(.Columns.Count - 1).Visible = False
            End With

        End With

        DataGridView1.Refresh()

        AdjustButtonsEnabled()

ExitSub:
        Re_EntryFlag = False
        Exit Sub

ErrHand:
        errMsg(Err, "LoadPanelsForm", MODULE_NAME, False, False)
        Resume ExitSub
        Resume   'for debugging only
    End Sub

	''' <summary>
	''' Call after the form closes. After Cancel, the saved array replaces every add, edit, delete
	''' or copy made in this form.
	''' </summary>
	Public Sub RetrieveFormOptions()

        If m_Cancel = True Then
            g_ExpertRulesAbxReporting = l_AbxSelectiveReportingRulesUnchanged.ToArray   'restore to previous rules
        End If

    End Sub

	''' <summary>
	''' Empties the grid table, then adds one row for each rule whose AbxSelectivePanel equals the
	''' current panel. Rules are visited from 1 to UBound, so index 0 is never listed.
	''' </summary>
	Private Sub LoadRules()
        On Error GoTo ErrHand

        Dim TheRuleNumber, I As Integer
        Dim TheString As String
        Dim dbAccess As DAO.Database = Nothing
        Dim SQLstring As String

        ' The table is cleared through its own connection to the session temp file, which is
        ' closed before m_rstGridList adds rows.
        OpenAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, dbAccess, False)
        SQLstring = "DELETE * FROM [" & m_rstGridListName & "]"
        dbAccess.Execute(SQLstring)
        dbAccess.Close()
        With Me.m_rstGridList
            For TheRuleNumber = 1 To UBound(g_ExpertRulesAbxReporting)

                If g_ExpertRulesAbxReporting(TheRuleNumber).AbxSelectivePanel = m_CurrentPanelNumber Then       'check if this rule applies to current panel

                    .AddNew()

                    For I = 0 To .Fields.Count - 1
                        TheString = GetRuleTextForGrid(TheRuleNumber, I, g_ExpertRulesAbxReporting)

                        ' LeftDoubleByte shortens each text to the field size, so a criteria list
                        ' longer than 200 characters appears cut off in the grid.
                        .Fields(I).Value = LeftDoubleByte(TheString, .Fields(I).Size)

                    Next I
                    .Update()
                End If
            Next TheRuleNumber

            If Not .EOF Then .MoveFirst()
        End With

        Exit Sub

ErrHand:
        errMsg(Err, "LoadRules", MODULE_NAME, False, False)
    End Sub

	''' <summary>
	''' The index of the cmdAction button pressed chooses the action: 0 close, 1 cancel, 2 new, 3
	''' edit, 4 delete, 5 copy.
	''' </summary>
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		Dim Index As Integer = cmdAction.GetIndex(eventSender)

		On Error GoTo ErrHand

		Dim FieldIndex, RuleNumber, LastRuleNumber, i As Integer
		Dim RuleText As String
        Dim RuleNumberSelected As Boolean

        Select Case Index

            Case 0
                Me.Close()

                'cancel form values
            Case 1
                m_Cancel = True
                Me.Close()

            Case 2, 3
                If Index = 2 Then
                    RuleNumberSelected = False
                    RuleNumber = 0
                Else
                    RuleNumberSelected = True
                    With DataGridView1
                        ' In edit mode the rule to open is taken from the last grid cell of the
                        ' current row.
                        RuleNumber = .Rows(.CurrentRow.Index).Cells(.Columns.Count - 1).Value     'hidden column with the rule nuumber
                    End With
                End If

                ' For a new rule RuleNumber stays 0, so element 0 of the array is the starting
                ' template handed to the define form.
                g_ExpertRulesAbxReportingTemp = g_ExpertRulesAbxReporting(RuleNumber)
                Dim Cancelled As Boolean
                Using myfrmAbxSelectiveRuleDefine As New frmAbxSelectiveRuleDefine()

                    'open form to display criteria
                    myfrmAbxSelectiveRuleDefine.LoadForm(RuleNumberSelected)
                    FormHelper.ShowModalChild(Me, myfrmAbxSelectiveRuleDefine)

                    'collect form options
                    myfrmAbxSelectiveRuleDefine.RetrieveFormOptions(Cancelled)
                End Using

                ' When the define form is cancelled, neither the array nor the grid is changed.
                If Cancelled = True Then Exit Select

                If Index = 2 Then
                    ' A new rule is added at the end of the array. With five rules, UBound grows
                    ' from 5 to 6 and the rule gets number 6 and this panel's number.
                    ReDim Preserve g_ExpertRulesAbxReporting(UBound(g_ExpertRulesAbxReporting) + 1)
                    RuleNumber = UBound(g_ExpertRulesAbxReporting)
                    g_ExpertRulesAbxReportingTemp.AbxSelectivePanel = m_CurrentPanelNumber
                    g_ExpertRulesAbxReportingTemp.RuleNumber = UBound(g_ExpertRulesAbxReporting)
                End If
                g_ExpertRulesAbxReporting(RuleNumber) = g_ExpertRulesAbxReportingTemp

                With m_rstGridList
                    If Index = 2 Then   'new
                        .AddNew()
                    Else
                        ' To edit, the recordset is searched from the start for the first row
                        ' whose number field is at least RuleNumber, and that row is rewritten.
                        .MoveFirst()
                        While Not .EOF
                            If Val(.Fields(.Fields.Count - 1).Value) >= RuleNumber Then
                                Exit While
                            End If
                            .MoveNext()
                        End While
                        .Edit()
                    End If

                    For FieldIndex = 0 To .Fields.Count - 1
                        RuleText = GetRuleTextForGrid(RuleNumber, FieldIndex, g_ExpertRulesAbxReporting)
                        .Fields(FieldIndex).Value = LeftDoubleByte(RuleText, .Fields(i).Size)

                    Next FieldIndex
                    .Update()

                    If Index = 2 Then   'new
                        .MoveLast()
                    End If

                End With

                ' The grid is rebound to a new DataTable so that it shows the changed recordset
                ' row.
                m_Table = ConvertDAORStoDataTable(m_rstGridList)
                DataGridView1.DataSource = m_Table
                DataGridView1.Refresh()

            ' Deletion removes the selected grid rows, lowers the stored numbers above the deleted
            ' one, and closes the gap in the global array, so grid numbers and array indexes keep
            ' matching.
            Case 4  'delete
                With DataGridView1
                    If .Rows.Count < 1 Then Exit Sub
                    .Enabled = True
                    .ClearSelection()
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .Rows(.CurrentRow.Index).Selected = True
                    Dim NumRows As Integer = .SelectedRows.Count
                    If NumRows < 1 Then
                        MessageBox.Show("Please select the rule you want to delete!")
                        Exit Sub
                    End If
                    RuleNumberSelected = True
                    RuleNumber = .Rows(.CurrentRow.Index).Cells(.Columns.Count - 1).Value     'hidden column with rule number

                    Dim Result = MessageBox.Show("Do you want to delete this rule?", "Delete rule", MessageBoxButtons.YesNo) ' for multiple rule deletion
                    If Result = DialogResult.Yes Then

                        For Each SelectedRow As DataGridViewRow In .SelectedRows
                            .Rows.Remove(SelectedRow)
                        Next

                        For Each GridRow As DataRow In m_Table.Rows
                            ' Rows already marked Deleted are skipped. If rule 3 of 5 is deleted,
                            ' the rows numbered 4 and 5 become 3 and 4.
                            If GridRow.RowState <> DataRowState.Deleted AndAlso Val(GridRow(m_Table.Columns.Count - 1)) > RuleNumber Then
                                GridRow(m_Table.Columns.Count - 1) = CStr(Val(GridRow(m_Table.Columns.Count - 1)) - 1)
                            End If
                        Next
                        ' The edited DataTable is written back to the DAO recordset so both hold
                        ' the same rows.
                        ConvertDataTableToDAORS(m_Table, m_rstGridList)

                        ' Each later rule moves down one slot and its RuleNumber drops by one;
                        ' after the loop the array shrinks by one, so five rules become UBound 4.
                        For LastRuleNumber = RuleNumber To UBound(g_ExpertRulesAbxReporting) - 1
                            With g_ExpertRulesAbxReporting(LastRuleNumber)
                                g_ExpertRulesAbxReporting(LastRuleNumber) = g_ExpertRulesAbxReporting(LastRuleNumber + 1) 'close the gap
                                g_ExpertRulesAbxReporting(LastRuleNumber).RuleNumber -= 1
                            End With
                        Next LastRuleNumber
                        ReDim Preserve g_ExpertRulesAbxReporting(UBound(g_ExpertRulesAbxReporting) - 1)
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .Refresh()
                        ' After a delete the focus goes to the first cell when any rows are left.
                        If .Rows.Count > 0 Then
                            .CurrentCell = .Rows(0).Cells(0)
                            .BeginEdit(True)
                        End If
                        Me.Cursor = Cursors.Arrow
                    Else
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .Refresh()
                        Exit Sub
                    End If

                End With

            ' Copying appends a duplicate of the current rule to the array and to the grid, and
            ' then selects the new last row.
            Case 5  'copy
                With DataGridView1
                    If .Rows.Count < 1 Then Exit Sub
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .Rows(.CurrentRow.Index).Selected = True
                    Dim NumRows As Integer = .SelectedRows.Count
                    If NumRows < 1 Then
                        MessageBox.Show("No record has been selected!")
                        Exit Sub
                    End If

                    'get rule that is to be copied
                    RuleNumberSelected = True
                    RuleNumber = .Rows(.CurrentRow.Index).Cells(.Columns.Count - 1).Value     'hidden column with the rule sequential number

                    Dim Result = MessageBox.Show("Do you want to copy this rule?", "Copy rule", MessageBoxButtons.YesNo)
                    If Result = DialogResult.Yes Then
                        ReDim Preserve g_ExpertRulesAbxReporting(UBound(g_ExpertRulesAbxReporting) + 1)
                        ' The copy also takes the source rule's AbxSelectivePanel, so it is listed
                        ' under the same panel.
                        g_ExpertRulesAbxReporting(UBound(g_ExpertRulesAbxReporting)) = g_ExpertRulesAbxReporting(RuleNumber)

                        LastRuleNumber = UBound(g_ExpertRulesAbxReporting)

                        With g_ExpertRulesAbxReporting(LastRuleNumber)      '.RuleNumber was copied 
                            ' The copied RuleNumber still points at the source rule, so it is set
                            ' to the new last index, and the copy is marked "User-defined".
                            .RuleNumber = LastRuleNumber
                            .RuleSource = "User-defined"
                        End With

                        With m_rstGridList
                            .AddNew()

                            For FieldIndex = 0 To .Fields.Count - 1
                                RuleText = GetRuleTextForGrid(LastRuleNumber, FieldIndex, g_ExpertRulesAbxReporting)
                                .Fields(FieldIndex).Value = LeftDoubleByte(RuleText, .Fields(i).Size)
                            Next FieldIndex
                            .Update()
                            .MoveLast()
                        End With

                        m_Table = ConvertDAORStoDataTable(m_rstGridList)
                        DataGridView1.DataSource = m_Table
                        DataGridView1.Refresh()
                        .ClearSelection()
                        .Rows(.Rows.Count - 1).Selected = True
                    Else
                        .SelectionMode = DataGridViewSelectionMode.CellSelect
                        .Refresh()
                        Exit Sub
                    End If
                End With

        End Select

        ' Edit, delete and copy are re-enabled or disabled here to match the row count after the
        ' action.
        AdjustButtonsEnabled()

        Exit Sub

' Errors are reported and the handler exits without retrying, so changes already made to the array
' or recordset stay in place.
ErrHand:
        errMsg(Err, "cmdCLose_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Closes the grid recordset and then dbConfigTempFile, which was passed to CreateGridRecordset
    ''' in LoadForm.
    ''' </summary>
    Private Sub frmAbxSelectiveRuleList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_rstGridList.Close()
        dbConfigTempFile.Close()

    End Sub

    Private Sub frmAbxSelectiveRuleList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' m_CurrentPanelNumber is set by LoadForm, so the caption shows the right panel only when
        ' LoadForm runs before the form is shown.
        Me.Text = ivDictTranslate("Additional rules") & " - " & g_ProfileNames(m_CurrentPanelNumber)
        DataGridView1.Visible = True
        DataGridView1.BringToFront()

    End Sub

    ''' <summary>
    ''' Edit, delete and copy (buttons 3 to 5) are enabled only while the grid has at least one row;
    ''' new, close and cancel are never changed here.
    ''' </summary>
    Private Sub AdjustButtonsEnabled()

        Dim Index As Integer = 0
        For Index = 3 To 5   'disable edit, delete and copy
            cmdAction(Index).Enabled = False
        Next Index
        If DataGridView1.Rows.Count > 0 Then
            For Index = 3 To 5
                cmdAction(Index).Enabled = True
            Next Index
        End If
    End Sub
End Class
End Namespace
