Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    'UPGRADE_WARNING: Dimension was changed from 1 to 2.

    ''' <summary>
    ''' Looks up the neighbour of the current antibiotic box in m_DrugNumberInPanelSequence. That
    ''' array is indexed (test method, sequence position) and holds drug positions in the panel.
    ''' TheAntibioticNumber comes back as 0 when there is no neighbour.
    ''' </summary>
    Private Sub GetPreviousAntibioticNumber(ByVal AntibioticUpLeft As String, ByRef TheAntibioticNumber As Integer, ByRef TheNextTextBoxNumber As Integer, ByRef IfFoundTextBox As Boolean, ByRef IfSetFocusToAntibioticBox As Boolean)
        'allows more than one antibiotic panel (4-21-04)

        Dim DrugPositionInPanel As Integer
        Dim PriorAntibioticNumber As Integer
        Dim LookupDirectionOffset As Integer
        Dim TestMethodNumber As Integer


        Dim MovingLeft As Boolean


        ' 1-based position of the current box among the antibiotic boxes. For example, first
        ' antibiotic box 20 and current box 22 give position 3.
        DrugPositionInPanel = m_CurrentTextBoxNumber - m_FirstAntibioticTextBoxNumber + 1

        ' Reset first so that a miss in the loop below returns 0.
        TheAntibioticNumber = 0


        Select Case AntibioticUpLeft

            Case "LEFT"

                MovingLeft = True

            Case Else

                MovingLeft = True

        End Select

        For PriorAntibioticNumber = 1 To UBound(m_DataEntryDrugs) - 1
            ' The sequence row is chosen by the test method of the drug in the current box.
            TestMethodNumber = m_DataEntryDrugs(DrugPositionInPanel).TestMethod
            If m_DrugNumberInPanelSequence(TestMethodNumber, PriorAntibioticNumber) = DrugPositionInPanel Then

                ' CInt(True) is -1 in VB. Subtracting this offset therefore reads the entry at
                ' PriorAntibioticNumber + 1.
                LookupDirectionOffset = CInt(MovingLeft)

                ' Sequence positions start at 1, so a computed position of 0 or less means there
                ' is no neighbour.
                If (PriorAntibioticNumber - LookupDirectionOffset) > 0 Then
                    TheAntibioticNumber = m_DrugNumberInPanelSequence(TestMethodNumber, PriorAntibioticNumber - LookupDirectionOffset)
                Else
                    TheAntibioticNumber = 0
                End If

                Exit For

            End If

        Next PriorAntibioticNumber


        IfSetFocusToAntibioticBox = TheAntibioticNumber > 0

        If TheAntibioticNumber = 0 Then
            ' With no neighbour, the next box becomes the one just before the first antibiotic
            ' box. Otherwise TheNextTextBoxNumber is left as the caller passed it.
            TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber - 1
        End If

        IfFoundTextBox = True


    End Sub

    ''' <summary>
    ''' Derives the patient type box text from the age box.
    ''' </summary>
    Private Sub UpdateAgeCategory()

        'Update the age category based on the age.
        'If the age category is filled, then there is no need to update the category.
        'If the age category is empty but the age information has not been filled, then do nothing.

        Dim AgeField As String
        Dim Category As String
        Dim StrippedAge As String
        Dim Age As Double

        With m_TextBoxFieldNumber

            ' Both boxes must have a positive box number; otherwise nothing is changed.
            If .Age > 0 And .PatientType > 0 Then
                'Get the age.
                AgeField = LCase(Trim(FieldValues.Item(.Age).Text))
                If AgeField = String.Empty Then
                    'Category is empty
                    Category = String.Empty
                Else
                    ' The last character is the unit suffix. LCase above lets "D", "M" and "W"
                    ' match too.
                    StrippedAge = Microsoft.VisualBasic.Right(AgeField, 1)
                    Select Case StrippedAge
                        Case "d"
                            Category = "new"
                        Case "m"
                            'Months may or may not be a sign this is a baby
                            If Val(AgeField) > 0 Then
                                Category = "ped"
                            Else
                                Category = "new"
                            End If
                        Case "w"
                            'Leave the category empty
                            Category = String.Empty
                        Case Else
                            'Age without letter specified is in years.
                            Age = Val(AgeField)
                            If Age >= 0 AndAlso Age <= 18 Then
                                Category = "ped"
                            Else
                                Category = "adu"
                            End If
                    End Select
                End If

                ' This replaces any category already in the box, and blanks it for an empty age or
                ' a week age.
                FieldValues.Item(.PatientType).Text = Category

            End If

        End With
    End Sub

    Private Sub chkExtendedList_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'Change between the traditional or expanded list.
        AddTessFieldNames(DataEntryFields(m_CurrentDataEntryField).dbName, lstValueList)
        ' Rebuilds the value list, then reapplies the typed search text so the list stays
        ' filtered.
        UpdateValueList(0, DataEntryFields, DataEntryFields(m_CurrentDataEntryField).dbName, FieldTypes.Text, ivFieldDictTranslate("Organism"), lstValueList, CStr(ListLengthBox.SelectedItem), 0, "", False, "")

        If txtSearchValue.Text <> String.Empty Then
            txtSearchValue_TextChanged(txtSearchValue, New System.EventArgs())
        End If
    End Sub


    Private Sub cmbAntibioticPanels_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAntibioticPanels.SelectedIndexChanged
        Dim RedoAll As Boolean

        ' Index 0 redoes every panel and keeps the previous m_CurrentPanelNumber. If the selection
        ' is cleared (-1), neither the flag nor the panel number changes.
        If cmbAntibioticPanels.SelectedIndex = 0 Then
            RedoAll = True
        Else
            RedoAll = False
        End If

        If cmbAntibioticPanels.SelectedIndex > 0 Then
            m_CurrentPanelNumber = cmbAntibioticPanels.SelectedIndex
        End If
        PlaceAbxTextBoxes(RedoAll)

    End Sub

    Private Sub cmdBacTrackSummary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBacTrackSummary.Click
        Dim AbxNumber As Integer
        Dim Message As String = String.Empty
        Dim TheLit As String = String.Empty
        Dim TheStrippedCode As String = String.Empty
        Dim TheProfileNumber As String = String.Empty
        Dim TheScreenResults() As String
        ' Starts as an empty array, so it is defined even when no organism is entered.
        ReDim TheScreenResults(-1)

        On Error GoTo err_cmdBacTrackSummary_Click

        Dim DontChange As Boolean

        If Not m_UsingBacTrack Then
            Message = ivDictTranslate("There is no BacTrack dictionary.")
            Message = Message & vbCr & ivDictTranslate("To use this feature, use Data analysis to create a BacTrack dictionary.")
            MsgBox(Message, MsgBoxStyle.Information, "BacTrack dictionary")
            Exit Sub

        End If

        ' retrieve Test_interpretation results for current record in drugs() array
        With m_TextBoxFieldNumber

            ' Box number 0 is accepted here.
            If .Organism >= 0 Then

                TheLit = Trim(FieldValues.Item(.Organism).Text)

                If TheLit <> String.Empty And m_UsingBacTrack Then

                    If .Organism >= 0 Then
                        TheStrippedCode = ivOrganismDictTranslate(CodeDescriptions.Item(.Organism).Text)

                        If Trim(TheLit) <> String.Empty Then
                            ' The screening array is sized from m_DataEntryCurrentDrugs only after
                            ' ProfileSeek has run.
                            ProfileSeek(m_rstProfileDictionary_Lookup, TheLit, m_DataEntryCurrentDrugs, TheProfileNumber)
                            ReDim TheScreenResults(UBound(m_DataEntryCurrentDrugs))
                            ' Drugs are read from index 1, so slot 0 of TheScreenResults stays
                            ' Nothing.
                            For AbxNumber = 1 To UBound(m_DataEntryCurrentDrugs)
                                TheScreenResults(AbxNumber) = ivDictTranslate(m_DataEntryCurrentDrugs(AbxNumber).TestInterpretationRaw)
                            Next AbxNumber
                            'get a TheLit to TheInterp array
                            'display screening results for this TheLit in BacTrack form

                            DontChange = False
                            Using baform = New frmDataEntryBacTrack()
                                baform.LoadBacTrackForm(TheStrippedCode, TheScreenResults, TheProfileNumber, DontChange)
                                FormHelper.ShowModalChild(Me, baform)
                                ' Options must be read before End Using disposes the form.
                                baform.RetrieveFormOptions(DontChange)
                            End Using

                        End If
                    End If

                End If

            End If

        End With

        Exit Sub

err_cmdBacTrackSummary_Click:
        errMsg(Err(), "cmdBacTrackSummary", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdOriginType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOriginType.SelectedIndexChanged

        'Get the origin type
        GetOriginType()

        ' Runs after GetOriginType so that m_OriginType and m_DataEntryOrigin already hold the new
        ' origin.
        PlaceNormalTextBoxes()

        'Force save
        DataIsModified = True
    End Sub

    ''' <summary>
    ''' Matches the combo text against the translated labels. Any other text, including empty, falls
    ''' back to human.
    ''' </summary>
    Private Sub GetOriginType()
        Dim TheValue As String

        'Get the origin type
        TheValue = cmdOriginType.Text
        If TheValue = ivDictTranslate("Human") Then
            m_OriginType = "HUMAN"
            m_DataEntryOrigin = "h"
        ElseIf TheValue = ivDictTranslate("Animal") Then
            m_OriginType = "ANIMAL"
            m_DataEntryOrigin = "a"
        ElseIf TheValue = ivDictTranslate("Food") Then
            m_OriginType = "FOOD"
            m_DataEntryOrigin = "f"
        ElseIf TheValue = ivDictTranslate("Animal feed") Then
            m_OriginType = "FEED"
            m_DataEntryOrigin = "d"
        ElseIf TheValue = ivDictTranslate("Plant") Then
            m_OriginType = "PLANT"
            m_DataEntryOrigin = "p"
        ElseIf TheValue = ivDictTranslate("Environment") Then
            m_OriginType = "ENVIRONMENT"
            m_DataEntryOrigin = "e"
        Else
            m_OriginType = "HUMAN"
            m_DataEntryOrigin = "h"
        End If
    End Sub

    Private Sub cmdCaliperOld_Click()
        ' cmdCaliper has this Click code
        ' 12-02-2011 moved this Click code into Form Load for Caliper support

        On Error GoTo err_cmdCaliper_Click

        Application.DoEvents()

        Exit Sub

err_cmdCaliper_Click:
        Select Case Err().Number

            Case 8002, 8010

                'The specified port is not valid
                MsgBox(ivDictTranslate("You have not selected the correct port for the caliper."))
                m_CaliperFlag = False

            Case 8005
                'Transmission failure
                Resume

            Case 8012

                'Port already opened by another application
                If m_CaliperFlag Then
                    errMsg(Err(), "cmdCaliper", MODULE_NAME, False, False)
                    m_CaliperFlag = False
                End If
            Case Else
                errMsg(Err(), "cmdCaliper", MODULE_NAME, False, False)
                m_CaliperFlag = False

        End Select

    End Sub


    Private Sub cmdCaliper_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCaliper.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.

        On Error GoTo err_cmdCaliper_Click

        ' added 3-4-14
        Dim bPushInpatGoodResults As Boolean = True

        System.Windows.Forms.Application.DoEvents()
        Exit Sub

err_cmdCaliper_Click:
        Select Case Err().Number

            Case 8002, 8010

                'The specified port is not valid
                MsgBox(ivDictTranslate("You have not selected the correct port for the caliper."))
                m_CaliperFlag = False

            Case 8005
                'Transmission failure
                Resume

            Case 8012

                'Port already opened by another application
                If m_CaliperFlag Then
                    errMsg(Err(), "cmdCaliper", MODULE_NAME, False, False)
                    m_CaliperFlag = False
                End If
            Case Else
                errMsg(Err(), "cmdCaliper", MODULE_NAME, False, False)
                m_CaliperFlag = False

        End Select

    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.

        On Error GoTo err_cmdClear_Click

        'Ask if the fields should be cleared.
        If MsgBox(ivDictTranslate("Do you want to clear the current information?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            'Fill in other fields and clear the text boxes
            InitializeRecord(DataEntryInitMode.ClearAll)
        End If
        Exit Sub

err_cmdClear_Click:
        errMsg(Err(), "cmdClear_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub cmdContinue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdContinue.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.

        ' save the index of the Isolate data grid currently selected row
        ' after exiting the grid display area, attempt to set focus to the row it occupied so user can move to next record.
        ' RowIndex comes back: -1 means not set, some value means previously selected row.
        Try
            Me.Cursor = Cursors.WaitCursor

            With Me.IsolateDisplayGrid
                Dim iSavedCurrentRowIndex As Integer = -1
                ' Saved before the record is cleared and the view switched, so the same row can be
                ' reselected afterwards.
                If IsolateDisplayGrid.Rows.Count() > 0 Then
                    iSavedCurrentRowIndex = IsolateDisplayGrid.CurrentRow.Index
                Else
                    iSavedCurrentRowIndex = -1
                End If
                ' Pending grid edits must be saved or rejected before the grid is hidden.
                ' UpdateDataEntryGrid asks the user which.
                If edit_table = True Then UpdateDataEntryGrid("U") ' save edits in progress 3-20-2017 without is-edit_table check, the Dataentry form on Load event
                ' does not get run on Continue click, and can cause errors where the wrong form is displayed
                Label6.Text = String.Empty
                Label6.Visible = False
                .ReadOnly = True
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AllowUserToAddRows = False
                .Visible = False
                InitializeRecord(DataEntryInitMode.ClearAll)
                DataEntryFormView()
                ' The row count is checked again because it may have changed since the index was
                ' saved.
                If (iSavedCurrentRowIndex >= 0 And iSavedCurrentRowIndex < .Rows.Count()) Then
                    .Rows.Item(iSavedCurrentRowIndex).Selected = True
                    .Item(0, iSavedCurrentRowIndex).Selected = True

                End If

                ' set a flag to get out of editing table mode. 8-24-2017
                m_EditingTableMode = False
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString() + Environment.NewLine + "Source:  " + ex.Source.ToString())
        Finally
            Me.Cursor = Cursors.Arrow
        End Try


    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.

        ExitDataEntry()

    End Sub

    Private Sub cmdDeleteIsolate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteIsolate.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.

        Try
            If edit_table = True Then UpdateDataEntryGrid("U") ' save edits in progress

            If Me.IsolateDisplayGrid.SelectedRows.Count = 0 Then
                MessageBox.Show(ivDictTranslate("No isolates selected."))
                Me.IsolateDisplayGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Me.IsolateDisplayGrid.AllowUserToAddRows = False
                Me.IsolateDisplayGrid.ReadOnly = True
            Else
                If MessageBox.Show(ivDictTranslate("Do you want to delete this isolate?"), ivDictTranslate("Delete isolate"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    ' get original rowindex value into a variable
                    ' set originalrowindex values of remaining rows
                    For Each igr As System.Windows.Forms.DataGridViewRow In Me.IsolateDisplayGrid.SelectedRows

                        ' get rowIndex value of record to delete in the original dataset, and in the datatable
                        Dim iOriginalRowIndexOfDeletedRow As Integer = igr.Cells(OriginalRowIndexKey).Value

                        ' Counted before the grid row is removed.
                        Dim iMaxIndex As Integer = CInt(IsolateDataTable.Rows.Count)

                        ' delete the grid rows, after setting the originalrowindex values, which are used to delete in underlying database.
                        Me.IsolateDisplayGrid.Rows.Remove(igr)
                        ' shift the originalrowindex after the row to delete
                        For i = iOriginalRowIndexOfDeletedRow + 1 To iMaxIndex - 1
                            Dim dr As DataRow = IsolateDataTable.Rows.Find(i)
                            With dr
                                dr(OriginalRowIndexKey) = .Item(OriginalRowIndexKey) - 1
                            End With
                        Next
                        ' make sure the delete change is accepted
                        IsolateDataTable.AcceptChanges()

                        ' OriginalRowIndex is a 0-based offset from the first record. Move(3)
                        ' after MoveFirst lands on the fourth record.
                        m_rstDataEntryFile.MoveFirst()
                        m_rstDataEntryFile.Move(iOriginalRowIndexOfDeletedRow)
                        ' delete current record in the database table
                        m_rstDataEntryFile.Delete()

                    Next
                    Me.IsolateDisplayGrid.Refresh()
                    Label6.Text = String.Format("{0}: {1}", ivDictTranslate("Records"), Me.IsolateDisplayGrid.Rows.Count())
                    Me.Label6.Visible = True

                    ' if no more records, disable edit and delete buttons
                    If IsolateDisplayGrid.Rows.Count() = 0 Then
                        ' Buttons 0 and 1 are edit record and edit table, matching the cases in
                        ' cmdEditIsolate_Click.
                        Me.cmdEditIsolate.Item(0).Enabled = False
                        Me.cmdEditIsolate.Item(1).Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString() + Environment.NewLine + "Source:  " + ex.Source.ToString())
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub


    ''' <summary>
    ''' Only mode "U" writes or rejects grid edits. Any other mode just leaves table editing mode.
    ''' </summary>
    Private Sub UpdateDataEntryGrid(ByVal mode As String)

        Dim dlgResult As DialogResult
        Dim drow As DataRow
        Dim IsolateRowIndex As Integer

        Try

            Me.Cursor = Cursors.WaitCursor

            If mode = "U" Then
                ' Cleared first so the callers' edit_table checks do not run this again.
                edit_table = False

                ' One answer applies to every modified row.
                dlgResult = MessageBox.Show(ivDictTranslate("Do you want to save the changes?"), ivDictTranslate("Edit table"), MessageBoxButtons.YesNo)
                For Each drow In IsolateDataTable.Rows
                    'drow contains backups of the original row values

                    Select Case drow.RowState
                        Case DataRowState.Unchanged
                        Case DataRowState.Modified
                            If dlgResult = Windows.Forms.DialogResult.Yes Then
                                ' OriginalRowIndex tells SetIsolateFields which record the grid
                                ' row belongs to.
                                IsolateRowIndex = drow.Item(OriginalRowIndexKey)
                                SetIsolateFields(IsolateRowIndex, True, True)
                            Else
                                ' Restores the row's values from before the edit.
                                drow.RejectChanges()
                            End If

                        Case DataRowState.Added
                            ' A throw here is caught below. It skips the remaining rows and the
                            ' reset of m_EditingTableMode.
                            Throw New NotImplementedException(ivDictTranslate("Adding rows in edit mode is not currently supported."))

                        Case Else
                            Throw New NotImplementedException(String.Format("{0} '{1}'", ivDictTranslate("Handler for row state is not implemented."), drow.RowState))

                    End Select
                Next
            End If

            ' set a flag to get out of editing table mode. 8-24-2017
            m_EditingTableMode = False

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString() + Environment.NewLine + "Source:  " + ex.Source.ToString())
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub cmdEditIsolate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditIsolate.Click
        'This procedure is entered when either the button is clicked, the key is pressed,
        ' or the procedure is called within the program.
        Dim Index As Integer = cmdEditIsolate.GetIndex(eventSender)

        On Error GoTo err_cmdEditIsolate_Click
        If edit_table = True Then

            UpdateDataEntryGrid("U") 'save current changes to the table
        End If


        With IsolateDisplayGrid

            Select Case Index

                ' Index 0 edits the selected record on the entry screen. Index 1 makes the grid
                ' editable in place.
                Case 0
                    If edit_table = True Then UpdateDataEntryGrid("U") ' save edits in progress

                    Dim iNumRecs As Integer = .SelectedRows.Count
                    If iNumRecs < 1 Then
                        MessageBox.Show("Please select an isolate to edit!")
                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        .AllowUserToAddRows = False
                        .ReadOnly = True

                        .Visible = True
                    Else

                        m_EditingTableMode = False

                        EditCurrentRecord()
                        ' Set after EditCurrentRecord, so loading the record does not count as an
                        ' unsaved change.
                        DataIsModified = False
                        DataEntryFormView()
                        .Visible = False
                        Label6.Visible = False

                    End If

                Case 1

                    edit_table = True

                    .ReadOnly = False
                    .SelectionMode = DataGridViewSelectionMode.CellSelect

                    ' set a flag so that key handling for the DataGridView changes the value in the text box rather than
                    ' setting focus to the Isolate entry screen. 8-20-2017
                    m_EditingTableMode = True

                    ' Stays disabled while table editing is on.
                    cmdEditIsolate.Item(1).Enabled = False ' disable 'edit table' button

            End Select

        End With

        Exit Sub

err_cmdEditIsolate_Click:
        errMsg(Err(), "cmdEditIsolate_Click", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

    Private Sub cmdFindReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFindReplace.Click
        Try
            Dim Index As Integer = cmdFindReplace.GetIndex(eventSender)
            Using SearchForm As frmSearchRecordset = New frmSearchRecordset
                ' 4-28-2017 change to edit grid
                With SearchForm
                    ' The search is limited to the current column. If no cell is current, the
                    ' exception is shown by the handler below.
                    .LoadSearch(Me.IsolateDisplayGrid, _
                                Me.IsolateDisplayGrid.CurrentCell.ColumnIndex(), _
                                Me.IsolateDisplayGrid.Columns(Me.IsolateDisplayGrid.CurrentCell.ColumnIndex()).HeaderText.ToString())

                End With
                FormHelper.ShowModalChild(Me, SearchForm)
            End Using
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            MessageBox.Show(ex.Message.ToString() + Environment.NewLine + "Source:  " + ex.Source.ToString())
        End Try

    End Sub

    Private Sub cmdPrintIsolates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintIsolates.Click
        Try
            'This procedure is entered when either the button is clicked, the key is pressed,
            ' or the procedure is called within the program.
            Dim Index As Integer = cmdPrintIsolates.GetIndex(eventSender)

            ' Don't do unless you have to
            If edit_table = True Then UpdateDataEntryGrid("U") ' save edits in progress

            'If the current record should be edited, then edit it.
            If Index = 1 AndAlso Not m_rstDataEntryFile.EOF AndAlso Not m_rstDataEntryFile.BOF Then
                EditCurrentRecord()
            End If

            'Print the isolates.
            PrintIsolates()
            ' this PrintIsolates brings up RTFViewer form
            'Clean up: If the current record should be edited, then exit the edit mode.
            If Index = 1 AndAlso Not m_rstDataEntryFile.EOF AndAlso Not m_rstDataEntryFile.BOF Then
                InitializeRecord(DataEntryInitMode.ClearAll)
            End If
        Catch ex As Exception
            ' The cursor is only reset here, on failure.
            Me.Cursor = Cursors.Arrow
            MessageBox.Show(ex.Message.ToString() + Environment.NewLine + "Source:  " + ex.Source.ToString())
        End Try

    End Sub

End Class
End Namespace
