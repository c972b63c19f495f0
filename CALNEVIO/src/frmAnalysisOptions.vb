' Shows the analysis settings held in s_analysisOptions in a form and writes the user's choices
' back into it. GetAnalysisOptions fills the combo lists first, then sets each control from
' s_analysisOptions. Each option-button handler stores its choice as soon as a button becomes
' checked. The check boxes, the combos and the text box are copied back in the FormClosed handler.
' Disk limits are shown two larger than stored and MIC limits are matched to a listed dilution, so
' the load and close steps must keep the same conversions. The QC strain is stored as a lowercase
' key without spaces, and that key is matched back to a list index on load.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Partial Friend Class frmAnalysisOptions
	Inherits System.Windows.Forms.Form
	
	Const MODULE_NAME As String = "frmAnalysisOptions"

    ''' <summary>
    ''' Fills every list before setting any selection, because the selections are set by index or
    ''' matched against item text.
    ''' </summary>
    Public Sub GetAnalysisOptions()

		Dim lDiskValue As Integer
		Dim lMicValue As Integer
		Dim j As Integer
		Dim k As Integer
		
		' Static flag: a call made while one is still running returns at once. ProcExit clears it,
		' so later calls run in full.
		Static bCalled As Boolean

		If bCalled Then Exit Sub
		
		bCalled = True
		
		On Error GoTo ProcErr
		
		Call DefineAcceptableMicValues(0.002!, 2048.0!)
		
		With cmbQCStrains
			.Items.Add("ATCC 22019  (cpa)")
			.Items.Add("ATCC 24433  (cal)")
			.Items.Add("ATCC 25285  (bfr)")
			.Items.Add("ATCC 25922  (eco)")
			.Items.Add("ATCC 25923  (sau)")
			.Items.Add("ATCC 27853  (pae)")
			.Items.Add("ATCC 29212  (efa)")
			.Items.Add("ATCC 29213  (sau)")
			.Items.Add("ATCC 29741  (bth)")
			.Items.Add("ATCC 33186  (efa)")
			.Items.Add("ATCC 33560  (caj)")
			.Items.Add("ATCC 35218  (eco)")
			.Items.Add("ATCC 43055  (ele)")
			.Items.Add("ATCC 43504  (hpy)")
			.Items.Add("ATCC 49226  (ngo)")
			.Items.Add("ATCC 49247  (hin)")
			.Items.Add("ATCC 49619  (spn)")
			.Items.Add("ATCC 49766  (hin)")
			.Items.Add("ATCC 6258  (ckr)")
			.Items.Add("ATCC 750  (ctr)")
			.Items.Add("ATCC 90018  (cpa)")
			.Items.Add("ATCC 90028  (cal)")
			.Items.Add("NCTC 10418  (eco)")
			.Items.Add("NCTC 10662  (pae)")
			.Items.Add("NCTC 11931  (hin)")
			.Items.Add("NCTC 6571  (bsa)")
			' Index 2 is only a starting choice; the Select Case on HistogramQCStrain further down
			' replaces it.
			.SelectedIndex = 2
		End With
		
		' The order of these six items matters: CombineTestMethodsPriority is stored as an index
		' into this list, so reordering them changes what saved values mean.
		With cmbMethodPriority
			.Items.Add(ivDictTranslate("Etest") & " > " & ivDictTranslate("MIC") & " > " & ivDictTranslate("Disk"))
			.Items.Add(ivDictTranslate("Etest") & " > " & ivDictTranslate("Disk") & " > " & ivDictTranslate("MIC"))
			.Items.Add(ivDictTranslate("MIC") & " > " & ivDictTranslate("Etest") & " > " & ivDictTranslate("Disk"))
			.Items.Add(ivDictTranslate("MIC") & " > " & ivDictTranslate("Disk") & " > " & ivDictTranslate("Etest"))
			.Items.Add(ivDictTranslate("Disk") & " > " & ivDictTranslate("Etest") & " > " & ivDictTranslate("MIC"))
			.Items.Add(ivDictTranslate("Disk") & " > " & ivDictTranslate("MIC") & " > " & ivDictTranslate("Etest"))
		End With
		
		j = 0
		' Combo 0 is the low disk limit, 1 the high disk limit, 2 and 3 the low and high MIC
		' limits. Combo 0 holds only "6" and is locked. Combo 1 lists the odd diameters 7, 9, ...,
		' 81, which is 38 entries.
		Do While j <=  3
			With cmbMeasurementRange(j)
				Select Case j
					Case 0
						.Items.Add("6")
						.Enabled = False
					Case 1
						lDiskValue = 7
						Do While lDiskValue <= 81
							.Items.Add(CStr(lDiskValue))
							lDiskValue = lDiskValue + 2
						Loop 
					Case 2, 3
						' Only every other entry of s_micUsualValues is listed: indices 3, 5, 7 and
						' so on, up to UBound - 1. This runs after DefineAcceptableMicValues
						' above.
						k = UBound(s_micUsualValues) - 1
						lMicValue = 3
						Do While lMicValue <= k
							.Items.Add(Trim(s_micUsualValues(lMicValue)))
							lMicValue = lMicValue + 2
						Loop 
				End Select
			End With
			j = j + 1
		Loop 
		
		'read analysis options into form
		With s_analysisOptions
			' Abs(CInt(True)) is Abs(-1) = 1, which is Checked, and False gives 0, Unchecked. The
			' same conversion indexes the option buttons below, so True checks button 1 and False
			' checks button 0.
			chkUseExpertInterpretations.CheckState = System.Math.Abs(CInt(.UseExpertInterpretations))
			' Checking a button raises its CheckedChanged handler, which writes the same value
			' back into s_analysisOptions.
			optLineListResultFormat(CShort(System.Math.Abs(CInt(.LineListTestInterpretations)))).Checked = True
			chkEncryptPatientInfo.CheckState = System.Math.Abs(CInt(.EncryptPatientInfo))
			optLineListSummaryByIsolate(CShort(System.Math.Abs(CInt(.LineListSummaryByIsolate)))).Checked = True
			optRISPerctCount(CShort(System.Math.Abs(CInt(.RISCounts)))).Checked = True
			optHistogramQCLines(CShort(System.Math.Abs(CInt(.HistogramQCLines)))).Checked = True
			optHalfDilutions(CShort(System.Math.Abs(CInt(.DoNotRoundHalfDilutions)))).Checked = True
			
			chkCombineMethods.CheckState = System.Math.Abs(CInt(.CombineTestMethods))
			' An index outside 0 to 5 raises an error, which goes to ProcErr and skips the rest of
			' the assignments.
			cmbMethodPriority.SelectedIndex = .CombineTestMethodsPriority
			' Repeats the logic of chkCombineMethods_CheckStateChanged, because that handler does
			' not run when the check state is left unchanged.
			cmbMethodPriority.Enabled = CBool(chkCombineMethods.CheckState = System.Windows.Forms.CheckState.Checked)
			If cmbMethodPriority.Enabled Then
				cmbMethodPriority.BackColor = System.Drawing.SystemColors.Window
			Else
				cmbMethodPriority.BackColor = System.Drawing.SystemColors.Control
			End If
			
			' The stored low disk value is two less than the shown one: a stored 4 shows as "6".
			' FormClosed subtracts the 2 again.
			cmbMeasurementRange(0).text = CStr(CShort(s_analysisOptions.LowDiskValue) + 2)
			cmbMeasurementRange(1).text = CStr(CShort(s_analysisOptions.HighDiskValue))
			j = 2
			Do While j <=  3
				With cmbMeasurementRange(j)
					' Selects the first item whose value is at least 95% of the stored limit. For
					' a stored 0.5 the threshold is 0.475, so an item "0.5" matches even if the
					' stored Single reads slightly below 0.5, while "0.25" does not. If no item
					' matches, the selection is left unchanged.
					k = .Items.Count - 1
					lMicValue = 0
					Do While lMicValue <= k
						Select Case j
							Case 2
								If ((s_analysisOptions.LowMicValue) * 0.95) <= Val(GetItemString(cmbMeasurementRange(j), lMicValue)) Then
									.SelectedIndex = lMicValue
									Exit Do
								End If
							Case 3
								If ((s_analysisOptions.HighMicValue) * 0.95) <= Val(GetItemString(cmbMeasurementRange(j), lMicValue)) Then
									.SelectedIndex = lMicValue
									Exit Do
								End If
						End Select
						lMicValue = lMicValue + 1
					Loop 
				End With
				j = j + 1
			Loop 
			
			optScatterplotPerctCount(CShort(System.Math.Abs(CInt(.ScatterPlotCounts)))).Checked = True
			chkRegressionLine.CheckState = System.Math.Abs(CInt(.RegressionLine))
			optResistancePatternsOmit(CShort(System.Math.Abs(CInt(.ProfilesOmitWithMissingAbx)))).Checked = True
			' The count is shown as plain text and parsed back in FormClosed.
			txtNumMissingAbxInProfile.Text = CStr(.ProfilesOmitNumMissingAbx)
			optProfileIntermediates(CShort(System.Math.Abs(CInt(.ProfileIntWithSusc)))).Checked = True
			optProfileSummaryByIsolate(CShort(System.Math.Abs(CInt(.ProfileSummaryByIsolate)))).Checked = True
			
			' Each key is the item text before "(", lowercased and with its spaces removed, as
			' FormClosed builds it. A new strain needs both a list item and a case here with the
			' matching index.
			Select Case .HistogramQCStrain
				Case "atcc22019"
					cmbQCStrains.SelectedIndex = 0
				Case "atcc24433"
					cmbQCStrains.SelectedIndex = 1
				Case "atcc25285"
					cmbQCStrains.SelectedIndex = 2
				Case "atcc25922"
					cmbQCStrains.SelectedIndex = 3
				Case "atcc25923"
					cmbQCStrains.SelectedIndex = 4
				Case "atcc27853"
					cmbQCStrains.SelectedIndex = 5
				Case "atcc29212"
					cmbQCStrains.SelectedIndex = 6
				Case "atcc29213"
					cmbQCStrains.SelectedIndex = 7
				Case "atcc29741"
					cmbQCStrains.SelectedIndex = 8
				Case "atcc33186"
					cmbQCStrains.SelectedIndex = 9
				Case "atcc33560"
					cmbQCStrains.SelectedIndex = 10
				Case "atcc35218"
					cmbQCStrains.SelectedIndex = 11
				Case "atcc43055"
					cmbQCStrains.SelectedIndex = 12
				Case "atcc43504"
					cmbQCStrains.SelectedIndex = 13
				Case "atcc49226"
					cmbQCStrains.SelectedIndex = 14
				Case "atcc49247"
					cmbQCStrains.SelectedIndex = 15
                Case "atcc49619"
                    cmbQCStrains.SelectedIndex = 16
				Case "atcc49766"
					cmbQCStrains.SelectedIndex = 17
				Case "atcc6258"
					cmbQCStrains.SelectedIndex = 18
				Case "atcc750"
					cmbQCStrains.SelectedIndex = 19
				Case "atcc90018"
					cmbQCStrains.SelectedIndex = 20
				Case "atcc90028"
					cmbQCStrains.SelectedIndex = 21
				Case "nctc10418"
					cmbQCStrains.SelectedIndex = 22
				Case "nctc10662"
					cmbQCStrains.SelectedIndex = 23
				Case "nctc11931"
					cmbQCStrains.SelectedIndex = 24
				Case "nctc6571"
					cmbQCStrains.SelectedIndex = 25
				' Any other key, including an empty one, selects index 3.
				Case Else
					cmbQCStrains.SelectedIndex = 3
			End Select
		End With
' Reached both after normal completion and after an error, so bCalled is cleared in both cases.
ProcExit:
		bCalled = False
		Exit Sub
		
ProcErr: 
		Call errMsg(Err, "GetAnalysisOptions", MODULE_NAME, False, False)
		Resume ProcExit
		Resume
		
	End Sub
	
	''' <summary>
	''' The priority combo is usable only while combining is checked. The Control background colour
	''' marks it as disabled.
	''' </summary>
	Private Sub chkCombineMethods_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCombineMethods.CheckStateChanged
		cmbMethodPriority.Enabled = CBool(chkCombineMethods.CheckState = System.Windows.Forms.CheckState.Checked)
		If cmbMethodPriority.Enabled Then
			cmbMethodPriority.BackColor = System.Drawing.SystemColors.Window
		Else
			cmbMethodPriority.BackColor = System.Drawing.SystemColors.Control
		End If
	End Sub

	''' <summary>
	''' Copies the remaining controls into s_analysisOptions, then orders each range so that its low
	''' limit does not exceed its high limit.
	''' </summary>
	Private Sub frmAnalysisOptions_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim lTmp As Integer
        Dim sTmp As Single

		With s_analysisOptions
			' The check boxes, the text box and the combos are written back only here. The option
			' buttons write s_analysisOptions as soon as they change, including while
			' GetAnalysisOptions sets them.
			.UseExpertInterpretations = chkUseExpertInterpretations.CheckState = System.Windows.Forms.CheckState.Checked
			' Non-numeric or out-of-range text, such as "abc" or "40000", raises a conversion
			' error that is caught here, so the previous count is kept.
			Try
				.ProfilesOmitNumMissingAbx = CShort(txtNumMissingAbxInProfile.Text)
			Catch ex As System.InvalidCastException
			Catch ex As System.OverflowException
			End Try
			.EncryptPatientInfo = chkEncryptPatientInfo.CheckState = System.Windows.Forms.CheckState.Checked
			.RegressionLine = chkRegressionLine.CheckState = System.Windows.Forms.CheckState.Checked
			
			' For "ATCC 25922  (eco)", "(" is at position 13. The Left 12 characters are then
			' trimmed, lowercased and stripped of spaces, which gives "atcc25922". Every listed
			' item contains "(".
			lTmp = InStr(cmbQCStrains.text, "(")
			.HistogramQCStrain = Replace(LCase(Trim(Microsoft.VisualBasic.Left(cmbQCStrains.text, lTmp - 1))), " ", "")
			
			.CombineTestMethods = chkCombineMethods.CheckState = System.Windows.Forms.CheckState.Checked
			.CombineTestMethodsPriority = cmbMethodPriority.SelectedIndex
			
			' Inverse of the load step: a shown "6" is stored as 4.
			.LowDiskValue = CInt(Val(cmbMeasurementRange(0).text) - 2)
			.HighDiskValue = CInt(Val(cmbMeasurementRange(1).text))
			' Val reads the leading number of the text, and empty text gives 0.
			.LowMicValue = Val(cmbMeasurementRange(2).text)
			.HighMicValue = Val(cmbMeasurementRange(3).text)
			
			' A low of 16 with a high of 2 becomes 2 and 16. sTmp is a Single, so it holds both
			' the MIC values and the whole disk values.
			If .LowMicValue > .HighMicValue Then
				sTmp = .HighMicValue
				.HighMicValue = .LowMicValue
				.LowMicValue = sTmp
			End If
			If .LowDiskValue > .HighDiskValue Then
				sTmp = .HighDiskValue
				.HighDiskValue = .LowDiskValue
				.LowDiskValue = CInt(sTmp)
			End If
		End With
	End Sub

	''' <summary>
	''' Acts only for the button that became checked, because the button being unchecked raises the
	''' same event. Button 1 sets DoNotRoundHalfDilutions to True. The handlers below follow the
	''' same pattern.
	''' </summary>
	Private Sub optHalfDilutions_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optHalfDilutions.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optHalfDilutions.GetIndex(eventSender)
			s_analysisOptions.DoNotRoundHalfDilutions = CBool(Index = 1)
		End If
	End Sub
	
	''' <summary>
	''' Also makes the QC strain combo usable only while QC lines are chosen.
	''' </summary>
	Private Sub optHistogramQCLines_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optHistogramQCLines.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optHistogramQCLines.GetIndex(eventSender)
			s_analysisOptions.HistogramQCLines = CBool(Index = 1)
			cmbQCStrains.Enabled = s_analysisOptions.HistogramQCLines
			If cmbQCStrains.Enabled Then
				cmbQCStrains.BackColor = System.Drawing.SystemColors.Window
			Else
				cmbQCStrains.BackColor = System.Drawing.SystemColors.Control
			End If
		End If
	End Sub
	
	Private Sub optLineListResultFormat_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLineListResultFormat.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optLineListResultFormat.GetIndex(eventSender)
			s_analysisOptions.LineListTestInterpretations = CBool(Index = 1)
		End If
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		On Error GoTo ProcErr
		' Closing raises FormClosed, which stores the remaining settings.
		Me.Close()
		
		Exit Sub
ProcErr:
		Call errMsg(Err, "cmdClose_Click", MODULE_NAME, False, False)
	End Sub
	
	''' <summary>
	''' The breakpoints combo gets a single translated entry, which is selected.
	''' </summary>
	Private Sub frmAnalysisOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo ProcErr
		
		lblHalfDilutions.Text = ivDictTranslate("MIC and Etest") & " - " & ivDictTranslate("Interpretation of half-dilutions")
		
		With cmbAnalysisBreakpoints
			.Items.Add(ivDictTranslate("Current breakpoints"))
			.SelectedIndex = 0
		End With
		
		Exit Sub
ProcErr:
		Call errMsg(Err, MODULE_NAME, MODULE_NAME, False, False)
	End Sub
	
	Private Sub optLineListSummaryByIsolate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLineListSummaryByIsolate.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optLineListSummaryByIsolate.GetIndex(eventSender)
			s_analysisOptions.LineListSummaryByIsolate = CBool(Index = 1)
		End If
	End Sub
	
	Private Sub optProfileIntermediates_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optProfileIntermediates.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optProfileIntermediates.GetIndex(eventSender)
			s_analysisOptions.ProfileIntWithSusc = CBool(Index = 1)
		End If
	End Sub
	
	Private Sub optProfileSummaryByIsolate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optProfileSummaryByIsolate.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optProfileSummaryByIsolate.GetIndex(eventSender)
			s_analysisOptions.ProfileSummaryByIsolate = CBool(Index = 1)
		End If
	End Sub
	
	''' <summary>
	''' Button 0 clears ProfilesOmitWithMissingAbx and button 1 sets it, as in the other handlers.
	''' </summary>
	Private Sub optResistancePatternsOmit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optResistancePatternsOmit.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optResistancePatternsOmit.GetIndex(eventSender)
			If Index = 0 Then
				s_analysisOptions.ProfilesOmitWithMissingAbx = False
			Else
				s_analysisOptions.ProfilesOmitWithMissingAbx = True
			End If
		End If
	End Sub
	
	Private Sub optRISPerctCount_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optRISPerctCount.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optRISPerctCount.GetIndex(eventSender)
			s_analysisOptions.RISCounts = CBool(Index = 1)
		End If
	End Sub
	
	Private Sub optScatterPlotPerctCount_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optScatterplotPerctCount.CheckedChanged
		If eventSender.Checked Then
			Dim Index As Integer = optScatterplotPerctCount.GetIndex(eventSender)
			s_analysisOptions.ScatterPlotCounts = CBool(Index = 1)
		End If
	End Sub
	
	''' <summary>
	''' Selects the whole text on focus, so typed digits replace the old count instead of being
	''' appended to it.
	''' </summary>
	Private Sub txtNumMissingAbxInProfile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNumMissingAbxInProfile.Enter
		With txtNumMissingAbxInProfile
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
End Class
End Namespace
