' Dialog that edits the one-per-patient analysis settings in m_AnalysisOptions, which Load takes
' from g_AnalysisOptions and uses to set the controls. Each control handler writes its change into
' m_AnalysisOptions and recomputes which dependent controls are enabled. The analysis unit gates
' the one-per-patient options, unit 2 unlocks the episode-interval and phenotype groups, and the
' phenotype checkbox unlocks optOnePerPatient(6). OK parses both interval textboxes and assigns
' m_AnalysisOptions to g_AnalysisOptions. Cancel closes without that assignment.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Friend Class frmOnePerPatient
	Inherits System.Windows.Forms.Form

    Const MODULE_NAME As String = "frmOnePerPatient"
	''' <summary>
	''' Working options edited by every handler; published to g_AnalysisOptions only by the OK
	''' branch of cmdAction_Click.
	''' </summary>
	Dim m_AnalysisOptions As AnalysisOptions
	
	Private Sub chkEpisodeInterval_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEpisodeInterval.CheckStateChanged
		
		Dim ControlIndex As Short
		
		m_AnalysisOptions.EpisodeIntervalUse = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked)
		
		' Each interval textbox is enabled only when the checkbox is checked, the checkbox itself
		' is enabled and the textbox's paired radio button is selected; a disabled box takes its
		' parent's back colour so it reads as greyed out.
		For ControlIndex = 0 To 1
			With optEpisodeInterval(ControlIndex)
				.Enabled = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked) And chkEpisodeInterval.Enabled
			End With 
			With txtEpisodeInterval(ControlIndex)
				.Enabled = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked) And chkEpisodeInterval.Enabled And optEpisodeInterval(ControlIndex).Checked
				If .Enabled = True Then
					.BackColor = System.Drawing.Color.White
				Else
					.BackColor = .Parent.BackColor
				End If
			End With 
		Next ControlIndex
	End Sub
	
	Private Sub chkPhenotypeDefinition_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPhenotypeDefinition.CheckStateChanged
		
		Dim ControlIndex As Short
		
		m_AnalysisOptions.PhenotypeDefinitionUse = (chkPhenotypeDefinition.CheckState = System.Windows.Forms.CheckState.Checked)
		
		' Browsing is offered only when phenotype definition is on and the "all antibiotics"
		' choice is off.
		cmdBrowseAntibiotics.Enabled = (((m_AnalysisOptions.PhenotypeDefinitionUse) And ( Not m_AnalysisOptions.PhenotypeAntibioticsAllUse)))
		For ControlIndex = 0 To 1
			optPhenotypeDifferences(ControlIndex).Enabled = (chkPhenotypeDefinition.CheckState = System.Windows.Forms.CheckState.Checked) And chkPhenotypeDefinition.Enabled
			optPhenotypeAntibiotics(ControlIndex).Enabled = (chkPhenotypeDefinition.CheckState = System.Windows.Forms.CheckState.Checked) And chkPhenotypeDefinition.Enabled
		Next ControlIndex
		
		optOnePerPatient(6).Enabled = CBool((chkPhenotypeDefinition.CheckState = System.Windows.Forms.CheckState.Checked) And chkPhenotypeDefinition.Enabled)
		' If option 6 is disabled while selected, option 0 is selected instead so the group keeps
		' a valid choice; that fires optOnePerPatient_CheckedChanged, which sets
		' OnePerPatientOption to 1.
		If Not optOnePerPatient(6).Enabled And optOnePerPatient(6).Checked = True Then
			optOnePerPatient(0).Checked = True
		End If
		
		
	End Sub
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
		Select Case cmdAction.GetIndex(eventSender)
			
			Case 0 'OK
				
				' Val reads the leading number, so text like "abc" gives 0 and "12.6" becomes 13
				' after CInt; a negative value such as "-3" is replaced by 7.
				m_AnalysisOptions.EpisodeIntervalPrevious = CInt(Val(txtEpisodeInterval(0).Text))
				If m_AnalysisOptions.EpisodeIntervalPrevious < 0 Then m_AnalysisOptions.EpisodeIntervalPrevious = 7
				m_AnalysisOptions.EpisodeIntervalFirst = CInt(Val(txtEpisodeInterval(1).Text))
				If m_AnalysisOptions.EpisodeIntervalFirst < 0 Then m_AnalysisOptions.EpisodeIntervalFirst = 7
				g_AnalysisOptions = m_AnalysisOptions
				
			Case 1 'Cancel
				
			
		End Select
		
		Me.Close()
	End Sub
	
	Private Sub cmdBrowseAntibiotics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseAntibiotics.Click
        ' Static flag blocks a second click from opening another browse form while the first is
        ' still open.
        Static SwitchingForms As Boolean

        If SwitchingForms Then Exit Sub
        SwitchingForms = True

        Using frm As New frmBrowseAntibiotics
            frm.p_BrowseAntibioticsReason = "ANALYSIS: ONE-PER-PATIENT BY PHENOTYPE"
            frm.GetAntibiotics()
            FormHelper.ShowModalChild(Me, frm)
            frm.RetrieveFormOptions()
        End Using

        ' After the child form closes, the antibiotic list is read back from g_AnalysisOptions
        ' into the working options; ToArray gives this form its own array.
        m_AnalysisOptions.ByPhenotypeAntibiotics = g_AnalysisOptions.ByPhenotypeAntibiotics.ToArray

        SwitchingForms = False
	End Sub
	
	Private Sub frmOnePerPatient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		m_AnalysisOptions = g_AnalysisOptions
		
		With m_AnalysisOptions
			' CInt(True) is -1 in VB, so Abs maps True to 1 (Checked) and False to 0 (Unchecked).
			chkEpisodeInterval.CheckState = System.Math.Abs(CInt(.EpisodeIntervalUse))
			optEpisodeInterval(0).Checked = .EpisodeIntervalPreviousUse
			optEpisodeInterval(1).Checked =  Not .EpisodeIntervalPreviousUse
			If .EpisodeIntervalPrevious < 0 Then .EpisodeIntervalPrevious = 7
			If .EpisodeIntervalFirst < 0 Then .EpisodeIntervalFirst = 7
			txtEpisodeInterval(0).Text = .EpisodeIntervalPrevious
			txtEpisodeInterval(1).Text = .EpisodeIntervalFirst
			chkPhenotypeDefinition.CheckState = System.Math.Abs(CInt(.PhenotypeDefinitionUse))
			optPhenotypeDifferences(0).Checked = .PhenotypeDifferencesMajorUse
			optPhenotypeDifferences(1).Checked =  Not .PhenotypeDifferencesMajorUse
			optPhenotypeAntibiotics(0).Checked = .PhenotypeAntibioticsAllUse
			optPhenotypeAntibiotics(1).Checked =  Not .PhenotypeAntibioticsAllUse
			' AnalysisDuplicateUnit is used directly as the radio index (0 to 2). Checking it runs
			' optAnalysisUnit_CheckedChanged, which sets the enabled states and may change
			' OnePerPatientOption before the next line reads it.
			optAnalysisUnit(CShort(.AnalysisDuplicateUnit)).Checked = True
			' OnePerPatientOption is 1-based with 0 meaning none, so a stored 3 selects
			' optOnePerPatient(2).
			If .OnePerPatientOption Then optOnePerPatient(CShort(.OnePerPatientOption) - 1).Checked = True
		End With
		
	End Sub
	
	Private Sub optAnalysisUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAnalysisUnit.CheckedChanged
		
		Dim ControlIndex As Short
		Dim optOnePerPatientControlIndex As Short
				
		' CheckedChanged fires for the radio being cleared as well as the one being set; acting
		' only on the checked sender handles each change once.
		If eventSender.Checked Then
			
			ControlIndex = optAnalysisUnit.GetIndex(eventSender)
			
			Select Case ControlIndex
				
				Case 0  'by isolate
					
					' By isolate, no one-per-patient choice applies, so the option is reset to 0
					' and all seven radios are cleared.
					m_AnalysisOptions.OnePerPatientOption = 0
					
					For optOnePerPatientControlIndex = 0 To 6
						optOnePerPatient(optOnePerPatientControlIndex).Checked = False
					Next 
					
				Case 1,2  'by patient
					
					' Patient units always need a choice, so an unset option defaults to the first
					' one.
					If m_AnalysisOptions.OnePerPatientOption = 0 Then m_AnalysisOptions.OnePerPatientOption = 1
					optOnePerPatient(m_AnalysisOptions.OnePerPatientOption - 1).Checked = True
					
			End Select
			
			m_AnalysisOptions.AnalysisDuplicateUnit = ControlIndex
			
			fraAntibioticResults.Enabled = (ControlIndex <> 0)
			
			' Only options 0 to 5 follow the unit here; option 6 is gated by the phenotype
			' checkbox below.
			For optOnePerPatientControlIndex = 0 To 5
				optOnePerPatient(optOnePerPatientControlIndex).Enabled = (ControlIndex <> 0)
			Next 
			lblOnePerPatientRIS.Enabled = (ControlIndex <> 0)
			
			' Episode interval and phenotype definition are available only for unit 2.
			chkEpisodeInterval.Enabled = (ControlIndex = 2)
			For optOnePerPatientControlIndex = 0 To 1
				With optEpisodeInterval(optOnePerPatientControlIndex)
					.Enabled = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked) And chkEpisodeInterval.Enabled
				End With 
				With txtEpisodeInterval(optOnePerPatientControlIndex)
					.Enabled = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked) And chkEpisodeInterval.Enabled And optEpisodeInterval(optOnePerPatientControlIndex).Checked
					If .Enabled = True Then
						.BackColor = System.Drawing.Color.White
					Else
						.BackColor = .Parent.BackColor
					End If
				End With 
			Next 
			
			chkPhenotypeDefinition.Enabled = (ControlIndex = 2)
			For optOnePerPatientControlIndex = 0 To 1
				' CheckState And Enabled is a bitwise And: Checked (1) And True (-1) gives 1,
				' which is True, while Unchecked (0) gives False.
				optPhenotypeDifferences(optOnePerPatientControlIndex).Enabled = CBool(chkPhenotypeDefinition.CheckState And chkPhenotypeDefinition.Enabled)
				optPhenotypeAntibiotics(optOnePerPatientControlIndex).Enabled = CBool(chkPhenotypeDefinition.CheckState And chkPhenotypeDefinition.Enabled)
			Next 
			
			optOnePerPatient(6).Enabled = CBool(chkPhenotypeDefinition.CheckState And chkPhenotypeDefinition.Enabled)
			If optOnePerPatient(6).Checked = True And Not optOnePerPatient(6).Enabled Then
				optOnePerPatient(0).Checked = True
			End If
			
			' The browse button follows the enabled state of the "selected antibiotics" radio.
			cmdBrowseAntibiotics.Enabled = optPhenotypeAntibiotics(1).Enabled
			
		End If
		
	End Sub
	
	Private Sub optEpisodeInterval_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optEpisodeInterval.CheckedChanged
		
		Dim ControlIndex As Short
		Dim TextIndex As Short
		
		If eventSender.Checked Then
			
			ControlIndex = optEpisodeInterval.GetIndex(eventSender)
			
			' Index 0 is the previous-episode interval and index 1 is the first-episode interval;
			' the flag is true only when index 0 is selected.
			m_AnalysisOptions.EpisodeIntervalPreviousUse = optEpisodeInterval(0).Checked
			
			' Enable right textbox
			For TextIndex = 0 To 1
				' Only the textbox paired with the selected radio is editable; the other is
				' disabled and greyed.
				With txtEpisodeInterval(TextIndex)
					.Enabled = (chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Checked) And chkEpisodeInterval.Enabled And optEpisodeInterval(TextIndex).Checked
					If .Enabled = True Then
						.BackColor = System.Drawing.Color.White
					Else
						.BackColor = .Parent.BackColor
					End If
				End With 
			Next TextIndex
			
		End If
		
	End Sub
	
	Private Sub optOnePerPatient_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optOnePerPatient.CheckedChanged
		
		Dim ControlIndex As Short
		
		If eventSender.Checked Then
			
			ControlIndex = optOnePerPatient.GetIndex(eventSender)
			
			' Stored as index + 1 so that 0 stays free to mean by isolate.
			m_AnalysisOptions.OnePerPatientOption = ControlIndex + 1
			
		End If
		
	End Sub
	
	Private Sub optPhenotypeAntibiotics_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPhenotypeAntibiotics.CheckedChanged
		
		Dim ControlIndex As Short
		
		If eventSender.Checked Then
			
			ControlIndex = optPhenotypeAntibiotics.GetIndex(eventSender)
			
			' True means all antibiotics; the browse button is enabled only for the "selected
			' antibiotics" radio (index 1).
			m_AnalysisOptions.PhenotypeAntibioticsAllUse = optPhenotypeAntibiotics(0).Checked
			
			cmdBrowseAntibiotics.Enabled = (ControlIndex = 1)
			
		End If
		
	End Sub
	
	Private Sub optPhenotypeDifferences_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPhenotypeDifferences.CheckedChanged
		
		Dim ControlIndex As Short
		
		If eventSender.Checked Then
			
			ControlIndex = optPhenotypeDifferences.GetIndex(eventSender)
			
			m_AnalysisOptions.PhenotypeDifferencesMajorUse = optPhenotypeDifferences(0).Checked
			
		End If
		
	End Sub
	
	Private Sub txtEpisodeInterval_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEpisodeInterval.Enter
		
		Dim ControlIndex As Short
		
		ControlIndex = txtEpisodeInterval.GetIndex(eventSender)
		
		With txtEpisodeInterval(ControlIndex)
			' Selecting the whole text on entry lets typing replace the old value.
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
	End Sub
	
	Private Sub txtEpisodeInterval_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEpisodeInterval.Leave
		
		Dim ControlIndex As Short
		
		ControlIndex = txtEpisodeInterval.GetIndex(eventSender)
		
		' Values above 1000 are capped before parsing. For example, "2500" becomes 1000, "-5"
		' becomes 7 and "abc" becomes 0. The parsed value is written back so the box shows exactly
		' what was stored.
		If Val(txtEpisodeInterval(ControlIndex).Text) > 1000 Then txtEpisodeInterval(ControlIndex).Text = "1000"
		If ControlIndex = 0 Then
			m_AnalysisOptions.EpisodeIntervalPrevious = CInt(Val(txtEpisodeInterval(ControlIndex).Text))
			If m_AnalysisOptions.EpisodeIntervalPrevious < 0 Then m_AnalysisOptions.EpisodeIntervalPrevious = 7
			txtEpisodeInterval(ControlIndex).Text = CStr(m_AnalysisOptions.EpisodeIntervalPrevious)
		Else
			m_AnalysisOptions.EpisodeIntervalFirst = CInt(Val(txtEpisodeInterval(ControlIndex).Text))
			If m_AnalysisOptions.EpisodeIntervalFirst < 0 Then m_AnalysisOptions.EpisodeIntervalFirst = 7
			txtEpisodeInterval(ControlIndex).Text = CStr(m_AnalysisOptions.EpisodeIntervalFirst)
		End If
		
	End Sub

End Class
End Namespace
