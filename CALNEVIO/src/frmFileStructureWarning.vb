' Shows a warning dialog naming the laboratory and the data file. Clicking one of the indexed
' action buttons stores that button's index and closes the dialog. The caller then reads the index
' through RetrieveFormOptions.
Option Strict Off
Option Explicit On

Namespace CALNEVIO
Friend Class frmFileStructureWarning
	Inherits System.Windows.Forms.Form
	
	Private Const MODULE_NAME As String = "frmFileStructureWarning"
	
	''' <summary>
	''' Index of the clicked action button; stays at its default of 0 if the form closes another
	''' way.
	''' </summary>
	Private m_FormAction As Integer
	
	Public Sub FormAction()
		' The static flag makes a nested call return at once until the first call reaches ExitHere
		' and clears it.
		Static cs As Boolean
		If cs Then Exit Sub
		cs = True
		On Error GoTo ErrorHandler
ExitHere:
		cs = False
		Exit Sub
ErrorHandler:
		errMsg(Err(), "FormAction", MODULE_NAME, False, False)
		Resume ExitHere
	End Sub
	
	Public Sub RetrieveFormOptions(ByRef FormAction As Integer)
		FormAction = m_FormAction
	End Sub
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		Dim Index As Integer = cmdAction.GetIndex(eventSender)
		m_FormAction = Index
		Me.Close()
	End Sub
	
	Private Sub frmFileStructureWarning_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lblConfigurationFileName.Text = Laboratory.LaboratoryName
		' The data file's display name is lowercased; the laboratory name is shown unchanged.
		lblDataFileName.Text = LCase(DataEntryFileInfo.DisplayName)
	End Sub
	
End Class
End Namespace
