' Shows a review list of lab drugs whose g_bactrackComment code is nonzero, each with a translated
' label, plus the drugs of the current primary resistance profile with their interpretations, and
' reports whether the user cancelled. A caller fills the lists with LoadBacTrackForm, shows the
' form, then reads the outcome through RetrieveFormOptions. locCancelSave carries that outcome
' from the button handlers to the caller.
Namespace CALNEVIO
Friend Class frmDataEntryBacTrack
	Inherits System.Windows.Forms.Form
	
	Private Const MODULE_NAME As String = "frmDataEntryBacTrack"
	
	''' <summary>
	''' True only after Cancel is pressed; a successful LoadBacTrackForm resets it to False, so
	''' closing through Save leaves False.
	''' </summary>
	Private locCancelSave As Boolean
	
	Public Sub LoadBacTrackForm(ByRef CurrentOrganismName As String, ByRef TestInterpretations() As String, ByRef CurrentProfile As String, ByRef CancelSave As Boolean)
		
		Static executed As Boolean
		
		Dim CurrentDrugPos As Integer
		Dim UnusualAbx As String
		Dim UnusualResult As String
		Dim SusceptibleInfrequent As String
		Dim NonsusceptibleInfrequent As String
		Dim UnusualOrg As String
		Dim s_Profile As String
		
		On Error GoTo ErrHandler
		' The static flag blocks a nested call while a load is running; it is cleared at bye on
		' both the normal and the error exit.
		if executed then exit sub else executed = true
		
		For CurrentDrugPos = 1 To UBound(g_labDrugs)
			If g_bactrackComment(CurrentDrugPos) <> 0 Then
				' Codes 1 to 4 pick the label; any other nonzero code keeps the label from the
				' previous flagged drug.
				Select Case g_bactrackComment(CurrentDrugPos)
					Case 1
						UnusualResult = ivDictTranslate("Unusual species")
					Case 2
						UnusualResult = ivDictTranslate("Unusual antibiotic")
					Case 3
						UnusualResult = ivDictTranslate("Non-susceptible infrequent")
					Case 4
						UnusualResult = ivDictTranslate("Susceptible infrequent")
				End Select
				lstUnusualAbx.Items.Add(g_labDrugs(CurrentDrugPos).DrugCodeDisplay & "  " & UnusualResult)
			End If
		Next CurrentDrugPos
		
		
		If g_ProfileDictionaryExists Then
			' Profile positions start at 1; g_profileDrugs maps each one to an index into
			' g_labDrugs and TestInterpretations, so both arrays must cover those indexes.
			For CurrentDrugPos = 1 To g_NumprofileDrugsPrimary(g_currentProfileNumber)
				lstResistanceProfile.Items.Add(g_labDrugs(g_profileDrugs(g_currentProfileNumber, CurrentDrugPos)).DrugCodeDisplay & " " & TestInterpretations(g_profileDrugs(g_currentProfileNumber, CurrentDrugPos)))
			Next CurrentDrugPos
		End If
		
		locCancelSave = False
bye:
		executed = False
		Exit Sub
ErrHandler: 
		Call errMsg(Err, "LoadBacTrackForm", MODULE_NAME, False, False)
		' Jumping to bye still clears executed, so the form can be loaded again after a failure.
		Resume bye
		Resume
	End Sub
	
	Public Sub RetrieveFormOptions(ByRef CancelSave As Boolean)
		' Meant to be called after the form closes; copies the cancel flag into the caller's ByRef
		' argument.
		CancelSave = locCancelSave
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error GoTo ErrHandler
		locCancelSave = True
		
		Me.Close()
		Exit Sub
ErrHandler: 
		Call errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		
		On Error GoTo ErrHandler
		
		Exit Sub
ErrHandler: 
		Call errMsg(Err, "cmdPrint_Click", MODULE_NAME, False, False)
	End Sub
	
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		
		Me.Close()
	End Sub
	
	Private Sub frmDataEntryBacTrack_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
	End Sub
End Class
End Namespace
