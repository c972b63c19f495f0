Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Office.Interop

Namespace CALNEVIO
Partial Friend Class frmDataEntry
	Inherits System.Windows.Forms.Form

	'Keep track of currently displayed panel
	'(Also keep track of these arrays outside of main form load event so that users can pick panels (and subpanels))

	Private Sub AdjustAlertListBox()

		With fraValidEntries
			If m_ShowAlertsListBox = False Then
				' The free height is the frame height minus the list's top, minus its left offset
				' so the bottom margin matches the side margin. The list is only resized when this
				' is positive.
				If (VB6.PixelsToTwipsY(.Height) - VB6.PixelsToTwipsY(lstValueList.Top) - VB6.PixelsToTwipsX(lstValueList.Left)) > 0 Then lstValueList.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Height) - VB6.PixelsToTwipsY(lstValueList.Top) - VB6.PixelsToTwipsX(lstValueList.Left))
				lblAlerts.Visible = False
				lstAlerts.Visible = False
			Else
				' With alerts showing, the value list gets half the free space minus two text
				' lines. For example, 4000 twips free with 200-twip text gives 2000 - 400 = 1600.
				If (VB6.PixelsToTwipsY(.Height) - VB6.PixelsToTwipsY(lstValueList.Top) - VB6.PixelsToTwipsX(lstValueList.Left)) > 0 Then lstValueList.Height = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(.Height) - VB6.PixelsToTwipsY(lstValueList.Top) - VB6.PixelsToTwipsX(lstValueList.Left)) \ 2) - 2 * TextHeight("W", DefaultFont))
				With lstValueList
					' This uses the value list's new Height and Top, so it must come after the
					' value list is resized above. Both lists end up the same size, with three
					' text lines of space between them.
					lstAlerts.SetBounds(.Left, VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + VB6.PixelsToTwipsY(.Height) + TextHeight("W", DefaultFont) * 3), .Width, .Height)
				End With
				lblAlerts.SetBounds(lstValueList.Left, VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lstValueList.Top) + VB6.PixelsToTwipsY(lstValueList.Height) + TextHeight("W", DefaultFont) * 2), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
				lstAlerts.Visible = True
				lblAlerts.Visible = True
			End If
		End With

	End Sub

	Private Sub AdjustAntibioticBackgroundAndInterpretation(ByRef TheDrugNumber As Integer)

		Const PROCEDURE_NAME As String = "AdjustAntibioticBackgroundAndInterpretation"

		Dim DrugCounter As Integer
		Dim DrugNumber As Integer
		Dim ApplicableAlerts() As Integer
		Dim ApplicableRuleThisDrug As ExpertRule
		ApplicableRuleThisDrug = New ExpertRule
		Call ApplicableRuleThisDrug.Initialize()
		Dim ApplicableRules(-1) As Integer
		Dim ApplicableRuleThisComment As ExpertRule
		ApplicableRuleThisComment = New ExpertRule
		Call ApplicableRuleThisComment.Initialize()
		Dim HighPriorityAlertString As String = String.Empty
		Dim HighPriorityAlertDisplay(-1) As Boolean
		Dim recSelectiveList As DAO.Recordset = Nothing
		Dim bIfMarkedDrug(-1) As Boolean

		On Error GoTo ErrorHandler

		If g_IfUseExpertRulesDataEntry Then
			Call GetOrganismType(m_DataEntryOrg.TypeValue, m_DataEntryOrg.TypeString)
			Call GetApplicableExpertRules("DATA ENTRY", g_ExpertRulesAbxInterpretationDataEntry, ApplicableRules, ApplicableRuleThisComment, True, DataEntryFields, m_DataEntryFieldsOtherInfo, m_rstDataEntryFile, m_DataEntryOrg, m_CurrentPanelNumber, m_DataEntryDrugs, m_DataEntryCurrentDrugs, False, bIfMarkedDrug)
			For DrugCounter = 1 To UBound(m_DataEntryCurrentDrugs)
				If g_IfUseExpertRulesDataEntry Then m_DataEntryCurrentDrugs(DrugCounter).TestInterpretationExpert = modAnalysisRoutines.GetExpertInterpretation(g_ExpertRulesAbxInterpretationDataEntry, ApplicableRules, m_DataEntryDrugs, m_DataEntryCurrentDrugs, DrugCounter)
			Next DrugCounter
			' Index 0 is a placeholder and alerts start at 1, so UBound > 0 below means at least
			' one alert.
			ReDim ApplicableAlerts(0)
			Call GetApplicableExpertRules("DATA ENTRY", g_ExpertRulesAlertCombinedDataEntry, ApplicableAlerts, ApplicableRuleThisDrug, True, DataEntryFields, m_DataEntryFieldsOtherInfo, m_rstDataEntryFile, m_DataEntryOrg, m_CurrentPanelNumber, m_DataEntryDrugs, m_DataEntryCurrentDrugs, False, bIfMarkedDrug)
			'Need to process all alerts to see if any is a high priority case
			'Show alert box if 1 or more alerts
			m_ShowAlertsListBox = (UBound(ApplicableAlerts) > 0)
			If m_ShowAlertsListBox Then
				lstAlerts.Items.Clear()
				' The lines added per alert vary with the rule's flags, so list positions don't
				' map to alert numbers.
				lstAlerts.Items.Add("") 'Leading blank line before the first line
				For DrugCounter = 1 To UBound(ApplicableAlerts)
					With g_ExpertRulesAlertCombinedDataEntry(ApplicableAlerts(DrugCounter))
						lstAlerts.Items.Add(" " & .RuleSourceDisplay & "-" & .RuleNumber & "     " & ivDictTranslate(.RulePriority.DisplayText)) 'Rule or alert number
						lstAlerts.Items.Add("    " & ivOrganismDictTranslate(.OrganismNames))
						lstAlerts.Items.Add("    " & .RuleDescriptionDisplay)
						If .QualityControlAlert Then lstAlerts.Items.Add("    " & ivDictTranslate("Quality control alert") & " - " & ivDictTranslate(g_QualityControlAlerts(.QualityControlProblem)))
						If .ImportantSpecies Then lstAlerts.Items.Add("    " & ivDictTranslate("Important species"))
						If .ImportantAbxResistance Then lstAlerts.Items.Add("    " & ivDictTranslate("Important resistance"))
						If .SaveIsolate Then lstAlerts.Items.Add("    " & ivDictTranslate("Save the isolate"))
						If .SendToReferenceLaboratory Then lstAlerts.Items.Add("    " & ivDictTranslate("Send to a reference laboratory"))
						If .InfectionControlAlert Then lstAlerts.Items.Add("    " & ivDictTranslate("Infection control alert"))
						If .TherapyComment Then lstAlerts.Items.Add("    " & ivDictTranslate("Therapy comment"))
						If .OtherAlert Then lstAlerts.Items.Add("    " & ivDictTranslate("Other alert"))
						If .MicrobiologistMessage <> String.Empty Then lstAlerts.Items.Add("    " & ivExpertRuleDictTranslate(.MicrobiologistMessage))
						If .ClinicalReportMessage <> String.Empty Then lstAlerts.Items.Add("    " & ivExpertRuleDictTranslate(.ClinicalReportMessage))
						lstAlerts.Items.Add("")
					End With
				Next DrugCounter
				For DrugCounter = 1 To UBound(ApplicableAlerts)
					With g_ExpertRulesAlertCombinedDataEntry(ApplicableAlerts(DrugCounter))
						If .RulePriority.Value = ExpertRule.RulePriorities.High.Value Then
							' The per-rule flag means each high-priority rule is handled only once
							' for as long as the flag stays set.
							If Not m_HighPriorityAlert(.RuleNumber) Then
								HighPriorityAlertString = ivDictTranslate("This is an important finding.") & "  " & ivDictTranslate("Confirm that this is not a laboratory error.") & vbCr & vbCr
								HighPriorityAlertString = HighPriorityAlertString & ivOrganismDictTranslate(.OrganismNames) & vbCr
								HighPriorityAlertString = HighPriorityAlertString & .RuleDescriptionDisplay
								MsgBox(HighPriorityAlertString, MsgBoxStyle.Exclamation)
								m_HighPriorityAlert(.RuleNumber) = True
							End If
						End If
					End With
				Next DrugCounter
			End If
			' This must run after m_ShowAlertsListBox is set, because the layout depends on it.
			Call AdjustAlertListBox()
			'Determine if any of these drugs currently on the panel are specifically marked as not reportable
			ReDim HighPriorityAlertDisplay(UBound(m_DataEntryDrugs))
			Call GetSelectiveAntibioticsForReport(g_ExpertRulesAbxReportingDataEntry, HighPriorityAlertDisplay, True, DataEntryFields, m_DataEntryFieldsOtherInfo, recSelectiveList, m_DataEntryOrg, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_CurrentPanelNumber, m_DataEntryDrugPanelsSelectiveCurrent)
		End If

		' A positive drug number refreshes only that drug. Zero or less refreshes every drug on
		' the current panel.
		If TheDrugNumber > 0 Then
			DrugNumber = TheDrugNumber
			Call AdjustBackgroundAndInterpretationText(DrugNumber, HighPriorityAlertDisplay)
		Else
			For DrugCounter = 1 To UBound(m_DataEntryCurrentDrugs)
				DrugNumber = DrugCounter
				Call AdjustBackgroundAndInterpretationText(DrugNumber, HighPriorityAlertDisplay)
			Next DrugCounter
		End If

		Exit Sub

ErrorHandler: 
		Call errMsg(Err, PROCEDURE_NAME, MODULE_NAME)
		Exit Sub
		Resume

	End Sub

	Private Function CheckValidAntibioticResult(ByRef DrugResultString As String, ByRef DrugTestMethod As Integer) As Boolean
		Const PROCEDURE_NAME As String = "CheckValidAntibioticResult"

		Dim ApplicableModifierRightString As String
		Dim ApplicableModifierLeftString As String
		Dim ApplicableValueLeftString As String
		Dim IfError As Boolean
		Dim DrugResultNumber As Single

		On Error GoTo ErrorHandler

		' DrugResultString is ByRef, so the caller gets the normalised text. For example, " =>0,5"
		' becomes ">=0.5" and "=<2" becomes "<=2".
		DrugResultString = UCase(Trim(DrugResultString))
		DrugResultString = Replace(DrugResultString, ",", ".")
		DrugResultString = Replace(DrugResultString, "=>", ">=")
		DrugResultString = Replace(DrugResultString, "=<", "<=")

		'Separate left most digit or operator
		'Get leftmost character--U.C.
		ApplicableModifierLeftString = VB.Left(UCase(Trim(DrugResultString)), 1)
		IfError = False
		Select Case ApplicableModifierLeftString
			Case "" 'No result
			Case "?", "R", "I", "S" 'SIR or ? alone
				If Len(DrugResultString) > 1 Then 'Don't bother to check if only 1 character is entered
					' Any longer entry other than "R?" or "S?", such as "SR" or "?S", is rejected.
					Select Case DrugResultString
						Case "R?", "S?" 'Check SIR or ? with number
						Case Else
							IfError = True
					End Select
				End If
			Case "N"
				'Blood culture--allow NS
				If VB.Left(UCase(Trim(DrugResultString)), 2) <> "NS" Then
					IfError = True
				End If
			Case "0" To "9", ".", "<", ">", "="
				Select Case MIC(DrugTestMethod)
					Case 0
						Select Case ApplicableModifierLeftString
							Case "0" To "9"
								DrugResultNumber = Val(DrugResultString)
								' And binds tighter than Or here, so a zero is accepted, values
								' from 6 to 80 are accepted, and anything below 6 (other than
								' zero) or above 80 is rejected. For example, "5" and "81" fail,
								' "0" and "6" pass.
								If DrugResultNumber < 6 And Not DrugResultNumber = 0 Or DrugResultNumber > 80 Then
									IfError = True
								Else
									' The caller's string is replaced with the whole number.
									' CShort uses banker's rounding, so "12.5" becomes "12" and
									' "12.6" becomes "13".
									DrugResultString = CStr(CShort(DrugResultNumber))
								End If
							Case Else
								IfError = True
						End Select
					Case 1
						'Need to separate out the modifier and number
						ApplicableModifierRightString = Mid(DrugResultString, 2, 1)
						Select Case ApplicableModifierLeftString
							Case "<"
								If ApplicableModifierRightString = "=" Then
									ApplicableValueLeftString = Mid(DrugResultString, 3)
								Else
									ApplicableValueLeftString = Mid(DrugResultString, 2)
								End If
							Case ">"
								If ApplicableModifierRightString = "=" Then
									ApplicableValueLeftString = Mid(DrugResultString, 3)
								Else
									ApplicableValueLeftString = Mid(DrugResultString, 2)
								End If
							Case "="
								ApplicableValueLeftString = Mid(DrugResultString, 2)
							Case Else
								ApplicableValueLeftString = DrugResultString
						End Select

						' For method 2, only the listed Etest steps are accepted, after the
						' operator is stripped. So "<=0.19" passes and "0.2" fails.
						If DrugTestMethod = 2 Then
							'Check valid common ETEST values as well for QC
							Select Case Val(ApplicableValueLeftString)
								Case 0.001, 0.002, 0.003, 0.004, 0.006, 0.008, 0.012, 0.016, 0.023
								Case 0.032
								Case 0.047, 0.064, 0.094, 0.125, 0.19, 0.25, 0.38, 0.5, 0.75
								Case 1
								Case 1.5, 2, 3, 4, 6, 8, 12, 16, 24
								Case 32
								Case 48, 64, 96, 128, 192, 256, 384, 512, 768
								Case 1024
								Case 2048
								Case Else
									IfError = True
							End Select
						End If

						'Find number from Val function (returns a Double that contains a number contained in a string.)
						'Val stops reading the string at the first character it can't recognize as part of a number.
						'Symbols and characters that are often considered parts of numeric values, such as dollar signs and commas, are not recognized.
						'Spaces are removed from the string.
						'Val recognizes the radix prefixes &O (for octal) and &H (for hexadecimal).

						If Not (Val(ApplicableValueLeftString) > 0) Then 'Negative number or text (letters are not allowed in result field)
							IfError = True
						End If
				End Select
			Case Else
				'Nonsensical result
				IfError = True
		End Select
		' Method 2 gets its own Etest message so the user knows the value must be on the Etest
		' scale.
		If IfError Then
			If DrugTestMethod <> 2 Then
				MsgBox(ivDictTranslate("This is not a valid result.") & vbCr & vbCr & ivDictTranslate("Please re-enter."))
			Else
				MsgBox(ivDictTranslate("This is not a valid Etest result.") & vbCr & vbCr & ivDictTranslate("Please re-enter."))
			End If
		End If
		' If an error is raised, the handler runs and the function returns False, the default, so
		' the entry is treated as invalid.
		CheckValidAntibioticResult = Not (IfError)

		Exit Function

ErrorHandler:
		Call errMsg(Err, PROCEDURE_NAME, MODULE_NAME)

	End Function

	Private Sub CheckValidTextBoxEntry(ByRef txtTextBox As System.Windows.Forms.TextBox, ByRef DataDescription As String, ByRef NoChanges As Boolean)

		Dim DataFieldCounter As Integer
		Dim LongCode, ShortCode As Object
		Dim TheDBField As String
		Dim TheStringToCheck As String

		TheStringToCheck = txtTextBox.Text

		'Temporarily store info
		LongCode = String.Empty
		ShortCode = String.Empty
		' The organism name is set from the description before validation reads m_DataEntryOrg.
		m_DataEntryOrg.name = DataDescription
		Call CheckValidEntry(TheStringToCheck, CType(txtTextBox.Tag, Short), True, DataDescription, False, DataEntryFields, m_DataEntryInstitution, m_DataEntryDepartment, m_DataEntryLocationType, m_DataEntrySpecimenCodeNumber, m_DataEntryOrg, LongCode, ShortCode, lstValueList)

		TheDBField = DataEntryFields(Val(txtTextBox.Tag)).dbName

		Select Case TheDBField
			Case "PATIENT_ID", "FIRST_NAME", "LAST_NAME"

				' Typing an ATCC/NCTC identifier into an ID or name field switches the form to
				' that QC strain.
				Call CheckQC(TheStringToCheck)

			Case "ORGANISM"
			Case "ESBL"
				'Special value for Elretia
				m_DataEntryElretiaEsbl = String.Empty
				'Check if other elretia betalactamase test result changed, if so, adjust other field
				For DataFieldCounter = 1 To UBound(DataEntryFields)
					With DataEntryFields(DataFieldCounter)
						Select Case .dbName
							Case "X_BLEE"
								Select Case TheStringToCheck
									Case "+"
										m_DataEntryElretiaEsbl = "P"
									Case "-"
										m_DataEntryElretiaEsbl = "N"
									Case ""
										m_DataEntryElretiaEsbl = String.Empty
								End Select
								Exit For
						End Select
					End With
				Next DataFieldCounter
			Case Else

		End Select

		' The box is updated with the normalised entry unless the caller asks for no changes.
		If Not (NoChanges) Then txtTextBox.Text = TheStringToCheck

	End Sub

	Private Function DataFieldContentsText(ByRef TheDataFieldNumber As Integer, ByRef rst As DAO.Recordset, ByRef TheDataFields() As DataField) As String

		If TheDataFieldNumber > 0 Then
			' Concatenating with "" turns a DBNull value into an empty string.
			DataFieldContentsText = "" & rst.Fields(TheDataFields(TheDataFieldNumber).dbName).Value
		Else
			DataFieldContentsText = String.Empty
		End If

	End Function

	''' <summary>
	''' No return type is declared, so this returns Object: either a Date or an empty string.
	''' </summary>
	Private Function DataFieldContentsDate(ByRef TheDataFieldNumber As Integer, ByRef rst As DAO.Recordset, ByRef TheDataFields() As DataField)

		If TheDataFieldNumber <> 0 Then
			If Not IsDBNull(rst.Fields(TheDataFields(TheDataFieldNumber).dbName).Value) Then
				DataFieldContentsDate = CDate(rst.Fields(TheDataFields(TheDataFieldNumber).dbName).Value)
			Else
				DataFieldContentsDate = String.Empty   'Empty for dates so it will not save past date
			End If
		Else
			DataFieldContentsDate = String.Empty   'Empty for dates so it will not save past date
		End If

	End Function
	
	Public Sub CheckQC(ByRef TheIsolateID As String)
		Const PROCEDURE_NAME As String = "CheckQC"

		Dim TheOrganismCode As Integer
		Dim i As Integer
		Dim TheQCname As String = String.Empty
		Dim TheOrganism As String = String.Empty
		Dim StrainFound As Boolean

		On Error GoTo ErrorHandler

		'copy ID contents to a buffer for editing--Use the contents of the current entry field
		m_QCStrainFound = False
		'Check IsolateID.Text contents if ATCC or NCTC
		Select Case LCase(VB.Left(Trim(TheIsolateID), 4))
			Case "atcc", "nctc"
				'Strip spaces and use lower case form to find matches
				TheQCname = Replace(LCase(Trim(TheIsolateID)), " ", "")

				'Replace the ID with the standard name in the text file
				Call ReadQCRanges(TheQCname, TheOrganism, m_DataEntryDrugs, m_DataEntryCurrentDrugs)

				' The strain counts as found only when ReadQCRanges returns an organism code.
				If TheOrganism <> String.Empty Then m_QCStrainFound = True

				' The name and ID fields are overwritten with the QC name even when no strain is
				' found. A negative field number means that field is not on the form.
				If m_TextBoxFieldNumber.LastName >= 0 Then FieldValues(m_TextBoxFieldNumber.LastName).Text = TheQCname
				If m_TextBoxFieldNumber.FirstName >= 0 Then FieldValues(m_TextBoxFieldNumber.FirstName).Text = TheQCname
				If m_TextBoxFieldNumber.FullName >= 0 Then FieldValues(m_TextBoxFieldNumber.FullName).Text = TheQCname
				If m_TextBoxFieldNumber.PatientNumber >= 0 Then FieldValues(m_TextBoxFieldNumber.PatientNumber).Text = TheQCname

				'Replace specimen type if exists
				If m_TextBoxFieldNumber.SpecimenType >= 0 Then FieldValues(m_TextBoxFieldNumber.SpecimenType).Text = Specimens(SpecimenTypeNumberListPositions(99)).SpecimenCode 'Misc, unknown
				' The specimen code is set to 99 for every ATCC/NCTC entry, whether or not the
				' strain is found.
				m_DataEntrySpecimenCodeNumber = "99"

				'Set panel number = 0 for ARG
				If Laboratory.CountryCode = "ARG" Then m_CurrentPanelNumber = 0

				If m_QCStrainFound Then
					'Set organism code
					m_DataEntryOrg.Code = TheOrganism
					StrainFound = MatchOrganism(m_DataEntryOrg)
					'Replace organism in text boxes
					If m_TextBoxFieldNumber.Organism >= 0 Then
						FieldValues(m_TextBoxFieldNumber.Organism).Text = m_DataEntryOrg.Code 'Display organism code, not description
						CodeDescriptions(m_TextBoxFieldNumber.Organism).Text = m_DataEntryOrg.name
					End If
					Call GetOrganismType(TheOrganismCode, m_DataEntryOrg.TypeString)
					m_DataEntryOrg.TypeValue = TheOrganismCode
					'Set panel text
					Call GetPanel(m_CurrentPanelNumber, m_DataEntryOrg, m_DataEntrySpecimenCodeNumber)

					'Select possible drugs from standard panel that are tested for that organism
					Call ResetDrugPanelsSelective()
					Call ExceptionLoop(m_DataEntryOrg, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_DataEntrySpeciesBreakpoints, m_DataEntryAdditionalBreakpoints, True)

					Call PlaceAbxTextBoxes(False)

					'Reset interpretation ranges per g_QCFilePath text file
					'Enter interpretation for all drugs
					For i = 1 To UBound(m_DataEntryCurrentDrugs)
						' The raw interpretation is recalculated for every current drug from its
						' own result and breakpoints, before the expert rules run below.
						With m_DataEntryCurrentDrugs(i)
							.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(.TestResultValue, .TestResultString, m_DataEntryDrugs(i).TestMethod, .LowBreakPoint, .HighBreakPoint)
						End With
					Next i

					' Zero refreshes the background and interpretation of every drug.
					Call AdjustAntibioticBackgroundAndInterpretation(0)
				End If


			Case Else

		End Select

		Exit Sub

ErrorHandler:
		Call errMsg(Err, PROCEDURE_NAME, MODULE_NAME)
		Exit Sub
		Resume

	End Sub
End Class
End Namespace
