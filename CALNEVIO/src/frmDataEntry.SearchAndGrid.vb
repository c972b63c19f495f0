' Keeps the data-entry form's isolate grid and its code search list in step with what the user
' enters. When a grid value is committed, UpdateAssociatedFields rewrites dependent cells in the
' same row. createSearchView turns lstValueList entries into a code/description table shown in
' dgvSearch, and txtSearchValue_KeyUp filters that table as the user types. Picking a row writes
' its code into the current entry box and runs follow-ups for specimen, organism and ward. The
' m_setvalue flag links the grid events: RowEnter sets it and a successful selection clears it, so
' only a selection that follows a row entry is applied.
Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form


#Region " Codigo generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' Index into DataEntryFields for the field whose value list is loaded; ListLengthChanged
    ''' reloads that field's list.
    ''' </summary>
    Private Property m_CurrentDataEntryField As Integer '--m_CurrentComboBox
    ''' <summary>
    ''' Key into colDataEntryFields for the entry box being edited; the search grid writes the
    ''' chosen code into this box.
    ''' </summary>
    Private Property m_CurrentTextBoxNumber As Integer '--m_CurrentNumBox
    ''' <summary>
    ''' Index into CodeDescriptions used to show the picked description for fields without their own
    ''' handling.
    ''' </summary>
    Private Property m_CurrentTextBoxIndex As Integer '--m_CurrentDiagBox
    ''' <summary>
    ''' Entry boxes whose Tag holds a DataEntryFields index as text; the selection handler reads Tag
    ''' to find the field's dbName.
    ''' </summary>
    Private Property colDataEntryFields As Microsoft.VisualBasic.Collection '--coDataEntryFields 'Collection of data entry field number
    ''' <summary>
    ''' Field definitions indexed by field number; the ESBL and X_BLEE loops below start at 1, so
    ''' entry 0 is never searched there.
    ''' </summary>
    Private Property DataEntryFields As DataField() '--DataEntryFields
    Private Property m_DataEntryDrugs As Drug() '--m_DataEntryDrugs
    Private Property m_DataEntryCurrentDrugs As CurrentDrug() '--m_DataEntryCurrentDrugs
    '--m_DataEntrySpeciesBreakpoints
    Private Property m_DataEntrySpeciesBreakpoints As SpecialBreakpoint()
    '--m_DataEntryAdditionalBreakpoints
    Private Property m_DataEntryAdditionalBreakpoints As CurrentDrug()
    '--m_TextBoxFieldNumbers
    Private Property m_TextBoxFieldNumber As CoreFieldPositions
    '--m_DataFileFieldNumbers
    Private Property m_DataFileFieldNumber As CoreFieldPositions
    '--m_DataEntrySpecimenCodeNumber
    Private Property m_DataEntrySpecimenCodeNumber As String
    ' m_DataEntryElretiaEsbl
    Private Property m_DataEntryElretiaEsbl As String
    '--m_DataEntryLocationType
    Private Property m_DataEntryLocationType As String
    '--m_DataEntryInstitution
    Private Property m_DataEntryInstitution As String
    '--m_DataEntryDepartment
    Private Property m_DataEntryDepartment As String
    'm_EditingTableMode
    Private Property m_EditingTableMode As Boolean
    ' m_QCStrainFound
    Private Property m_QCStrainFound As Boolean
    'm_CurrentPanelNumber 
    Private Property m_CurrentPanelNumber As Integer
    '--m_OriginType
    Private Property m_OriginType As String
#End Region

    ''' <summary>
    ''' Takes the committed text and the DataEntryFields index of its column, and writes derived
    ''' values into other cells of IsolateDisplayGrid's current row. Cells are addressed by column
    ''' name, so each guard on a data-file position must be passed before its named column is
    ''' touched.
    ''' </summary>
    Private Sub UpdateAssociatedFields(ByVal l_GridText As String, ByVal l_DataFieldNumber As Integer)
        Dim i As Integer
        Dim l_dbFieldName As String = String.Empty
        Dim l_ESBLValue As String = String.Empty
        '-----------------------------------
        l_dbFieldName = DataEntryFields(l_DataFieldNumber).dbName
        Dim dgvr As DataGridViewRow = IsolateDisplayGrid.CurrentRow()
        ' update date
        If m_DataFileFieldNumber.DateDataEntry > 0 Then
            ' Any committed field stamps DATE_DATA with today's date when the data file has that
            ' column, not only date fields.
            dgvr.Cells("DATE_DATA").Value = Date.Now.Date
        End If
        Select Case l_dbFieldName
            Case "ORGANISM"
                If m_DataFileFieldNumber.OrganismType > 0 Then
                    ' The type comes from m_DataEntryOrg as already set, not from l_GridText, so
                    ' the organism must be updated before this runs.
                    dgvr.Cells("ORG_TYPE").Value = m_DataEntryOrg.TypeString
                End If
            Case "SPEC_TYPE"
                If m_DataFileFieldNumber.SpecimenTypeNumber > 0 Then
                    Dim dgvc As DataGridViewCell = dgvr.Cells("SPEC_CODE")
                    ' In this grid SPEC_CODE receives the specimen type number and SPEC_TYPE the
                    ' specimen code; here the edited code finds its specimen.
                    Dim spec As Specimen = Specimens.FirstOrDefault(Function(s As Specimen) s.SpecimenCode = l_GridText)
                    Dim l_val As Integer = -1
                    ' A type number such as "12" is stored as the integer 12; an empty or
                    ' non-numeric number clears the cell to DBNull instead.
                    If Int32.TryParse(spec.SpecimenTypeNumber, l_val) Then
                        ' Writes only when the cell holds something and differs, so an equal value
                        ' leaves the row unchanged; a cell whose Value is Nothing is left alone.
                        If (dgvc.Value IsNot Nothing) AndAlso (IsDBNull(dgvc.Value) OrElse dgvc.Value.ToString() <> l_val.ToString()) Then
                            dgvc.Value = l_val
                        End If
                    Else
                        If Not IsDBNull(dgvc.Value) Then
                            dgvc.Value = DBNull.Value
                        End If
                    End If
                End If
            Case "SPEC_CODE"
                Dim dgvc As DataGridViewCell = dgvr.Cells("SPEC_TYPE")
                ' The reverse lookup: the edited type number finds the specimen whose code goes
                ' into SPEC_TYPE.
                Dim spec As Specimen = Specimens.FirstOrDefault(Function(s As Specimen) s.SpecimenTypeNumber = l_GridText)
                ' Without a type number on the match, or without the column in the data file,
                ' SPEC_TYPE is cleared to DBNull.
                If (Not String.IsNullOrEmpty(spec.SpecimenTypeNumber)) AndAlso m_DataFileFieldNumber.SpecimenType > 0 Then
                    If (dgvc.Value IsNot Nothing) AndAlso (IsDBNull(dgvc.Value) OrElse dgvc.Value.ToString() <> spec.SpecimenCode) Then
                        dgvc.Value = spec.SpecimenCode
                    End If
                Else
                    If Not IsDBNull(dgvc.Value) Then
                        dgvc.Value = DBNull.Value
                    End If
                End If
            Case "WARD"
                ' All three ward-related values come from the stored m_DataEntryInstitution,
                ' m_DataEntryDepartment and m_DataEntryLocationType, not from l_GridText.
                If m_DataFileFieldNumber.Institution >= 0 Then
                    Dim dgvc As DataGridViewCell = dgvr.Cells("INSTITUT")
                    If dgvc.Value IsNot Nothing Then
                        If IsDBNull(dgvc.Value) OrElse dgvc.Value <> m_DataEntryInstitution Then
                            dgvc.Value = m_DataEntryInstitution
                        End If
                    End If
                End If
                If m_DataFileFieldNumber.Department >= 0 Then
                    Dim dgvc As DataGridViewCell = dgvr.Cells("DEPARTMENT")
                    If dgvc.Value IsNot Nothing Then
                        If IsDBNull(dgvc.Value) OrElse dgvc.Value <> m_DataEntryDepartment Then
                            dgvc.Value = m_DataEntryDepartment
                        End If
                    End If
                End If
                If m_DataFileFieldNumber.LocationType >= 0 Then
                    Dim dgvc As DataGridViewCell = dgvr.Cells("WARD_TYPE")
                    If dgvc.Value IsNot Nothing Then
                        If IsDBNull(dgvc.Value) OrElse dgvc.Value <> m_DataEntryLocationType Then
                            dgvc.Value = m_DataEntryLocationType
                        End If
                    End If
                End If
            Case "SPEC_DATE"
                ' Age is recalculated only when both the new specimen date and the row's
                ' DATE_BIRTH parse as dates.
                If m_DataFileFieldNumber.Age > 0 And m_DataFileFieldNumber.DateOfBirth > 0 Then
                    If IsDate(l_GridText) And IsDate(dgvr.Cells("DATE_BIRTH").Value) Then
                        dgvr.Cells("AGE").Value = CalculateAge(dgvr.Cells("DATE_BIRTH").Value, CDate(l_GridText), True)

                    End If

                End If
            Case "DATE_BIRTH"
                ' A birth date with a valid SPEC_DATE gives the age at the specimen date; with no
                ' valid specimen date the age is taken as of today.
                If m_DataFileFieldNumber.Age > 0 And m_DataFileFieldNumber.SpecimenDate > 0 Then
                    If (IsDate(l_GridText)) Then
                        Dim dgvc As DataGridViewCell = dgvr.Cells("AGE")
                        Dim dgvcSpec As DataGridViewCell = dgvr.Cells("SPEC_DATE")
                        If (IsDate(dgvcSpec.Value)) Then
                            If (CStr(l_GridText) <> String.Empty) Then
                                Dim l_strDob As String
                                l_strDob = CalculateAge(CDate(l_GridText), dgvcSpec.Value, True)
                                If (dgvc.Value IsNot Nothing) AndAlso ((IsDBNull(dgvc.Value) OrElse dgvc.Value <> l_strDob)) Then
                                    dgvc.Value = l_strDob
                                End If
                            End If
                        Else
                            Dim l_strDob As String
                            l_strDob = CalculateAge(CDate(l_GridText), CDate(System.DateTime.Today.Date), True)
                            If (dgvc.Value IsNot Nothing) AndAlso ((IsDBNull(dgvc.Value) OrElse dgvc.Value <> l_strDob)) Then
                                dgvc.Value = l_strDob
                            End If

                        End If
                    End If
                End If
            ' For a QC strain the patient fields are not real names, so the ID text is copied into
            ' the name columns and organism and specimen get fixed values.
            Case "PATIENT_ID", "FIRST_NAME", "LAST_NAME"
                'New code to fill the names and patient ID
                If m_QCStrainFound Then
                    'The patient ID is filled with the same text in the three fields
                    Select Case l_dbFieldName
                        Case "PATIENT_ID"
                            If (m_DataFileFieldNumber.FirstName > 0) Then dgvr.Cells("FIRST_NAME").Value = l_GridText
                            If (m_DataFileFieldNumber.LastName > 0) Then dgvr.Cells("LAST_NAME").Value = l_GridText
                            If (m_DataFileFieldNumber.FullName > 0) Then dgvr.Cells("FULL_NAME").Value = l_GridText
                        Case "FIRST_NAME"
                            If (m_DataFileFieldNumber.LastName > 0) Then dgvr.Cells("LAST_NAME").Value = l_GridText
                        Case "LAST_NAME"
                            If (m_DataFileFieldNumber.FirstName > 0) Then dgvr.Cells("FIRST_NAME").Value = l_GridText
                        Case "FULL_NAME"
                            If (m_DataFileFieldNumber.FullName > 0) Then dgvr.Cells("FULL_NAME").Value = l_GridText
                    End Select
                    If m_DataFileFieldNumber.Organism >= 0 Then dgvr.Cells("ORGANISM").Value = m_DataEntryOrg.Code
                    If m_DataFileFieldNumber.OrganismType > 0 Then dgvr.Cells("ORG_TYPE").Value = m_DataEntryOrg.TypeString
                    ' The specimen is the entry at SpecimenTypeNumberListPositions(99), paired
                    ' with type number "99" written into SPEC_CODE.
                    If (m_DataFileFieldNumber.SpecimenType > 0) Then dgvr.Cells("SPEC_TYPE").Value = Specimens(SpecimenTypeNumberListPositions(99)).SpecimenCode
                    If (m_DataFileFieldNumber.SpecimenTypeNumber >= 0) Then dgvr.Cells("SPEC_CODE").Value = "99"

                    ' For laboratories with country code ARG the current panel number is reset to
                    ' 0.
                    If Laboratory.CountryCode = "ARG" Then
                        m_CurrentPanelNumber = 0
                    End If
                End If
            ' Maps "+" to "P", "-" to "N" and empty to empty; any other text leaves the stored
            ' value empty because it is cleared first. X_BLEE is written only when some field from
            ' index 1 on has that dbName.
            Case "ESBL"
                m_DataEntryElretiaEsbl = String.Empty
                For i = 1 To UBound(DataEntryFields)
                    ' Reusing l_dbFieldName here does not affect the outer Select, whose value was
                    ' taken before the loop.
                    l_dbFieldName = DataEntryFields(i).dbName
                    If l_dbFieldName = "X_BLEE" Then
                        Select Case l_GridText
                            Case "+"
                                m_DataEntryElretiaEsbl = "P"
                            Case "-"
                                m_DataEntryElretiaEsbl = "N"
                            Case ""
                                m_DataEntryElretiaEsbl = String.Empty
                        End Select
                        dgvr.Cells("X_BLEE").Value = m_DataEntryElretiaEsbl
                        Exit For
                    End If
                Next
            ' The reverse mapping is case-insensitive through UCase, so "p" gives "+"; any other
            ' text writes an empty ESBL value.
            Case "X_BLEE"
                m_DataEntryElretiaEsbl = l_GridText
                For i = 1 To UBound(DataEntryFields)
                    l_dbFieldName = DataEntryFields(i).dbName
                    If l_dbFieldName = "ESBL" Then
                        Select Case UCase(l_GridText)
                            Case "P"
                                l_ESBLValue = "+"
                            Case "N"
                                l_ESBLValue = "-"
                            Case ""
                                l_ESBLValue = String.Empty
                        End Select
                        dgvr.Cells("ESBL").Value = l_ESBLValue
                        Exit For
                    End If
                Next
        End Select
        dgvr = Nothing
    End Sub

    ''' <summary>
    ''' In table-editing mode the entered cell goes straight into edit with its text selected, and
    ''' its text before editing is kept in m_oldCellValue.
    ''' </summary>
    Private Sub IsolateDisplayGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles IsolateDisplayGrid.CellEnter
        If m_EditingTableMode Then
            IsolateDisplayGrid.BeginEdit(True)
            m_oldCellValue = IsolateDisplayGrid(e.ColumnIndex, e.RowIndex).Value.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Builds a RowFilter where every typed word must occur in code or desc. For "ab cd" the filter
    ''' is "(code LIKE '%ab%' OR desc LIKE '%ab%') AND (code LIKE '%cd%' OR desc LIKE '%cd%')";
    ''' empty text gives an empty filter, which shows all rows.
    ''' </summary>
    Private Sub txtSearchValue_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearchValue.KeyUp
        Dim filter As String = String.Empty
        ' Runs of spaces produce empty words, which the check below skips.
        Dim words() As String = txtSearchValue.Text.Split(New Char() {" "c})
        For Each word As String In words
            If Not String.IsNullOrEmpty(word) Then
                Dim l_safeWord As New System.Text.StringBuilder()
                For Each ch As Char In word
                    Select Case ch
                        ' A single quote is doubled so it stays inside the quoted LIKE pattern.
                        Case "'"c
                            l_safeWord.Append("''")
                        ' Brackets and LIKE wildcards are wrapped in brackets so they match as
                        ' literal characters.
                        Case "["c, "]"c, "*"c, "%"c
                            l_safeWord.Append("[").Append(ch).Append("]")
                        Case Else
                            l_safeWord.Append(ch)
                    End Select
                Next
                Dim l_filterWord As String = String.Format("(code LIKE '%{0}%' OR desc LIKE '%{0}%')", l_safeWord.ToString())
                If String.IsNullOrEmpty(filter) Then
                    filter = l_filterWord
                Else
                    filter &= String.Format(" AND {0}", l_filterWord)
                End If
            End If
        Next
        m_DVsearch.RowFilter = filter
        ' Clearing the selection keeps a filtered row from being taken as the user's pick.
        dgvSearch.ClearSelection()

    End Sub


    ''' <summary>
    ''' Builds a code/description table from lstValueList and lays dgvSearch over the list at the
    ''' same size. Errors go to a message box and are not rethrown.
    ''' </summary>
    Private Sub createSearchView()
        Dim dt As New DataTable()
        dt.Columns.Add("code")
        dt.Columns.Add("desc")
        Try
            ' Only the first item is examined: if it has a tab after its first character, a blank
            ' item is put at the top of lstValueList. After that the first item is blank, so a
            ' later call inserts no second blank.
            For i As Integer = 0 To lstValueList.Items.Count - 1
                Dim item As String = CStr(lstValueList.Items(i)).Trim()
                Dim indx = item.IndexOf(ControlChars.Tab)
                If indx > 0 Then
                    lstValueList.Items.Insert(0, "")
                End If
                Exit For
            Next

            For i As Integer = 0 To lstValueList.Items.Count - 1
                Dim item As String = CStr(lstValueList.Items(i)).Trim()
                Dim row As DataRow = dt.NewRow()
                ' An item of at least three characters, with no "=", is split at its first tab:
                ' "AB1" Tab "Some text" gives code "AB1" and desc "Some text". Every other item
                ' goes into desc alone with code left DBNull, so selecting it does nothing.
                If (Not String.IsNullOrEmpty(item) And item.Length >= 3 And item.IndexOf("=") < 0) Then
                    Dim indx = item.IndexOf(ControlChars.Tab)
                    If indx > 0 Then
                        row("code") = item.Substring(0, indx)
                        row("desc") = item.Substring(indx + 1, item.Length - (indx + 1))
                    Else
                        row("desc") = item
                    End If
                Else
                    row("desc") = item
                End If
                dt.Rows.Add(row)
            Next

            ' The table's DefaultView is the view the search box filters.
            m_DVsearch = dt.DefaultView

            With dgvSearch
                .DataSource = m_DVsearch
                .Top = lstValueList.Top
                .Left = lstValueList.Left
                .Height = lstValueList.Height
                .Width = lstValueList.Width
                .Visible = True
                ' The code column gets ten pixels per header character, 40 for the header "code",
                ' and the description column takes the rest of the width.
                .Columns(0).Width = dgvSearch.Columns(0).HeaderText.Length * 10
                .Columns(1).Width = dgvSearch.Width - dgvSearch.Columns(0).HeaderText.Length * 10
                .ScrollBars = ScrollBars.Vertical
                .RowHeadersVisible = False
                .ColumnHeadersVisible = False
                .ReadOnly = True
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                dgvSearch.CellBorderStyle = DataGridViewCellBorderStyle.None
                .ClearSelection()
                ' No row starts selected or current, so nothing is applied until the user moves
                ' onto a row.
                .CurrentCell = Nothing
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
        End Try

    End Sub

    Private Property m_DVsearch As DataView
    ''' <summary>
    ''' Entering a row arms the selection handler; a selection change without a preceding row entry
    ''' is ignored.
    ''' </summary>
    Private Sub dgvSearch_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSearch.RowEnter
        m_setvalue = True

    End Sub

    Private Property m_setvalue As Boolean

    ''' <summary>
    ''' Applies the picked row to the current entry box. Only codes of one to three characters are
    ''' accepted; DBNull, empty or longer codes leave the box untouched and m_setvalue still set.
    ''' </summary>
    Private Sub dgvSearch_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSearch.SelectionChanged
        Dim l_Code As String = String.Empty
        Dim l_LineText As String = String.Empty
        Dim l_DataFieldNumber As Integer
        Dim l_strcolDataEntryFields As String


        Try
            If Not m_setvalue Then
                Exit Sub
            End If
            If dgvSearch.Rows.Count <= 0 Then
                Exit Sub
            End If
            Dim CurrentRow As Integer = dgvSearch.CurrentRow.Index
            Dim l_obj = dgvSearch.Rows(CurrentRow).Cells(0).Value
            If Not IsDBNull(l_obj) Then
                l_Code = l_obj.ToString()
                If Not String.IsNullOrEmpty(l_Code) Then
                    Select Case l_Code.Length
                        Case 1 To 3
                        Case Else
                            Exit Sub
                    End Select
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            l_LineText = dgvSearch.Rows(CurrentRow).Cells(1).Value.ToString()
            colDataEntryFields(m_CurrentTextBoxNumber).Text = l_Code
            ' Val turns the box's Tag text into the DataEntryFields index; a non-numeric Tag gives
            ' 0.
            l_strcolDataEntryFields = DataEntryFields(CInt(Val(colDataEntryFields(m_CurrentTextBoxNumber).Tag))).dbName

            Select Case l_strcolDataEntryFields
                Case "SPEC_TYPE"
                    If m_TextBoxFieldNumber.SpecimenType >= 0 Then
                        ' The description is checked against the box, shown next to it, and the
                        ' change is passed on with the same field index.
                        CheckValidTextBoxEntry(FieldValues(m_TextBoxFieldNumber.SpecimenType), l_LineText, False)
                        CodeDescriptions(m_TextBoxFieldNumber.SpecimenType).Text = l_LineText
                        TextBoxValueChanged(CInt(Val(colDataEntryFields(m_CurrentTextBoxNumber).Tag)))
                    End If
                Case "ORGANISM"
                    If m_TextBoxFieldNumber.Organism >= 0 Then
                        CheckValidTextBoxEntry(FieldValues(m_TextBoxFieldNumber.Organism), l_LineText, False)
                        ' The organism code is trimmed and padded or cut to three characters, so
                        ' "AB" becomes "AB" followed by a space.
                        m_DataEntryOrg.Code = Strings.Left(Trim(FieldValues(m_TextBoxFieldNumber.Organism).Text) & Space(3), 3)
                        m_DataEntryOrg.name = ivOrganismDictTranslate(l_LineText)
                        CodeDescriptions(m_TextBoxFieldNumber.Organism).Text = m_DataEntryOrg.name
                        ' InStr returns 1 only when the description starts with "Salmonella".
                        If InStr(l_LineText, "Salmonella") = 1 Then
                            CheckSalmonella(l_LineText)
                        End If
                        ' l_DataFieldNumber carries the organism type value into TypeValue here;
                        ' it is set again to the field number further down.
                        GetOrganismType(l_DataFieldNumber, m_DataEntryOrg.TypeString)
                        m_DataEntryOrg.TypeValue = l_DataFieldNumber
                        ' The panel is chosen from the new organism and the current specimen code
                        ' before drug panels are reset, exception rules run and antibiotic boxes
                        ' are placed, so those steps see the new organism.
                        GetPanel(m_CurrentPanelNumber, m_DataEntryOrg, m_DataEntrySpecimenCodeNumber)
                        ResetDrugPanelsSelective()
                        ExceptionLoop(m_DataEntryOrg, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_DataEntrySpeciesBreakpoints, m_DataEntryAdditionalBreakpoints, True)
                        PlaceAbxTextBoxes(False)
                    End If
                Case "WARD"
                    ' Choosing a ward fills the institution, department and location-type boxes
                    ' from the stored values when those boxes exist.
                    If m_TextBoxFieldNumber.Location >= 0 Then
                        CheckValidTextBoxEntry(FieldValues(m_TextBoxFieldNumber.Location), l_LineText, False)
                        If m_TextBoxFieldNumber.Institution >= 0 Then
                            FieldValues(m_TextBoxFieldNumber.Institution).Text = m_DataEntryInstitution
                        End If
                        If m_TextBoxFieldNumber.Department >= 0 Then
                            FieldValues(m_TextBoxFieldNumber.Department).Text = m_DataEntryDepartment
                        End If
                        If m_TextBoxFieldNumber.LocationType >= 0 Then
                            FieldValues(m_TextBoxFieldNumber.LocationType).Text = m_DataEntryLocationType
                        End If

                    End If
                Case Else
                    CodeDescriptions(CInt(m_CurrentTextBoxIndex)).Text = l_LineText
            End Select
            ' Only a positive field number from the box's Tag updates the stored current value.
            l_DataFieldNumber = CInt(colDataEntryFields(m_CurrentTextBoxNumber).Tag)
            If l_DataFieldNumber > 0 Then
                UpdateTextBoxCurrentValue(l_DataFieldNumber, l_Code)
            End If
            If g_IfUseExpertRulesDataEntry Then
                AdjustAntibioticBackgroundAndInterpretation(0)
            End If
            ' Disarmed after success, so later selection changes, such as those caused by
            ' filtering, are not applied until another row is entered.
            m_setvalue = False
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString & " Sub: '" & "dgvSearch_SelectionChanged" & "'")
        End Try

    End Sub

    Private Property m_oldCellValue As String

    ''' <summary>
    ''' Reloads lstValueList for the current field, passing the chosen list length from the combo
    ''' box.
    ''' </summary>
    Private Sub ListLengthChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ListLengthBox.SelectedIndexChanged   '--lngth_Change handles ListLengthBox.Change
        Dim ListLength As ComboBox = CType(s, ComboBox)

        With DataEntryFields(m_CurrentDataEntryField)
            UpdateValueList(m_CurrentDataEntryField, DataEntryFields, .dbName, .dbType, ivFieldDictTranslate(.Description), lstValueList, ListLength.SelectedItem, .dbLength, m_OriginType, False, "")

        End With

    End Sub

    ''' <summary>
    ''' Only date columns get a message, titled with the column header; data errors in other columns
    ''' show nothing.
    ''' </summary>
    Private Sub IsolateDisplayGrid_DataErrorHandler(ByVal s As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles IsolateDisplayGrid.DataError
        If IsolateDisplayGrid.Item(e.ColumnIndex, e.RowIndex).ValueType Is GetType(DateTime) Then
            MessageBox.Show(ivDictTranslate("Please enter a valid date."), IsolateDisplayGrid.Columns(e.ColumnIndex).HeaderText)
        End If
    End Sub


    ''' <summary>
    ''' In GLASS mode, hooks CalculateGlassInfectionOrigin to the TextChanged event of the boxes for
    ''' specimen date, admission date and ward type. Boxes with a non-numeric Tag are skipped.
    ''' </summary>
    Private Sub BindInfectionOriginEvents()
        If Laboratory.GlassMode Then
            Dim iFields As Integer = 0
            For Each box As TextBox In FieldValues
                Dim fldNum As Integer = 0
                If Integer.TryParse(box.Tag.ToString(), fldNum) Then
                    Select Case DataEntryFields(fldNum).dbName
                        Case "SPEC_DATE", "DATE_ADMIS", "WARD_TYPE"
                            AddHandler box.TextChanged, AddressOf CalculateGlassInfectionOrigin
                            iFields += 1
                        Case Else
                            'fields not used for calculation
                    End Select
                End If
            Next
            ' Anything other than three hooked boxes throws; the handlers already added stay
            ' attached when it does.
            If (iFields <> 3) Then
                Throw New MissingFieldException(ivDictTranslate("One or more required GLASS fields are missing!"))
            End If
        End If
    End Sub
End Class
End Namespace
