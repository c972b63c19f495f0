' Lets the user build or edit one user-defined expert rule, held in the shared
' ExpertRuleUserDefinedTemp object and its module-level working arrays AnalysisOrganisms,
' Criteria, DrugCriteria and DrugCriteriaAbridged. LoadForm must run first: it either resets the
' rule and empties the arrays, or copies the rule's organisms and criteria into them, and then
' fills the controls. Each button opens a child dialog that works on the same shared state, and
' the matching Display routine then redraws its list box from that state. cmdOK_Click checks that
' something was selected and writes the arrays and Analysis flags back into the rule before
' closing.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports TorroTec.String_Ext

Imports TorroTec

Imports TorroTec.TorroTec_Resources

Namespace CALNEVIO
Friend Class frmExpertRuleDefine
	Inherits FormTemplate
	
	''' <summary>
	''' Passed to SystemErrorHandler by every error handler so logged errors name this form.
	''' </summary>
	Private Const MODULE_NAME As String = "frmExpertRuleDefine"
	
	''' <summary>
	''' Raised by cmdCancel_Click and by FormClosed on any close of the form; LoadForm copies its
	''' current value out through IfCancel.
	''' </summary>
	Private m_Cancel As Boolean
	
	''' <summary>
	''' Sets every caption from the resource strings, so the form shows the current UI language.
	''' </summary>
	Protected Overrides Sub ApplyTranslations()
		
		cmdCancel.Text = TorroTec.TorroTec_Resources.Resources.Cancel1
		cmdOK.Text = TorroTec.TorroTec_Resources.Resources.OK1
		_fraItem_0.Text = TorroTec.TorroTec_Resources.Resources.DefineTheAlerts
		cmdExpertRuleAlerts.Text = TorroTec.TorroTec_Resources.Resources.Alerts1
		cmdExpertRuleMessages.Text = TorroTec.TorroTec_Resources.Resources.Messages1
		chkActiveRule.Text = TorroTec.TorroTec_Resources.Resources.ActiveRule
		Label5.Text = TorroTec.TorroTec_Resources.Resources.Description
		_fraItem_1.Text = TorroTec.TorroTec_Resources.Resources.DefineTheSelectionCriteria
		cmdIsolatesSelective.Text = TorroTec.TorroTec_Resources.Resources.Isolates1
		cmdAnalysisOrganisms.Text = TorroTec.TorroTec_Resources.Resources.Organisms1
		
		Me.Text = TorroTec.TorroTec_Resources.Resources.UserDefinedAlert
		
	End Sub
	
	''' <summary>
	''' Rebuilds the alerts list with one line per alert flag set on the working rule, always in
	''' this fixed order; a rule with no flags set leaves the list empty.
	''' </summary>
	Private Sub DisplayExpertRuleAntibiotics()
		
		With ExpertRuleUserDefinedTemp
			
			lstAlerts.Items.Clear()
			
			If .QualityControlAlert Then
				' Only the quality-control alert carries a detail, the translated text looked up
				' from QualityControlAlerts by the rule's problem index.
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.QualityControlAlert & TorroTec.TextConstants.HyphenSpacer & TorroTec.DynamicTranslator.ExpertRule(QualityControlAlerts(.QualityControlProblem)))
			End If
			
			If .ImportantSpecies Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.ImportantSpecies)
			End If
			
			If .ImportantAbxResistance Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.ImportantResistance)
			End If
			
			If .SaveIsolate Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.SaveTheIsolate)
			End If
			
			If .SendToReferenceLaboratory Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.SendToAReferenceLaboratory)
			End If
			
			If .InfectionControlAlert Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.InfectionControlAlert)
			End If
			
			If .TherapyComment Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.TherapyComment)
			End If
			
			If .OtherAlert Then
				lstAlerts.Items.Add(TorroTec.TorroTec_Resources.Resources.OtherAlert)
			End If
			
		End With
		
	End Sub
	
	''' <summary>
	''' Shows each non-empty message as a heading line followed by its translated text.
	''' </summary>
	Private Sub DisplayExpertRuleMessages()
		
		lstMessages.Items.Clear()
		
		With ExpertRuleUserDefinedTemp
			
			If .MicrobiologistMessage <> String.Empty Then
				
				lstMessages.Items.Add(TorroTec.TorroTec_Resources.Resources.Microbiologist)
				lstMessages.Items.Add(TorroTec.DynamicTranslator.ExpertRule(.MicrobiologistMessage))
				
			End If
			
			If .ClinicalReportMessage <> String.Empty Then
				
				' A blank spacer line is added only when both messages exist, so a single message
				' is never preceded by an empty row.
				If .MicrobiologistMessage <> String.Empty Then
					lstMessages.Items.Add(String.Empty)
				End If
				
				lstMessages.Items.Add(TorroTec.TorroTec_Resources.Resources.ClinicalReport)
				lstMessages.Items.Add(TorroTec.DynamicTranslator.ExpertRule(.ClinicalReportMessage))
				
			End If
			
		End With
		
	End Sub
	
	''' <summary>
	''' Lists the lab-field criteria first and the drug criteria after them in one box; each line
	''' reads "field or drug code:   condition", with "(Exclude)" appended when the criterion
	''' excludes matching isolates.
	''' </summary>
	Private Sub DisplayIsolateSelections()
		
		Dim I As Integer
		Dim TempString As String
		
		lstIsolatesCriteria.Items.Clear()
		' The working arrays are 1-based with slot 0 unused, so UBound 0 means no entries and the
		' loop body does not run.
		For I = 1 To UBound(Criteria)
			
			TempString = TorroTec.DynamicTranslator.DataField(LabDataFields(Criteria(I).VariableFieldNumber).Description) & ":   "
			
			TempString = TempString & Criteria(I).DisplayText
			
			If Criteria(I).ExcludeIsolate Then
				TempString = TempString & String.Format("  ({0})", TorroTec.TorroTec_Resources.Resources.Exclude)
			End If
			
			lstIsolatesCriteria.Items.Add(TempString)
			
		Next I
		
		Dim TempString2 As String
		For I = 1 To UBound(DrugCriteria)
			
			TempString2 = LabDrugs(DrugCriteria(I).AntibioticNumber).DrugCodeComplete & ":   "
			
			TempString2 = TempString2 & DrugCriteria(I).DisplayText
			
			If DrugCriteria(I).ExcludeIsolate Then
				TempString2 = TempString2 & String.Format("  ({0})", TorroTec.TorroTec_Resources.Resources.Exclude)
			End If
			
			lstIsolatesCriteria.Items.Add(TempString2)
			
		Next I
		
	End Sub
	
	''' <summary>
	''' One line per selected organism: its code, a tab, then its translated name.
	''' </summary>
	Private Sub DisplayOrganismSelections()
		
		Dim I As Integer
		
		lstAnalysisOrganisms.Items.Clear()
		For I = 1 To UBound(AnalysisOrganisms)
			lstAnalysisOrganisms.Items.Add(AnalysisOrganisms(I).Code & vbTab & TorroTec.DynamicTranslator.Organism(AnalysisOrganisms(I).Name))
		Next I
		
	End Sub
	
	''' <summary>
	''' IfEditMode chooses between starting a fresh rule and loading the existing one; the Static
	''' Executing flag makes a re-entrant call return at once without doing anything.
	''' </summary>
	Public Sub LoadForm(ByRef IfEditMode As Boolean, ByRef IfCancel As Boolean)
		Static Executing As Boolean
		
		' **************************************************************************************
		' LoadForm:
		'           Load the screen in the desired mode (new record or edit record).
		' **************************************************************************************
		
		If Executing Then
			Exit Sub
		End If
		Executing = True
		
		On Error GoTo LoadForm_Error

        With ExpertRuleUserDefinedTemp

            ' A new rule gets fresh defaults, and each array is redimensioned to a single unused
            ' slot, which the rest of the form reads as empty.
            If Not IfEditMode Then
                ExpertRuleUserDefinedTemp = New ExpertRule
                ExpertRuleUserDefinedTemp.Initialize()

                ReDim AnalysisOrganisms(0)
                ReDim Criteria(0)
                ReDim DrugCriteria(0)
                ReDim DrugCriteriaAbridged(0)
            Else
                AnalysisOrganisms = .Organisms.ToArray
                Criteria = .Criteria.ToArray
                ' Only drug criteria set 1 is read here, and cmdOK_Click writes back to that same
                ' set.
                DrugCriteria = .DrugCriteriaSets(1).DrugCriteria.ToArray
                DrugCriteriaAbridged = .DrugCriteriaSets(1).DrugCriteriaAbridged.ToArray
            End If

            Analysis.OrCriteria = .UseOrOperator

            Analysis.ExcludeQC = .ExcludeQC
            Analysis.ExcludeScreening = .ExcludeScreening

            txtDescription.Text = .RuleDescriptionDisplay

            With cmbExpertRulePriority
                .Items.Add(TorroTec.TorroTec_Resources.Resources.HighPriority)
                .Items.Add(TorroTec.TorroTec_Resources.Resources.MediumPriority)
                .Items.Add(TorroTec.TorroTec_Resources.Resources.LowPriority)
                ' The combo lists High, Medium, Low, and the index is High's value minus the
                ' rule's priority value, so a priority one step below High lands on index 1
                ' (Medium); cmdOK_Click applies the inverse.
                .SelectedIndex = ExpertRule.RulePriorities.High.Value - ExpertRuleUserDefinedTemp.RulePriority.Value
            End With

            ' CInt(True) is -1 in VB, so Abs gives 1 (Checked); False gives 0 (Unchecked).
            chkActiveRule.CheckState = Math.Abs(CInt(.RuleEnabled))
        End With


        DisplayOrganismSelections()
        DisplayIsolateSelections()
        DisplayExpertRuleMessages()
        DisplayExpertRuleAntibiotics()
LoadForm_CleanUp: 
		
		' IfCancel receives whatever m_Cancel holds when loading finishes.
		IfCancel = m_Cancel
		
		' Cleared on both the normal and the error path; otherwise the guard would block every
		' later call.
		Executing = False
		
		' ****************************************************************************************

		Exit Sub
		
LoadForm_Error: 
		
		' ****************************************************************************************
		
        SystemErrorHandler(Err.Number, Err.Description, "LoadForm", MODULE_NAME, False, False, False)
		' Jumping to the cleanup label resets Executing and still sets IfCancel after an error is
		' reported.
		Resume LoadForm_CleanUp
		Resume
		
	End Sub
	
	Private Sub cmdAnalysisOrganisms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnalysisOrganisms.Click
		
		On Error GoTo Command8_Click_Error
		
		' The organism dialog works on the shared selection, so the list is redrawn only after the
		' dialog has closed.
		Using SelectOrganismsForm As New SelectOrganismsForm
			SelectOrganismsForm.GetOrganisms()
			FormHelper.ShowModalChild(Me, SelectOrganismsForm, False, FormStartPosition.CenterParent)
		End Using
		
		DisplayOrganismSelections()
		
		Exit Sub
		
Command8_Click_Error: 
		
        SystemErrorHandler(Err.Number, Err.Description, "cmdAnalysisOrganisms_Click", MODULE_NAME, False, False, False)
		
	End Sub
	
	Private Sub cmdExpertRuleAlerts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpertRuleAlerts.Click
		' Guards against a second click opening another alerts dialog while this handler is still
		' running.
		Static Executing As Boolean
		
		If Executing Then
			Exit Sub
		End If
		Executing = True
		
		On Error GoTo cmdExpertRuleAlerts_Click_Error
		
		Using ExpertRuleAlerts As New frmExpertRuleAlerts
			
			ExpertRuleAlerts.LoadForm()
			
			FormHelper.ShowModalChild(Me, ExpertRuleAlerts, False, FormStartPosition.CenterParent)
			
		End Using
		
		DisplayExpertRuleAntibiotics()
cmdExpertRuleAlerts_Click_CleanUp: 
		
		Executing = False
		
		Exit Sub
		
cmdExpertRuleAlerts_Click_Error: 
		
        SystemErrorHandler(Err.Number, Err.Description, "cmdExpertRuleAlerts_Click", MODULE_NAME, False, False, False)
		' Resuming at the cleanup label clears Executing, so the button keeps working after an
		' error.
		Resume cmdExpertRuleAlerts_Click_CleanUp
		
	End Sub
	
	
	Private Sub cmdExpertRuleMessages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpertRuleMessages.Click
		Static Executing As Boolean
		
		If Executing Then
			Exit Sub
		End If
		Executing = True
		
		On Error GoTo cmdExpertRuleMessages_Click_Error
		
		' The local variable's name differs from the form it creates, which is frmAlertMessages.
		Using frmExpertRuleMessages As New frmAlertMessages
			
			frmExpertRuleMessages.LoadForm()
			
			FormHelper.ShowModalChild(Me, frmExpertRuleMessages, False, FormStartPosition.CenterParent)
		End Using
		
		DisplayExpertRuleMessages()
cmdExpertRuleMessages_Click_CleanUp: 
		
		Executing = False
		
		Exit Sub
		
cmdExpertRuleMessages_Click_Error: 
		
        SystemErrorHandler(Err.Number, Err.Description, "cmdExpertRuleMessages_Click", MODULE_NAME, False, False, False)
		Resume cmdExpertRuleMessages_Click_CleanUp
		
	End Sub
	
	Private Sub cmdIsolatesSelective_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIsolatesSelective.Click
		
		' Declared with upper bound -1, i.e. empty, and filled by PutDataFieldInfoInArrays as four
		' parallel arrays, one entry per lab data field.
		Dim LabDataFieldDescriptions(-1) As String
		Dim LabDataFieldNames(-1) As String
		Dim LabDataFieldTypes(-1) As Integer
		Dim LabDataFieldLabels(-1) As String
		
		On Error GoTo LabCriteria_Click_Error
		
		PutDataFieldInfoInArrays(LabDataFields, LabDataFieldDescriptions, LabDataFieldNames, LabDataFieldTypes, LabDataFieldLabels)
		
		Using IsolateCriteriaList As New IsolateCriteriaList
			IsolateCriteriaList.GetIsolateCriteria(LabDataFieldDescriptions, LabDataFieldNames, LabDataFieldTypes, LabDataFieldLabels)
			FormHelper.ShowModalChild(Me, IsolateCriteriaList, False, FormStartPosition.CenterParent)
		End Using
		
		' Runs after the criteria dialog closes, so whatever it left in DrugCriteria is processed
		' with DrugCriteriaAbridged before the list is redrawn.
		ParseDrugCriteriaAbridged(DrugCriteria, DrugCriteriaAbridged)
		
		DisplayIsolateSelections()
		
		Exit Sub
		
LabCriteria_Click_Error: 
		
        SystemErrorHandler(Err.Number, Err.Description, "cmdIsolatesSelective_Click", MODULE_NAME, False, False, False)
		
	End Sub
	
	''' <summary>
	''' Runs on any close of the form, whatever triggered it.
	''' </summary>
	Private Sub frmExpertRuleDefine_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		
		m_Cancel = True
		
	End Sub
	
	
	Private Sub frmExpertRuleDefine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo Sub_ErrorHandler

        ' Forces the form into its normal window state when it first appears.
        Me.WindowState = FormWindowState.Normal

        Exit Sub
Sub_ErrorHandler:
        SystemErrorHandler(Err.Number, Err.Description, "Form_Load", MODULE_NAME, False, False, False)
        Exit Sub
        Resume

    End Sub


    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Requires at least one organism, lab criterion or drug criterion; abridged drug criteria
        ' are not counted. When all are empty, focus moves to the organisms button and the form
        ' stays open.
        If (UBound(AnalysisOrganisms) = 0 AndAlso UBound(Criteria) = 0 AndAlso UBound(DrugCriteria) = 0) Then
            Me.cmdAnalysisOrganisms.Focus()
            MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveNotEnteredAnyOrganismOrIsolateCriteria, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim I As Integer

        With ExpertRuleUserDefinedTemp
            .RuleEnabled = (chkActiveRule.CheckState <> System.Windows.Forms.CheckState.Unchecked)
            .RuleNumber = .RuleNumber
            .RuleSource = "User-defined"


            .RuleDescriptionDisplay = txtDescription.Text.Trim()
            .RuleDescriptionEnglish = .RuleDescriptionDisplay

            ' Inverse of the mapping in LoadForm: index 0 gives High, and each later index gives a
            ' value one lower.
            .RulePriority = ExpertRule.RulePriorities.LookupByValue(ExpertRule.RulePriorities.High.Value - cmbExpertRulePriority.SelectedIndex)


            ' RuleSource was set just above, so this test passes whenever the laboratory has a
            ' code, and the display source becomes that code.
            If (.RuleSource.NullSafeUpperInvariant = "USER-DEFINED" AndAlso Not String.IsNullOrEmpty(Laboratory.LaboratoryCode)) Then
                .RuleSourceDisplay = Laboratory.LaboratoryCode
            Else
                .RuleSourceDisplay = .RuleSource
            End If

            ' A single organism is stored by its full name; otherwise the codes are joined, e.g.
            ' codes A, B and C become "A, B, C", and no organisms gives an empty string.
            If UBound(AnalysisOrganisms) = 1 Then
                .OrganismNames = AnalysisOrganisms(1).Name
            Else
                .OrganismNames = String.Empty
                For I = 1 To UBound(AnalysisOrganisms)
                    .OrganismNames = .OrganismNames & AnalysisOrganisms(I).Code
                    If I < UBound(AnalysisOrganisms) Then
                        .OrganismNames = .OrganismNames & ", "
                    End If
                Next I
            End If

            ' The working arrays go back into the rule only here, so closing through Cancel or the
            ' window close leaves the rule's organisms and criteria as they were.
            .Organisms = AnalysisOrganisms.ToArray
            .Criteria = Criteria.ToArray
            .DrugCriteriaSets(1).DrugCriteria = DrugCriteria.ToArray
            .DrugCriteriaSets(1).DrugCriteriaAbridged = DrugCriteriaAbridged.ToArray

            ' Copies the Analysis flags back, which the child dialogs may have changed, mirroring
            ' their load in LoadForm.
            .UseOrOperator = Analysis.OrCriteria
            .ExcludeQC = Analysis.ExcludeQC
            .ExcludeScreening = Analysis.ExcludeScreening

            Me.Close()
        End With

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Set before Close so the flag is raised whichever close path follows.
        m_Cancel = True

        Me.Close()
    End Sub
End Class
End Namespace
