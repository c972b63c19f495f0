' Collects a user choice of how data entry should continue, while showing expert-rule and alert
' information. LoadForm fills a list with each applicable rule above Low priority and its
' translated messages. It also sets eight alert checkboxes from flags and sizes the form to show
' or hide the alert frame. The radio buttons set initMode, the action button with index 1 replaces
' it with ClearAll before closing, and callers read the result through RetrieveFormOptions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Namespace CALNEVIO
Friend Class frmSaveIsolate
	Inherits System.Windows.Forms.Form

    Private Const MODULE_NAME As String = "frmSaveIsolate"

	Private initMode As DataEntryInitMode
	''' <summary>
	''' Re-entrancy guard for LoadForm: a nested call returns at once, and both exit paths clear it.
	''' </summary>
	Private dw As Boolean
	
	Public Sub LoadForm(ByRef TheApplicableExpertRules() As Integer, ByRef TheAbxChangedInterpretations() As String, ByRef TheAlertFlags() As Boolean)
		
		If dw Then Exit Sub
		dw = True
		
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim atLeastOneAlert As Boolean
		
		Me.Visible = False
		System.Windows.Forms.Application.DoEvents()
		
		
		' Starts at 1, so element 0 of the rules array is never read; each listed rule adds its
		' description, any messages, then a blank separator line.
		For i = 1 To UBound(TheApplicableExpertRules)
			With g_ExpertRulesAlertCombinedDataEntry(TheApplicableExpertRules(i))
				If .RulePriority.Value > ExpertRule.RulePriorities.Low.Value Then
					lstAlertRules.Items.Add((.RuleDescriptionDisplay))
					If Not String.IsNullOrEmpty(.MicrobiologistMessage) Then lstAlertRules.Items.Add(ivExpertRuleDictTranslate(.MicrobiologistMessage))
					If Not String.IsNullOrEmpty(.ClinicalReportMessage) Then lstAlertRules.Items.Add(ivExpertRuleDictTranslate(.ClinicalReportMessage))
					lstAlertRules.Items.Add(String.Empty)
				End If
			End With
		Next 
		
		atLeastOneAlert = False
		' Flags 1 to 8 map to controls 0 to 7.
		For i = 1 To 8
			If TheAlertFlags(i) Then
				chkAlert(i - 1).ForeColor = System.Drawing.Color.Red
				atLeastOneAlert = True
			Else
				chkAlert(i - 1).ForeColor = System.Drawing.Color.Black
			End If
			' CInt(True) is -1 in VB, so Abs gives 1 (Checked); False gives 0 (Unchecked).
			Me.chkAlert(i - 1).CheckState = Math.Abs(CInt(TheAlertFlags(i)))
			Me.lblAlert(i - 1).ForeColor = Me.chkAlert(i - 1).ForeColor
		Next 
		
		Me.fraAlerts.Visible = atLeastOneAlert
		
		If atLeastOneAlert Then
			Me.chkAlert(0).Parent.ForeColor = System.Drawing.Color.Red
			
			' The form reaches the bottom of the alerts frame plus two button heights; without
			' alerts it stops below the first save-isolate frame instead.
			Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.fraAlerts.Top)) + VB6.PixelsToTwipsY((Me.fraAlerts.Height)) + VB6.PixelsToTwipsY((Me.cmdAction(0).Height)) * 2)
		Else
			Me.chkAlert(0).Parent.ForeColor = System.Drawing.Color.Black
			
			Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.fraSaveIsolate(0).Top)) + VB6.PixelsToTwipsY((Me.fraSaveIsolate(0).Height)) + VB6.PixelsToTwipsY((Me.cmdAction(0).Height)) * 2)
		End If
		dw = False
		Exit Sub
		
ErrHandler: 
        errMsg(Err, "LoadForm", MODULE_NAME, False, False)
		dw = False
		Exit Sub
		Resume
		
	End Sub
	
	Public Function RetrieveFormOptions() As DataEntryInitMode
		
		RetrieveFormOptions = Me.initMode
		
	End Function
	
	Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        ' Any other button closes with the mode chosen by the radio buttons.
        If Index = 1 Then
            Me.initMode = DataEntryInitMode.ClearAll
        End If
        Me.Close()
    End Sub
	
	Private Sub frmSaveIsolate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' This raises CheckedChanged, which makes Editing the default initMode.
		Me.optSaveIsolate(0).Checked = True
	End Sub
	
	Private Sub optSaveIsolate_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSaveIsolate.CheckedChanged
		' The event also fires for the button being unchecked; only the newly checked one sets
		' initMode.
		If eventSender.Checked Then
			Dim Index As Integer = Me.optSaveIsolate.GetIndex(eventSender)
			Select Case Index
				Case 0
					Me.initMode = DataEntryInitMode.Editing
				Case 1
					Me.initMode = DataEntryInitMode.ContinueSpecimen
				Case 2
					Me.initMode = DataEntryInitMode.ContinuePatient
				Case Else
					Throw New ArgumentException(ivDictTranslate("Unknown initialization procedure requested for Data Entry."))
			End Select
		End If
	End Sub
End Class
End Namespace
