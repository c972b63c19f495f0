' Lets the user edit the laboratory's location list (name, code, institution, department, type) in
' a grid and write it back to the global Locations array; it can also print the institution,
' department and location lists. On load, Locations, Institutions, Departments and LocationTypes
' are copied into temporary DAO tables. The grid table is converted to m_dTable and bound to
' LocationDataGrid. The institution, department and type columns are then swapped for combo
' columns fed by the other three tables, whose entries also fill three side listboxes. saveData
' reverses the path: grid cells go to m_dTableDup, then back into rstGridList, then into a rebuilt
' Locations. Listbox clicks, grid clicks and the editor buttons keep the listboxes and combo
' columns in step.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports SD = System.Drawing
Imports System.Text

Namespace CALNEVIO
Friend Class frmLocationList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Passed to errMsg so reported errors name this form.
	''' </summary>
	Private Const MODULE_NAME As String = "frmLocationList"
	''' <summary>
	''' Database holding the temporary grid, institution, department and location-type tables; on
	''' close it is shut after its recordsets.
	''' </summary>
	Private dbConfigTempFile As DAO.Database
	Private rstInstitutions As DAO.Recordset
	Private rstDepartments As DAO.Recordset
	Private rstLocationTypes As DAO.Recordset
	''' <summary>
	''' Recordset behind the grid: filled from Locations on load, then overwritten from the grid by
	''' saveData before Locations is rebuilt from it.
	''' </summary>
	Private rstGridList As DAO.Recordset
    ''' <summary>
    ''' Grid data source converted from rstGridList; its column order WARD, WARD_CODE, INSTITUT,
    ''' DEPARTMENT, WARD_TYPE is the order saveData relies on.
    ''' </summary>
    Private m_dTable As New DataTable
    ''' <summary>
    ''' Becomes a schema-only copy of m_dTable at the end of load; saveData refills it from the grid
    ''' cells.
    ''' </summary>
    Private m_dTableDup As New DataTable

    ''' <summary>
    ''' Name of the table being set up; AdjustGridGeneralGV applies headers and widths only while it
    ''' reads "Grid List".
    ''' </summary>
    Private RecordsetName As String
    ''' <summary>
    ''' Text of the printed report; a new builder is created for every print.
    ''' </summary>
    Dim sb As New StringBuilder

    ''' <summary>
    ''' Whitens the listbox for the given editor mode and greys the others, so the user sees which
    ''' list is being edited; modes other than Institution and Department leave the colours as they
    ''' are.
    ''' </summary>
    Private Sub FixListBoxColors(ByVal EditorMode As frmDepartmentInstitutionList.EditorModes)
		' Allow user to remember which listbox they last clicked on to add
		' a new record if they need to add data to the database.
		' This is also so that the combo drop down list will have the
		' same data that was just added.
		If EditorMode = frmDepartmentInstitutionList.EditorModes.Institution Then
			lstLocationDescriptors(0).BackColor = System.Drawing.Color.White
			lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
			lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
		ElseIf EditorMode = frmDepartmentInstitutionList.EditorModes.Department Then 
			lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
			lstLocationDescriptors(1).BackColor = System.Drawing.Color.White
			lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
		End If
	End Sub
	
	''' <summary>
	''' Index 0 prints, 1 saves the grid into Locations, 2 does nothing; after 1 or 2 the form
	''' closes, while printing leaves it open.
	''' </summary>
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		Dim index As Short = cmdAction.GetIndex(eventSender)
        Dim J As Integer
        Select Case index
            Case 0 ' Print button
                Try
                    ' An empty grid prints nothing and leaves no temporary file.
                    If LocationDataGrid.Rows.Count < 1 Then
                        Exit Sub
                    End If

                    Dim PrintFont As New FontInfo

                    modReports.SetPrinterFont(g_PrinterAnalysisFont, PrintFont)

                    sb = New StringBuilder()

                    ' Header line: two tabs, then the current date as day, abbreviated month and
                    ' four-digit year, followed by the 24-hour time.
                    sb.Append(ControlChars.Tab & ControlChars.Tab & Date.Now.ToString("d-MMM-yyyy   HH:mm"))
                    sb.Append(Environment.NewLine)
                    sb.Append(ivDictTranslate("Laboratory").ToString & " = ")
                    sb.Append(Laboratory.LaboratoryName)
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(Environment.NewLine)
                    sb.Append(ivDictTranslate("Institutions"))
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(ivDictTranslate("Code") & ControlChars.Tab & _
                    ivDictTranslate("Institution"))
                    sb.Append(Environment.NewLine)
                    sb.Append(New String("-"c, 165))
                    sb.Append(Environment.NewLine)

                    ' Institutions is used from index 1, so slot 0 is skipped; if only slot 0
                    ' exists, the loop does not run and only the headings are printed.
                    Dim upperX As Integer = UBound(Institutions)

                    For J = 1 To upperX
                        With Institutions(J)
                            sb.Append(.Code & ControlChars.Tab & .Text)
                            sb.Append(Environment.NewLine)
                        End With
                    Next J

                    sb.Append(New String("-"c, 165))
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(ivDictTranslate("Departments"))
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(ivDictTranslate("Code") & ControlChars.Tab & _
                    ivDictTranslate("Department"))
                    sb.Append(Environment.NewLine)
                    sb.Append(New String("-"c, 165))
                    sb.Append(Environment.NewLine)

                    upperX = UBound(Departments)

                    For J = 1 To upperX
                        With Departments(J)
                            ' Departments print TextDisplay, the same text their listbox shows.
                            sb.Append(.Code & ControlChars.Tab & .TextDisplay)
                            sb.Append(Environment.NewLine)
                        End With
                    Next J

                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(ivDictTranslate("Locations"))
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    sb.Append(ivDictTranslate("Location name") & ControlChars.Tab & _
                    ivDictTranslate("Code") & ControlChars.Tab & _
                    ivDictTranslate("Institution") & ControlChars.Tab & _
                    ivDictTranslate("Department") & ControlChars.Tab & _
                    ivDictTranslate("Location type"))
                    sb.Append(Environment.NewLine)
                    sb.Append(New String("-"c, 200))
                    sb.Append(Environment.NewLine)

                    With Me.LocationDataGrid
                        If .Rows.Count > 0 Then

                            ' Rows with an empty first cell, such as the grid's blank new-entry
                            ' row, are left out. Each kept row prints every column separated by
                            ' tabs, so institution, department and type appear as the codes held
                            ' in the combo cells.
                            For Each r As DataGridViewRow In LocationDataGrid.Rows
                                If String.Format("{0}", r.Cells(0).Value) <> String.Empty Then
                                    For J = 0 To .Columns.Count - 1
                                        sb.Append(r.Cells(J).Value & ControlChars.Tab)
                                    Next
                                    sb.Append(Environment.NewLine)
                                End If

                            Next

                        End If
                    End With
                    sb.Append(New String("-"c, 200))
                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)

                    ' The report is written to a temporary file in the application folder, and
                    ' PrintHelper is given a reader over that file; any leftover file is deleted
                    ' first.
                    Dim fileName As String = g_ApplicationPath & "~loctemp.txt"
                    If System.IO.File.Exists(fileName) Then
                        System.IO.File.Delete(fileName)
                    End If
                    'Create the file, write to it and close it
                    Using w As IO.StreamWriter = New IO.StreamWriter(fileName)
                        w.Write(sb.ToString)
                    End Using

                    Using sr As New System.IO.StreamReader(fileName)
                        ' The printout uses the analysis printer font name at a fixed 6 points.
                        Using myFont As New Drawing.Font(g_PrinterAnalysisFont.TheFontName.ToString, 6)
                            ' Reader, font and document are nested Using blocks, so they are all
                            ' disposed before Finally deletes the file; each PrintPage event is
                            ' handled by PrintHelper.
                            Using pd As New Printing.PrintDocument
                                Dim ph As New PrintHelper(myFont, sr)
                                AddHandler pd.PrintPage, AddressOf ph.Print_This_Page
                                pd.Print()
                            End Using
                        End Using
                    End Using
                Catch exc As Exception
                    'handles general errors... execution will terminate
                    Me.Cursor = System.Windows.Forms.Cursors.Arrow
                    System.Windows.Forms.MessageBox.Show(exc.Message.ToString & System.Environment.NewLine & "Source:  " & exc.Source.ToString)
                    errMsg(Err(), "cmdAction_Click", MODULE_NAME, False, False)
                Finally
                    ' The temporary file is removed whether printing succeeded or raised an error.
                    If System.IO.File.Exists(g_ApplicationPath & "~loctemp.txt") Then
                        System.IO.File.Delete(g_ApplicationPath & "~loctemp.txt")
                    End If
                End Try
            Case 1 ' OK
                saveData()
            Case 2 ' Cancel
                ' Do nothing; close listing
        End Select
        If index = 0 Then
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Copies the grid back to Locations in three steps: grid cells into m_dTableDup by column
    ''' position, m_dTableDup into rstGridList through ConvertDataTableToDAORS, then each named
    ''' record into a freshly sized Locations. Errors are shown in a message box and passed to
    ''' errMsg, and Locations is not trimmed in that case.
    ''' </summary>
    Private Sub saveData()
        Dim dRow As DataRow
        Dim i As Integer
        Dim i2 As Integer
        Dim loc, loccd As String
        Try
            Dim dGridV1 As DataGridView = LocationDataGrid
            ' Cleared first so that a repeated save, for example OK after a delete, starts from
            ' only the current grid rows.
            m_dTableDup.Rows.Clear()
            If dGridV1.Rows.Count > 0 Then
                For Each row As DataGridViewRow In LocationDataGrid.Rows
                    dRow = m_dTableDup.NewRow
                    ' Cell i goes to table column i, so the grid must keep the column order WARD,
                    ' WARD_CODE, INSTITUT, DEPARTMENT, WARD_TYPE; the load step leaves the combo
                    ' columns at positions 2 to 4 to keep it.
                    For i = 0 To dGridV1.Columns.Count - 1
                        dRow(i) = row.Cells(i).Value
                    Next
                    m_dTableDup.Rows.Add(dRow)
                Next
            End If
            dGridV1 = Nothing

            modDatabaseTools.ConvertDataTableToDAORS(m_dTableDup, rstGridList)

            With rstGridList
                ' A DAO RecordCount covers all records only after moving to the last one, and
                ' Locations is sized from that count.
                .MoveLast()
                ' Sized for every record and trimmed below; slot 0 stays unused, so entries are
                ' 1-based like the other global lists.
                ReDim Locations(.RecordCount)

                If .RecordCount >= 1 Then
                    .MoveLast()
                    .MoveFirst()
                    i2 = 0
                    While Not .EOF
                        loc = String.Format("{0}", .Fields("WARD").Value)
                        loccd = String.Format("{0}", .Fields("WARD_CODE").Value)
                        ' Rows with an empty location name are dropped, which includes the blank
                        ' new-entry row copied from the grid.
                        If loc <> String.Empty Or loc <> String.Empty Then
                            i2 += 1
                            Locations(i2).LocationName = Trim(loc)
                            Locations(i2).LocationCode = Trim(loccd)
                            Locations(i2).LocationInstitution = Trim(String.Format("{0}", .Fields("INSTITUT").Value))
                            Locations(i2).PatientDepartment = Trim(String.Format("{0}", .Fields("DEPARTMENT").Value))
                            Locations(i2).LocationType = Trim(String.Format("{0}", .Fields("WARD_TYPE").Value))
                        End If
                        .MoveNext()
                    End While
                End If
            End With
            ' Worked example: 5 records of which 4 have a name leave i2 = 4, so Locations keeps
            ' slots 0 to 4; with no named records it shrinks to slot 0 alone.
            ReDim Preserve Locations(i2)

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message.ToString & System.Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err(), "saveData", MODULE_NAME, False, False)
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub
	
	''' <summary>
	''' Opens the institution or department editor for the clicked button, then rebuilds the
	''' matching listbox and combo list from the global arrays once the modal dialog has closed.
	''' </summary>
	Private Sub cmdEditDepartmentInstitutionList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditDepartmentInstitutionList.Click
		On Error GoTo ErrHandler
		' The button index is used as the editor mode and as the listbox index, so button 0,
		' Institution and listbox 0 must match, and likewise button 1, Department and listbox 1.
		Dim LocationDefinitionEditMode As frmDepartmentInstitutionList.EditorModes = cmdEditDepartmentInstitutionList.GetIndex(eventSender)
		Dim i As Integer, count As Integer
		Dim dtCombo As DataTable
		FixListBoxColors(LocationDefinitionEditMode)
		Using frmDIList As New CALNEVIO.frmDepartmentInstitutionList(LocationDefinitionEditMode)
            FormHelper.ShowModalChild(Me, frmDIList)
        End Using

		With lstLocationDescriptors(LocationDefinitionEditMode)
			.Items.Clear()
			Select Case LocationDefinitionEditMode
				Case frmDepartmentInstitutionList.EditorModes.Institution
					' Column 2 is the institution combo created on load; its DataTable has CODE as
					' the primary key, so Contains looks up a code.
					dtCombo = CType(CType(LocationDataGrid.Columns(2), DataGridViewComboBoxColumn).DataSource, DataTable)
					' Count - 1 is the upper bound, because slot 0 of the array is not used.
					count = Institutions.Count - 1
					For i = 1 To count
						.Items.Add(Institutions(i).Code & ControlChars.Tab & Institutions(i).Text)
						' Missing codes are added to the combo list; entries already there are
						' neither updated nor removed.
						If Not dtCombo.Rows.Contains(Institutions(i).Code) Then dtCombo.Rows.Add(Institutions(i).Code, Institutions(i).Text)
					Next 
				Case frmDepartmentInstitutionList.EditorModes.Department
					' Column 3 is the department combo; each department is added with its
					' TextDisplay text.
					dtCombo = CType(CType(LocationDataGrid.Columns(3), DataGridViewComboBoxColumn).DataSource, DataTable)
					count = Departments.Count - 1
					For i = 1 To count
						.Items.Add(Departments(i).Code & ControlChars.Tab & Departments(i).TextDisplay)
						If Not dtCombo.Rows.Contains(Departments(i).Code) Then dtCombo.Rows.Add(Departments(i).Code, Departments(i).TextDisplay)
					Next 
			End Select
		End With
		Exit Sub
ErrHandler: 
		errMsg(Err(), "cmdDepartmentInstitutionList_Click", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub

    ''' <summary>
    ''' Deletes the current grid row after a Yes/No confirmation and saves at once. Afterwards the
    ''' grid goes back to cell selection, with the current cell in the first column at the same row
    ''' index.
    ''' </summary>
    Private Sub cmdDeleteLocation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteLocation.Click
        On Error GoTo ErrHandler
        Dim RowIndex As Integer

        ' Full-row mode makes the current row appear in SelectedRows; both the normal path and the
        ' error path restore CellSelect.
        LocationDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.LocationDataGrid.Rows(Me.LocationDataGrid.CurrentRow.Index).Selected = True

        RowIndex = LocationDataGrid.SelectedRows(0).Index

        Dim SelectedCount As Integer = 0
        SelectedCount = LocationDataGrid.SelectedRows.Count

        Dim intReturnCode As Integer
        If SelectedCount < 1 Then
            System.Windows.Forms.MessageBox.Show("No record has been selected.")
            GoTo Cleanup
        End If

        intReturnCode = System.Windows.Forms.MessageBox.Show("Do you want to delete this row?", "Delete Location", _
                                                             System.Windows.Forms.MessageBoxButtons.YesNo)
        If intReturnCode = System.Windows.Forms.DialogResult.Yes Then

            For Each item As DataGridViewRow In LocationDataGrid.SelectedRows
                LocationDataGrid.Rows.Remove(item)
            Next
            ' Saved immediately, so Locations already reflects the deletion even if the user then
            ' presses Cancel.
            saveData()
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End If

Cleanup:
        'reset grid for editing cells

        LocationDataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect

        ' After a removal, the same index points at the row that followed the deleted one.
        LocationDataGrid.CurrentCell = LocationDataGrid.Rows(RowIndex).Cells(0)
        LocationDataGrid.CurrentCell.Selected = True
        Exit Sub
ErrHandler:
        LocationDataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
        ' The error path restores the same grid state as Cleanup before reporting the error.
        LocationDataGrid.CurrentCell = LocationDataGrid.Rows(RowIndex).Cells(0)
        LocationDataGrid.CurrentCell.Selected = True
        errMsg(Err(), "cmdDeleteLocation_Click", MODULE_NAME, False, False)

    End Sub

	
	''' <summary>
	''' Builds and fills the temporary tables, binds the grid, replaces its institution, department
	''' and type columns with combo columns, and positions the controls relative to FormFrame.
	''' Errors are passed to errMsg, and the remaining setup is skipped.
	''' </summary>
	Private Sub frmLocationList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim CoreFields As CoreFieldPositions
        CoreFields = New CoreFieldPositions()
		
		' Upper bound 5, filled from index 1, so GridHeaders(1) to (5) describe the five grid
		' fields in grid column order.
		Dim GridHeaders(5) As DataField
		On Error GoTo ErrHandler

        Me.Size = DefaultFormSize
        FormFrame.Width = Me.Width - 30
        FormFrame.Height = Me.Height - 80
		
		FormFrame.Left = 6
		
		RecordsetName = "Grid List"
		' Finds the standard field positions in g_LabDataFields, so the code-column lengths below
		' follow the lab data field definitions.
		CoreFields.FindStandardFields(g_LabDataFields, 1)
		
		Dim UpperX As Integer = UBound(GridHeaders)
		Dim j As Integer
		For j = 1 To UpperX
			With GridHeaders(j)
				Select Case j
					Case 1
						.dbName = "WARD"
						' The location name column has a fixed length of 80, unlike the code
						' columns.
						.dbLength = 80
						.Description = ivDictTranslate("Location name")
					Case 2
						.dbName = "WARD_CODE"
						.Description = ivDictTranslate("Code") 
						.dbLength = g_LabDataFields(CoreFields.Location).dbLength
					Case 3
						.dbName = "INSTITUT"
						.Description = ivDictTranslate("Institution") 
						.dbLength = g_LabDataFields(CoreFields.Institution).dbLength
					Case 4
						.dbName = "DEPARTMENT"
						.Description = ivDictTranslate("Department") 
						.dbLength = g_LabDataFields(CoreFields.Department).dbLength
					Case 5
						.dbName = "WARD_TYPE"
						.Description = ivDictTranslate("Type") 
						.dbLength = g_LabDataFields(CoreFields.LocationType).dbLength
				End Select
				GridHeaders(j).dbType = FieldTypes.Text
			End With
		Next 
		
		CreateGridRecordset(dbConfigTempFile, rstGridList, RecordsetName, GridHeaders)
		
		Dim i As Integer
		Dim k As Integer
		Dim upperX2 As Integer = UBound(Locations)
		For i = 1 To upperX2
			With Locations(i)
				rstGridList.AddNew()
				
				' Each value is passed to LeftDoubleByte together with the size of its target
				' field before it is stored.
				rstGridList.Fields("WARD").Value = LeftDoubleByte(.LocationName, rstGridList.Fields("WARD").Size)
				rstGridList.Fields("WARD_CODE").Value = LeftDoubleByte(.LocationCode, rstGridList.Fields("WARD_CODE").Size)
				rstGridList.Fields("INSTITUT").Value = LeftDoubleByte(.LocationInstitution, rstGridList.Fields("INSTITUT").Size)
				rstGridList.Fields("DEPARTMENT").Value = LeftDoubleByte(.PatientDepartment, rstGridList.Fields("DEPARTMENT").Size)
				rstGridList.Fields("WARD_TYPE").Value = LeftDoubleByte(.LocationType, rstGridList.Fields("WARD_TYPE").Size)
				rstGridList.Update()
			End With
		Next 
		If rstGridList.RecordCount > 0 Then
			rstGridList.MoveFirst()
		End If
		
		' Runs while RecordsetName is still "Grid List", which is the condition for setting
		' headers and widths.
		AdjustGridGeneralGV(dbConfigTempFile.Name, rstGridList.Name, GridHeaders)
		
		'Open the tables with the location descriptors
		' Fields being: CODE, TEXT
		ReDim GridHeaders(2)
        UpperX = UBound(GridHeaders)
        For j = 1 To UpperX
            With GridHeaders(j)
                Select Case j
                    Case 1
                        .dbName = "CODE"
                        .dbLength = 200
                        .Description = ivDictTranslate("Code")
                    Case 2
                        .dbName = "TEXT"
                        .dbLength = 200
                        .Description = ivDictTranslate("Text")
                End Select
                GridHeaders(j).dbType = FieldTypes.Text
            End With
        Next

		' CreateAccessTableDef and OpenAccessRecordset are called in turn with the same
		' GridHeaders for institutions, departments and location types.
		RecordsetName = "Institutions"
		CreateAccessTableDef(dbConfigTempFile, RecordsetName, GridHeaders)
        OpenAccessRecordset(dbConfigTempFile, rstInstitutions, RecordsetName, 1)
		
		RecordsetName = "Departments"
		CreateAccessTableDef(dbConfigTempFile, RecordsetName, GridHeaders)
        OpenAccessRecordset(dbConfigTempFile, rstDepartments, RecordsetName, 1)
					
		RecordsetName = "LocationTypes"
		CreateAccessTableDef(dbConfigTempFile, RecordsetName, GridHeaders)
        OpenAccessRecordset(dbConfigTempFile, rstLocationTypes, RecordsetName, 1)
		
		For i = 1 To UBound(Institutions)
			With Institutions(i)
				rstInstitutions.AddNew()
				' Codes are cut to the lab field length and texts to 200 characters. Listbox items
				' are built as code, tab, text, the format the listbox handler splits at the first
				' tab.
				rstInstitutions.Fields("CODE").Value = VB.Left(.Code, g_LabDataFields(CoreFields.Institution).dbLength)
				rstInstitutions.Fields("TEXT").Value = VB.Left(.Text, 200)
				rstInstitutions.Update()

				lstLocationDescriptors(0).Items.Add(.Code & ControlChars.Tab & .Text)
			End With
		Next 
		For i = 1 To UBound(Departments)
			With Departments(i)
				rstDepartments.AddNew()
				rstDepartments.Fields("CODE").Value = VB.Left(.Code, g_LabDataFields(CoreFields.Department).dbLength)
				rstDepartments.Fields("TEXT").Value = VB.Left(.TextDisplay, 200)
				rstDepartments.Update()

				lstLocationDescriptors(1).Items.Add(.Code & ControlChars.Tab & .TextDisplay)
			End With
		Next 
		For i = 1 To UBound(LocationTypes)
			With LocationTypes(i)
				rstLocationTypes.AddNew()
				rstLocationTypes.Fields("CODE").Value = VB.Left(.Code, g_LabDataFields(CoreFields.LocationType).dbLength)
				' Location-type texts are translated both for the table and for the listbox;
				' institution and department texts are not.
				rstLocationTypes.Fields("TEXT").Value = VB.Left(ivDictTranslate(.Text), 200)
				rstLocationTypes.Update()

				lstLocationDescriptors(2).Items.Add(.Code & ControlChars.Tab & ivDictTranslate(.Text))
			End With
		Next 

        ' Clone copies only the columns, giving saveData an empty table with the grid's layout.
        m_dTableDup = m_dTable.Clone

        ' k walks grid columns 2, 3 and 4 (institution, department, type) in step with the three
        ' recordsets in the array below.
        k = 2
        For Each rs As DAO.Recordset In {rstInstitutions, rstDepartments, rstLocationTypes}
            Dim dt As DataTable = modDatabaseTools.ConvertDAORStoDataTable(rs)
            ' CODE becomes the primary key, so Rows.Contains can look up a code here and in the
            ' editor-button handler.
            dt.PrimaryKey = {dt.Columns.Item(0)}
            Dim myEmptyRow As DataRow
            myEmptyRow = dt.NewRow
            With myEmptyRow
                .Item(0) = String.Empty
                .Item(1) = String.Empty
            End With
            ' A blank row at position 0 lets a location have no institution, department or type.
            dt.Rows.InsertAt(myEmptyRow, 0)

            ' No data property is set on the new combo column; it takes the header of the column
            ' it replaces and uses the code as both display and value.
            Dim dataGridViewCBC1 As New DataGridViewComboBoxColumn
            With dataGridViewCBC1
                .Name = LocationDataGrid.Columns.Item(k).HeaderText
                .DataSource = dt
                .DisplayMember = dt.Columns.Item(0).ColumnName
                .ValueMember = .DisplayMember
            End With
            LocationDataGrid.Columns.Add(dataGridViewCBC1)


            ' Existing codes are copied into the new combo at k + 3, that is columns 5, 6 and 7,
            ' where the three added combos sit after the five bound columns. A code is accepted if
            ' it is found as written, lower-cased or upper-cased; otherwise the combo cell stays
            ' blank.
            For Each row As DataGridViewRow In LocationDataGrid.Rows
                Dim checkThis As String
                checkThis = String.Format("{0}", row.Cells(k).Value)
                If Not dt.Rows.Contains(checkThis) AndAlso Not dt.Rows.Contains(checkThis.ToLower) AndAlso Not dt.Rows.Contains(checkThis.ToUpper) Then
                    'Row was not part of list, don't add it
                Else
                    row.Cells(k + 3).Value = checkThis
                End If
            Next

            k += 1
        Next

        ' Removing 4, then 3, then 2 keeps the lower indexes from shifting; afterwards the combos
        ' occupy columns 2, 3 and 4, the indexes used by the click and listbox handlers.
        LocationDataGrid.Columns.RemoveAt(4)
        LocationDataGrid.Columns.RemoveAt(3)
        LocationDataGrid.Columns.RemoveAt(2)
        LocationDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        LocationDataGrid.Visible = True

        ' Initialize form controls
        For i = 0 To 2
            ' Only edit buttons 0 and 1 are moved to the frame's right side. All three listboxes
            ' are right-aligned to button 0, and the three action buttons sit 3 below the frame.
            If i < 2 Then
                cmdEditDepartmentInstitutionList(i).Left = FormFrame.Right - cmdEditDepartmentInstitutionList(i).Width - 20
            End If

            lstLocationDescriptors(i).Left = cmdEditDepartmentInstitutionList(0).Right - lstLocationDescriptors(i).Width

            lstLocationDescriptors(i).BackColor = System.Drawing.Color.LightGray
            cmdAction(i).Top = FormFrame.Bottom + 3

        Next

        Label5.Left = lstLocationDescriptors(0).Left
        Label1.Left = Label5.Left
        Label2.Left = Label5.Left

        ' The grid takes the frame height minus 50 and the width left of the listboxes minus 50.
        LocationDataGrid.Height = FormFrame.Height - 50
        LocationDataGrid.Width = FormFrame.Width - (lstLocationDescriptors(0).Width + 50)
        cmdDeleteLocation.Left = LocationDataGrid.Left
        cmdDeleteLocation.Top = LocationDataGrid.Bottom + 3

        ' Print, OK and Cancel are placed left to right with 5-pixel gaps, so Cancel ends at the
        ' frame's right edge; with widths of 75 and a frame edge at 600 they start at 365, 445 and
        ' 525.
        cmdAction(0).Left = Me.FormFrame.Right - (Me.cmdAction(0).Width + 5 + Me.cmdAction(1).Width + 5 + Me.cmdAction(2).Width)
        Me.cmdAction(1).Left = Me.cmdAction(0).Right + 5
        Me.cmdAction(2).Left = Me.cmdAction(1).Right + 5

        LocationDataGrid.Select()

        Exit Sub
ErrHandler:
        errMsg(Err(), "FormLoad", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub


    ''' <summary>
    ''' Case-insensitive scan of the first column; returns True on the first match and False when no
    ''' row matches or the table is empty.
    ''' </summary>
    Private Function findValue(ByVal myTable As DataTable, ByVal the_Code As String) As Boolean
        For Each row As DataRow In myTable.Rows
            If row.Item(0).ToString.ToLower = the_Code.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Converts rstGridList into a new m_dTable, binds it to LocationDataGrid inside FormFrame, and
    ''' for the grid list sets translated headers and column widths. Errors go to errMsg without a
    ''' message box.
    ''' </summary>
    Private Sub AdjustGridGeneralGV(ByRef dbName As String, ByRef rstName As String, ByRef GridHeaders() As DataField)

        Try
            'Convert the RS into datatable
            m_dTable = modDatabaseTools.ConvertDAORStoDataTable(rstGridList)
            Dim i As Integer
            With LocationDataGrid
                ' The data source is cleared before the new table is bound, so the grid builds its
                ' columns from the new table.
                .DataSource = Nothing

                .Width = CInt(FormFrame.Width * 0.55)
                .Top = FormFrame.Top + 15
                .Left = FormFrame.Left + 8

                'Bind the datatable to the grid
                .DataSource = m_dTable
                ' Allows the blank new-entry row, which printing and saveData skip because its
                ' name is empty.
                .AllowUserToAddRows = True

                If RecordsetName = "Grid List" Then

                    For i = 0 To .Columns.Count - 1
                        With .Columns(i)
                            ' GridHeaders is 1-based while grid columns start at 0, hence i + 1.
                            .HeaderText = ivDictTranslate(GridHeaders(i + 1).Description)
                            If i = 0 Then
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                ' The first column gets 35% of the grid width and every other
                                ' column 20%; a 500-pixel grid gives 175 and 100.
                                .Width = CInt(LocationDataGrid.Width * 0.35)
                            Else
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                .Width = CInt(LocationDataGrid.Width * 0.2)
                            End If

                            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        End With
                    Next
                End If
                .AllowUserToDeleteRows = False
                .AllowUserToResizeColumns = True
                .Visible = True
                .ReadOnly = False

            End With
        Catch exc As Exception
            'handles general errors... execution will terminate
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
            Call errMsg(Err(), "AdjustGridGeneralGV", MODULE_NAME, False, False)

        End Try
    End Sub

    ''' <summary>
    ''' Calls UnloadConfigurationForm, closes each open recordset before the database that holds
    ''' them, and then clears all the references. An error is passed to errMsg and ends the cleanup
    ''' at that point.
    ''' </summary>
    Private Sub frmLocationList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Integer

        On Error GoTo PROC_ERR

        UnloadConfigurationForm()

        For i = 0 To 2
        Next

        ' Clean up the data access
        If Not rstGridList Is Nothing Then
            rstGridList.Close()
        End If
        If Not rstInstitutions Is Nothing Then
            rstInstitutions.Close()
        End If
        If Not rstDepartments Is Nothing Then
            rstDepartments.Close()
        End If
        If Not rstLocationTypes Is Nothing Then
            rstLocationTypes.Close()
        End If

        If Not dbConfigTempFile Is Nothing Then
            dbConfigTempFile.Close()
        End If
        rstGridList = Nothing
        rstInstitutions = Nothing
        rstDepartments = Nothing
        rstLocationTypes = Nothing
        dbConfigTempFile = Nothing

        Exit Sub

PROC_ERR:
        errMsg(Err(), "Form_Unload", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

	''' <summary>
	''' Highlights the clicked listbox, clears the selection in the other two and writes the chosen
	''' code into the current grid row: list 0 goes to column 2, list 1 to column 3 and list 2 to
	''' column 4.
	''' </summary>
	Private Sub lstLocationDescriptors_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLocationDescriptors.SelectedIndexChanged
		
        Dim index As Integer = lstLocationDescriptors.GetIndex(eventSender)
		Dim CurrentRowIndex As Integer
		
		CurrentRowIndex = -1 ' No row selected
		Dim strLWardText As String ' Location string
		Dim txtPosition As Integer

        Try
            If lstLocationDescriptors(index).Items.Count = 0 Then Exit Sub

            CurrentRowIndex = lstLocationDescriptors(index).SelectedIndex

            ' Select an item in the listbox by code

            If index = 0 Then
                lstLocationDescriptors(0).BackColor = System.Drawing.Color.White
                lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(1).ClearSelected()
                lstLocationDescriptors(2).ClearSelected()
                lstLocationDescriptors(0).Focus()
                ' With no item selected (index -1) the colours change but nothing is written to
                ' the grid.
                If Not CurrentRowIndex >= 0 Then Exit Sub
                lstLocationDescriptors(0).SelectedIndex = CurrentRowIndex
                strLWardText = CStr(lstLocationDescriptors(0).SelectedItem.ToString)
                txtPosition = 0
                If Not String.IsNullOrEmpty(strLWardText) Then
                    txtPosition = strLWardText.IndexOf(ControlChars.Tab)
                End If
                ' The code is the text before the first tab, so an item "A1<tab>Ward A" writes
                ' "A1"; items are always built with a tab on load.
                Dim s As String = strLWardText.Substring(0, txtPosition)
                ' A row count above 1 means there is a row besides the blank new-entry row before
                ' CurrentRow is changed.
                If LocationDataGrid.Rows.Count > 1 Then
                    LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells(2)
                    LocationDataGrid.CurrentRow.Cells(2).Value = s
                End If
            ElseIf index = 1 Then
                lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(1).BackColor = System.Drawing.Color.White
                lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(0).ClearSelected()
                lstLocationDescriptors(2).ClearSelected()
                lstLocationDescriptors(1).Focus()
                If Not CurrentRowIndex >= 0 Then Exit Sub
                lstLocationDescriptors(1).SelectedIndex = CurrentRowIndex
                strLWardText = CStr(lstLocationDescriptors(1).SelectedItem.ToString)
                txtPosition = 0
                If Not String.IsNullOrEmpty(strLWardText) Then
                    txtPosition = strLWardText.IndexOf(ControlChars.Tab)
                End If
                ' Same split as for institutions, writing the department code into column 3.
                Dim s As String = strLWardText.Substring(0, txtPosition)
                If LocationDataGrid.Rows.Count > 1 Then
                    LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells(3)
                    LocationDataGrid.CurrentRow.Cells(3).Value = s
                End If
            ElseIf index = 2 Then
                lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
                lstLocationDescriptors(2).BackColor = System.Drawing.Color.White
                lstLocationDescriptors(0).ClearSelected()
                lstLocationDescriptors(1).ClearSelected()
                lstLocationDescriptors(2).Focus()
                If Not CurrentRowIndex >= 0 Then Exit Sub
                lstLocationDescriptors(2).SelectedIndex = CurrentRowIndex
                strLWardText = CStr(lstLocationDescriptors(2).SelectedItem.ToString)
                txtPosition = 0
                If Not String.IsNullOrEmpty(strLWardText) Then
                    txtPosition = strLWardText.IndexOf(ControlChars.Tab)
                End If
                ' Same split again, writing the location-type code into column 4.
                Dim s As String = strLWardText.Substring(0, txtPosition)
                If LocationDataGrid.Rows.Count > 1 Then
                    LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells(4)
                    LocationDataGrid.CurrentRow.Cells(4).Value = s
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message.ToString & System.Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err(), "lstLocationDescriptors_SelectedIndexChanged", MODULE_NAME, False, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a combo column highlights its listbox (column 2 institutions, 3 departments, 4
    ''' types) and clears the other lists' selections; any other column greys all three and clears
    ''' every selection.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LocationDataGrid.CellClick
        Try
            Select Case e.ColumnIndex
                Case 2

                    lstLocationDescriptors(0).BackColor = System.Drawing.Color.White
                    lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(1).ClearSelected()
                    lstLocationDescriptors(2).ClearSelected()

                Case 3
                    lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(1).BackColor = System.Drawing.Color.White
                    lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(0).ClearSelected()
                    lstLocationDescriptors(2).ClearSelected()
                Case 4
                    lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(2).BackColor = System.Drawing.Color.White
                    lstLocationDescriptors(0).ClearSelected()
                    lstLocationDescriptors(1).ClearSelected()
                Case Else

                    lstLocationDescriptors(0).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(1).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(2).BackColor = System.Drawing.Color.LightGray
                    lstLocationDescriptors(0).ClearSelected()
                    lstLocationDescriptors(1).ClearSelected()
                    lstLocationDescriptors(2).ClearSelected()

            End Select
        Catch exc As Exception
            'handles general errors... execution will terminate
            System.Windows.Forms.MessageBox.Show(exc.Message.ToString & System.Environment.NewLine & "Source:  " & exc.Source.ToString)
            Call errMsg(Err(), "DataGridView1_CellClick", MODULE_NAME, False, False)

        End Try
    End Sub
End Class
End Namespace
