' Handles data entry for one isolate record on a form whose working copy is kept in an in-memory
' DataTable and mirrored to a DAO recordset. Typed search text is matched against a value list,
' and saving gathers hidden field values and text box contents into a DataTable row. The same
' values are copied column by column into the recordset, and primary-key conflicts are retried as
' a new record. Antibiotic result boxes are laid out in four-column grids, one grid per test
' method, either in file order or in the order of the selected test panel. In grid editing mode,
' each edited cell is checked as an antibiotic result or against its field's rules.
Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    Private Sub txtSearchValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearchValue.TextChanged

        ' Zero means no field is current, so typing does nothing.
        If m_CurrentDataEntryField > 0 Then

            With DataEntryFields(m_CurrentDataEntryField)
                ' Searching only runs while the flag is False and the search grid is hidden;
                ' leaving the box resets the flag.
                If m_IfSearchingText = False Then

                    'Search lists and set the next unmatched character
                    If dgvSearch.Visible = False Then
                        ' Passes PreviousSearchText along with the text box so the next unmatched
                        ' character can be found relative to the last search.
                        SearchValueList(m_CurrentDataEntryField, _
                         DataEntryFields(), .dbName, .dbType, .Description, .dbLength, _
                         PreviousSearchText, txtSearchValue, _
                         lstValueList, _
                         ListLengthBox.SelectedItem, m_OriginType)
                    End If

                Else

                End If
            End With
        End If
    End Sub

    Private Sub txtSearchValue_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearchValue.Leave

        ' Re-enables list searching the next time the text changes.
        m_IfSearchingText = False

    End Sub

    'Verifies and saves items in the database data entry table for the current isolate
    Private Function SaveData(ByVal InitMode As DataEntryInitMode) As Boolean

        Dim strDateTest As String
        Dim dtTempTextBox As TextBox
        Dim rowIndex As Integer

        strDateTest = String.Empty
        dtTempTextBox = New TextBox

        ' Errors from any call below, including SetIsolateFields and InitializeRecord, land in
        ' ErrHandler.
        On Error GoTo ErrHandler

        If m_EditingIsolate Then
            ' When editing, the key comes from the selected grid row's OriginalRowIndexKey cell,
            ' not from the grid's display position, so sorting the grid does not change which
            ' record is written.
            rowIndex = CInt(Me.IsolateDisplayGrid.SelectedRows(0).Cells(OriginalRowIndexKey).Value)
            SetIsolateFields(rowIndex, m_EditingIsolate, False)
        Else
            ' -1 with update False makes SetIsolateFields build and append a new row.
            SetIsolateFields(-1, m_EditingIsolate, False)
        End If

        ' The record is reinitialised only after the write succeeds, so a failed save leaves the
        ' entered values on screen.
        InitializeRecord(InitMode)

        SaveData = True
        Me.DataIsModified = False

        Exit Function

ErrHandler:
        ' Set first so any error path returns False unless a retry reaches the success lines.
        SaveData = False

        Select Case Err.Number
            ' Example: if the conflict arises inside the SetIsolateFields call made for editing,
            ' m_EditingIsolate becomes False and Resume re-runs that same call, now with update
            ' False, so the record is appended as a new row instead.
            Case 3021 'Adding conflicting record for primary key
                'This error would be returned when saving
                'Reset and resave at current data entry field
                m_EditingIsolate = False
                Resume
            Case Else

                ' Reported without the two optional flags set, then the function leaves with
                ' False.
                errMsg(Err, "SaveData", MODULE_NAME, False, False)
                Exit Function

        End Select
        ' Any other error is reported and SaveData returns False, leaving the record and the
        ' modified flag as they were.
        Resume Next

    End Function

    Private Sub SetIsolateFields(ByVal rowPrimaryKey As Integer, ByVal update As Boolean, ByVal tableEditMode As Boolean)
        Dim CurrentField As Integer
        Dim strTempFieldName As String
        Dim strTempValue As String
        Dim CurrentDataEntry As Integer
        Dim IsolateRow As DataRow

        ' Three cases: update with a non-negative key edits the found row; update False always
        ' builds a new row and ignores the key; update True with a negative key is rejected.
        If (update = True) AndAlso (rowPrimaryKey >= 0) Then
            IsolateRow = IsolateDataTable.Rows.Find(rowPrimaryKey)
        ElseIf update = False Then
            IsolateRow = IsolateDataTable.NewRow
        Else
            Throw New ArgumentException(String.Format("Invalid arguments: {0},{1}", rowPrimaryKey, update))
        End If
        With IsolateRow
            ' The last DataTable column is excluded, and column n is paired with DataEntryFields(n
            ' + 1), so that array is one-based relative to the columns.
            For CurrentField = 0 To IsolateDataTable.Columns.Count - 2
                ' Hidden fields get no text box, so their values come from form state rather than
                ' user input.
                If DataEntryFields(CurrentField + 1).Category = "HIDDEN" Then
                    Select Case DataEntryFields(CurrentField + 1).dbName
                        Case "COUNTRY_A"
                            IsolateRow("COUNTRY_A") = m_DataEntryCountryCode
                        Case "LABORATORY"
                            IsolateRow("LABORATORY") = m_DataEntryLaboratoryCode
                        Case "DATE_DATA"
                            IsolateRow("DATE_DATA") = Date.Now.Date
                        Case "SPEC_CODE"
                            IsolateRow("SPEC_CODE") = m_DataEntrySpecimenCodeNumber

                        Case "ORG_TYPE"
                            IsolateRow("ORG_TYPE") = m_DataEntryOrg.TypeString
                        Case "ORIGIN"
                            IsolateRow("ORIGIN") = m_DataEntryOrigin
                        Case "X_BLEE"
                            IsolateRow("X_BLEE") = m_DataEntryElretiaEsbl

                        Case Else
                            ' Any other hidden field takes its value from
                            ' m_DataEntryHiddenFieldValue at the zero-based column index.
                            IsolateRow(DataEntryFields(CurrentField + 1).dbName) = m_DataEntryHiddenFieldValue(CurrentField)

                    End Select
                End If
            Next CurrentField

            Dim oBox As TextBox
            'for each item in the collection
            'add to the data recordset
            If tableEditMode = False Then
                For Each oBox In colDataEntryFields
                    ' Val yields 0 for a Tag with no leading number, so such a box maps to entry
                    ' 0; negative tags are skipped below.
                    CurrentDataEntry = Val(oBox.Tag)

                    If CurrentDataEntry >= 0 Then

                        With DataEntryFields(CurrentDataEntry)
                            strTempFieldName = .dbName
                            Select Case .dbType
                                Case FieldTypes.Text, FieldTypes.Antibiotic
                                    strTempValue = String.Empty

                                    If g_TwoByteSystem = False Then
                                        Dim fieldLength As Integer = .dbLength
                                        strTempValue = oBox.Text.Trim
                                        ' Example: dbLength 5 and text " abc def " trims to "abc
                                        ' def", cuts to "abc d", and the second Trim removes any
                                        ' space left at the cut.
                                        If strTempValue.Length > fieldLength Then
                                            strTempValue = strTempValue.Substring(0, fieldLength).Trim
                                        End If
                                    Else
                                        ' Two-byte systems cut by LeftDoubleByte instead of by
                                        ' character count.
                                        strTempValue = Trim(LeftDoubleByte(Trim(oBox.Text), .dbLength))
                                    End If
                                    IsolateRow(strTempFieldName) = strTempValue
                                Case FieldTypes.Date_
                                    Dim dtTempDate As Date = Date.MinValue
                                    ' Unparsable text and Date.MinValue both store DBNull, so an
                                    ' empty box clears the date.
                                    If Date.TryParse(oBox.Text, dtTempDate) AndAlso dtTempDate <> Date.MinValue Then
                                        IsolateRow(strTempFieldName) = dtTempDate
                                    Else
                                        IsolateRow(strTempFieldName) = DBNull.Value
                                    End If
                                Case Else
                                    ' Other types are cut to dbLength characters before trimming,
                                    ' so the stored length can be shorter than dbLength.
                                    IsolateRow(strTempFieldName) = Trim(Strings.Left(oBox.Text, .dbLength))
                            End Select
                        End With
                    End If
                Next
            End If

            If update = True Then
                ' The key is used as a recordset offset from the first record, so the recordset
                ' order must match the order that assigned the keys.
                m_rstDataEntryFile.MoveFirst()
                m_rstDataEntryFile.Move(rowPrimaryKey)
                m_rstDataEntryFile.Edit()
            Else
                ' A new row's key is the row count before it is added; example: with 12 rows the
                ' new row gets 12, matching its offset in the recordset.
                IsolateRow(OriginalRowIndexKey) = IsolateDataTable.Rows.Count
                IsolateDataTable.Rows.Add(IsolateRow)
                ' AddNew must come after the row is added so that the field copy below fills the
                ' pending recordset record.
                m_rstDataEntryFile.AddNew()
            End If
            For i As Integer = 0 To IsolateRow.Table.Columns.Count - 1
                ' If the column is not "originalrowindex", copy the value to the DAO datatable
                ' This is hacky, but it prevents us from trying to save a value for originalrowindex
                ' to the non-util tables, which would prevent the record from saving
                If IsolateRow.Table.Columns(i).ColumnName <> OriginalRowIndexKey Then
                    ' Columns are copied by position, so the DataTable and the recordset must list
                    ' their fields in the same order.
                    m_rstDataEntryFile.Fields(i).Value() = IsolateRow(i)
                End If
            Next
            m_rstDataEntryFile.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            ' Applies to IsolateRow through the With block, marking it unchanged once the
            ' recordset has been updated.
            .AcceptChanges()
        End With
    End Sub

    Private Sub PlaceAbxTextBoxes(ByRef IfShowAllAntibiotics As Boolean)

        Dim DrugCol As Integer, DrugRow As Integer, l_TestMethod As Integer
        Dim i As Integer, CurrentAbxLine As Integer, l_txtAntibioticStartTop As Integer

        Dim l_VisibleDrugsCountByMethod(2) As Integer
        Dim LastVisibleDrug(2) As Integer

        Dim l_MaxMethodShownRowCount As Integer

        On Error GoTo ErrHandler

        ' Clears the per-method display order before AddCurrentAbxTextBox refills it.
        ReDim m_DrugNumberInPanelSequence(2, m_NumDrugsInFile)

        'Account for drug names printed to the right of the category title and result text box
        If g_UsingBidirectionalLanguage = True Then
            ' With a right-to-left language, the label sits 60 twips from the left and the result
            ' box starts 60 twips past the label's right edge.
            lblAntibiotics(0).Left = VB6.TwipsToPixelsX(60)
            txtAntibiotics(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblAntibiotics(0).Left) + VB6.PixelsToTwipsX(lblAntibiotics(0).Width) + 60)
        End If

        l_txtAntibioticStartTop = VB6.PixelsToTwipsY(FieldValues(0).Top)

        Dim TestPanelDefined As Boolean
        ' Panel number 0 means no panel is selected; otherwise any drug with a nonzero entry for
        ' the panel marks it as defined.
        If m_CurrentPanelNumber = 0 Then
            'Search to see if current organism has defined test panels
            TestPanelDefined = False
        Else
            For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                If m_DataEntryDrugPanels(m_CurrentPanelNumber, CurrentAbxLine) <> 0 Then
                    TestPanelDefined = True
                End If
            Next CurrentAbxLine

        End If

        'If no test panel defined, or told to show all antibiotics instead of just those defined in the current test panel:
        'place each defined antibiotic text box in the category imported in BKEXT/MPROP file import 
        'place all antibiotics on the line in which they were imported in the BKEXT/MPROP file import 
        Dim ShownDrugCategoryCount(2) As Boolean

        ' Show-all layout: every drug is placed in file order, and each method's grid gets its own
        ' rows and columns.
        If TestPanelDefined = False Or IfShowAllAntibiotics = True Then

            For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)

                AddCurrentAbxTextBox(DrugCol, DrugRow, l_TestMethod, CurrentAbxLine, l_txtAntibioticStartTop, l_VisibleDrugsCountByMethod, LastVisibleDrug)

            Next CurrentAbxLine

            'display all test methods that have at least one drug defined
            l_TestMethod = 0
            Do
                For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                    ' A method's option is marked available as soon as one drug using that method
                    ' is found.
                    If m_DataEntryDrugs(CurrentAbxLine).TestMethod = l_TestMethod Then
                        ShownDrugCategoryCount(l_TestMethod) = True
                        Exit For
                    End If
                Next CurrentAbxLine

                l_TestMethod = l_TestMethod + 1
            Loop Until l_TestMethod > 2

        Else
            'If a test panel is defined:
            'place defined antibiotics according to the test panel definition
            'don't place any undefined antibiotics

            'Deselect any abx not in test panel
            Dim drugWasAdded(UBound(m_DataEntryDrugs)) As Boolean
            For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                drugWasAdded(CurrentAbxLine) = False
            Next CurrentAbxLine

            'first add abx defined in the panel
            For i = 1 To UBound(m_DataEntryDrugs)
                For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                    If m_DataEntryDrugPanels(m_CurrentPanelNumber, CurrentAbxLine) = i Then
                        AddCurrentAbxTextBox(DrugCol, DrugRow, l_TestMethod, CurrentAbxLine, l_txtAntibioticStartTop, l_VisibleDrugsCountByMethod, LastVisibleDrug)
                        drugWasAdded(CurrentAbxLine) = True
                        Exit For
                    End If
                Next CurrentAbxLine
            Next i

            'hide the ones not defined in the panel
            For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                If drugWasAdded(CurrentAbxLine) = False Then
                    ' The control arrays are zero-based while drug numbers start at 1, hence the
                    ' minus one.
                    lblAntibiotics(CInt(CurrentAbxLine - 1)).Visible = False
                    txtAntibiotics(CInt(CurrentAbxLine - 1)).Visible = False
                    txtAntibioticInterpretation(CInt(CurrentAbxLine - 1)).Visible = False
                End If
            Next


            'check all test methods that have at least one drug defined
            For CurrentAbxLine = 1 To UBound(m_DataEntryDrugs)
                ' A method is marked available for every drug with a nonzero panel entry.
                If m_DataEntryDrugPanels(m_CurrentPanelNumber, CurrentAbxLine) <> 0 Then
                    ShownDrugCategoryCount(m_DataEntryDrugs(CurrentAbxLine).TestMethod) = True
                End If
            Next CurrentAbxLine

        End If

        l_TestMethod = 0
        Do
            ' Methods with no drug to show are disabled.
            optTestMethod(l_TestMethod).Enabled = ShownDrugCategoryCount(l_TestMethod)
            l_TestMethod = l_TestMethod + 1
        Loop Until l_TestMethod > 2

        'Select default test method if it was found
        If ShownDrugCategoryCount(Laboratory.DefaultTestMethod) Then
            optTestMethod(Laboratory.DefaultTestMethod).Checked = True
        Else
            'or else select the first Test Method found
            l_TestMethod = 0
            Do
                If ShownDrugCategoryCount(l_TestMethod) = True Then
                    optTestMethod(l_TestMethod).Checked = True
                    Exit Do
                End If
                l_TestMethod = l_TestMethod + 1
            Loop Until l_TestMethod > 2
        End If

        'Place anitbiotic profile combo
        lblAntibioticPanels.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(FieldValues(0).Top) + VB6.PixelsToTwipsY(FieldValues(0).Height) * TextBoxesPerFrame(m_ResultsFrame)))
        cmbAntibioticPanels.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(FieldValues(0).Top) + VB6.PixelsToTwipsY(FieldValues(0).Height) * TextBoxesPerFrame(m_ResultsFrame))) + 2
        cmbAntibioticPanels.Left = FieldValues(0).Left

        ' Filled only once: index 0 is "All antibiotics" and indexes 1 to 20 are the profiles, so
        ' the selected index equals the panel number.
        If cmbAntibioticPanels.Items.Count = 0 Then
            With cmbAntibioticPanels
                .Items.Add(ivDictTranslate("All antibiotics"))
                For CurrentAbxLine = 1 To 20
                    .Items.Add(ivOrganismDictTranslate(g_ProfileNames(CurrentAbxLine)))
                Next CurrentAbxLine
                .SelectedIndex = 0
            End With
        End If

        If IfShowAllAntibiotics = False Then
            cmbAntibioticPanels.SelectedIndex = m_CurrentPanelNumber
        End If

        For i = 0 To 2
            ' All three options share one row, two combo heights below the last field row.
            optTestMethod(i).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FieldValues(0).Top) + VB6.PixelsToTwipsY(FieldValues(0).Height) * TextBoxesPerFrame(m_ResultsFrame) + VB6.PixelsToTwipsY(cmbAntibioticPanels.Height) * 2)
            optTestMethod(1).Left = CInt(optTestMethod(1).Parent.Width / 2 - 55)
            optTestMethod(2).Left = CInt(optTestMethod(2).Parent.Width - 120)
        Next i

        'Place Interpretation Result Box
        picAntibioticResults(0).Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(FieldValues(0).Top) + VB6.PixelsToTwipsY(FieldValues(0).Height) * (TextBoxesPerFrame(m_ResultsFrame) + 3)))
        ' All three result boxes overlap at the same position, presumably so the selected method
        ' decides which one is seen.
        For i = 0 To 2
            With picAntibioticResults(i)
                .Top = picAntibioticResults(0).Top
                .Left = picAntibioticResults(0).Left
                .Width = picAntibioticResults(0).Width
                .BorderStyle = BorderStyle.None

                If l_VisibleDrugsCountByMethod(i) <> 0 Then
                    ' Height reaches the top of the method's last placed drug plus one and a half
                    ' box heights; an empty method gets the height of one row.
                    .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtAntibiotics(LastVisibleDrug(i) - 1).Top) + VB6.PixelsToTwipsY(txtAntibiotics(LastVisibleDrug(i) - 1).Height) * 1.5)
                Else
                    .Height = VB6.TwipsToPixelsY(l_txtAntibioticStartTop + VB6.PixelsToTwipsY(txtAntibiotics(0).Height) * 1.5)
                End If

                ' The tallest box, in twips, sets the frame height so that any method's grid fits.
                If VB6.PixelsToTwipsY(.Height) > l_MaxMethodShownRowCount Then l_MaxMethodShownRowCount = VB6.PixelsToTwipsY(.Height)
            End With
        Next i

        Frames(m_ResultsFrame).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picAntibioticResults(0).Top) + (l_MaxMethodShownRowCount) + (VB6.PixelsToTwipsY(FieldValues(0).Height)))
        'Add modifier field used to carry carats
        Frames(FrameCount).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdOriginType.Top) + VB6.PixelsToTwipsY(Frames(m_ResultsFrame).Top) + VB6.PixelsToTwipsY(Frames(m_ResultsFrame).Height))
        Call AdjustAntibioticBackgroundAndInterpretation(0)

        Exit Sub

ErrHandler:
        errMsg(Err, "PlaceAbxTextBoes", MODULE_NAME, False, False)

        ' Layout keeps going after a failing statement, so one bad control does not stop the rest
        ' from being placed.
        Resume Next
    End Sub

    Private Sub AddCurrentAbxTextBox(ByRef DrugCol As Integer, ByRef DrugRow As Integer, ByRef l_TestMethod As Integer, ByVal l_CurrentDrugIndex As Integer, _
                                     ByVal l_txtAntibioticStartTop As Integer, ByRef l_VisibleDrugsCountByMethod() As Integer, ByRef LastVisibleDrug() As Integer)

        ' The drug's method is returned through l_TestMethod, and its count and last-placed drug
        ' are updated for PlaceAbxTextBoxes.
        l_TestMethod = m_DataEntryDrugs(l_CurrentDrugIndex).TestMethod
        LastVisibleDrug(l_TestMethod) = l_CurrentDrugIndex

        l_VisibleDrugsCountByMethod(l_TestMethod) = l_VisibleDrugsCountByMethod(l_TestMethod) + 1

        ' Static keeps counting across calls, so each box placed gets a tab index after the third
        ' method option, in placement order.
        Static i As Integer
        i = i + 1

        txtAntibiotics(CInt(l_CurrentDrugIndex - 1)).TabIndex = optTestMethod(2).TabIndex + i
        ' Records which drug sits at each one-based position within its method's grid.
        m_DrugNumberInPanelSequence(l_TestMethod, l_VisibleDrugsCountByMethod(l_TestMethod)) = l_CurrentDrugIndex
        ' Four columns per method; example: the 6th drug of a method gets column (5 Mod 4) + 1 = 2
        ' and row 5 \ 4 + 1 = 2.
        DrugCol = CInt((l_VisibleDrugsCountByMethod(l_TestMethod) - 1) Mod 4 + 1)
        DrugRow = CInt((l_VisibleDrugsCountByMethod(l_TestMethod) - 1) \ 4 + 1)

        'Configure label
        With lblAntibiotics(CInt(l_CurrentDrugIndex - 1))
            ' Rows are 250 twips apart, starting at the top of the first field box.
            .Top = VB6.TwipsToPixelsY(l_txtAntibioticStartTop + (250 * (DrugRow - 1)))
            ' Each column is as wide as the first drug's label, a 5-pixel gap, its result box and
            ' its interpretation box.
            .Left = (lblAntibiotics(0).Width + 5 + txtAntibioticInterpretation(0).Width + txtAntibiotics(0).Width) * (DrugCol - 1)
            .Text = m_DataEntryDrugs(CInt(l_CurrentDrugIndex)).DrugCodeDisplay
            ' added "www" to make it wide enough for  
            .Visible = True
            .Width = TextWidth("WWW", DefaultFont)
        End With

        'Configure Text 
        With txtAntibiotics(CInt(l_CurrentDrugIndex - 1))
            .Top = lblAntibiotics(CInt(l_CurrentDrugIndex - 1)).Top
            .Left = lblAntibiotics(CInt(l_CurrentDrugIndex - 1)).Right + 1
            .Width = 45
            ' Method 0 results take at most 2 characters; the other methods allow 6.
            If l_TestMethod = 0 Then
                .MaxLength = 2
            Else
                .MaxLength = 6
            End If
            .Visible = True
        End With

        'Configure interpretation code text box
        With txtAntibioticInterpretation(CInt(l_CurrentDrugIndex - 1))
            .Top = lblAntibiotics(CInt(l_CurrentDrugIndex - 1)).Top
            .Left = txtAntibiotics(CInt(l_CurrentDrugIndex - 1)).Right + 1
            .Width = TextWidth("WW", DefaultFont)
            .Visible = True
        End With

    End Sub

    Private Sub IsolateDisplayGrid_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles IsolateDisplayGrid.CellLeave
        If m_EditingTableMode Then
            'The CellValueChanged event is not reliable and does not always fire
            'if this event is not included
            m_selectionChanged = False
            ' Opens the cell for editing without selecting all of its text.
            Me.IsolateDisplayGrid.BeginEdit(False)
        End If
    End Sub

    Private Sub IsolateDisplayGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles IsolateDisplayGrid.CellValueChanged
        Try
            Dim testVal As String
            Dim outOfRange As Boolean
            Dim category As Integer
            ' Edits are only checked in table editing mode.
            If m_EditingTableMode Then
                'For convenience, all methods use string values (to allow for trailing zeros, etc.)
                testVal = IsolateDisplayGrid.Item(e.ColumnIndex, e.RowIndex).Value.ToString
                Dim value As String = testVal
                Dim numVal As Single
                ' Maps the grid column to its DataEntryFields index.
                Dim adFieldEntryColumn As Integer = m_GridColumnsFieldNumber(e.ColumnIndex)
                Dim testDateToCheck As Object = String.Empty
                Dim valueAsDate As Object = String.Empty
                If DataEntryFields(adFieldEntryColumn).dbType = FieldTypes.Antibiotic Then
                    ' The sixth character of the antibiotic field name picks the category: D is 0,
                    ' M is 1 and E is 2; any other character leaves it at 0.
                    Select Case Mid(DataEntryFields(adFieldEntryColumn).dbName, 6, 1)
                        Case "D"
                            category = 0
                        Case "M"
                            category = 1
                        Case "E"
                            category = 2
                    End Select
                    outOfRange = Not CheckValidAntibioticResult(testVal, category)
                    numVal = GetDrugResultValue(testVal, category)
                    ' The checked string is written back to the cell.
                    IsolateDisplayGrid.Item(e.ColumnIndex, e.RowIndex).Value = testVal
                Else
                    ' Only an entry that passes CheckValidEntry updates the fields that depend on
                    ' it.
                    If CheckValidEntry(testVal, adFieldEntryColumn, True, "", outOfRange, DataEntryFields, m_DataEntryInstitution, m_DataEntryDepartment, m_DataEntryLocationType, m_DataEntrySpecimenCodeNumber, m_DataEntryOrg, testDateToCheck, valueAsDate, lstValueList) = True Then
                        UpdateAssociatedFields(testVal, adFieldEntryColumn)
                    End If

                End If

            End If
        Catch ex As Exception
            ' Any failure is shown as a message, not passed on to the grid.
            MessageBox.Show(ex.Message.ToString() & System.Environment.NewLine & "Source:  " & ex.Source.ToString())
        Finally
            ' Runs even after an error, so the cursor always returns to the arrow.
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub
End Class
End Namespace
