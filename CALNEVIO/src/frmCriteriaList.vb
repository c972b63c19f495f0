Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmCriteriaList
	Inherits System.Windows.Forms.Form
	
	Private Const MODULE_NAME As String = "frmIsolateCriteria"
	
	' *** FORM VARIABLES ***
	
	Private CurrentFieldNumber As Integer
	
	''' <summary>
	''' Used from index 1 to the number of fields; element 0 is never filled.
	''' </summary>
	Private m_IsolateCriteriaDataFields() As DataField
	''' <summary>
	''' Indexed by zero-based list row; holds the field number shown on that row, or -1 for the
	''' 'Hospital day' row.
	''' </summary>
	Private m_ListItemFieldNumbers() As Integer
	''' <summary>
	''' One-based position of the 'Hospital day' row in the list, or 0 when that row is not shown.
	''' </summary>
	Private m_HospitalDayListPosition As Integer
	
	'============================================================================================
	Private Sub EditCriterion()
		'This subroutine will edit the criterion for the selected data field
		'
		Dim CurrentOr As Boolean
		Dim i As Integer
		
		Dim DataFieldNames() As String
		Dim DataFieldTypes() As String
		Dim DataFieldLengths() As Integer
		Dim DataFieldDescriptions() As String
		
		ReDim DataFieldNames(-1)
		ReDim DataFieldTypes(-1)
		ReDim DataFieldLengths(-1)
		ReDim DataFieldDescriptions(-1)
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		If lstSelectionCriteria.SelectedIndex < 0 Then Exit Sub
		
		' Gives -1 when the 'Hospital day' row is selected.
		CurrentFieldNumber = m_ListItemFieldNumbers(lstSelectionCriteria.SelectedIndex)
		
		' Fields after the first g_NumLabDataFields_WithoutAbx are counted from 1 in i; earlier
		' fields pass 0. Example: with 30 such fields, field 33 gives i = 3.
		If CurrentFieldNumber > g_NumLabDataFields_WithoutAbx Then
			i = CurrentFieldNumber - g_NumLabDataFields_WithoutAbx
		Else
			i = 0
		End If
		
		modDatabaseTools.PutDataFieldInfoInArrays(m_IsolateCriteriaDataFields, DataFieldNames, DataFieldTypes, DataFieldLengths, DataFieldDescriptions)
		
		Using x As New frmCriteriaDefinition
			x.LoadForm(DataFieldNames, DataFieldTypes, DataFieldLengths, DataFieldDescriptions, CurrentFieldNumber, i, CurrentOr, True)
			FormHelper.ShowModalChild(Me, x)
			x.RetrieveFormOptions(CurrentOr)
		End Using
		
		'If the specimen type criterion includes quality control or screening specimen types,
		'do not exclude these isolates
		If CurrentFieldNumber > 0 Then
			If m_IsolateCriteriaDataFields(CurrentFieldNumber).dbName = "SPEC_TYPE" Then
				' Only the first SPEC_TYPE criterion is inspected. The boxes are only ever
				' unchecked here, never checked, and unchecking them also updates g_Analysis
				' through their CheckStateChanged handlers.
				For i = 1 To UBound(g_Criteria)
					If g_Criteria(i).VariableFieldNumber > 0 Then
						If m_IsolateCriteriaDataFields(g_Criteria(i).VariableFieldNumber).dbName = "SPEC_TYPE" Then
							If InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(99)).SpecimenCode) <> 0 _
								Or InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(74)).SpecimenCode) <> 0 _
								Or InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(75)).SpecimenCode) <> 0 Then chkExcludeQC.CheckState = System.Windows.Forms.CheckState.Unchecked
							If InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(70)).SpecimenCode) <> 0 _
								Or InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(71)).SpecimenCode) <> 0 _
								Or InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(72)).SpecimenCode) <> 0 _
								Or InStr(g_Criteria(i).TextValues, Specimens(SpecimenTypeNumberListPositions(187)).SpecimenCode) <> 0 Then chkExcludeScreening.CheckState = System.Windows.Forms.CheckState.Unchecked
							Exit For
						End If
					End If
				Next i
			End If
		End If
		
		' When the definition form returns CurrentOr as True, the criterion for this field is
		' removed before the list is rebuilt.
		If CurrentOr Then
			RemoveCriterion(CurrentFieldNumber)
		End If
		
		ReloadCriteria(CurrentFieldNumber)
		
		lstSelectionCriteria.Focus()
		
		Exit Sub
ErrorHandler: 
		errMsg(Err, "EditCriterion", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub
	
	Public Sub GetIsolateCriteria(ByRef TheDataFieldNames() As String, ByRef TheDataFieldTypes() As String, ByRef TheDataFieldLengths() As Integer, ByRef TheDataFieldDescriptions() As String)
		' *** GET A LIST OF FIELDS TO DISPLAY ON THE FORM:
		' *** String DataFieldNames() = The name of the data field without the table prefix
		' *** String DataFieldTypes() = The field type (character, text, date)
		' *** Integer DataFieldLengths() = The length of the field (0 for all except character)
		' *** String DataFieldDescriptions() = The description of the field
		
		Static CriteriaAlreadyLoaded As Boolean
		
		Dim i As Integer
		
		' The Static flag only blocks a nested call while the copy runs. It is reset at
		' ExitHandler, also after an error, so every later call copies again.
		If CriteriaAlreadyLoaded Then Exit Sub
		
		CriteriaAlreadyLoaded = True
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		' *** ASSIGN VALUES ***
		ReDim m_IsolateCriteriaDataFields(UBound(TheDataFieldNames))
		' Element 0 of the passed arrays is skipped. The other three arrays must be at least as
		' long as TheDataFieldNames.
		For i = 1 To UBound(m_IsolateCriteriaDataFields)
			With m_IsolateCriteriaDataFields(i)
				.dbName = TheDataFieldNames(i)
				.dbType = TheDataFieldTypes(i)
				.dbLength = TheDataFieldLengths(i)
				.Description = TheDataFieldDescriptions(i)
			End With
		Next i
		
		CurrentFieldNumber = 0
		
ExitHandler: 
		CriteriaAlreadyLoaded = False
		Exit Sub
		
ErrorHandler: 
		errMsg(Err, "GetIsolateCriteria", MODULE_NAME, False, False)
		Resume ExitHandler
		Resume
	End Sub
	
	' ================================================================================================
	Private Sub ReloadCriteria(ByRef TheCurrentFieldNumber As Integer)
		' *** ORGANIZE THE CRITERIA FOR DISPLAY
		'
		
		Dim i As Integer
		Dim k As Integer
		Dim s As Integer
		Dim RuleListPosition As Integer
		
		Dim DisplayString As String
		Dim DisplayText As String
		Dim ExcludeText As String
		Dim DisplayTextPlus As String
		
		Dim BeginHospitalDayListPositionInsertion As Integer
		Dim FoundHospitalDayCriterion As Boolean
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		'Add the 'Hospital day' field after the admission date field:
		
		Dim SpecimenDateFieldNumber As Integer
		
		SpecimenDateFieldNumber = 0
		BeginHospitalDayListPositionInsertion = 0
		m_HospitalDayListPosition = 0
		
		For i = 1 To UBound(m_IsolateCriteriaDataFields)
			Select Case m_IsolateCriteriaDataFields(i).dbName
				Case "SPEC_DATE"
					SpecimenDateFieldNumber = i
				Case "DATE_ADMIS"
					BeginHospitalDayListPositionInsertion = i
			End Select
			
			' 'Hospital day' is only listed when both SPEC_DATE and DATE_ADMIS are present;
			' otherwise m_HospitalDayListPosition stays 0 and no extra row is added.
			If SpecimenDateFieldNumber > 0 And BeginHospitalDayListPositionInsertion > 0 Then
				m_HospitalDayListPosition = BeginHospitalDayListPositionInsertion + 1
				Exit For
			End If
		Next i
		
		' *** ORGANIZE THE DISPLAY FORM ***
		' *** ERASE THE LIST ***
		lstSelectionCriteria.Items.Clear()
		' One slot more than the number of fields, so the extra 'Hospital day' row still fits.
		' Example: 20 fields give slots 0 to 20 for up to 21 rows.
		ReDim m_ListItemFieldNumbers(UBound(m_IsolateCriteriaDataFields))
		
		' =================================================================================================
		
		' *** FILL IN THE LIST
		For i = 1 To UBound(m_IsolateCriteriaDataFields)
			' *** BLANK THE RULE LIST POSITION
			RuleListPosition = 0
			
			Select Case m_IsolateCriteriaDataFields(i).dbType
				Case FieldTypes.Text, FieldTypes.Date_
					' *** FIND THE FIELD RULE IN THE LIST OF RULES
					For k = 1 To UBound(g_Criteria)
						' The 'Hospital day' criterion has field number -1 and cannot index
						' m_IsolateCriteriaDataFields, so it is skipped here and listed separately
						' below.
						If g_Criteria(k).VariableFieldNumber = -1 Then
						ElseIf m_IsolateCriteriaDataFields(i).dbName = m_IsolateCriteriaDataFields(g_Criteria(k).VariableFieldNumber).dbName Then 
							RuleListPosition = k
							Exit For
						End If
					Next k
					DisplayText = ""
					' *** IF THE RULE DOES EXIST
					If RuleListPosition Then
						' *** GET THE SELECTED VALUES AND ORGANIZE THE DISPLAY STRING
						With g_Criteria(RuleListPosition)
							Select Case m_IsolateCriteriaDataFields(i).dbType
								Case FieldTypes.Text
									DisplayText = .DisplayText
									If .ExcludeIsolate Then
										DisplayText = DisplayText & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
									End If
								Case FieldTypes.Date_
									DisplayText = .DisplayText
							End Select
							DisplayTextPlus = " --> " & ivFieldDictTranslate(m_IsolateCriteriaDataFields(i).Description) & "  =  " & DisplayText
						End With
					Else
						DisplayTextPlus = ivFieldDictTranslate(m_IsolateCriteriaDataFields(i).Description)
					End If
				Case FieldTypes.Antibiotic
					' *** FIND THE FIELD RULE IN THE LIST OF RULES
					For k = 1 To UBound(g_DrugCriteriaAbridged)
						' Antibiotic rules are matched by comparing the drug's DrugCodeComplete
						' with the field's dbName.
						If m_IsolateCriteriaDataFields(i).dbName = g_LabDrugs(g_DrugCriteriaAbridged(k).AntibioticNumber).DrugCodeComplete Then
							RuleListPosition = k
							Exit For
						End If
					Next k
					' *** IF THE RULE DOES EXIST
					If RuleListPosition Then
						' *** GET THE SELECTED VALUES AND ORGANIZE THE DISPLAY STRING
						DisplayTextPlus = " --> " & ivFieldDictTranslate(m_IsolateCriteriaDataFields(i).Description) & " :   " & g_DrugCriteriaAbridged(RuleListPosition).DisplayText
					Else
						DisplayTextPlus = ivFieldDictTranslate(m_IsolateCriteriaDataFields(i).Description)
					End If
			End Select
			
			' List rows are zero-based and field numbers one-based, so row = field - 1 until the
			' 'Hospital day' row is added. After that, s shifts every later field down one row.
			' Example: DATE_ADMIS is field 5 at row 4, 'Hospital day' takes row 5, and field 6
			' lands at row 6.
			m_ListItemFieldNumbers(i - 1 + s) = i
			lstSelectionCriteria.Items.Add(DisplayTextPlus)
			
			If m_IsolateCriteriaDataFields(i).dbName = "DATE_ADMIS" And m_HospitalDayListPosition > 0 Then
				' Row i is the 'Hospital day' row added right after DATE_ADMIS; -1 is the field
				' number this form uses for it throughout.
				m_ListItemFieldNumbers(i) = -1
				s = 1
				FoundHospitalDayCriterion = False
				For k = 1 To UBound(g_Criteria)
					If g_Criteria(k).VariableFieldNumber = -1 Then
						FoundHospitalDayCriterion = True
						Exit For
					End If
				Next k
				If Not FoundHospitalDayCriterion Then
					lstSelectionCriteria.Items.Add(ivDictTranslate("Hospital day"))
				Else
					' k still points at the -1 criterion because the search above exits as soon as
					' it finds it.
					With g_Criteria(k)
						DisplayText = .DisplayText
						If .ExcludeIsolate Then
							DisplayText = DisplayText & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
						End If
						DisplayTextPlus = " --> " & ivFieldDictTranslate("Hospital day") & "  =  " & DisplayText
						lstSelectionCriteria.Items.Add(DisplayTextPlus)
					End With
				End If
			End If
		Next i
		
		' *** MAKE SURE THAT THE DESIRED ITEM IS SELECTED BY SELECTING THE LIST POSITION
		Select Case TheCurrentFieldNumber
			Case -1 ' *** CRITERIA ENTERED FOR 'HOSPITAL DAY'
				' m_HospitalDayListPosition is one-based, so subtracting 1 gives the zero-based
				' row of 'Hospital day'.
				lstSelectionCriteria.SelectedIndex = m_HospitalDayListPosition - 1
				
			Case 0 ' *** UNDEFINED
				If UBound(m_IsolateCriteriaDataFields) > 0 Then lstSelectionCriteria.SelectedIndex = 0
				
			Case Else
				' Fields before 'Hospital day' sit at row field - 1, and later ones one row
				' further down. With DATE_ADMIS as field 5, m_HospitalDayListPosition is 6, so
				' field 5 selects row 4 and field 6 selects row 6.
				If TheCurrentFieldNumber < m_HospitalDayListPosition Or m_HospitalDayListPosition = 0 Then
					' *** LIST POSITION FOR ALL FIELDS BEFORE 'HOSPITAL DAY':
					lstSelectionCriteria.SelectedIndex = TheCurrentFieldNumber - 1
				Else 
					' *** ADJUST EXTRA LIST POSITION FOR FIELDS LISTED AFTER 'HOSPITAL DAY':
					lstSelectionCriteria.SelectedIndex = TheCurrentFieldNumber
				End If
		End Select
		
		' The criteria arrays keep an unused slot 0, so a UBound of 0 means no criteria are
		' defined.
		cmdClearItem.Enabled = UBound(g_Criteria) <> 0 Or UBound(g_DrugCriteriaAbridged) <> 0
		cmdClearAll.Enabled = cmdClearItem.Enabled
		
		Exit Sub
		
ErrorHandler: 
		errMsg(Err, "ReloadCriteria", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub
	
	' *** ================================================================================================
	Private Sub RemoveCriterion(ByRef CurrentVariableNumber As Integer)
		' *** REMOVE THE SELECTION CRITERION FOR THE CURRENT VARIABLE
		' *** Integer CurrentVariableNumber = Number for current variable
		
		Dim i As Integer
		Dim m As Integer
		Dim UboundG_Criteria As Integer
		
		m = 0
		If CurrentVariableNumber = -1 Then
			'The 'Hospital day' criterion has number -1
			'Only remove the existing Hospital day criterion if it exists:
			For i = 1 To UBound(g_Criteria)
				If g_Criteria(i).VariableFieldNumber = -1 Then
					m = i
					Exit For
				End If
			Next i
			If m Then
				UboundG_Criteria = UBound(g_Criteria)
				' Later criteria shift down one slot over the removed one, and then the last slot
				' is dropped. Only the first matching criterion is removed.
				For i = m To UboundG_Criteria - 1
					g_Criteria(i) = g_Criteria(i + 1)
				Next i
				ReDim Preserve g_Criteria(UboundG_Criteria - 1)
			End If
		Else
			Select Case m_IsolateCriteriaDataFields(CurrentVariableNumber).dbType
				Case FieldTypes.Text, FieldTypes.Date_
					' *** REMOVE THE CRITERION
					' *** FIND THE FIELD RULE IN THE LIST OF RULES
					For i = 1 To UBound(g_Criteria)
						' The -1 test must come first; AndAlso keeps the 'Hospital day' field
						' number from being used as an index.
						If g_Criteria(i).VariableFieldNumber <> -1 AndAlso m_IsolateCriteriaDataFields(CurrentVariableNumber).dbName = m_IsolateCriteriaDataFields(g_Criteria(i).VariableFieldNumber).dbName Then
							m = i
							Exit For
						End If
					Next i
					
					If m Then
						UboundG_Criteria = UBound(g_Criteria)
						For i = m To UboundG_Criteria - 1
							g_Criteria(i) = g_Criteria(i + 1)
						Next i
						ReDim Preserve g_Criteria(UBound(g_Criteria) - 1)
					End If
				Case FieldTypes.Antibiotic
					
					' *** REMOVE THE CRITERION
					' *** FIND THE FIELD RULE IN THE LIST OF RULES
					For i = 1 To UBound(g_DrugCriteriaAbridged)
						If m_IsolateCriteriaDataFields(CurrentVariableNumber).dbName = g_LabDrugs((g_DrugCriteriaAbridged(i).AntibioticNumber)).DrugCodeComplete Then
							m = i
							Exit For
						End If
					Next i
					
					If m Then
						UboundG_Criteria = UBound(g_DrugCriteriaAbridged)
						For i = m To UboundG_Criteria - 1
							g_DrugCriteriaAbridged(i) = g_DrugCriteriaAbridged(i + 1)
						Next i
						UboundG_Criteria = UBound(g_DrugCriteriaAbridged)
						ReDim Preserve g_DrugCriteriaAbridged(UboundG_Criteria - 1)
					End If
			End Select
		End If
		
ExitHandler: 
		Exit Sub
	End Sub
	
	Private Sub chkExcludeQC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExcludeQC.CheckStateChanged
		g_Analysis.ExcludeQC = chkExcludeQC.CheckState = System.Windows.Forms.CheckState.Checked
	End Sub
	
	Private Sub chkExcludeScreening_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExcludeScreening.CheckStateChanged
		g_Analysis.ExcludeScreening = chkExcludeScreening.CheckState = System.Windows.Forms.CheckState.Checked
	End Sub
	
	Private Sub cmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearAll.Click
		' *** CLEAR ALL INPUT CRITERIA IN THE LIST
		' *** BASICALLY, JUST CLEAR THE ARRAY OF CRITERIA BY RE-DIMENSIONING IT TO 0
		'
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		Select Case MsgBox(ivDictTranslate("Do you want to clear all of the selection criteria?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
			Case MsgBoxResult.Yes
				' Keeps only the unused slot 0, leaving both criteria lists empty.
				ReDim g_Criteria(0)
				ReDim g_DrugCriteriaAbridged(0)
				
				ReloadCriteria(0)
				
			Case MsgBoxResult.Cancel
				
			Case MsgBoxResult.No
		End Select
		
		Exit Sub
ErrorHandler: 
		errMsg(Err, "cmdClearAll_Click", MODULE_NAME, False, False)
		Exit Sub
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		' *** CLOSE THE FORM
		'
		'---------------------------------------------------------------
		' *** CLOSE FORM ***
		Me.Close()
	End Sub
	
	Private Sub cmdClearItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearItem.Click
		' *** CLEAR THE SELECTED INPUT CRITERION IN THE LIST
		' *** ERASE THE CRITERION FOR THE CURRENTLY SELECTED FIELD
		
		Dim i As Integer
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		If lstSelectionCriteria.SelectedIndex < 0 Then Exit Sub
		Select Case MsgBox(ivDictTranslate("Do you want to clear this selection criteria?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
			Case MsgBoxResult.Yes
			Case Else
				Exit Sub
		End Select
		
		' i is -1 for the 'Hospital day' row, which RemoveCriterion handles; ReloadCriteria then
		' reselects the same row.
		i = m_ListItemFieldNumbers(lstSelectionCriteria.SelectedIndex)
		
		Call RemoveCriterion(i)
		
		Call ReloadCriteria(i)

		lstSelectionCriteria.Focus()
		
		Exit Sub
ErrorHandler: 
		errMsg(Err, "cmdClearItem_Click", MODULE_NAME, False, False)
		Exit Sub
	End Sub
	
	Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
		' *** EDIT THE CRITERION FOR THE SELECTED DATA FIELD
		Call EditCriterion()
	End Sub
	
	Private Sub frmCriteriaList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Criteria As String
		
		' *** SET UP AN ERROR ROUTINE ***
		On Error GoTo ErrorHandler
		
		Criteria = modMiscellaneous.ivDictTranslate("Exclude laboratory isolates")
		Criteria = Criteria & ":  " & modMiscellaneous.ivDictTranslate("Specimen type")
		Criteria = Criteria & " = '" & Specimens(SpecimenTypeNumberListPositions(99)).SpecimenCode & "' , '"
		Criteria = Criteria & Specimens(SpecimenTypeNumberListPositions(74)).SpecimenCode & "' , '"
		Criteria = Criteria & Specimens(SpecimenTypeNumberListPositions(75)).SpecimenCode & "' ; "
		Criteria = Criteria & modMiscellaneous.ivDictTranslate("Department") & " = 'lab'"
		With chkExcludeQC
			' Both exclusion boxes are hidden in the laboratory configuration section.
			.Visible = Not g_CalnevioSection = "LABORATORY CONFIGURATION"
			' CInt(True) is -1 in Visual Basic, so Abs turns True into 1 (Checked) and False into
			' 0 (Unchecked). Setting it here also raises CheckStateChanged, which writes the same
			' value back to g_Analysis.
			.CheckState = System.Math.Abs(CInt(g_Analysis.ExcludeQC))
			.Text = Criteria
		End With
		
		' *** GET CRITERIA FOR EXCLUDE BUTTON
		Criteria = modMiscellaneous.ivDictTranslate("Exclude screening isolates")
		Criteria = Criteria & ":  " & modMiscellaneous.ivDictTranslate("Specimen type")
		Criteria = Criteria & " = '" & Specimens(SpecimenTypeNumberListPositions(70)).SpecimenCode & "' , '"
		Criteria = Criteria & Specimens(SpecimenTypeNumberListPositions(71)).SpecimenCode & "' , '"
		Criteria = Criteria & Specimens(SpecimenTypeNumberListPositions(72)).SpecimenCode & "' , '"
		Criteria = Criteria & Specimens(SpecimenTypeNumberListPositions(187)).SpecimenCode & "'"
		With chkExcludeScreening
			.Visible = Not g_CalnevioSection = "LABORATORY CONFIGURATION"
			.CheckState = System.Math.Abs(CInt(g_Analysis.ExcludeScreening))
			.Text = Criteria
		End With
		
		If Not g_Analysis.OrCriteria Then
			' *** GET CRITERIA FOR AND/OR BUTTON
			optAndOr(0).Checked = True
		Else
			optAndOr(1).Checked = True
		End If
		
		ReloadCriteria(0)
		
		Exit Sub
ErrorHandler: 
		errMsg(Err, "Form_Load", MODULE_NAME, False, False)
		Exit Sub
	End Sub
	
	Private Sub frmCriteriaList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' The And/Or choice is written to g_Analysis only when the form closes; index 1 means 'at
		' least one of the selection criteria'.
		g_Analysis.OrCriteria = optAndOr(1).Checked
	End Sub
	
	Private Sub lstSelectionCriteria_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelectionCriteria.DoubleClick
		EditCriterion()
	End Sub
End Class
End Namespace
