' Creates a new special laboratory, or updates the current one, for a given special lab type. For
' a new lab it clears the current laboratory and asks for its country, name and code in a modal
' dialog. It then passes control to the builder for that lab type. When the builder succeeds, the
' configuration file is saved and the user is asked whether to review it. Static flags turn away
' reentrant calls.
Imports ADODB
Imports CALNEVIO.Isolates
Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form
	
	Private Function CreateNewLabSpecial(ByVal labType As String, ByVal UpdateExistingLab As Boolean, ByRef GotoConfigScreen As Boolean) As Boolean
		Static creatingNewLabSpecial As Boolean
		Dim rc As Boolean
		
		' A reentrant call returns False and leaves GotoConfigScreen unchanged.
		If creatingNewLabSpecial Then Exit Function
		creatingNewLabSpecial = True
		
		On Error GoTo LocalError
		
		' if this is a new lab, clear the old laboratory and prepare
		' initialized an empty laboratory structure
		If Not UpdateExistingLab Then
			Laboratory.ConfigurationFile = ""
			Call InitializeLaboratory(False)
			
			' A cancelled dialog ends here with False; the laboratory stays cleared and nothing is
			' saved.
			If Not CreateNewLabDescription(labType) Then GoTo EarlyExit
		End If
		
		' A labType matching no case leaves rc False, so nothing is saved.
		Select Case labType
			Case SpecialLabTypes.LabFromData : rc = CreateNewLabFromData()
			Case SpecialLabTypes.EarssLab, SpecialLabTypes.TessyLab : rc = CreateUpdateLabEarss(UpdateExistingLab)
			Case SpecialLabTypes.ElretiaLab : rc = CreateUpdateLabElretia(UpdateExistingLab)
			Case SpecialLabTypes.GlassLab : rc = GLASS.Library.LabConfig.CreateUpdateLabGlass(Me, UpdateExistingLab)
		End Select

		If rc Then
			Call SaveConfigurationFile()
			GotoConfigScreen = AskReviewConfiguration()
			CreateNewLabSpecial = True
		End If

EarlyExit:
		creatingNewLabSpecial = False
		Exit Function
		
LocalError:
		' Errors go to EarlyExit so the reentry flag is reset.
		errMsg(Err, "CreateNewLabSpecial", MODULE_NAME, False, False)
		Resume EarlyExit
		Resume
	End Function
	
	Private Function CreateNewLabDescription(ByRef TheTask As String) As Boolean
		Static setupLabDescription As Boolean

		If setupLabDescription Then Exit Function
		setupLabDescription = True
		
		On Error GoTo LocalError
		
		Using frm As New frmLaboratoryCopyCreate
			frm.p_CopyOrCreate = TheTask

			FormHelper.ShowModalChild(Me, frm)

			With frm
				' The three identifiers are copied only when the dialog confirms a new laboratory.
				If .p_MakeNewLaboratory Then
					Laboratory.CountryCode = .p_NewCountryCode
					Laboratory.LaboratoryName = .p_NewLaboratoryName
					Laboratory.LaboratoryCode = .p_NewLaboratoryCode

					CreateNewLabDescription = True
				Else
					CreateNewLabDescription = False
				End If
			End With
		End Using
EarlyExit:
		setupLabDescription = False
		Exit Function
		
LocalError:
		errMsg(Err, "CreateNewLabDescription", MODULE_NAME, False, False)
		Resume EarlyExit
	End Function
	
End Class
End Namespace
