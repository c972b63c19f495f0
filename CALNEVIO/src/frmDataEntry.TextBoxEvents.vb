' Handles focus events on the data-entry form. Entering an antibiotic box fills lstValueList with
' the drug's name, guideline, potency, and either its breakpoints or its QC range, followed by any
' stored alert. Leaving an antibiotic box validates the result and stores its text, value and raw
' interpretation in m_DataEntryCurrentDrugs. It then recomputes the g_BactrackComment alert codes
' that the Enter handler reads on the next visit, and refreshes the display through
' AdjustAntibioticBackgroundAndInterpretation. Leaving any other field validates it and then
' reacts to its dbName: date checks and age, specimen panel, ward location, or an organism reload.
' Control-array indexes start at 0 while the drug arrays start at 1, so a box's drug number is
' always its Index + 1.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Namespace CALNEVIO
Partial Friend Class frmDataEntry
	Inherits System.Windows.Forms.Form
	
	'Data entry setup variables
	
	
	
	Private Sub txtAntibiotics_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAntibiotics.Enter
		' Index is the box's position in the txtAntibiotics control array and starts at 0.
		Dim Index As Short = txtAntibiotics.GetIndex(eventSender)
		Dim DrugNo As Short
		' Any runtime error jumps to the handler at the end, which reports it through errMsg and
		' leaves the list with whatever lines were already added.
		On Error GoTo txtAntibiotics_GotFocus
		
        ' The Leave handler only rewrites the box from this buffer when it is non-empty, so
        ' clearing it here stops a value left over from another box being applied to this one.
        m_MadagascarEntry = String.Empty
		
		' The shared focus handling runs before this handler appends its own lines to
		' lstValueList.
		TextBoxGotFocus()
		
		Dim TheDrugNumber As Short
		' Drug arrays start at 1, so the third box (Index 2) shows drug 3.
		TheDrugNumber = (Index + 1)
		
        With lstValueList
            ' A blank line separates these details from the list's earlier contents, and each
            ' detail line below is indented by a leading space.
            .Items.Add("")
            .Items.Add(" " & m_DataEntryDrugs(TheDrugNumber).DrugName)
            .Items.Add(" " & m_DataEntryDrugs(TheDrugNumber).DrugGuideline)
            ' The potency line is left out when the potency is empty.
            If m_DataEntryDrugs(TheDrugNumber).DiskPotency <> String.Empty Then
                .Items.Add(" " & m_DataEntryDrugs(TheDrugNumber).DiskPotency)
            End If
            ' A patient isolate shows its interpretive breakpoints, while a QC strain shows the
            ' acceptable QC range instead.
            If Not m_QCStrainFound Then
                With m_DataEntryCurrentDrugs(TheDrugNumber)
                    ' The primary breakpoint pair is formatted for the drug's test method and
                    ' followed by the translated site of infection.
                    lstValueList.Items.Add(" " & FormatBreaks(.LowBreakPoint, .HighBreakPoint, m_DataEntryDrugs(TheDrugNumber).TestMethod) & "   " & ivDictTranslate(.SiteOfInfection))
                End With
                ' Every additional breakpoint set belonging to this drug adds one more line, so a
                ' drug with two extra sites shows three breakpoint lines. Element 0 of the array
                ' is not read.
                For DrugNo = 1 To UBound(m_DataEntryAdditionalBreakpoints) Step 1
                    With m_DataEntryAdditionalBreakpoints(DrugNo)
                        If .DrugNumber = TheDrugNumber Then
                            lstValueList.Items.Add(" " & FormatBreaks(.LowBreakPoint, .HighBreakPoint, m_DataEntryDrugs(TheDrugNumber).TestMethod) & "   " & ivDictTranslate(.SiteOfInfection))
                        End If
                    End With
                Next
            Else
                .Items.Add("")
                ' A negative field number means that field is not on the form, so FieldValues is
                ' only indexed when the number is 0 or more. The same guard is used for every
                ' m_TextBoxFieldNumber member in this file.
                If m_TextBoxFieldNumber.PatientNumber >= 0 Then
                    .Items.Add(" " & FieldValues(CShort(m_TextBoxFieldNumber.PatientNumber)).Text)
                End If
                ' A QC range counts only when low >= 0 and high > 0. For example, 18 and 24
                ' display as "18 - 24", while 0 and 0 produce the no-range message.
                If m_DataEntryCurrentDrugs(TheDrugNumber).LowQCBreakpoint >= 0 And m_DataEntryCurrentDrugs(TheDrugNumber).HighQCBreakpoint > 0 Then
                    .Items.Add(" " & ivDictTranslate("QC range"))
                    .Items.Add(" " & m_DataEntryCurrentDrugs(TheDrugNumber).LowQCBreakpoint & " - " & m_DataEntryCurrentDrugs(TheDrugNumber).HighQCBreakpoint)
                Else
                    .Items.Add(" " & ivDictTranslate("No QC range for this antibiotic."))
                End If
            End If
        End With

        ' A code of 0 means no alert. Any other value adds an alert block, and Index + 1 is the
        ' same drug as TheDrugNumber.
        If g_BactrackComment(Index + 1) Then
            With lstValueList
                .Items.Add("")
                ' The codes are set in txtAntibiotics_Leave: 2 means rarely tested, 3 means
                ' non-susceptible where usually susceptible, 4 means susceptible where usually
                ' not, and 5 means outside the QC range.
                Select Case g_BactrackComment(TheDrugNumber)
                    Case 2
                        .Items.Add(ivDictTranslate("Unusual antibiotic"))
                        .Items.Add("")
                        .Items.Add(m_DataEntryDrugs(TheDrugNumber).DrugCodeDisplay)
                        .Items.Add(ivDictTranslate("This antibiotic has not been tested before"))
                    Case 3
                        ' A history that is 100% susceptible makes this the first non-susceptible
                        ' result. Any lower share is reported as merely infrequent.
                        If g_BacTrackPerctSusceptible_Lookup(TheDrugNumber) = 100 Then
                            .Items.Add(ivDictTranslate("First time non-susceptible"))
                        Else
                            .Items.Add(ivDictTranslate("Non-susceptible infrequent"))
                        End If
                        ' Multiplying by 10, converting to Short and dividing by 10 rounds to one
                        ' decimal, so 93.46 becomes 934.6, then 935, then 93.5.
                        .Items.Add(ivDictTranslate("%Susceptible") & " = " & Str(CShort(g_BacTrackPerctSusceptible_Lookup(Index + 1) * 10) / 10))
                        If m_TextBoxFieldNumber.Organism >= 0 Then
                            ' Shows the number of tests for this drug, followed by the organism
                            ' text from the form when that field exists.
                            .Items.Add(ivDictTranslate("Number of tests") & " = " & g_NumTestedByDrug_Lookup(Index + 1) & " " & FieldValues(CShort(m_TextBoxFieldNumber.Organism)).Text)
                        End If
                    Case 4
                        ' A history that is 0% susceptible makes this the first susceptible
                        ' result.
                        If g_BacTrackPerctSusceptible_Lookup(TheDrugNumber) = 0 Then
                            .Items.Add(ivDictTranslate("First time susceptible"))
                        Else
                            .Items.Add(ivDictTranslate("Susceptible infrequent"))
                        End If
                        .Items.Add(ivDictTranslate("%Susceptible") & " = " & Str(CShort(g_BacTrackPerctSusceptible_Lookup(Index + 1) * 10) / 10))
                        If m_TextBoxFieldNumber.Organism >= 0 Then
                            .Items.Add(ivDictTranslate("Number of tests") & " = " & g_NumTestedByDrug_Lookup(Index + 1) & " " & FieldValues(CShort(m_TextBoxFieldNumber.Organism)).Text)
                        End If
                    Case 5
                        .Items.Add(" " & ivDictTranslate("The result is out of the QC range."))
                End Select
                ' The closing "infrequent result" note belongs to the surveillance codes 2 to 4,
                ' so a QC alert (code 5) omits it.
                If g_BactrackComment(TheDrugNumber) <> 5 Then
                    .Items.Add("")
                    .Items.Add(ivDictTranslate("In your laboratory, this is an infrequent result"))
                End If
            End With
        End If
		
		Exit Sub
		
txtAntibiotics_GotFocus: 
		' Reports the error under the routine and module names, then leaves the handler.
		errMsg(Err, "txtAntibiotics_GotFocus", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub
	
	Private Sub txtAntibiotics_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAntibiotics.Leave
		' As in the Enter handler, the 0-based Index maps to drug Index + 1.
		Dim Index As Short = txtAntibiotics.GetIndex(eventSender)
		Dim AddBreaks As Short
		
		On Error GoTo txtAntibiotics_Lost
		
		'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If m_MadagascarEntry <> String.Empty And Strings.Left(m_MadagascarEntry, 1) = "+" And Laboratory.LaboratoryCode = "MDG" Then
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            txtAntibiotics(Index).Text = CStr(CShort(Replace(m_MadagascarEntry, ",", ".")))
            ' Above, a buffered entry that starts with "+" for the laboratory coded MDG replaces
            ' the box text: commas become dots and the value is passed through CShort, so "+12"
            ' becomes "12". The buffer is cleared once used.
            m_MadagascarEntry = String.Empty
		End If
		
		Dim DrugNumber As Short
		Dim theDrug As String
		Dim theResult As Single
		Dim strInterpretation As String
		
		' DrugNumber indexes the 1-based drug arrays.
		DrugNumber = (Index + 1)
		
		theDrug = txtAntibiotics(Index).Text
		' An entry that is invalid for the drug's test method blanks both the result box and the
		' interpretation box. The handler then exits before the stored drug record, the alerts or
		' the display are touched, so the record keeps its previous result.
		If Not CheckValidAntibioticResult(theDrug, m_DataEntryDrugs(DrugNumber).TestMethod) Then
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtAntibiotics(Index).Text = ""
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibioticInterpretation(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtAntibioticInterpretation(Index).Text = ""
			Exit Sub
		End If
		
		With m_DataEntryCurrentDrugs(DrugNumber)
			' The text is stored first. The box is then rewritten from TestResultString after
			' GetDrugResultValue runs, so the box shows whatever the record holds at that point.
			.TestResultString = txtAntibiotics(Index).Text
			theResult = GetDrugResultValue(.TestResultString, m_DataEntryDrugs(DrugNumber).TestMethod)
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object Form1.txtAntibiotics().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtAntibiotics(Index).Text = .TestResultString
			' The numeric value is kept so that txtDataEntry_Leave can reinterpret this result
			' when the organism changes.
			.TestResultValue = theResult
			'UPGRADE_WARNING: Couldn't resolve default property of object GetRawInterpretation(theResult, .TestResultString, .TestMethod, .LowBreakPoint, .HighBreakPoint). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			strInterpretation = GetRawInterpretation(theResult, .TestResultString, m_DataEntryDrugs(DrugNumber).TestMethod, .LowBreakPoint, .HighBreakPoint)
			' Each additional breakpoint set for this drug appends its own interpretation after
			' the primary one, in array order, so the stored raw interpretation is a
			' concatenation.
			For AddBreaks = 1 To UBound(m_DataEntryAdditionalBreakpoints) Step 1
				With m_DataEntryAdditionalBreakpoints(AddBreaks)
					If .DrugNumber = DrugNumber Then
						'UPGRADE_WARNING: Couldn't resolve default property of object GetRawInterpretation(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						strInterpretation = strInterpretation & GetRawInterpretation(theResult, m_DataEntryCurrentDrugs(DrugNumber).TestResultString, m_DataEntryDrugs(DrugNumber).TestMethod, .LowBreakPoint, .HighBreakPoint)
					End If
				End With
			Next 
			' The combined string is what the BacTrack loop below compares against the R/I/NS and
			' S categories.
			.TestInterpretationRaw = strInterpretation
		End With
		
		' Patient isolates get surveillance alerts, but only when BacTrack is in use. QC strains
		' get a range check instead.
		If Not m_QCStrainFound Then
			If m_UsingBacTrack Then
				' Only the edited drug's code is reset here. The loop below sets codes 2, 3 or 4
				' for any drug with a result, but never lowers a code already held by another
				' drug.
				g_BactrackComment(DrugNumber) = 0
				Dim BacTrackComment As String
				BacTrackComment = String.Empty
				' Every drug that has a result string is re-examined, not just the one that was
				' edited.
				For AddBreaks = 1 To UBound(m_DataEntryCurrentDrugs) Step 1
					If m_DataEntryCurrentDrugs(AddBreaks).TestResultString <> String.Empty Then
						' This is the percentage of the organism's isolates tested with this drug.
						' For example, 3 tests out of 200 isolates is 1.5%, which gives code 2
						' when the first uncommon threshold is 2, and the susceptibility checks
						' are then skipped.
						If (g_NumTestedByDrug_Lookup(AddBreaks) / g_NumIsolatesByOrganismRIS_Lookup * 100) <= g_AnalysisAlerts.BacTrackUncommonPerct(1) Then
							g_BactrackComment(AddBreaks) = 2
						Else
							Select Case m_DataEntryCurrentDrugs(AddBreaks).TestInterpretationRaw
								' A non-susceptible result for a drug that has been at least 90%
								' susceptible gets code 3. For example, an R result at 95%
								' susceptible gets code 3.
								Case "R", "I", "NS", "R?"
									If g_BacTrackPerctSusceptible_Lookup(AddBreaks) >= 90 Then
										g_BactrackComment(AddBreaks) = 3
									End If
								Case "S", "S?"
									' A susceptible result for a drug that has been at most 10%
									' susceptible gets code 4.
									If g_BacTrackPerctSusceptible_Lookup(AddBreaks) <= 10 Then
										g_BactrackComment(AddBreaks) = 4
									End If
							End Select
						End If
					End If
				Next 
			End If
		Else
			' The QC check runs only when a range exists and the result is above 0; otherwise the
			' existing code is kept. For a range of 18 to 24, a result of 26 gives code 5 and a
			' result of 20 gives 0.
			If m_DataEntryCurrentDrugs(DrugNumber).LowQCBreakpoint >= 0 And m_DataEntryCurrentDrugs(DrugNumber).HighQCBreakpoint > 0 And theResult > 0 Then
				If theResult < m_DataEntryCurrentDrugs(DrugNumber).LowQCBreakpoint Or theResult > m_DataEntryCurrentDrugs(DrugNumber).HighQCBreakpoint Then
					g_BactrackComment(DrugNumber) = 5
				Else
					g_BactrackComment(DrugNumber) = 0
				End If
			End If
		End If
		
		' When expert rules are enabled the call receives 0 instead of this drug's number, the
		' same value txtDataEntry_Leave passes under that flag.
		If g_IfUseExpertRulesDataEntry Then
            AdjustAntibioticBackgroundAndInterpretation(0)
        Else
            AdjustAntibioticBackgroundAndInterpretation(DrugNumber)
        End If
		
		Exit Sub
		
txtAntibiotics_Lost: 
		errMsg(Err, "txtAntibiotics_LostFocus", MODULE_NAME, False, False)
		Exit Sub
		Resume
	End Sub
	
    ''' <summary>
    ''' Copies the organism type string into the box of the first field whose database name is
    ''' SEROTYPE in any letter case. The text is cut to the box's MaxLength, so with a limit of 10,
    ''' "Salmonella Typhi" becomes "Salmonella".
    ''' </summary>
    Private Sub CheckSalmonella(ByRef locOrganismName As String)
        Dim FieldCount As Integer
        Dim SlotNumber As Integer

        For FieldCount = 1 To UBound(DataEntryFields) Step 1
            If UCase(DataEntryFields(FieldCount).dbName) = "SEROTYPE" Then
                For SlotNumber = 1 To colDataEntryFields.Count() Step 1
                    ' The box is matched through its Tag, which holds the field number, and every
                    ' box carrying that number is filled.
                    If FieldCount = colDataEntryFields.Item(SlotNumber).Tag Then
                        colDataEntryFields.Item(SlotNumber).Text = Strings.Left(locOrganismName, colDataEntryFields.Item(SlotNumber).MaxLength())
                    End If
                Next SlotNumber
                ' The search stops after the first SEROTYPE field.
                Exit For
            End If
        Next FieldCount
    End Sub


    Private Sub txtDataEntry_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldValues.Leave
        ' Index selects the box in the FieldValues control array, and its Tag gives the field
        ' number used with DataEntryFields.
        Dim Index As Short = FieldValues.GetIndex(eventSender)
        Dim DrugIndex As Integer
        Dim blnError As Boolean
        Dim DataFieldNumber As Integer
        Dim CodeDescription As String

        On Error GoTo txtDataEntry_Lost

        ' Only the ORGANISM branch below assigns a description here. Whatever the variable holds
        ' at the end is written to the field's description box.
        CodeDescription = String.Empty

        CheckValidTextBoxEntry(FieldValues.Item(Index), CodeDescription, blnError)

        ' A rejected entry leaves the description, the stored current value and the expert-rule
        ' refresh unchanged.
        If blnError Then
            Exit Sub
        End If


        ' Moves the caret back to the start of the text.
        FieldValues(Index).SelectionStart = 0

        'UPGRADE_WARNING: Couldn't resolve default property of object FieldValues().Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        DataFieldNumber = Val(FieldValues(Index).Tag)

        'UPGRADE_WARNING: Couldn't resolve default property of object DataEntryFields.dbName(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Select Case DataEntryFields(DataFieldNumber).dbName
            ' Leaving any of the three date fields runs both the admission-order check and the age
            ' calculation.
            Case "DATE_BIRTH", "SPEC_DATE", "DATE_ADMIS"
                ' The admission-order check needs both the admission-date and specimen-date fields
                ' to be on the form, and both to hold parseable dates.
                If m_TextBoxFieldNumber.DateOfAdmission >= 0 And m_TextBoxFieldNumber.SpecimenDate >= 0 Then
                    If Not String.IsNullOrEmpty(FieldValues(m_TextBoxFieldNumber.DateOfAdmission).Text) Then
                        Dim DateOfAdmission As DateTime = DateTime.MinValue

                        If DateTime.TryParse(FieldValues(m_TextBoxFieldNumber.DateOfAdmission).Text, DateOfAdmission) Then
                            If Not String.IsNullOrEmpty(FieldValues(m_TextBoxFieldNumber.SpecimenDate).Text) Then
                                Dim SpecimenDate As DateTime = DateTime.MinValue

                                If DateTime.TryParse(FieldValues(m_TextBoxFieldNumber.SpecimenDate).Text, SpecimenDate) Then
                                    ' A date that parses to DateTime.MinValue is treated as
                                    ' absent, so no comparison is made.
                                    If DateOfAdmission <> DateTime.MinValue AndAlso SpecimenDate <> DateTime.MinValue Then

                                        ' This is only a warning, and the entered dates are kept.
                                        If SpecimenDate < DateOfAdmission Then
                                            MessageBox.Show(ivDictTranslate("Specimen date precedes admission date."), ivDictTranslate("Warning"), MessageBoxButtons.OK)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' The age is recalculated only when the specimen-date, birth-date and age fields
                ' are all on the form and the birth date is a valid date.
                If m_TextBoxFieldNumber.SpecimenDate >= 0 And m_TextBoxFieldNumber.DateOfBirth >= 0 And m_TextBoxFieldNumber.Age >= 0 Then
                    If Not String.IsNullOrEmpty(FieldValues(m_TextBoxFieldNumber.DateOfBirth).Text) Then
                        If IsDate(FieldValues(m_TextBoxFieldNumber.DateOfBirth).Text) Then
                            ' Age is measured to the specimen date when that is a valid date,
                            ' passing True. Otherwise it is measured to today's date, passing
                            ' False.
                            If IsDate(FieldValues(m_TextBoxFieldNumber.SpecimenDate).Text) Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                FieldValues(m_TextBoxFieldNumber.Age).Text = CalculateAge(FieldValues(m_TextBoxFieldNumber.DateOfBirth).Text, FieldValues(m_TextBoxFieldNumber.SpecimenDate).Text, True)
                            Else
                                'UPGRADE_WARNING: Couldn't resolve default property of object CalculateAge(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                FieldValues(m_TextBoxFieldNumber.Age).Text = CalculateAge(FieldValues(m_TextBoxFieldNumber.DateOfBirth).Text, Date.Now.Date, False)
                            End If
                            ' The age category is refreshed only after an age has been written.
                            UpdateAgeCategory()
                        End If
                    End If
                End If

            Case "AGE"
                ' A directly typed age also refreshes the age category.
                UpdateAgeCategory()
            Case "SPEC_TYPE"
                ' The field number is passed so that TextBoxValueChanged can look up the field's
                ' dbName.
                TextBoxValueChanged(DataFieldNumber)
            Case "WARD"

                ' Choosing a ward copies the form-level institution, department and location-type
                ' values into those boxes, skipping any box not on the form.
                If m_TextBoxFieldNumber.Institution >= 0 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    FieldValues(m_TextBoxFieldNumber.Institution).Text = m_DataEntryInstitution
                End If
                If m_TextBoxFieldNumber.Department >= 0 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    FieldValues(m_TextBoxFieldNumber.Department).Text = m_DataEntryDepartment
                End If
                If m_TextBoxFieldNumber.LocationType >= 0 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    FieldValues(m_TextBoxFieldNumber.LocationType).Text = m_DataEntryLocationType
                End If

            Case "ORGANISM"
                ' The organism type is filled in before GetPanel reads m_DataEntryOrg. The panels
                ' are then reset, exceptions are applied to the drug and breakpoint arrays, and
                ' the antibiotic boxes are laid out again.
                Call GetOrganismType(m_DataEntryOrg.TypeValue, m_DataEntryOrg.TypeString)
                Call GetPanel(m_CurrentPanelNumber, m_DataEntryOrg, m_DataEntrySpecimenCodeNumber)
                CodeDescription = ivOrganismDictTranslate(m_DataEntryOrg.Name)
                Call ResetDrugPanelsSelective()
                Call ExceptionLoop(m_DataEntryOrg, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_DataEntrySpeciesBreakpoints, m_DataEntryAdditionalBreakpoints, True)
                Call PlaceAbxTextBoxes(False)

                ' InStr returning 1 means the type string starts with "Salmonella", compared with
                ' exact case.
                If InStr(m_DataEntryOrg.TypeString, "Salmonella") = 1 Then
                    CheckSalmonella(m_DataEntryOrg.TypeString)
                End If

                ' The panel number is mapped to a profile number: anything below 1 becomes 1, 8
                ' becomes 7, and 6 becomes 1. For example, panel 0 gives profile 1 and panel 8
                ' gives profile 7.
                g_CurrentProfileNumber = m_CurrentPanelNumber
                If g_CurrentProfileNumber < 1 Then g_CurrentProfileNumber = 1
                If g_CurrentProfileNumber = 8 Then g_CurrentProfileNumber = 7
                If g_CurrentProfileNumber = 6 Then g_CurrentProfileNumber = 1
                ' Every stored result is reinterpreted against the primary breakpoints, which may
                ' have changed with the organism. Unlike txtAntibiotics_Leave, this loop does not
                ' add the additional breakpoint sets.
                For DrugIndex = 1 To UBound(m_DataEntryCurrentDrugs) Step 1
                    With m_DataEntryCurrentDrugs(DrugIndex)
                        .TestInterpretationRaw = GetRawInterpretation(.TestResultValue, .TestResultString, m_DataEntryDrugs(DrugIndex).TestMethod, .LowBreakPoint, .HighBreakPoint)
                    End With
                Next

                If m_UsingBacTrack Then
                    ' The organism's RIS history is loaded into the current drugs before the
                    ' BacTrack comments are rebuilt.
                    DictRisLookup(m_rstRisDictionary_Lookup, m_DataEntryOrg.Code, m_DataEntryCurrentDrugs)
                    Call GetBacTrackComments()
                End If

            Case Else
                'Do nothing
        End Select

        If True Then
            ' The condition is fixed at True, so the description box is always overwritten, with
            ' empty text unless the ORGANISM branch ran.
            CodeDescriptions(Index).Text = CodeDescription
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues()._prop_Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: Couldn't resolve default property of object UpdateTextBoxCurrentValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        UpdateTextBoxCurrentValue(DataFieldNumber, FieldValues(Index).Text)

        'Reevaluate the interpretation of the current antibiotic fields according to the expert rules.
        If g_IfUseExpertRulesDataEntry Then
            ' Every antibiotic interpretation is refreshed, because the field just changed may
            ' affect the expert rules.
            Call AdjustAntibioticBackgroundAndInterpretation(0)
        End If

        Exit Sub

txtDataEntry_Lost:
        ' Reports the error under the routine and module names, then leaves the handler.
        errMsg(Err, "txtDataEntry_LostFocus", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub
	
	''' <summary>
	''' Only a SPEC_TYPE field does anything here: it re-derives the drug panel from the specimen,
	''' and for one country also fills a diagnosis field.
	''' </summary>
	Private Sub TextBoxValueChanged(ByRef TheTextBoxIndex As Integer)
		
		Dim loopIndex, Index As Integer
		Dim FieldIndex As Integer
		Dim FoundSpecimenType As Boolean
		Dim CodeDescription As String
		
		CodeDescription = String.Empty
		
		
		Dim TextBoxDataField As New System.Windows.Forms.TextBox
        Dim SpecimenCodeCountry As String

        ' The field's database name, not the box, decides which branch runs.
        SpecimenCodeCountry = DataEntryFields(TheTextBoxIndex).dbName

        Select Case SpecimenCodeCountry
            Case "SPEC_TYPE"

                ' This whole block runs only when the laboratory's country code is "ARG".
                If Laboratory.CountryCode = "ARG" Then
                    ' Specimen code "99" forces panel 0 without any panel lookup.
                    If m_DataEntrySpecimenCodeNumber = "99" Then
                        m_CurrentPanelNumber = 0
                    Else
                        Call GetOrganismType(m_DataEntryOrg.TypeValue, m_DataEntryOrg.TypeString)

                        ' The specimen code goes through a local copy and is written back, so any
                        ' change GetPanel makes to it is kept.
                        Dim specimenSource As String = m_DataEntrySpecimenCodeNumber
                        Call GetPanel(m_CurrentPanelNumber, m_DataEntryOrg, specimenSource)
                        m_DataEntrySpecimenCodeNumber = specimenSource
                    End If

                    ' Specimen codes 130, 132, 10 and 131 give "IU", 2 gives "FA", and 41 gives
                    ' "DIA". Any other code leaves the diagnosis field untouched.
                    Select Case m_DataEntrySpecimenCodeNumber
                        Case "2", "41", "132", "130", "10", "131"
                            FoundSpecimenType = True
                    End Select
                    If FoundSpecimenType Then
                        Select Case m_DataEntrySpecimenCodeNumber
                            Case "130", "132", "10", "131"
                                CodeDescription = "IU"
                            Case "2"
                                CodeDescription = "FA"
                            Case "41"
                                CodeDescription = "DIA"
                        End Select
                        'Start with the first data entry field and look for the name of the
                        'diagnostic field.
                        Index = 0

                        ' loopIndex counts positions in colDataEntryFields, and
                        ' FieldValues(loopIndex - 1) is written below. So X_DIAG found third in
                        ' the collection writes FieldValues(2), which relies on the collection
                        ' order matching the FieldValues indexes.
                        loopIndex = 0
                        FoundSpecimenType = False
                        For Each TextBoxDataField In colDataEntryFields
                            'UPGRADE_WARNING: Couldn't resolve default property of object Form1.colDataEntryFields.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            FieldIndex = Val(TextBoxDataField.Tag)
                            loopIndex = loopIndex + 1
                            'UPGRADE_WARNING: Couldn't resolve default property of object DataEntryFields.dbName(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            Select Case DataEntryFields(FieldIndex).dbName
                                Case "X_DIAG"
                                    FoundSpecimenType = True
                                    Exit For
                            End Select
                        Next 
                        If FoundSpecimenType Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            'UPGRADE_WARNING: Couldn't resolve default property of object Form1.FieldValues().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            FieldValues(loopIndex - 1).Text = CodeDescription
                        End If
                    End If

                    ' The antibiotic boxes are laid out again after the panel may have changed.
                    Call PlaceAbxTextBoxes(False)
                End If

                ' Panels 7 and 8 form a pair, as do panels 1 and 6, and the urine member of each
                ' pair is 8 or 6. For example, panel 7 with a urine specimen becomes 8. Panels
                ' outside these pairs are left unchanged.
                If m_CurrentPanelNumber = 8 Or m_CurrentPanelNumber = 7 Then
                    If IsUrine(m_DataEntrySpecimenCodeNumber) Then
                        m_CurrentPanelNumber = 8
                    Else
                        m_CurrentPanelNumber = 7
                    End If

                    Call PlaceAbxTextBoxes(False)
                ElseIf m_CurrentPanelNumber = 1 Or m_CurrentPanelNumber = 6 Then
                    If IsUrine(m_DataEntrySpecimenCodeNumber) Then
                        m_CurrentPanelNumber = 6
                    Else
                        m_CurrentPanelNumber = 1
                    End If

                    Call PlaceAbxTextBoxes(False)
                End If

                ' Profile 8 is mapped to 7, matching the mapping used after an organism change.
                If g_CurrentProfileNumber = 8 Then
                    g_CurrentProfileNumber = 7
                End If

            Case Else
                'Do nothing
        End Select
	End Sub
	
	''' <summary>
	''' Keeps m_DataEntryFieldsOtherInfo in step with the box for text and date fields, and ignores
	''' any other field type. Text is stored as entered. A valid date is stored after passing
	''' through CDate and CStr, so it appears in the current culture's standard format. An invalid
	''' or empty date clears both CurrentText and CurrentDate, while a valid date leaves CurrentDate
	''' untouched.
	''' </summary>
	Private Sub UpdateTextBoxCurrentValue(ByRef TheFieldNumber As Integer, ByRef TheTextBoxText As String)
		Select Case DataEntryFields(TheFieldNumber).dbType
			Case FieldTypes.Text
				m_DataEntryFieldsOtherInfo(TheFieldNumber).CurrentText = TheTextBoxText
			Case FieldTypes.Date_
				If IsDate(TheTextBoxText) Then
					m_DataEntryFieldsOtherInfo(TheFieldNumber).CurrentText = CStr(CDate(TheTextBoxText))
				Else
					m_DataEntryFieldsOtherInfo(TheFieldNumber).CurrentText = ""
					m_DataEntryFieldsOtherInfo(TheFieldNumber).CurrentDate = ""
				End If
		End Select
	End Sub
End Class
End Namespace
