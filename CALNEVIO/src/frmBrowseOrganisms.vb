' Lets the user build the organism list for the analysis, either by picking codes from a value
' list or by typing a code. The chosen entries live in the shared s_analysisOrganisms array from
' slot 1 up, with list box row i matching array slot i + 1, and every add, remove or clear keeps
' the two in step. GetOrganisms fills the right-hand list and stores the position that Load
' applies, so it is meant to run before the form is shown. The search box and the two check boxes
' refresh the left-hand value list through UpdateValueList and SearchValueList.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmBrowseOrganisms
	Inherits System.Windows.Forms.Form


	'**********************************************************************
	' Module Name:                  frmBrowseOrganisms
	'**********************************************************************
	'
	'
	' Module Description:
	'
	'   This form is used to input the organisms for the analysis.
	'
	'************************************************************************

	Const MODULE_NAME As String = "frmBrowseOrganisms"

	Dim SearchText As String 'Holds the current search text.
	''' <summary>
	''' Set by GetOrganisms and applied to the form in its Load handler, together with m_left.
	''' </summary>
	Dim m_top As Integer = 0 'Holds the form top location.
	Dim m_left As Integer = 0 'Holds the form left location.

	Public Sub GetOrganisms(ByVal theTop As Integer, ByVal theLeft As Integer)

		Dim i As Integer
		' Static flag that stops a second call from running while one is still in progress; the
		' error path resumes at CleanUp, so the flag is also cleared after a failure.
		Static AreWeInGetOrganism As Boolean
		Const MODULENAME As String = "GetOrganisms"

		If AreWeInGetOrganism = True Then Exit Sub
		AreWeInGetOrganism = True

		On Error GoTo ErrorHandler

		If Globals.Analysis.GroupOrganismsUser = False Then
			chkGroupOrganisms.CheckState = System.Windows.Forms.CheckState.Unchecked
		ElseIf Globals.Analysis.GroupOrganismsUser = True Then 
			chkGroupOrganisms.CheckState = System.Windows.Forms.CheckState.Checked
		End If

		' s_analysisOrganisms is used from index 1, and slot 0 is never shown. After ReDim(0) the
		' UBound is 0 and the loop adds nothing.
		For i = 1 To UBound(s_analysisOrganisms)
			lstAnalysisOrganisms.Items.Add(s_analysisOrganisms(i).Code & Chr(9) & ivOrganismDictTranslate(s_analysisOrganisms(i).Name))
		Next i

		' Puts the caret in the code box so the user can type a code and press Enter straight
		' away.
		txtOrganismCode.Select()
		txtOrganismCode.Focus()

		'Save the passed form top and left values.
		m_top = theTop
		m_left = theLeft

CleanUp:
		AreWeInGetOrganism = False
		Exit Sub

ErrorHandler:
		errMsg(Err, MODULENAME, MODULE_NAME, False, False)
		Resume CleanUp

	End Sub

	''' <summary>
	''' Callers pass 1 or 0, which become True or False. False adds only the typed code. True adds
	''' every selected value-list row and falls back to the typed code only when no row is selected.
	''' Both paths clear the input boxes afterwards.
	''' </summary>
	Private Sub AddOrganismsToList(ByRef LoadFromListBox As Boolean)

		Dim i As Integer
		Dim TabLocation As Integer
		Dim theOrganism As String
		Dim ItemCounter As Integer

		If LoadFromListBox = False Then
			theOrganism = Trim(txtOrganismCode.Text)
			Call AddOrganismToAnalysisListAndDisplay(theOrganism)
		Else
			With lstOrganismList
				For i = 0 To .Items.Count - 1
					If .GetSelected(i) = True Then
						ItemCounter = ItemCounter + 1
						'User chose an item in the list so extract just the code value
						If lstOrganismList.SelectedIndex >= 0 Then
							' The code is the text before the first tab. For example, "ABC" & Tab
							' & "name" gives InStr = 4 and Left(…, 3) = "ABC".
							TabLocation = InStr(GetItemString(lstOrganismList, i), vbTab)
							theOrganism = Microsoft.VisualBasic.Left(GetItemString(lstOrganismList, i), TabLocation - 1)
							AddOrganismToAnalysisListAndDisplay(theOrganism)
						End If 'LB selected index
						' Deselects each row once it has been added, so a later click does not add
						' it a second time.
						.SetSelected(i, False)
					End If 'item selected check.
				Next i
				If ItemCounter = 0 And Trim(txtOrganismCode.Text) <> String.Empty Then
					theOrganism = Trim(txtOrganismCode.Text)
					AddOrganismToAnalysisListAndDisplay(theOrganism)
				End If
			End With
		End If 'LoadFromListBox check.
		' Clearing the search box raises TextChanged when it held text, which reruns the search
		' over the value list.
		txtOrganismCode.Text = String.Empty
		txtSearchValue.Text = String.Empty

	End Sub

	''' <summary>
	''' OrganismName starts empty and is handed to AddOrganismToAnalysisList. A row is shown only
	''' when the code is still non-empty after that call, using whatever name it then holds.
	''' </summary>
	Private Sub AddOrganismToAnalysisListAndDisplay(ByRef TheOrganismCode As String)

		Dim OrganismName As String = String.Empty

		AddOrganismToAnalysisList(s_analysisOrganisms, TheOrganismCode, OrganismName, True)
		If TheOrganismCode <> String.Empty Then
			With lstAnalysisOrganisms
				.Items.Add((TheOrganismCode & Chr(9) & OrganismName))
				.Refresh()
			End With
		End If
	End Sub

	Private Sub chkExtendedList_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExtendedList.CheckStateChanged
		' Reloads the ORGANISM value list, passing the extended-list state so the list changes
		' with the check box.
		UpdateValueList(0, s_labDataFields, "ORGANISM", FieldTypes.Text, String.Empty, lstOrganismList, chkExtendedList.CheckState, 0, "HUMAN", False, String.Empty)
	End Sub

	Private Sub chkGroupOrganisms_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGroupOrganisms.CheckStateChanged

		Globals.Analysis.GroupOrganismsUser = (chkGroupOrganisms.CheckState = System.Windows.Forms.CheckState.Checked)

	End Sub

	Private Sub chkOrganismGroups_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOrganismGroups.CheckStateChanged

		Select Case chkOrganismGroups.CheckState
			Case System.Windows.Forms.CheckState.Unchecked
				chkExtendedList.Enabled = True
				Call UpdateValueList(0, s_labDataFields, "ORGANISM", FieldTypes.Text, String.Empty, lstOrganismList, chkExtendedList.CheckState, 0, "HUMAN", False, String.Empty)
			Case System.Windows.Forms.CheckState.Checked
				' Group mode lists ORGANISMGROUPS and passes 0 as the extended flag, so the
				' extended check box is disabled while it has no effect.
				chkExtendedList.Enabled = False
				Call UpdateValueList(0, s_labDataFields, "ORGANISMGROUPS", FieldTypes.Text, String.Empty, lstOrganismList, 0, 0, "HUMAN", False, String.Empty)
		End Select

	End Sub

    Private Sub cmdClearList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearList.Click

        ' Keeps only the unused slot 0, so the array matches the now-empty list box.
        ReDim s_analysisOrganisms(0)
        lstAnalysisOrganisms.Items.Clear()

    End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

		Me.Close()

	End Sub

	Private Sub cmdOrgMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrgMoveLeft.Click

        Dim i, n As Integer
        ' Holds the first selected row from before the removals; it is restored afterwards only if
        ' it still indexes an existing row.
        Dim KeepSelected As Object = lstAnalysisOrganisms.SelectedIndex

        'RemoveItem in listbox.
        With lstAnalysisOrganisms
            ' Walks from the bottom up so that removing a row does not shift rows not yet visited.
            ' For example, with 3 rows (array slots 1 to 3) and row 0 selected, slots 2 and 3 move
            ' to 1 and 2, and the array shrinks to UBound 2.
            For i = (.Items.Count - 1) To 0 Step -1
                If .GetSelected(i) = True Then
                    For n = i + 1 To .Items.Count - 1
                        'Copy values down one
                        s_analysisOrganisms(n) = s_analysisOrganisms(n + 1)
                    Next n
                    .Items.RemoveAt(i)
                    ReDim Preserve s_analysisOrganisms(UBound(s_analysisOrganisms) - 1)
                End If
            Next i
            'Maintain the current selected index
            If KeepSelected < .Items.Count Then .SelectedIndex = KeepSelected
            ' Re-enables the adding controls once the list is empty.
            If .Items.Count = 0 Then
                cmdOrgMoveRight.Enabled = True
                txtOrganismCode.Enabled = True
                lstOrganismList.Enabled = True
            End If
        End With

    End Sub

	Private Sub cmdOrgMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrgMoveRight.Click

		Call AddOrganismsToList(1)

	End Sub

	Private Sub frmBrowseOrganisms_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'Clear the text fields.
        txtOrganismCode.Text = String.Empty
        txtSearchValue.Text = String.Empty

        'Load the organismlist.
        Call UpdateValueList(0, s_labDataFields, "ORGANISM", FieldTypes.Text, ivFieldDictTranslate("Organism"), lstOrganismList, chkExtendedList.Checked, 0, String.Empty, False, String.Empty) 'Load Organism value list.

        Call SearchValueList(0, s_labDataFields, "ORGANISM", FieldTypes.Text, "Organism", 3, SearchText, txtSearchValue, lstOrganismList, chkExtendedList.Checked, "HUMAN")

        Me.Top = m_top
        Me.Left = m_left

    End Sub

    Private Sub frmBrowseOrganisms_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The form is hidden and Cancel stays False, so the close itself still goes ahead.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        'Close called.
        Me.Hide()
        Cancel = False

        eventArgs.Cancel = Cancel

    End Sub

    Private Sub lstAnalysisOrganisms_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAnalysisOrganisms.DoubleClick

        ' Double-clicking an analysis row removes the selected rows, in the same way as the remove
        ' button.
        Call cmdOrgMoveLeft_Click(cmdOrgMoveLeft, New System.EventArgs())

    End Sub

    Private Sub lstOrganismList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOrganismList.SelectedIndexChanged

        Dim vartest As Integer

        'Populate the work text box with the choice
        vartest = InStr(lstOrganismList.Text, Chr(9))
        If lstOrganismList.SelectedIndex >= 0 Then  'LB selected index
            txtOrganismCode.Text = Microsoft.VisualBasic.Left(GetItemString(lstOrganismList, lstOrganismList.SelectedIndex), vartest - 1)
        End If

    End Sub

    Private Sub lstOrganismList_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOrganismList.DoubleClick

        ' Double-clicking a value-list row adds the selected rows, in the same way as the add
        ' button.
        Call cmdOrgMoveRight_Click(cmdOrgMoveRight, New System.EventArgs())

    End Sub

    Private Sub txtOrganismCode_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtOrganismCode.KeyPress

        ' Enter adds the typed code when there is one, and otherwise closes the form. Setting
        ' KeyAscii to 0 marks the key as handled, so the Enter character is not passed to the text
        ' box.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Return
                KeyAscii = 0
                If Trim(txtOrganismCode.Text) <> String.Empty Then
                    Call AddOrganismsToList(0)
                Else
                    Call cmdClose_Click(cmdClose, New System.EventArgs())
                End If
        End Select

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtSearchValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearchValue.TextChanged

        ' Reruns the search on every change to the search text, with the same arguments that Load
        ' uses.
        SearchValueList(0, s_labDataFields, "ORGANISM", FieldTypes.Text, "Organism", 3, SearchText, txtSearchValue, lstOrganismList, chkExtendedList.Checked, "HUMAN")

    End Sub

End Class
End Namespace
