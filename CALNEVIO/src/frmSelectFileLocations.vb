' Lets the user view and change seven application folder paths (data, output, macro, codes,
' languages, documents, expert rules). On load, the current global paths are copied into a private
' working structure and shown in a control array of textboxes. Typing in a box or picking a folder
' with the matching Browse button updates only that working copy. Only the OK button writes the
' non-empty entries back to the globals; Cancel closes the form without changing them.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Namespace CALNEVIO
Friend Class frmSelectFileLocations
	Inherits System.Windows.Forms.Form
	
	Private Const MODULE_NAME As String = "frmSelectFileLocations"
	
	'*****************************************************
	'*****************************************************
	Private Structure Type_FileLocations
		Dim Data As String
		Dim Codes As String
		Dim Languages As String
		Dim Documents As String
		Dim Output As String
		Dim Macro As String
		Dim ExpertRules As String
	End Structure
	''' <summary>
	''' Working copy shared by all handlers; it is filled in Load and committed to the globals only
	''' by OK.
	''' </summary>
	Private m_FileLocations As Type_FileLocations
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        ' Index is the position of the clicked button in the control array: 0 is OK and 1 is
        ' Cancel.
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
		
		Select Case Index
			Case 0 'OK button
				With m_FileLocations
					' An empty field is skipped, so clearing a textbox leaves the old global path
					' in place rather than blanking it.
					If .Data <> String.Empty Then g_ApplicationDataPathDefault = FixPathName(UsePath(.Data))
					If .Output <> String.Empty Then g_ApplicationOutputPathDefault = FixPathName(UsePath(.Output))
					If .Macro <> String.Empty Then g_ApplicationMacroPathDefault = FixPathName(UsePath(.Macro))
					If .Codes <> String.Empty Then g_ApplicationCodePath = FixPathName(UsePath(.Codes))
					If .Languages <> String.Empty Then g_ApplicationLanguagePath = FixPathName(UsePath(.Languages))
					If .Documents <> String.Empty Then g_ApplicationDocumentPath = FixPathName(UsePath(.Documents))
                    If .ExpertRules <> String.Empty Then g_ApplicationExpertRulePath = FixPathName(UsePath(.ExpertRules))
				End With
			Case 1 'Cancel button
		End Select 
		' Both buttons reach this line, so the form closes whether or not anything was committed.
		Me.Close()
	End Sub
	
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Dim Index As Integer = cmdBrowse.GetIndex(eventSender)
		' This static flag keeps its value between clicks and makes a second click return at once
		' while a dialog is still open.
		Static Entering As Boolean
		
		Dim strPath As String
		
		On Error GoTo ErrorHandler
		
		If Entering = True Then Exit Sub
		
		Entering = True
		
		strPath = String.Empty
		
		' Browse button indexes match textbox indexes: 0 data, 1 output, 2 macro, 3 codes, 4
		' languages, 5 documents, 6 expert rules. This order differs from the field order of the
		' structure.
		Select Case Index
			Case 0  'data path
				strPath = m_FileLocations.Data
			Case 1  'output path
				strPath = m_FileLocations.Output
			Case 2  'macro path
				strPath = m_FileLocations.Macro
			Case 3  'code path
				strPath = m_FileLocations.Codes
			Case 4  'language path
				strPath = m_FileLocations.Languages
			Case 5  'document path
				strPath = m_FileLocations.Documents
			Case 6  'expert rule path
				strPath = m_FileLocations.ExpertRules
		End Select
		
        With New FolderBrowserDialog
            .SelectedPath = strPath

            If .ShowDialog = DialogResult.OK Then
                ' A backslash is appended, so picking C:\Data puts "C:\Data\" in the box.
                Me.txtDataFileInformation(Index).Text = .SelectedPath & "\"
            End If

        End With

		' This runs whether or not the dialog was accepted. If it was cancelled, the field is
		' reloaded from the textbox's current text.
		Select Case Index
			Case 0  'data path
                m_FileLocations.Data = txtDataFileInformation(Index).Text
			Case 1  'output path
                m_FileLocations.Output = txtDataFileInformation(Index).Text
			Case 2  'macro path
                m_FileLocations.Macro = txtDataFileInformation(Index).Text
			Case 3  'code path
                m_FileLocations.Codes = txtDataFileInformation(Index).Text
			Case 4  'language path
                m_FileLocations.Languages = txtDataFileInformation(Index).Text
			Case 5  'document path
                m_FileLocations.Documents = txtDataFileInformation(Index).Text
			Case 6  'expert rule path
                m_FileLocations.ExpertRules = txtDataFileInformation(Index).Text
		End Select
		
ExitSub: 
		' Both the normal path and the error handler pass through here, so the re-entry flag is
		' always cleared.
		Entering = False
		Exit Sub
		
ErrorHandler: 
		' The error is reported, and then Resume ExitSub sends control to the flag reset instead
		' of leaving the flag set.
		errMsg(Err, "cmdBrowse", MODULE_NAME, False, False)
		Resume ExitSub
	End Sub
	
	Private Sub frmSelectFileLocations_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        With m_FileLocations

            ' Each global goes through UsePath before being stored. The same values then fill the
            ' textboxes, so the boxes and the working copy start out identical.
            .Data = UsePath(g_ApplicationDataPathDefault)
            .Output = UsePath(g_ApplicationOutputPathDefault)
            .Macro = UsePath(g_ApplicationMacroPathDefault)
            .Codes = UsePath(g_ApplicationCodePath)
            .Languages = UsePath(g_ApplicationLanguagePath)
            .Documents = UsePath(g_ApplicationDocumentPath)
            .ExpertRules = UsePath(g_ApplicationExpertRulePath)

            txtDataFileInformation(0).Text = .Data
            txtDataFileInformation(1).Text = .Output
            txtDataFileInformation(2).Text = .Macro
            txtDataFileInformation(3).Text = .Codes
            txtDataFileInformation(4).Text = .Languages
            txtDataFileInformation(5).Text = .Documents
            txtDataFileInformation(6).Text = .ExpertRules

        End With

	End Sub
	
	Private Sub txtDataFileInformation_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDataFileInformation.Enter
        Dim Index As Integer = txtDataFileInformation.GetIndex(eventSender)
		
		HighLightTextBox(txtDataFileInformation(Index))

    End Sub
	
	Private Sub txtDataFileInformation_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles txtDataFileInformation.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim Index As Integer = txtDataFileInformation.GetIndex(eventSender)

        Select Case Index
            Case 0 'data
                ' Text typed into a box is stored through FixPathName when the box loses focus.
                ' Unlike Browse, no backslash is appended here.
                m_FileLocations.Data = FixPathName(txtDataFileInformation(Index).Text)

            Case 1 'output
                m_FileLocations.Output = FixPathName(txtDataFileInformation(Index).Text)

            Case 2 'macro
                m_FileLocations.Macro = FixPathName(txtDataFileInformation(Index).Text)

            Case 3  'codes
                m_FileLocations.Codes = FixPathName(txtDataFileInformation(Index).Text)

            Case 4 'languages
                m_FileLocations.Languages = FixPathName(txtDataFileInformation(Index).Text)

            Case 5 'documents
                m_FileLocations.Documents = FixPathName(txtDataFileInformation(Index).Text)

            Case 6 'expert rule
                m_FileLocations.ExpertRules = FixPathName(txtDataFileInformation(Index).Text)

        End Select

        eventArgs.Cancel = Cancel
    End Sub

End Class
End Namespace
