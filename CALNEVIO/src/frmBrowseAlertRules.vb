' Lets the user choose which expert rule sets apply to the laboratory. The left list shows the
' sets whose rule table exists on disk, and the right list shows the sets chosen so far. LoadForm
' fills both lists from Laboratory.PredefinedExpertRuleSets, shows the form modally and reports
' whether Cancel was pressed. The move buttons and double-clicks edit the public
' m_ExpertRuleSetsSelected array, which stays readable after the dialog returns.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmBrowseAlertRules
	Inherits System.Windows.Forms.Form
	Private Const MODULE_NAME As String = "frmBrowseExpertRules"
	
	''' <summary>
	''' Code names, kept parallel to m_ExpertRuleSetsDisplay by index; both use indices 1 to 6, and
	''' slot 0 is left empty.
	''' </summary>
	Private m_ExpertRuleSets() As String
	Private m_ExpertRuleSetsDisplay() As String
    ''' <summary>
    ''' Code names of the chosen sets, kept in step with the entries of lstLocalAlertRules.
    ''' </summary>
    Public m_ExpertRuleSetsSelected() As String

	''' <summary>
	''' Set to True only by the Cancel button, then copied to IfCancel by LoadForm.
	''' </summary>
	Private m_Cancel As Boolean
	
	
	Sub LoadForm(ByRef IfCancel As Boolean)
		
		' The Static flag makes a second call return at once while the dialog is still open. It is
		' cleared on both the normal and the error exit.
		Static cd As Boolean
		
		If cd Then Exit Sub
		cd = True
		
		On Error GoTo ErrorHandler
		
		
		m_ExpertRuleSetsSelected = Laboratory.PredefinedExpertRuleSets.ToArray()
		ReDim m_ExpertRuleSets(6)
		ReDim m_ExpertRuleSetsDisplay(6)
		m_ExpertRuleSets(1) = DataFileFormats.CALNEVIO
		m_ExpertRuleSetsDisplay(1) = DataFileFormats.CALNEVIO
		m_ExpertRuleSets(2) = "KRC"
		m_ExpertRuleSetsDisplay(2) = "KRC"
		m_ExpertRuleSets(3) = "Japan"
		m_ExpertRuleSetsDisplay(3) = "Japan"
		m_ExpertRuleSets(4) = "Elretia"
		m_ExpertRuleSetsDisplay(4) = "Elretia"
		m_ExpertRuleSets(5) = DataFileFormats.EARSS
        m_ExpertRuleSetsDisplay(5) = DataFileFormats.EARSS & " (" & ivDictTranslate("European Union") & ")"
        m_ExpertRuleSets(6) = "SFM"
        m_ExpertRuleSetsDisplay(6) = "Societé Française de Microbiologie"

		Dim i As Integer
		Dim j As Integer
		Dim TableName As String
		For i = 1 To UBound(m_ExpertRuleSets)
			If i = 1 Then
				
				' The first set's table name carries no set code; every other set uses
				' "ExpertRules.<code>.dbf", so "SFM" gives "ExpertRules.SFM.dbf".
				TableName = "Expert.dbf"
			Else
				TableName = "ExpertRules." & m_ExpertRuleSets(i) & ".dbf"
			End If
            ' A set is offered only if its table exists, and its display label is what the list
            ' shows.
            If FileExists(g_ApplicationExpertRulePath, TableName, False, False) = True Then
                lstAlertRules.Items.Add(m_ExpertRuleSetsDisplay(i))
			End If
		Next i
		
		
		' Selected entries are read from index 1. A name that matches no known set is shown as it is.
		For i = 1 To UBound(m_ExpertRuleSetsSelected)
			
			For j = 1 To UBound(m_ExpertRuleSets)
                If m_ExpertRuleSetsSelected(i) = m_ExpertRuleSets(j) Then
                    lstLocalAlertRules.Items.Add(m_ExpertRuleSetsDisplay(j))
                    Exit For
                ElseIf j = UBound(m_ExpertRuleSets) Then
                    lstLocalAlertRules.Items.Add(m_ExpertRuleSetsSelected(i))
                End If

			Next 
		Next i
		
		' The dialog is used here; its Cancel button sets m_Cancel, which goes back to the caller.
		Me.ShowDialog()
		IfCancel = m_Cancel
		
' Reached normally and through Resume from the handler, so cd is always reset.
ErrorHandlerExit: 
		
        cd = False
        Exit Sub

ErrorHandler:
        
        Call errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        Resume ErrorHandlerExit
        Resume
	End Sub
	
	''' <summary>
	''' Index 0 closes without touching m_Cancel, and index 1 marks a cancel first.
	''' </summary>
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		Dim Index As Integer = cmdAction.GetIndex(eventSender)
		
		Select Case Index
			Case 0
				
			Case 1
				
				m_Cancel = True
				
		End Select
		Me.Close()
		
	End Sub
	
	Private Sub cmdMoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveLeft.Click
		
		Dim i, j As Integer
        Dim SelIdx As Integer
		
		SelIdx = lstLocalAlertRules.SelectedIndex
		
		' The loop walks backwards so that removing an item does not shift the indices of items
		' not yet visited.
		For i = lstLocalAlertRules.Items.Count - 1 To 0 Step -1
			If lstLocalAlertRules.GetSelected(i) = True Then
                For j = i + 1 To lstLocalAlertRules.Items.Count - 1
                    m_ExpertRuleSetsSelected(j) = m_ExpertRuleSetsSelected(j + 1)
                Next j
				lstLocalAlertRules.Items.RemoveAt(i)
                ' The array shrinks by one for each removed entry, matching the list's count.
                ReDim Preserve m_ExpertRuleSetsSelected(UBound(m_ExpertRuleSetsSelected) - 1)
            End If
		Next i

		' Restores the old selection position only if it still exists. For example, with 3 items
		' and item 2 removed, the count becomes 2, so SelIdx 2 selects nothing.
		If SelIdx < lstLocalAlertRules.Items.Count Then
			lstLocalAlertRules.SelectedIndex = SelIdx
		End If
		
	End Sub
	
	Private Sub cmdMoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveRight.Click
		
		If lstAlertRules.SelectedIndex < 0 Then Exit Sub
		Dim j As Integer
        ReDim Preserve m_ExpertRuleSetsSelected(UBound(m_ExpertRuleSetsSelected) + 1)
		' The display text is stored first as a fallback. The loop then replaces it with the code
		' name when a label matches, so a label with a bracketed suffix maps back to its plain
		' code.
		m_ExpertRuleSetsSelected(UBound(m_ExpertRuleSetsSelected)) = lstAlertRules.Text
		For j = 1 To UBound(m_ExpertRuleSetsDisplay)
			If m_ExpertRuleSetsDisplay(j) = lstAlertRules.Text Then
				m_ExpertRuleSetsSelected(UBound(m_ExpertRuleSetsSelected)) = m_ExpertRuleSets(j)
				Exit For
			End If
		Next j
        lstLocalAlertRules.Items.Add(lstAlertRules.Text)

    End Sub

    Private Sub frmBrowseAlertRules_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Display the laboratory name in the group box label.
        Me.fraLocalAlertRules.Text = Laboratory.LaboratoryName
    End Sub

    Private Sub frmBrowseAlertRules_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim CloseReason As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' The form is hidden, and Cancel stays False, so the close goes ahead.
        Me.Hide()
        Cancel = 0
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub lstLocalAlertRules_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLocalAlertRules.DoubleClick
        ' A double-click reuses the matching button's handler, so both paths behave alike.
        cmdMoveLeft_Click(cmdMoveLeft, New System.EventArgs())
    End Sub

    Private Sub lstAlertRules_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAlertRules.DoubleClick
        cmdMoveRight_Click(cmdMoveRight, New System.EventArgs())
    End Sub
End Class
End Namespace
