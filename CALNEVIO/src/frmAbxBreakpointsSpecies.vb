' Lets the user view and edit species-specific breakpoints for one group of test methods, then
' writes the edited list back into the global g_SpeciesBreakpoint array.
' LoadSpeciesBreakpointsForm must run first. It picks a seven-column layout (R, I, S) for test
' method index 0 and a six-column layout (S, R) for any other index. It then fills a DAO temp
' recordset with the matching breakpoints, converts that recordset to m_dTable and calls
' AdjustGridDisplay. AdjustGridDisplay swaps organism, site and drug codes in the bound table for
' translated text and records each code in three lookups, which GetCodeValue reads backwards when
' OK rebuilds the array. The cell edit handlers share m_editmode to reformat breakpoint cells
' after each edit.
Imports DAO
Imports System.Windows.Forms


Namespace CALNEVIO
Friend Class frmAbxBreakpointsSpecies
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to errMsg so that logged errors name this form.
    ''' </summary>
    Const MODULE_NAME As String = "frmSpeciesBreakpoints"

    ''' <summary>
    ''' Test method index given to LoadSpeciesBreakpointsForm. It chooses the column layout and
    ''' which breakpoints are shown, and later drives the add, OK and cell-leave logic.
    ''' </summary>
    Dim locTestMethod As Integer

    ''' <summary>
    ''' Temp database and grid recordset are opened by CreateGridRecordset during load and are
    ''' closed again by CleanupGrid when the form closes.
    ''' </summary>
    Dim dbConfigTempFile As DAO.Database
    Dim rstGridList As DAO.Recordset 'used for table definition and to show weird records that are already in the Guideline table
    Dim connConfigTempFile As ADODB.Connection 'ADO database connection
    Dim rstGridListADO As ADODB.Recordset

    ''' <summary>
    ''' Column definitions for the temp recordset. They are filled from index 1, so element 0 stays
    ''' unused.
    ''' </summary>
    Dim Headers() As DataField
    Dim m_CurrentSortField As String
    Dim m_IfCurrentSortAscending As Boolean

    ''' <summary>
    ''' Besides naming the temp recordset, it tells AdjustGridDisplay which column layout to style
    ''' ("SecondGridList7" means the R/I/S layout).
    ''' </summary>
    Dim RecordsetName As String

    Dim m_DS As New System.Data.DataSet
    Dim m_DS_copy As New System.Data.DataSet
    Dim m_Table As String = "DtaTable"
    Dim m_da As New System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Table bound to DisplayGrid. Once AdjustGridDisplay has run, its organism, site and drug
    ''' columns hold translated display text rather than codes.
    ''' </summary>
    Private m_dTable As New DataTable
    Dim m_copy_dtable As System.Data.DataTable

    Private m_oldValue As String

    ''' <summary>
    ''' Set by CellBeginEdit for a breakpoint column and cleared by CellLeave, so that CellEnter and
    ''' CellLeave only act during an edit of columns 4 to 6.
    ''' </summary>
    Private m_editmode As Boolean = False

    ''' <summary>
    ''' Each lookup maps a stored code to its translated display text. GetCodeValue searches them by
    ''' value to turn grid text back into codes on OK, so any code shown in the grid must have been
    ''' added here first.
    ''' </summary>
    Private ReadOnly m_org_code_lookup As New Dictionary(Of String, String)
    Private ReadOnly m_site_code_lookup As New Dictionary(Of String, String)
    Private ReadOnly m_drg_code_lookup As New Dictionary(Of String, String)


    ''' <summary>
    ''' Builds the column set for the given test method index, copies every matching species
    ''' breakpoint into the temp recordset as text, and shows the result through AdjustGridDisplay.
    ''' Index is copied to locTestMethod, which the other handlers read afterwards.
    ''' </summary>
    Sub LoadSpeciesBreakpointsForm(ByRef Index As Integer)

        ' Static re-entry guard. It is reset at the exit label, which the error handler also
        ' resumes to, so a failed load does not block later loads.
        Static AlreadyInHere As Boolean
        Dim Field As Integer
        Dim strTemp, strSensitiveComment, strIntermediateComment, strResistantComment As String
        Dim TempLength As Integer
        Dim theErrMsg As String


        If AlreadyInHere Then Exit Sub
        AlreadyInHere = True

        strSensitiveComment = ""
        strIntermediateComment = ""
        strResistantComment = ""
        strTemp = ""

        ' Any runtime error jumps to the handler below, which logs it and resumes at the exit
        ' label.
        On Error GoTo LoadGeneralBreakpointsForm_Error

        locTestMethod = Index 'make local copy that will be used by other functions.
        m_CurrentSortField = ""

        If locTestMethod = 0 Then
            ' ReDim to 7 creates elements 0 to 7. The loop fills 1 to 7, matching the helper's
            ' 1-based use.
            ReDim Headers(7)
            RecordsetName = "SecondGridList7"
            For Field = 1 To UBound(Headers)
                With Headers(Field)
                    Select Case Field
                        Case 1
                            .dbName = "Organism"
                            .dbLength = 60
                            .Description = "Organism"
                        Case 2
                            .dbName = "Site"
                            .dbLength = 20
                            .Description = "Site of infection"
                        Case 3
                            .dbName = "Antibiotic"
                            .dbLength = 60
                            .Description = "Antibiotic"
                        Case 4
                            .dbName = "TestMethod"
                            .dbLength = 16
                            .Description = "Test method"
                        Case 5
                            .dbName = "R"
                            .dbLength = 2
                            .Description = "R<="
                        Case 6
                            .dbName = "I"
                            .dbLength = 7
                            .Description = "I"
                        Case 7
                            .dbName = "S"
                            .dbLength = 2
                            .Description = "S>="
                    End Select
                    Headers(Field).dbType = FieldTypes.Text
                End With
            Next Field
        Else
            ' Here the S column comes before R and the headers are translated. These are the only
            ' two breakpoint columns, with 5 characters each instead of 2.
            ReDim Headers(6)
            RecordsetName = "SecondGridList6"
            For Field = 1 To UBound(Headers)
                With Headers(Field)
                    Select Case Field
                        Case 1
                            .dbName = "Organism"
                            .dbLength = 60
                            .Description = "Organism"
                        Case 2
                            .dbName = "Site"
                            .dbLength = 20
                            .Description = "Site of infection"
                        Case 3
                            .dbName = "Antibiotic"
                            .dbLength = 60
                            .Description = "Antibiotic"
                        Case 4
                            .dbName = "TestMethod"
                            .dbLength = 16
                            .Description = "Test method"
                        Case 5
                            .dbName = "S"
                            .dbLength = 5
                            .Description = ivDictTranslate("S") & "<="
                        Case 6
                            .dbName = "R"
                            .dbLength = 5
                            .Description = ivDictTranslate("R") & ">="
                    End Select
                End With
                Headers(Field).dbType = FieldTypes.Text
            Next Field
        End If

        ' Creates the temp recordset in dbConfigTempFile with one text field per header, named by
        ' dbName.
        CreateGridRecordset(dbConfigTempFile, rstGridList, RecordsetName, Headers)
        With rstGridList
            ' The global array is walked from element 1. The OK branch rebuilds it with element 0
            ' unused as well.
            For Field = 1 To UBound(g_SpeciesBreakpoint)
                ' Only breakpoints whose drug's test method, passed through MIC, equals
                ' locTestMethod are shown. The others are carried over untouched when OK rebuilds
                ' the array.
                If MIC(g_LabDrugs(g_SpeciesBreakpoint(Field).DrugNumber).TestMethod) = locTestMethod Then
                    .AddNew()
                    .Fields("Organism").Value = g_SpeciesBreakpoint(Field).OrganismCode
                    .Fields("Site").Value = g_SpeciesBreakpoint(Field).SiteOfInfection
                    .Fields("Antibiotic").Value = g_SpeciesBreakpoint(Field).DrugNumber
                    strTemp = ivDictTranslate(g_TestMethodTextShort(g_LabDrugs(g_SpeciesBreakpoint(Field).DrugNumber).TestMethod))
                    ' The text is cut to fit the field. With a two-byte language the 16-character
                    ' TestMethod field allows only 8 characters.
                    If g_UsingTwoByteLanguage Then
                        TempLength = .Fields("TestMethod").Size \ 2
                    Else
                        TempLength = .Fields("TestMethod").Size
                    End If
                    .Fields("TestMethod").Value = Strings.Left(strTemp, TempLength)
                    DisplayBreakpoints(locTestMethod, g_SpeciesBreakpoint(Field).LowSpecial, g_SpeciesBreakpoint(Field).HighSpecial, strResistantComment, strIntermediateComment, strSensitiveComment)
                    .Fields("R").Value = strResistantComment
                    If locTestMethod = 0 Then
                        .Fields("I").Value = strIntermediateComment
                    End If
                    .Fields("S").Value = strSensitiveComment
                    .Update(RecordStatusEnum.dbRecordModified, False)
                End If
            Next Field
        End With

        ' The DAO recordset is copied into m_dTable, which AdjustGridDisplay then binds to the
        ' grid.
        m_dTable = ConvertDAORStoDataTable(rstGridList)

        AdjustGridDisplay()

' Normal and error paths both end here so the re-entry guard is cleared.
Exit_LoadGeneralBreakpointsForm:
        AlreadyInHere = False
        Exit Sub

' The error is logged through errMsg with this form's module name, and execution resumes at the
' exit label.
LoadGeneralBreakpointsForm_Error:
        theErrMsg = Err.Description
        errMsg(Err, "LoadGeneralBreakpointsForm", MODULE_NAME, False, False)
        Resume Exit_LoadGeneralBreakpointsForm
        Resume

    End Sub

    ''' <summary>
    ''' Runs when the form is closing and releases the temp recordset and database opened during
    ''' load.
    ''' </summary>
    Private Sub CleanupGrid(ByVal s As Object, ByVal e As System.EventArgs) Handles Me.Closing

        CloseGridRecordset(dbConfigTempFile, rstGridList)

    End Sub


    ''' <summary>
    ''' Rebinds DisplayGrid to m_dTable, replaces organism, site and drug codes in the cells with
    ''' translated text, fills the three code lookups along the way, and sets header text, alignment
    ''' and width for each column. It must run after m_dTable is loaded, and it rebuilds the lookups
    ''' from the current cell values every time.
    ''' </summary>
    Private Sub AdjustGridDisplay()

        Try

            With DisplayGrid
                ' The grid is unbound and its rows are cleared before a new BindingSource is
                ' attached, so the grid holds no rows left over from an earlier binding.
                .DataSource = Nothing

                ' The lookups are emptied because they are refilled below from the codes now in
                ' the table.
                m_org_code_lookup.Clear()
                m_site_code_lookup.Clear()
                m_drg_code_lookup.Clear()

                Dim theBindingSource As New BindingSource()
                theBindingSource.DataSource = m_dTable
                Dim FirstCount As Integer = 0

                DisplayGrid.Rows.Clear()

                .DataSource = theBindingSource

                .AllowUserToAddRows = False
                Dim theDefaultFont As Drawing.Font = Control.DefaultFont

                ' Seven-column layout: translates the first three columns, then gives each column
                ' a fixed share of the grid width.
                If RecordsetName = "SecondGridList7" Then
                    For FirstCount = 0 To (.Columns.Count - 1)
                        With .Columns(FirstCount)
                            For Each theDataGridViewRow As DataGridViewRow In DisplayGrid.Rows
                                ' A code is recorded in its lookup the first time it is seen. The
                                ' cell is then overwritten with the translated text, which also
                                ' writes that text into the bound m_dTable row.
                                If theDataGridViewRow.Cells(FirstCount).Value IsNot Nothing Then
                                    Select Case FirstCount
                                        Case 0, 1
                                            Select Case FirstCount
                                                Case 0
                                                    If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                        If Not m_org_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                            m_org_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString, ivDictTranslate(MatchOrganismCodeQuick(theDataGridViewRow.Cells(FirstCount).Value.ToString)))
                                                        End If
                                                        theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(MatchOrganismCodeQuick(theDataGridViewRow.Cells(FirstCount).Value.ToString))
                                                    End If
                                                Case 1
                                                    If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                        If Not m_site_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString()) Then
                                                            m_site_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString(), ivDictTranslate(theDataGridViewRow.Cells(FirstCount).Value.ToString()))
                                                        End If
                                                        theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(theDataGridViewRow.Cells(FirstCount).Value.ToString())
                                                    End If
                                            End Select
                                        ' The Antibiotic cell holds a drug number, which is used
                                        ' as an index into g_LabDrugs to get the drug's full name
                                        ' before translating it.
                                        Case 2
                                            If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                If Not m_drg_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString()) Then
                                                    m_drg_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString(), ivDictTranslate(g_LabDrugs(theDataGridViewRow.Cells(FirstCount).Value).DrugNameComplete).ToString())
                                                End If
                                                theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(g_LabDrugs(theDataGridViewRow.Cells(FirstCount).Value).DrugNameComplete)
                                            End If
                                    End Select
                                End If
                            Next
                            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Select Case FirstCount
                                Case 0
                                    .HeaderText = "Organism"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    ' Widths are fractions of the grid width. On a 1000-pixel grid
                                    ' the organism column gets 270 pixels and each breakpoint
                                    ' column gets 70.
                                    .Width = DisplayGrid.Width * 0.27
                                    .ReadOnly = True
                                Case 1
                                    .HeaderText = "Site of infection"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    .Width = DisplayGrid.Width * 0.1
                                    .ReadOnly = True
                                Case 2
                                    .HeaderText = "Antibiotic"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    .Width = DisplayGrid.Width * 0.27
                                    .ReadOnly = True
                                Case 3
                                    .HeaderText = " Test method"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    .Width = DisplayGrid.Width * 0.07
                                Case 4
                                    .HeaderText = " R<="
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    .Width = DisplayGrid.Width * 0.07
                                Case 5
                                    .HeaderText = " I"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    .Width = DisplayGrid.Width * 0.07
                                Case 6
                                    .HeaderText = "S>="
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    .Width = DisplayGrid.Width * 0.07
                            End Select

                        End With
                    Next
                Else
                    ' Six-column layout: does the same translation and also finds, per column, the
                    ' row whose text is longest before the code is replaced.
                    For FirstCount = 0 To (.Columns.Count - 1)
                        With .Columns(FirstCount)

                            Dim currentWidth As Integer
                            Dim maxWidth As Integer = 0
                            Dim maxRow As Integer = 0
                            Dim rowCount As Integer = 0
                            For Each theDataGridViewRow As DataGridViewRow In DisplayGrid.Rows
                                Dim theMaxLength As Integer = 0
                                rowCount = rowCount + 1
                                If Not theDataGridViewRow.Cells(FirstCount).Value.Equals("") Then
                                    theMaxLength = theDataGridViewRow.Cells(FirstCount).Value.ToString.Length()
                                    Select Case FirstCount
                                        Case 0
                                            If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                If Not m_org_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                    m_org_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString, ivDictTranslate(MatchOrganismCodeQuick(theDataGridViewRow.Cells(FirstCount).Value.ToString)))
                                                End If
                                                theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(MatchOrganismCodeQuick(theDataGridViewRow.Cells(FirstCount).Value.ToString))
                                            End If
                                        Case 1
                                            If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                If Not m_site_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString()) Then
                                                    m_site_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString(), ivDictTranslate(theDataGridViewRow.Cells(FirstCount).Value.ToString()))
                                                End If
                                                theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(theDataGridViewRow.Cells(FirstCount).Value.ToString())
                                            End If
                                        Case 2
                                            If Not String.IsNullOrEmpty(theDataGridViewRow.Cells(FirstCount).Value.ToString) Then
                                                If Not m_drg_code_lookup.ContainsKey(theDataGridViewRow.Cells(FirstCount).Value.ToString()) Then
                                                    m_drg_code_lookup.Add(theDataGridViewRow.Cells(FirstCount).Value.ToString(), ivDictTranslate(g_LabDrugs(theDataGridViewRow.Cells(FirstCount).Value).DrugNameComplete).ToString())
                                                End If
                                                theDataGridViewRow.Cells(FirstCount).Value = ivDictTranslate(g_LabDrugs(theDataGridViewRow.Cells(FirstCount).Value).DrugNameComplete)
                                            End If
                                    End Select
                                End If
                                ' maxRow is the 1-based position of the longest text. It stays 0
                                ' when every cell in the column is empty.
                                If theMaxLength > maxWidth Then
                                    maxWidth = theMaxLength
                                    maxRow = rowCount
                                End If
                            Next

                            ' With no text in the column, the width falls back to 50 pixels,
                            ' because currentWidth is still 0 there.
                            If maxRow > 0 Then
                                currentWidth = TextWidth(DisplayGrid.Rows(maxRow - 1).Cells(FirstCount).Value.ToString(), theDefaultFont)
                            Else
                                .Width = IIf(currentWidth = 0, 50, currentWidth)
                            End If


                            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Select Case FirstCount
                                Case 0
                                    .HeaderText = "Organism"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Width > 200 Then
                                        .Width = 200
                                    End If
                                    ' Each column gets a minimum width before its width is set to
                                    ' a share of the grid width.
                                    .MinimumWidth = 140
                                    .Width = DisplayGrid.Width * 0.27
                                Case 1
                                    .HeaderText = "Site of infection"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Width > 150 Then
                                        .Width = 150
                                    End If
                                    .MinimumWidth = 100
                                    .Width = DisplayGrid.Width * 0.1
                                Case 2
                                    .HeaderText = "Antibiotic"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Width > 150 Then
                                        .Width = 150
                                    End If
                                    .MinimumWidth = 135
                                    .Width = DisplayGrid.Width * 0.27
                                Case 3
                                    .HeaderText = " Test method"
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Width > 100 Then
                                        .Width = 100
                                    End If
                                    .MinimumWidth = 70
                                    .Width = DisplayGrid.Width * 0.07
                                Case 4
                                    .HeaderText = " S<="
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Width > 70 Then
                                        .Width = 70
                                    End If
                                    .MinimumWidth = 50
                                    .Width = DisplayGrid.Width * 0.07
                                Case 5
                                    .HeaderText = " R>="
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Width > 70 Then
                                        .Width = 70
                                    End If
                                    .MinimumWidth = 50
                                    .Width = DisplayGrid.Width * 0.07
                            End Select

                        End With
                    Next
                End If

                ' Rows can only be added through the Add button and deleted through the Delete
                ' button. The grid itself stays editable, with the first three columns read-only
                ' in the seven-column layout.
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeColumns = True
                .Visible = True

                .ReadOnly = False
            End With
        Catch ex As Exception

            ' A display failure is shown to the user instead of propagating out of the loading
            ' code.
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the button array. Index 0 adds a row, 1 deletes the current row, 2 writes the grid
    ''' back into g_SpeciesBreakpoint and closes the form, and 3 closes the form without saving.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' Position of the clicked button in the cmdAction control array, which selects the action
        ' below.
        Dim Index As Integer = cmdAction.GetIndex(eventSender)

        Static AlreadyInHere As Boolean
        Dim bTerminateSearch As Boolean
        Dim s As String
        Dim row As Integer
        Dim m As Integer
        Dim s_NewDrug, s_NewTestMethod As Integer
        Dim s_NewOrganism As String
        Dim s_NewSiteOfInfection As String

        Dim s_NewBreakpoint() As SpecialBreakpoint

        ' Static guard that ignores clicks while a previous click is still being handled. It is
        ' reset at the exit label.
        If AlreadyInHere Then Exit Sub

        AlreadyInHere = True

        s_NewOrganism = String.Empty
        s_NewSiteOfInfection = String.Empty

        On Error GoTo cmdAction_Click_Error

        Select Case Index
            Case 0 'Add breakpoints program (normal)
                ' Opens the add dialog modally, primed with the current test method.
                ' RetrieveFormOptions then reads back the chosen organism, site and drug, plus the
                ' flag that tells whether to stop.
                Using theFrmSpeciesBreakPointsAdd As New frmAbxBreakpointsSpeciesAdd()


                    theFrmSpeciesBreakPointsAdd.LoadUserSpeciesForm(locTestMethod, s_NewOrganism, s_NewSiteOfInfection, s_NewDrug, bTerminateSearch)
                    FormHelper.ShowModalChild(Me, theFrmSpeciesBreakPointsAdd)
                    theFrmSpeciesBreakPointsAdd.RetrieveFormOptions(s_NewOrganism, s_NewSiteOfInfection, s_NewDrug, bTerminateSearch)

                End Using

                ' A row is added only when the dialog left bTerminateSearch False.
                If Not bTerminateSearch Then
                    Dim theRow As DataRow = m_dTable.NewRow()


                    'renew code lookup table
                    If Not String.IsNullOrEmpty(s_NewOrganism) Then
                        If Not m_org_code_lookup.ContainsKey(s_NewOrganism) Then
                            m_org_code_lookup.Add(s_NewOrganism, ivDictTranslate(MatchOrganismCodeQuick(s_NewOrganism)))
                        End If
                        ' The new row stores translated text, like the rows prepared by
                        ' AdjustGridDisplay, and its codes go into the lookups so that
                        ' GetCodeValue can map them back on OK.
                        theRow(0) = ivDictTranslate(MatchOrganismCodeQuick(s_NewOrganism))
                    End If
                    If Not String.IsNullOrEmpty(s_NewSiteOfInfection) Then
                        If Not m_site_code_lookup.ContainsKey(s_NewSiteOfInfection) Then
                            m_site_code_lookup.Add(s_NewSiteOfInfection, ivDictTranslate(s_NewSiteOfInfection))
                        End If
                        theRow(1) = ivDictTranslate(s_NewSiteOfInfection)
                    Else
                        theRow(1) = String.Empty
                    End If
                    ' A drug number of 0 leaves the Antibiotic cell unset.
                    If s_NewDrug > 0 Then
                        If Not m_drg_code_lookup.ContainsKey(s_NewDrug.ToString()) Then
                            m_drg_code_lookup.Add(s_NewDrug.ToString(), ivDictTranslate(g_LabDrugs(s_NewDrug).DrugNameComplete))
                        End If
                        theRow(2) = ivDictTranslate(g_LabDrugs(s_NewDrug).DrugNameComplete)
                    End If
                    ' The test method text comes from the chosen drug, not from locTestMethod.
                    s_NewTestMethod = g_LabDrugs(s_NewDrug).TestMethod
                    s = ivDictTranslate(g_TestMethodTextShort(s_NewTestMethod))
                    theRow(3) = s


                    theRow(4) = String.Empty
                    theRow(5) = String.Empty

                    ' Column 6 exists only in the seven-column table, so it is blanked only when
                    ' the drug's test method is 0.
                    If s_NewTestMethod = 0 Then
                        theRow(6) = String.Empty
                    End If

                    m_dTable.Rows.Add(theRow)

                    DisplayGrid.Refresh()
                    DisplayGrid.ReadOnly = False
                    DisplayGrid.BeginEdit(True)
                    DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
                    ' Puts the caret on the first breakpoint cell of the new last row and starts
                    ' editing, so the user can type the limits right away.
                    DisplayGrid.CurrentCell = DisplayGrid.Rows(DisplayGrid.RowCount - 1).Cells(4)
                    DisplayGrid.BeginEdit(True)

                End If
            ' Switches to full-row selection so the current row becomes the selected row, asks for
            ' confirmation, and then removes the selected row.
            Case 1 'Delete selected row 
                DisplayGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                DisplayGrid.Rows(DisplayGrid.CurrentRow.Index).Selected = True
                row = DisplayGrid.SelectedRows(0).Index

                If row < 0 Then
                    MessageBox.Show("No record has been selected!")
                    Resume Exit_cmdAction_Click
                End If

                ' Cell 0 holds the organism display text, which is shown to the user in the
                ' question.
                Dim result As Integer = MessageBox.Show("Do you want to delete this row?" & Environment.NewLine & "(Breakpoint for '" & DisplayGrid.Rows(row).Cells(0).Value.ToString & "')", "Delete Breakpoint", MessageBoxButtons.YesNo)

                If result = DialogResult.Yes Then
                    For Each theGridRow As DataGridViewRow In DisplayGrid.SelectedRows
                        ' Removing a row from the bound grid also removes it from m_dTable. The
                        ' DAO recordset is then rebuilt from the table to stay in step.
                        DisplayGrid.Rows.Remove(theGridRow)
                    Next

                    ConvertDataTableToDAORS(m_dTable, rstGridList)
                Else
                    Exit Select
                End If
                DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
            ' Rebuilds g_SpeciesBreakpoint as the grid rows, converted back to codes and numbers,
            ' followed by the existing breakpoints of other test methods.
            Case 2 'OK (Less doable)
                ' Sized for the worst case, where every table row and every existing breakpoint is
                ' kept. With 10 breakpoints and 5 grid rows this gives elements 0 to 15, of which
                ' 1 to bpCount are used.
                ReDim s_NewBreakpoint(UBound(g_SpeciesBreakpoint) + m_dTable.Rows.Count)

                Dim bpCount As Integer = 0
                For Each theRow As DataRow In m_dTable.Rows
                    bpCount = bpCount + 1
                    ' Grid text is mapped back to codes through the lookups. Text with no entry
                    ' yields an empty code. For the drug, TryParse then fails and DrugNumber
                    ' becomes 0.
                    s_NewBreakpoint(bpCount).OrganismCode = GetCodeValue(String.Format("{0}", theRow("Organism")), m_org_code_lookup)
                    s_NewBreakpoint(bpCount).SiteOfInfection = GetCodeValue(String.Format("{0}", theRow("Site")), m_site_code_lookup)
                    Integer.TryParse(GetCodeValue(String.Format("{0}", theRow("Antibiotic")), m_drg_code_lookup), s_NewBreakpoint(bpCount).DrugNumber)
                    s_NewBreakpoint(bpCount).DrugCodeComplete = g_LabDrugs(s_NewBreakpoint(bpCount).DrugNumber).DrugCodeComplete

                    If g_LabDrugs(s_NewBreakpoint(bpCount).DrugNumber).TestMethod = 0 Then

                        ' R<= and S>= values become limits one step inside each. For example, R 14
                        ' and S 18 give a low of 15 and a high of 17. A blank or 0 R would give 1,
                        ' and a blank or 0 S would give -1, and both are stored as 0.
                        s_NewBreakpoint(bpCount).LowSpecial = CShort(Val(String.Format("{0}", theRow("R")))) + 1
                        If s_NewBreakpoint(bpCount).LowSpecial = 1 Then
                            s_NewBreakpoint(bpCount).LowSpecial = 0
                        End If
                        s_NewBreakpoint(bpCount).HighSpecial = CShort(Val(String.Format("{0}", theRow("S")))) - 1
                        If s_NewBreakpoint(bpCount).HighSpecial = -1 Then
                            s_NewBreakpoint(bpCount).HighSpecial = 0
                        End If

                    Else
                        ' For other test methods the S and R values are stored directly. Commas
                        ' are replaced by points first, because Val stops at a comma, so "0,5"
                        ' would otherwise read as 0.
                        s_NewBreakpoint(bpCount).LowSpecial = Val(Replace(String.Format("{0}", theRow("S")), ",", "."))
                        s_NewBreakpoint(bpCount).HighSpecial = Val(Replace(String.Format("{0}", theRow("R")), ",", "."))
                    End If
                Next

                ' Breakpoints of other test methods were never shown in the grid, so they are
                ' appended unchanged after the edited rows.
                For m = 1 To UBound(g_SpeciesBreakpoint)
                    If Not (MIC(g_LabDrugs(g_SpeciesBreakpoint(m).DrugNumber).TestMethod) = locTestMethod) Then
                        bpCount = bpCount + 1
                        s_NewBreakpoint(bpCount) = g_SpeciesBreakpoint(m)
                    End If
                Next

                ' The global array is shrunk to exactly bpCount elements, again with element 0
                ' unused.
                ReDim g_SpeciesBreakpoint(bpCount)

                For m = 1 To bpCount
                    g_SpeciesBreakpoint(m) = s_NewBreakpoint(m)
                Next m

                Me.Close()
            Case 3 'Cancel
                Me.Close()
        End Select

' Every action ends here, clearing the re-entry guard and restoring cell selection.
Exit_cmdAction_Click:
        AlreadyInHere = False
        DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
        Exit Sub

cmdAction_Click_Error:
        errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
        Resume Exit_cmdAction_Click
        DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
        Resume
    End Sub

    ''' <summary>
    ''' Reverse lookup from display text to code. It returns the first key whose translated value
    ''' equals theDesc. Empty text returns an empty string without a message. Text with no matching
    ''' value also returns an empty string, after a message unless g_BatchMode is set.
    ''' </summary>
    Private Function GetCodeValue(ByVal theDesc As String, ByVal theDict As Dictionary(Of String, String)) As String
        If Not String.IsNullOrEmpty(theDesc) Then
            If theDict.ContainsValue(theDesc) Then
                ' If two codes translate to the same text, the first one enumerated is returned.
                Return theDict.Keys.FirstOrDefault(Function(k) theDict(k) = theDesc)
            Else
                If Not g_BatchMode Then
                    MessageBox.Show(String.Format("Could not find a code for '{0}'!", theDesc))
                End If
            End If
        End If
        Return String.Empty
    End Function


    ''' <summary>
    ''' Marks edit mode only when the edit is in a breakpoint column (index 4 to 6). This lets
    ''' CellEnter and CellLeave skip the organism, site, drug and test method columns.
    ''' </summary>
    Private Sub DataGridView1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DisplayGrid.CellBeginEdit
        Try

            If DisplayGrid.Rows.Count < 1 Then
                Exit Sub
            End If
            If e.ColumnIndex < 4 OrElse e.ColumnIndex > 6 Then
                Exit Sub
            Else
                m_editmode = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellBeginEdit", MODULE_NAME, False, False)
        End Try

    End Sub

    ''' <summary>
    ''' During an edit, selects the entered cell and keeps its current text in m_oldValue.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DisplayGrid.CellEnter
        Try
            If DisplayGrid.Rows.Count < 1 Then
                Exit Sub
            End If

            If Not m_editmode Then
                Exit Sub
            Else
                DisplayGrid(e.ColumnIndex, DisplayGrid.CurrentRow.Index).Selected = True
            End If

            m_oldValue = DisplayGrid.SelectedCells(0).Value.ToString()

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellEnter", MODULE_NAME, False, False)
        End Try


    End Sub

    ''' <summary>
    ''' After a breakpoint cell is edited, reads both limits from the row, passes the edited text
    ''' and limits to CheckBreakpoints, and then rewrites every breakpoint cell of the row through
    ''' DisplayBreakpoints. Edit mode is cleared afterwards, including on error.
    ''' </summary>
    Private Sub DataGridView1_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DisplayGrid.CellLeave
        ' Index of the first breakpoint column in both layouts.
        Const OFFSET As Integer = 4

        Dim n_newLowSpecial As Single
        Dim n_newHighSpecial As Single

        Try
            If DisplayGrid.Rows.Count < 1 Then
                Exit Sub
            End If

            If Not m_editmode Then
                Exit Sub
            End If


            Select Case e.ColumnIndex
                Case 0, 1, 2, 3
                    Exit Sub
                Case Else

                    Dim theComment, theMode, StrTempNonSelected, StrTempIntermediate, StrTempSelected As String

                    StrTempNonSelected = String.Empty
                    StrTempIntermediate = String.Empty
                    theComment = String.Empty
                    theMode = String.Empty
                    'confirm the edit
                    DisplayGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)

                    ' The typed value was committed just before this, so the cell values read
                    ' below include the edit.
                    With DisplayGrid.Rows(e.RowIndex)


                        ' Limits are derived as in the OK branch. R "14" gives a low of 15 and S
                        ' "18" gives a high of 17. A blank R gives Val 0 + 1 = 1, which is stored
                        ' as 0.
                        If locTestMethod = 0 Then
                            If Not IsDBNull(.Cells(OFFSET).Value) Then
                                n_newLowSpecial = Val(.Cells(OFFSET).Value) + 1
                            End If
                            If n_newLowSpecial = 1 Then
                                n_newLowSpecial = 0
                            End If
                            If Not IsDBNull(.Cells(OFFSET + 2).Value) Then
                                n_newHighSpecial = Val(.Cells(OFFSET + 2).Value) - 1
                            End If
                            If n_newHighSpecial = -1 Then
                                n_newHighSpecial = 0
                            End If

                            Select Case e.ColumnIndex - OFFSET
                                Case 0
                                    theMode = "R"
                                Case 1
                                    theMode = "I"
                                Case 2
                                    theMode = "S"
                            End Select
                        Else
                            ' Six-column layout: S in column 4 is the low limit and R in column 5
                            ' is the high limit, with commas read as decimal points.
                            If Not IsDBNull(.Cells(OFFSET).Value) Then
                                n_newLowSpecial = Val(Replace(String.Format("{0}", .Cells(OFFSET).Value), ",", "."))
                            End If
                            If Not IsDBNull(.Cells(OFFSET + 1).Value) Then
                                n_newHighSpecial = Val(Replace(String.Format("{0}", .Cells(OFFSET + 1).Value), ",", "."))
                            End If

                            Select Case e.ColumnIndex - OFFSET
                                Case 0
                                    theMode = "S"
                                Case 1
                                    theMode = "R"
                            End Select
                        End If
                        ' The raw text of the edited cell, passed to CheckBreakpoints along with
                        ' the mode.
                        StrTempSelected = .Cells(e.ColumnIndex).Value.ToString

                        CheckBreakpoints(locTestMethod, theMode, StrTempSelected, n_newLowSpecial, n_newHighSpecial)

                        DisplayBreakpoints(locTestMethod, n_newLowSpecial, n_newHighSpecial, StrTempNonSelected, StrTempIntermediate, theComment)

                        ' The outputs are written back in the order used during load: resistant,
                        ' intermediate and sensitive texts for method 0, and sensitive then
                        ' resistant texts otherwise.
                        If locTestMethod = 0 Then
                            .Cells(OFFSET).Value = StrTempNonSelected
                            .Cells(OFFSET + 1).Value = StrTempIntermediate
                            .Cells(OFFSET + 2).Value = theComment
                        Else
                            .Cells(OFFSET).Value = theComment
                            .Cells(OFFSET + 1).Value = StrTempNonSelected
                        End If

                    End With
                    m_editmode = False
            End Select
        Catch ex As Exception
            m_editmode = False
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "DataGridView1_CellLeave", MODULE_NAME, False, False)
        End Try
    End Sub
End Class
End Namespace
