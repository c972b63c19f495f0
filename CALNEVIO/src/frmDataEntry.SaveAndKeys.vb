' Handles the data-entry form's save and view buttons, its closing and the keyboard input of its
' entry boxes. A save checks that some field has text and, when expert rules are on, finds the
' rules that apply to the organism. It lists drugs whose raw and expert interpretations differ,
' merges the rules' alert categories, and shows a modal dialog that returns the next entry mode.
' SaveData is then called and focus goes to the field that mode names. Closing releases the
' databases, exports a working copy back, and refreshes the main window. DataIsModified, set on
' every text change, decides whether the view button asks to save.
Imports VB = Microsoft.VisualBasic

Namespace CALNEVIO
Partial Friend Class frmDataEntry
	Inherits System.Windows.Forms.Form
	
	'DATA
	Private bx As Boolean

	Private Sub cmdSaveIsolate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveIsolate.Click
		Dim Cnt As Integer
		Dim aTextBox As New System.Windows.Forms.TextBox
		Dim DataFound As Boolean
		Dim eInitMode As DataEntryInitMode
		Dim oTextBox As New System.Windows.Forms.TextBox
		Dim TabSequence As Boolean
		' Starts empty; it is resized to one slot below, and rule numbers are read from index 1,
		' so slot 0 is never used as a rule.
		Dim lAnalysisRuleNumber(-1) As Integer 'Array of rules to be applied
        Dim DisplayMethodFlags(-1) As Boolean
        Dim oSingleRule As ExpertRule = Nothing
        oSingleRule.Initialize()
        Dim iDrug(-1) As Integer
        Dim oSingleScreeningRule As ExpertRule = Nothing
        oSingleScreeningRule.Initialize()
        Dim sAlertMessages() As String = {}
        Dim bPlotRule(-1) As Boolean

        If bx Then Exit Sub
        bx = True

        On Error GoTo ErrorHandler

        DataFound = False
		' Processes pending window messages before the entry boxes are read.
		System.Windows.Forms.Application.DoEvents()
		' One non-blank field is enough; a field holding only spaces counts as empty.
		For	Each aTextBox In colDataEntryFields
			If Trim(aTextBox.Text) <> "" Then
				DataFound = True
				Exit For
			End If
		Next aTextBox

        If Not DataFound Then
            MsgBox(ivDictTranslate("No data have been entered."))
            GoTo NormalExit
        End If

        ' With only slot 0, UBound is 0 and the rule loop below runs zero times when no rules are
        ' applied.
        ReDim lAnalysisRuleNumber(0)
        'Apply Expert Rule
        If g_IfUseExpertRulesDataEntry AndAlso (m_TextBoxFieldNumber.Organism >= 0) Then

            ' Rules are looked up only when the form has an organism field, whose index is -1 when
            ' absent.
            GetOrganismType(m_DataEntryOrg.TypeValue, m_DataEntryOrg.TypeString)
            ' lAnalysisRuleNumber is read below as indexes into
            ' g_ExpertRulesAlertCombinedDataEntry, starting at position 1.
            GetApplicableExpertRules("DATA ENTRY", g_ExpertRulesAlertCombinedDataEntry, lAnalysisRuleNumber, _
                oSingleRule, True, DataEntryFields, m_DataEntryFieldsOtherInfo, m_rstDataEntryFile, _
                m_DataEntryOrg, m_CurrentPanelNumber, m_DataEntryDrugs, m_DataEntryCurrentDrugs, False, bPlotRule)
        End If

        ' When an existing isolate is edited, the dialog is skipped and the mode is forced to
        ' Editing.
        If Not m_EditingIsolate Then
            If (g_IfUseExpertRulesDataEntry) Then
                ' Slot 0 stays empty and messages are appended from slot 1, so two changed drugs
                ' leave UBound at 2.
                ReDim sAlertMessages(0)
                ' Drugs are numbered from 1, and the same Cnt indexes both drug arrays.
                For Cnt = 1 To UBound(m_DataEntryDrugs)
                    With m_DataEntryCurrentDrugs(Cnt)
                        'Compare the Raw Interpretation and the Expert Interpretation
                        If .TestInterpretationRaw <> .TestInterpretationExpert Then
                            ReDim Preserve sAlertMessages(1 + UBound(sAlertMessages))
                            ' Builds the drug name, a colon, then the raw and expert
                            ' interpretations joined by an arrow, each translated.
                            sAlertMessages(UBound(sAlertMessages)) = m_DataEntryDrugs(Cnt).DrugNameComplete & ": " _
                                & ivDictTranslate(.TestInterpretationRaw) & " -> " & ivDictTranslate(.TestInterpretationExpert)
                        End If
                    End With
                Next Cnt

                ' Nine flags indexed by AlertType, all False at first; a category turns on if any
                ' applied rule sets it, so the result is an OR across rules. If expert rules are
                ' off, this and sAlertMessages stay empty when passed to the dialog.
                ReDim DisplayMethodFlags(8) 'Assume no expert rule alert
                For Cnt = 1 To UBound(lAnalysisRuleNumber)
                    With g_ExpertRulesAlertCombinedDataEntry(lAnalysisRuleNumber(Cnt))
                        If .QualityControlAlert Then DisplayMethodFlags(AlertType.QualityControlAlert) = True
                        If .ImportantSpecies Then DisplayMethodFlags(AlertType.ImportantSpeciesAlert) = True
                        If .ImportantAbxResistance Then DisplayMethodFlags(AlertType.ImportantResistanceAlert) = True
                        If .SaveIsolate Then DisplayMethodFlags(AlertType.SaveIsolateAlert) = True
                        If .SendToReferenceLaboratory Then DisplayMethodFlags(AlertType.SendToRefLabAlert) = True
                        If .InfectionControlAlert Then DisplayMethodFlags(AlertType.InfectionControlAlert) = True
                        If .TherapyComment Then DisplayMethodFlags(AlertType.TherapyCommentAlert) = True
                        If .OtherAlert Then DisplayMethodFlags(AlertType.OtherRuleAlert) = True
                    End With
                Next Cnt
            End If

            ' Using disposes the dialog only after the chosen mode has been read from it.
            Using oSaveIsolate As New frmSaveIsolate
                oSaveIsolate.LoadForm(lAnalysisRuleNumber, sAlertMessages, DisplayMethodFlags)

                ' Modal, so the next line runs only after the user closes the dialog.
                Call FormHelper.ShowModalChild(Me, oSaveIsolate)

                eInitMode = oSaveIsolate.RetrieveFormOptions()
            End Using
        Else
            'If editing an isolate, go back to clear all after saving changes
            eInitMode = DataEntryInitMode.Editing
        End If

        ' ClearAll leaves without calling SaveData, still passing through NormalExit to clear the
        ' guard.
        If eInitMode = DataEntryInitMode.ClearAll Then GoTo NormalExit

        ' SaveData reports success as a Boolean; on failure nothing is refocused and the user is
        ' told.
        If SaveData(eInitMode) Then
            If Not m_EditingIsolate Then
                'Check to make sure the data entry form is set to the default test method
                optTestMethod(CShort(Laboratory.DefaultTestMethod)).Checked = True

                TabSequence = False
                ' Picks the field to focus for the next entry: patient number for Editing,
                ' organism for ContinueSpecimen, specimen number for ContinuePatient. A field
                ' index below 0 means the form lacks that field and focus is left alone.
                Select Case eInitMode
                    Case DataEntryInitMode.Editing
                        If m_TextBoxFieldNumber.PatientNumber >= 0 Then
                            oTextBox = FieldValues(CShort(m_TextBoxFieldNumber.PatientNumber))
                            TabSequence = True
                        End If

                        'Continue entering data for a specific specimen
                        'Tab to Organism
                    Case DataEntryInitMode.ContinueSpecimen
                        If m_TextBoxFieldNumber.Organism >= 0 Then
                            oTextBox = FieldValues(CShort(m_TextBoxFieldNumber.Organism))
                            TabSequence = True
                        End If

                        'Continue entering data after a specimen is analyzed
                        'Tab to Specimen Number
                    Case DataEntryInitMode.ContinuePatient
                        If m_TextBoxFieldNumber.SpecimenNumber >= 0 Then
                            oTextBox = FieldValues(CShort(m_TextBoxFieldNumber.SpecimenNumber))
                            TabSequence = True
                        End If
                End Select
                If TabSequence Then
                    ' Focus is only moved to a box that is both visible and enabled.
                    If oTextBox.Visible Then
                        If oTextBox.Enabled Then
                            oTextBox.Focus()
                        End If
                    End If
                End If
            Else
                ' After an edited isolate is saved, editing mode ends and the form returns to the
                ' table view.
                m_EditingIsolate = False
                DataEntryTableView()
            End If
        Else
            MsgBox(ivDictTranslate("The data were not saved."))
        End If

NormalExit:
        ' Both the normal path and the error handler end here, so the guard is always cleared.
        bx = False
        Exit Sub

ErrorHandler:
        errMsg(Err, "cmdSaveIsolate_Click", MODULE_NAME, False, False)
        ' Clears the error and leaves through NormalExit rather than retrying the failing line.
        Resume NormalExit
        Resume
    End Sub
	
	''' <summary>
	''' Switches to the table view, first asking to save if DataIsModified. Yes saves with ClearAll
	''' and stays on the form if that fails; No discards; Cancel stays on the form.
	''' </summary>
	Private Sub cmdView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdView.Click
		
        Dim msg As String
		
		' Each exit path, including the error handler, sets the cursor back to the arrow.
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		On Error GoTo ErrorHandler
		
		If DataIsModified Then
            Select Case MsgBox(ivDictTranslate("Do you want to save this isolate?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                Case MsgBoxResult.Yes
                    If Not SaveData(DataEntryInitMode.ClearAll) Then
                        msg = ivDictTranslate("The data were not saved.")
                        Me.Cursor = System.Windows.Forms.Cursors.Arrow
                        warningMsg(msg)
                        Exit Sub
                    End If

                Case MsgBoxResult.No

                Case MsgBoxResult.Cancel
                    Me.Cursor = System.Windows.Forms.Cursors.Arrow
                    Exit Sub
            End Select
        End If
		m_EditingIsolate = False
		DataEntryTableView()
		
		Me.Cursor = System.Windows.Forms.Cursors.Arrow
		Exit Sub
		
ErrorHandler: 
		Me.Cursor = System.Windows.Forms.Cursors.Arrow
		errMsg(Err, "cmdClear_Click", MODULE_NAME, False, False)
	End Sub
	
	Private Sub frmDataEntry_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		
		eventArgs.Cancel = Cancel
	End Sub
	
	''' <summary>
	''' Teardown order matters: the lookup database is closed, a working copy is exported before its
	''' file is closed and its session temp copy deleted, and then the recordset is closed before
	''' its database. Any exception is shown with its message and source.
	''' </summary>
	Private Sub frmDataEntry_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim msg As String
		
		Try
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            If m_UsingBacTrack Then m_dbBacTrack_Lookup.Close()
            'If working on database copy, export specified records to original database via ODBC
            If m_WorkingOnDatabaseCopy Then
                ' Must run while m_dbDbaseAccessFile is still open, since that file is closed on
                ' the next line.
                Call ExportAccessRecordsetToDbase()
                m_dbDbaseAccessFile.Close()

                ' Checked first because Kill raises an error when the file does not exist.
                If FileExists(DataEntryFileInfo.FilePath, g_TempFileDataEntryCopyDBFSession, False, False) Then
                    Kill(DataEntryFileInfo.FilePath & g_TempFileDataEntryCopyDBFSession)
                End If
            End If
            ' The recordset is closed before the database it belongs to.
            If Not m_rstDataEntryFile Is Nothing Then m_rstDataEntryFile.Close()
            If Not m_dbDataEntryFile Is Nothing Then m_dbDataEntryFile.Close()

            CleanUp()
            ' References are cleared only after CleanUp has run.
            m_rstDataEntryFile = Nothing
            m_dbDataEntryFile = Nothing

            System.Windows.Forms.Application.DoEvents()
            Me.Cursor = System.Windows.Forms.Cursors.Arrow

            '***CLOSE DATABASE
            DataEntryFileInfo = FileHelper.UnmapFile(DataEntryFileInfo)

            Call FileHelper.CleanUpTemporaryAnalysisFiles()

            'Update form caption and menu recently opened data files
            MDICalnevio.IncludeRecentDataFile(DataEntryFileInfo.DisplayPath, DataEntryFileInfo.DisplayName)

            'Update MDI form menu
            MDICalnevio.SetMenuVisibility(True)
		Catch ex As Exception
			Me.Cursor = System.Windows.Forms.Cursors.Arrow
			msg = ex.Message.ToString & System.Environment.NewLine & "Source:  " & ex.Source.ToString
			System.Windows.Forms.MessageBox.Show(msg)
		End Try
	End Sub
	
	''' <summary>
	''' A typed '+' starts a capture in m_MadagascarEntry. While that value starts with '+', each
	''' further key is appended to it and kept out of the box, so typing '+', '1', '2' leaves "+12"
	''' there and nothing in the box.
	''' </summary>
	Private Sub txtAntibiotics_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAntibiotics.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = txtAntibiotics.GetIndex(eventSender)
		If Chr(KeyAscii) = "+" Then
			m_MadagascarEntry = "+"
			KeyAscii = 0
		ElseIf VB.Left(m_MadagascarEntry, 1) = "+" Then 
			m_MadagascarEntry = m_MadagascarEntry & Chr(KeyAscii)
			KeyAscii = 0
		End If
		' A zeroed key is marked handled so the text box never receives it.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub txtDataEntry_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldValues.TextChanged
        ' Any edit marks the form dirty; cmdView_Click reads this before leaving the form.
        DataIsModified = True
    End Sub

    ''' <summary>
    ''' The box's Tag holds its index into DataEntryFields. For organism and specimen-type fields
    ''' the list-length choices are refilled, and GLASS is preselected in GlassMode. Existing text
    ''' is then selected so typing replaces it.
    ''' </summary>
    Private Sub txtDataEntry_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldValues.Enter
        Dim Index As Integer = FieldValues.GetIndex(eventSender)

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Get the last value the user input
        Dim LastValue As Object = FieldValues(CShort(Index)).Text

        'Populate the list length box for the field being entered
        If DataEntryFields(CInt(FieldValues(CShort(Index)).Tag)).dbName = "ORGANISM" Then
            ListLengthBox.Items.Clear()
            ListLengthBox.Items.AddRange(New Object() {"Short", "Extended", "GLASS"})
            If Laboratory.GlassMode Then
                ListLengthBox.SelectedIndex = 2
            Else
                ListLengthBox.SelectedIndex = 0
            End If

        ElseIf DataEntryFields(CInt(FieldValues(CShort(Index)).Tag)).dbName = "SPEC_TYPE" Then 
            ListLengthBox.Items.Clear()
            ListLengthBox.Items.AddRange(New Object() {"Standard", "GLASS"})
            If Laboratory.GlassMode Then
                ListLengthBox.SelectedIndex = 1
            Else
                ListLengthBox.SelectedIndex = 0
            End If
        End If

        TextBoxGotFocus()

        ' Records which entry box is current.
        m_CurrentTextBoxIndex = Index

        ' An empty or missing value is normalized to an empty string.
        If String.IsNullOrEmpty(CStr(LastValue)) Then
            FieldValues(CShort(Index)).Text = ""
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Arrow

        If FieldValues(CShort(Index)).CanFocus Then
            FieldValues(CShort(Index)).Focus()
        End If
        'Select all text
        If Not String.IsNullOrEmpty(FieldValues(CShort(Index)).Text) Then
            FieldValues(CShort(Index)).SelectionStart = 0
            FieldValues(CShort(Index)).SelectionLength = FieldValues(CShort(Index)).Text.Length
            FieldValues(CShort(Index)).SelectAll()
        End If
        ' Focus is set again after the selection is made, as well as before it.
        If FieldValues(CShort(Index)).CanFocus Then
            FieldValues(CShort(Index)).Focus()
        End If
    End Sub

    ''' <summary>
    ''' In date fields a typed period (46) becomes a slash (47); every other key passes through
    ''' unchanged.
    ''' </summary>
    Private Sub txtDataEntry_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FieldValues.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        Dim Index As Integer = FieldValues.GetIndex(eventSender)
        ' Tag is read through Val here, so a non-numeric Tag yields field 0 instead of raising an
        ' error.
        If DataEntryFields(CInt(Val(FieldValues(CShort(Index)).Tag))).dbType = FieldTypes.Date_ Then
            'Change dot to slash
            If KeyAscii = 46 Then
                KeyAscii = 47
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub frmDataEntry_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim bShift As Boolean = (Shift And 2) > 0
        Dim eventProcessed As Boolean = True
        Dim iDrug As Integer

        ' And binds tighter than Or. The handler exits for any key while the grid is visible, and
        ' otherwise only when the key is neither F9 nor F10 and the focus is not in a text box, so
        ' F9 and F10 work from any control.
        If (KeyCode <> System.Windows.Forms.Keys.F10) And (KeyCode <> System.Windows.Forms.Keys.F9) And Not (TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox) _
            Or IsolateDisplayGrid.Visible = True Then
            Exit Sub
        End If

        If KeyCode = System.Windows.Forms.Keys.F9 Then
            ' F9 toggles selective-panel mode. Turning it off calls ResetDrugPanelsSelective.
            ' Turning it on reallocates the panel-by-drug table, 21 by m_NumDrugsInFile plus one,
            ' and ReDim without Preserve zero-fills it. The display is then refreshed with
            ' argument 0.
            m_F9KeyOn = Not m_F9KeyOn
            Select Case m_F9KeyOn
                Case False
                    Call ResetDrugPanelsSelective()
                ' eventProcessed is always True here, so this case matches when the mode has just
                ' been switched on.
                Case eventProcessed
                    ReDim m_DataEntryDrugPanelsSelectiveCurrent(20, m_NumDrugsInFile)
            End Select
            Call AdjustAntibioticBackgroundAndInterpretation(0)
        End If

        If TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            
            Select Case KeyCode
                ' F2 - Select/Deselect Current Antibiotic
                Case System.Windows.Forms.Keys.F2

                    'Move text cursor DOWN an ETB
                Case System.Windows.Forms.Keys.Down
                    ' Arrow keys move between entry boxes instead of moving the caret inside one.
                    Call TextBoxMoveDownOrRight("DOWN", True, False)
                    'Move text cursor UP an ETB
                Case System.Windows.Forms.Keys.Up
                    Call TextBoxMoveUpOrLeft("UP", True)
                    'Move text cursor LEFT an ETB
                Case System.Windows.Forms.Keys.Left
                    Call TextBoxMoveUpOrLeft("LEFT", True)
                    'Move text cursor RIGHT an ETB
                Case System.Windows.Forms.Keys.Right
                    Call TextBoxMoveDownOrRight("RIGHT", True, False)
                    'F8 - Toggle the antibiotic in the selective drug panel
                Case System.Windows.Forms.Keys.F8
                    ' F8 applies only to antibiotic boxes. The control index plus one gives the
                    ' drug number, so box 0 is drug 1. State 0 becomes 2, states 1 and 2 become 0,
                    ' and any other value is left unchanged.
                    If Me.ActiveControl.Name.Contains("txtAntibiotics") Then
                        iDrug = txtAntibiotics.GetIndex(Me.ActiveControl) + 1
                        Select Case m_DataEntryDrugPanelsSelectiveCurrent(m_CurrentPanelNumber, iDrug)
                            Case 0
                                m_DataEntryDrugPanelsSelectiveCurrent(m_CurrentPanelNumber, iDrug) = 2
                            Case 1, 2
                                m_DataEntryDrugPanelsSelectiveCurrent(m_CurrentPanelNumber, iDrug) = 0
                        End Select
                        Call AdjustAntibioticBackgroundAndInterpretation(iDrug)
                    End If
            End Select
        End If
    End Sub

    Private Sub frmDataEntry_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        If TypeOf Me.ActiveControl Is System.Windows.Forms.TextBox Then
            
            ' Enter (13) moves to the next entry box and is then marked handled, so the box never
            ' receives the key.
            Select Case KeyAscii
                Case 13
                    Call TextBoxMoveDownOrRight("", False, True)

                    KeyAscii = 0
            End Select
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
End Namespace
