' Lists expert alert rules in a grid and lets the user filter them by category, inspect the
' selected rule and switch it on or off. It also adds, edits, deletes or copies user-defined rules
' and chooses which predefined rule sets are loaded. LoadForm must run before the form is shown:
' it snapshots the three global rule arrays and creates the grid's table columns, which
' UpdateExpertRuleList then fills from g_ExpertRulesAlertCombined. Combined numbers put
' user-defined rules first and predefined ones after, and the three m_CurrentExpertRuleNumber
' fields keep the selected rule's position in each array in step. Edits go straight into the
' global arrays; Cancel swaps the snapshots back in on Closing, while OK rebuilds the lists of
' disabled predefined rules.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Linq
Imports DataTable = System.Data.DataTable

Namespace CALNEVIO
''' <summary>
''' Rule arrays here are treated as one-based: every loop starts at 1 and UBound gives the count, so
''' slot 0 is never listed.
''' </summary>
Friend Class frmExpertRulesList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Passed to errMsg so error reports name this form.
	''' </summary>
	Const MODULE_NAME As String = "frmExpertRulesList"
	
	''' <summary>
	''' Selected rule's index in g_ExpertRulesUserDefined, or 0 when the selection is a predefined
	''' rule or nothing.
	''' </summary>
	Private m_CurrentExpertRuleNumberUserDefined As Integer
	''' <summary>
	''' Selected rule's index in g_ExpertRulesPreDefined, or 0 when the selection is user-defined or
	''' nothing.
	''' </summary>
	Private m_CurrentExpertRuleNumberPreDefined As Integer
	''' <summary>
	''' Rule number shown in the grid's first column and index into g_ExpertRulesAlertCombined; 0
	''' means no selection and makes chkActiveRule_CheckStateChanged do nothing.
	''' </summary>
	Private m_CurrentExpertRuleNumberCombined As Integer
	
	' Used to save original values and resets if the user clicks on Cancel button
	
	Private l_ExpertRulesUserDefinedOriginal() As ExpertRule
	Private l_ExpertRulesPreDefinedOriginal() As ExpertRule
	Private l_ExpertRulesAlertCombinedOriginal() As ExpertRule
	
	''' <summary>
	''' True only when button index 1 of cmdAction closed the form; read by ResetRulesOnCancel
	''' during Closing.
	''' </summary>
	Private m_Cancel As Boolean
	''' <summary>
	''' Backing table of the grid; its four columns are created in LoadForm and UpdateExpertRuleList
	''' writes them by position 0 to 3.
	''' </summary>
	Private ReadOnly AlertTable As DataTable = New DataTable
	''' <summary>
	''' Set by a grid cell click and cleared when the filter changes, so selection events raised
	''' while the grid is rebuilt do not refresh the detail panes before the user clicks.
	''' </summary>
	Private m_userCliked As Boolean = False
	
	Public Sub LoadForm()
        Try
            ' ToArray gives new arrays, so a later ReDim of the globals in this form does not
            ' resize these snapshots.
            l_ExpertRulesUserDefinedOriginal = g_ExpertRulesUserDefined.ToArray()
            l_ExpertRulesPreDefinedOriginal = g_ExpertRulesPreDefined.ToArray()
            l_ExpertRulesAlertCombinedOriginal = g_ExpertRulesAlertCombined.ToArray()

            ' Layout is derived from the form size: the rule frame takes the full width less 30
            ' and half the height plus 75, and the buttons share one row near the bottom starting
            ' just left of three quarters of the width.
            Me.Size = DefaultFormSize
            Frame1.Width = Me.Width - 30
            Frame1.Height = (Me.Height / 2) + 75

            cmdPrint.Top = Me.Bottom - (25 + 90)

            cmdAction(0).Top = cmdPrint.Top
            cmdAction(1).Top = cmdPrint.Top

            cmdPrint.Left = (Me.Width * 0.75) - 85
            cmdAction(0).Left = cmdPrint.Right + 10
            cmdAction(1).Left = cmdAction(0).Right + 10

            ' The description frame sits 10 above the button row and matches the rule frame's
            ' width.
            fraExpertRuleDescription.Top = cmdPrint.Top - (fraExpertRuleDescription.Height + 10)
            fraExpertRuleDescription.Width = Frame1.Width

            Frame4.Width = fraExpertRuleDescription.Width * 0.4
            Frame3.Width = Frame4.Width

            ' The right-hand frame starts 2% past the middle of the description frame; both side
            ' frames end up at 47% of its width, since the earlier 40% values are overwritten.
            Frame4.Left = fraExpertRuleDescription.Left + (fraExpertRuleDescription.Width / 2) + (fraExpertRuleDescription.Width * 0.02)
            Frame3.Width = fraExpertRuleDescription.Width * 0.47
            Frame4.Width = Frame3.Width

            ' Keeps the predefined-rules button 25 inside the right edge of the rule frame.
            cmdPredinedRules.Left = Frame1.Right - (cmdPredinedRules.Width + 25)
            lblExpertRuleDescription.Width = Frame3.Width * 0.75
            lstIsolatesCriteria.Width = Frame3.Width * 0.75
            lstOrganisms.Width = Frame3.Width * 0.75

            txtExpertRulePriority.Width = Frame4.Width
            txtExpertRulePriority.Left = Frame4.Left
            lstAlerts.Width = Frame4.Width * 0.75
            lstMessages.Width = lstAlerts.Width

            ' Column order matters: index 0 is matched against rule numbers when a selection is
            ' restored and read back as the selected rule in UpdateExpertRuleDetails.
            AlertTable.Columns.Add("Alert number", GetType(Integer))
            AlertTable.Columns.Add(New DataColumn("User defined", GetType(Boolean)) With {.ReadOnly = True})
            AlertTable.Columns.Add("Organism", GetType(String))
            AlertTable.Columns.Add("Alert", GetType(String))
        Catch ex As Exception
            ' Layout or column failures are reported through errMsg and not rethrown to the
            ' caller.
            errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        End Try
	End Sub

    ''' <summary>
    ''' Refills the grid from g_ExpertRulesAlertCombined, keeping only rules that match TheFilter,
    ''' then reselects the row whose rule number equals TheCurrentRuleNumber. It also keeps the
    ''' hidden lstExpertRules list in step by adding a heading item each time the rule source
    ''' changes between consecutive listed rules.
    ''' </summary>
    Private Sub UpdateExpertRuleList(ByRef TheCurrentRuleNumber As Integer, ByRef TheFilter As String)
        Dim ExpertRuleSource As Object = String.Empty
        Dim previuos As String = String.Empty
        Dim showUserDefinedRules As Boolean
        Dim maxRuleNumber As Integer
        Dim RuleNumber As Integer
        Dim Filter As String
        Dim row As DataRow
        Dim RuleEnabled As Boolean

        lstExpertRules.Items.Clear()
        ' lstExpertRules stays hidden; the grid placed over it shows the rules.
        lstExpertRules.Visible = False
        AlertTable.Rows.Clear()

        ' Source headings are written only when user-defined rules exist alongside exactly one
        ' predefined set, or when more than one predefined set is loaded.
        showUserDefinedRules = (UBound(g_ExpertRulesUserDefined) > 0 And UBound(Laboratory.PredefinedExpertRuleSets) = 1) Or (UBound(Laboratory.PredefinedExpertRuleSets) > 1)
        maxRuleNumber = UBound(g_ExpertRulesAlertCombined)

        For RuleNumber = 1 To maxRuleNumber
            RuleEnabled = False
            With g_ExpertRulesAlertCombined(RuleNumber)
                ' The filter is compared upper-cased; an empty or unknown filter falls to Case
                ' Else and lists every rule.
                Filter = TheFilter.ToUpper
                Select Case Filter
                    Case "HIGH_PRIORITY"
                        RuleEnabled = .RulePriority.Value = ExpertRule.RulePriorities.High.Value
                    Case "MEDIUM_PRIORITY"
                        RuleEnabled = .RulePriority.Value = ExpertRule.RulePriorities.Medium.Value
                    Case "LOW_PRIORITY"
                        RuleEnabled = .RulePriority.Value = ExpertRule.RulePriorities.Low.Value
                    Case "IMPORTANT_SPECIES"
                        RuleEnabled = .ImportantSpecies
                    Case "IMPORTANT_RESISTANCE"
                        RuleEnabled = .ImportantAbxResistance
                    Case "QUALITY_CONTROL"
                        RuleEnabled = .QualityControlAlert
                    Case "SAVE_ISOLATE"
                        RuleEnabled = .SaveIsolate
                    Case "SEND_REFERENCE_LAB"
                        RuleEnabled = .SendToReferenceLaboratory
                    Case "INFECTION_CONTROL"
                        RuleEnabled = .InfectionControlAlert
                    Case "THERAPY_COMMENT"
                        RuleEnabled = .TherapyComment
                    Case "USER_DEFINED"
                        ' Source text is compared upper-cased against "USER-DEFINED", the same
                        ' test used for column 1 and in cmdAction_Click.
                        RuleEnabled = .RuleSource.ToUpper = "USER-DEFINED"
                    Case Else
                        RuleEnabled = True
                End Select

                If RuleEnabled Then
                    row = AlertTable.NewRow()
                    ExpertRuleSource = .RuleSource
                    ' Headings appear only at a change of source, so rules from one source must be
                    ' adjacent in the combined array to get a single heading each.
                    If showUserDefinedRules AndAlso ExpertRuleSource <> previuos Then
                        lstExpertRules.Items.Add("  -- " & ivDictTranslate("Alerts") & ": " & ivDictTranslate(.RuleSource) & " --")
                        ' Item data 0 marks heading rows, which carry no rule number.
                        Compatibility.VB6.SetItemData(lstExpertRules, lstExpertRules.Items.Count - 1, 0)
                        previuos = ExpertRuleSource
                    End If

                    ' Stores the combined index, not the row's position in the filtered table, so
                    ' the number stays valid whatever filter is applied.
                    row(0) = RuleNumber
                    row(1) = .RuleSource.ToUpper = "USER-DEFINED"
                    ' Pads with 40 spaces and cuts to 40 characters, so "E. coli" becomes those 7
                    ' characters followed by 33 spaces.
                    row(2) = VB.Left(ivOrganismDictTranslate(.OrganismNames) & Space(40), 40)
                    row(3) = ivDictTranslate(.RuleDescriptionDisplay)

                    AlertTable.Rows.Add(row)
                End If
            End With
        Next

        With AlertDataGrid
            .DataSource = AlertTable
            .Left = lstExpertRules.Left
            .Top = lstExpertRules.Top
            ' Column widths split the grid 5%, 5%, 25% and 65%; a 1000-wide grid gives 50, 50, 250
            ' and 650.
            .Width = Frame1.Width - 20
            .Height = Frame1.Height - 70
            .Columns(0).Width = .Width * 0.05
            .Columns(1).Width = .Width * 0.05
            .Columns(2).Width = .Width * 0.25
            .Columns(3).Width = .Width * 0.65
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            ' CellSelect is set on every refresh; UpdateExpertRuleDetails switches to
            ' FullRowSelect when it runs.
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
            .Visible = True

            If .Rows.Count > 0 Then
                Select Case TheCurrentRuleNumber
                    ' A number outside 1 to UBound(g_ExpertRulesAlertCombined), including the 0
                    ' passed after a filter change, clears the selection; an in-range rule that
                    ' was filtered out matches no row.
                    Case Is < 1, Is > UBound(g_ExpertRulesAlertCombined)
                        .ClearSelection()
                    Case Else
                        For i As Integer = 0 To .Rows.Count - 1
                            ' Compares the cell's boxed value with the integer through late
                            ' binding, which Option Strict Off allows.
                            If .Rows(i).Cells(0).Value = TheCurrentRuleNumber Then
                                .Rows(i).Selected = True
                                Exit For
                            End If
                        Next i
                End Select
            End If
        End With

    End Sub

    ''' <summary>
    ''' Keeps the rule's enabled flag identical in the combined array and in whichever source array
    ''' the selection maps to.
    ''' </summary>
    Private Sub chkActiveRule_CheckStateChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles chkActiveRule.CheckStateChanged
		Dim Enabled As Boolean

		' cmbExpertRuleGroups_SelectedIndexChanged relies on this exit by clearing the indices
		' before it unchecks the box, so no rule gets disabled.
		If m_CurrentExpertRuleNumberCombined = 0 Then Exit Sub
		Enabled = (chkActiveRule.CheckState = System.Windows.Forms.CheckState.Checked)
		g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined).RuleEnabled = Enabled
		' When a rule is selected, UpdateExpertRuleDetails leaves exactly one of the two source
		' indices nonzero.
		If m_CurrentExpertRuleNumberUserDefined > 0 Then
			g_ExpertRulesUserDefined(m_CurrentExpertRuleNumberUserDefined).RuleEnabled = Enabled
		Else
			g_ExpertRulesPreDefined(m_CurrentExpertRuleNumberPreDefined).RuleEnabled = Enabled
		End If
	End Sub

    ''' <summary>
    ''' Turns the chosen category into the keyword UpdateExpertRuleList filters on; the case numbers
    ''' must follow the item order added in frmExpertRulesList_Load, and index 0 or no selection
    ''' gives an empty filter, listing all rules.
    ''' </summary>
    Private Sub cmbExpertRuleGroups_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmbExpertRuleGroups.SelectedIndexChanged
		Dim Filter As String = String.Empty

        With cmbExpertRuleGroups
            Select Case .SelectedIndex
                Case 0
                    Filter = String.Empty
                Case 1
                    Filter = "HIGH_PRIORITY"
                Case 2
                    Filter = "MEDIUM_PRIORITY"
                Case 3
                    Filter = "LOW_PRIORITY"
                Case 4
                    Filter = "IMPORTANT_SPECIES"
                Case 5
                    Filter = "IMPORTANT_RESISTANCE"
                Case 6
                    Filter = "QUALITY_CONTROL"
                Case 7
                    Filter = "SAVE_ISOLATE"
                Case 8
                    Filter = "SEND_REFERENCE_LAB"
                Case 9
                    Filter = "INFECTION_CONTROL"
                Case 10
                    Filter = "THERAPY_COMMENT"
                Case 11
                    Filter = "USER_DEFINED"
            End Select
        End With

        ' Every detail pane is blanked because the redrawn list starts with no selection.
        txtExpertRulePriority.Text = String.Empty
        lblExpertRuleDescription.Text = String.Empty
        lstOrganisms.Items.Clear()
        lstIsolatesCriteria.Items.Clear()
        lstAlerts.Items.Clear()
        lstMessages.Items.Clear()
        ' Indices are zeroed before Checked is set so chkActiveRule_CheckStateChanged exits early
        ' instead of disabling the previously selected rule.
        m_CurrentExpertRuleNumberCombined = 0
        m_CurrentExpertRuleNumberUserDefined = 0
        m_CurrentExpertRuleNumberPreDefined = 0
        chkActiveRule.Checked = False

        ' Cleared before the rebuild so selection events raised by rebinding do not reload
        ' details.
        m_userCliked = False
        UpdateExpertRuleList(0, Filter)

        ' Edit and delete need a selected user-defined rule, and none is selected after the
        ' refresh.
        cmdExpertRules(1).Enabled = False
        cmdExpertRules(2).Enabled = False
    End Sub

    ''' <summary>
    ''' Both buttons close the form; Closing then decides from m_Cancel whether to restore the
    ''' snapshots.
    ''' </summary>
    Private Sub cmdAction_Click(eventSender As System.Object, _
                           eventArgs As System.EventArgs) Handles cmdAction.Click
        Dim Index As Integer = cmdAction.GetIndex(eventSender)
        Dim i, MaxRuleNumber As Integer

		' Only button 1 counts as cancel; closing the window any other way leaves m_Cancel False,
		' so the snapshots are not restored.
		m_Cancel = (Index = 1)
		If Not m_Cancel Then
			' Update global expert rule settings with disabled pre-defined rules
			ReDim g_DisabledPredefinedExpertRulesSource(0)
			ReDim g_DisabledPredefinedExpertRulesDescriptionShort(0)
			
			MaxRuleNumber = UBound(g_ExpertRulesAlertCombined)
			For i = 1 To MaxRuleNumber
				With g_ExpertRulesAlertCombined(i)
					' User-defined rules are skipped; only predefined rules that are switched off
					' are recorded, by source and short description.
					If .RuleSource.ToUpper <> "USER-DEFINED" AndAlso Not .RuleEnabled Then
						' Both arrays grow together so entry k in one matches entry k in the
						' other; two disabled predefined rules leave both with UBound 2.
						ReDim Preserve g_DisabledPredefinedExpertRulesSource(UBound(g_DisabledPredefinedExpertRulesSource) + 1)
						ReDim Preserve g_DisabledPredefinedExpertRulesDescriptionShort(UBound(g_DisabledPredefinedExpertRulesDescriptionShort) + 1)
						g_DisabledPredefinedExpertRulesSource(UBound(g_DisabledPredefinedExpertRulesSource)) = .RuleSource
                        g_DisabledPredefinedExpertRulesDescriptionShort(UBound(g_DisabledPredefinedExpertRulesDescriptionShort)) = .RuleDescriptionShort
					End If
				End With
			Next 
		End If
		
		Me.Close()
	End Sub

    ''' <summary>
    ''' Index 0 adds and 1 edits a user-defined rule through frmExpertRuleDefine, 2 deletes the
    ''' selected user-defined rule and 3 turns the selected rule of any source into a new
    ''' user-defined rule. On success ResetExpertRulesCombined is called and the unfiltered list is
    ''' redrawn with l_RuleNumber selected, which works because user-defined rules hold the lowest
    ''' combined numbers.
    ''' </summary>
    Private Sub cmdExpertRules_Click(eventSender As System.Object, _
                                eventArgs As System.EventArgs) Handles cmdExpertRules.Click
        Dim Index As Integer = cmdExpertRules.GetIndex(eventSender)
        Dim i As Integer
        Dim l_Cancel As Boolean
        Dim l_RuleExists As Boolean
        Dim l_RuleNumber As Integer
        Dim l_CurrentExpertRuleNumber As Integer
        Dim TheFilter As String

		' **** NOTE: Only UserDefined rules can be modified or deleted
        On Error GoTo cmdExpertRules_Click_Error

		Select Case Index
			Case 0, 1
				' **** ADD OR EDIT USER DEFINED RULE
				' USE g_ExpertRuleUserDefinedTemp as temporary record for user defined rule
				If Index = 0 Then
					l_RuleExists = False
					l_CurrentExpertRuleNumber = 0
				Else
					l_RuleExists = True
					l_CurrentExpertRuleNumber = m_CurrentExpertRuleNumberUserDefined
				End If

				' The dialog works on g_ExpertRuleUserDefinedTemp; for a new rule the unused slot
				' 0 is the starting record.
				g_ExpertRuleUserDefinedTemp = g_ExpertRulesUserDefined(l_CurrentExpertRuleNumber)
                Using child As New frmExpertRuleDefine
                    ' l_Cancel is handed to the dialog and read after it closes to decide whether
                    ' the edit is kept.
                    child.LoadForm(l_RuleExists, l_Cancel)
                    FormHelper.ShowModalChild(Me, child)
                End Using

				' If not cancelled, then update global expert rule settings for user defined rules
				If Not l_Cancel Then
					If Index = 0 Then
						' A new rule is appended, so its index and its RuleNumber are both the new
						' UBound; an edited rule overwrites its own slot.
						ReDim Preserve g_ExpertRulesUserDefined(UBound(g_ExpertRulesUserDefined) + 1)
						l_CurrentExpertRuleNumber = UBound(g_ExpertRulesUserDefined)
						g_ExpertRuleUserDefinedTemp.RuleNumber = UBound(g_ExpertRulesUserDefined)
					End If
					
					g_ExpertRulesUserDefined(l_CurrentExpertRuleNumber) = g_ExpertRuleUserDefinedTemp
                    l_RuleNumber = l_CurrentExpertRuleNumber
				End If
				
			Case 2
				' **** EXPERT RULE DELETE
                Select Case MsgBox(ivDictTranslate("Do you want to to delete this rule?"), MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        l_CurrentExpertRuleNumber = m_CurrentExpertRuleNumberUserDefined
                        ' Shifts each later rule down one slot and lowers its RuleNumber so it
                        ' keeps matching the index; with four rules, deleting 2 moves 3 and 4 into
                        ' slots 2 and 3.
                        For i = l_CurrentExpertRuleNumber To UBound(g_ExpertRulesUserDefined) - 1
                            With g_ExpertRulesUserDefined(i)
                                g_ExpertRulesUserDefined(i) = g_ExpertRulesUserDefined(i + 1)
                                g_ExpertRulesUserDefined(i).RuleNumber = g_ExpertRulesUserDefined(i).RuleNumber - 1
                            End With
                        Next

                        ' Drops the last slot, which now duplicates the one before it.
                        ReDim Preserve g_ExpertRulesUserDefined(UBound(g_ExpertRulesUserDefined) - 1)

                        ' Picks the rule to select next: none when no user rule is left, the new
                        ' last rule when the last one was deleted, otherwise the rule that moved
                        ' into the deleted slot.
                        If UBound(g_ExpertRulesUserDefined) = 0 Then
                            l_RuleNumber = 0
                        Else
                            If l_CurrentExpertRuleNumber > UBound(g_ExpertRulesUserDefined) Then
                                l_RuleNumber = UBound(g_ExpertRulesUserDefined)
                            Else
                                l_RuleNumber = l_CurrentExpertRuleNumber
                            End If
                        End If
                    Case MsgBoxResult.No
                        l_Cancel = True
                End Select

            Case 3
                l_CurrentExpertRuleNumber = m_CurrentExpertRuleNumberCombined
                Select Case MsgBox(ivDictTranslate("Do you want to copy this rule?"), MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        ReDim Preserve g_ExpertRulesUserDefined(UBound(g_ExpertRulesUserDefined) + 1)
                        ' The selected combined entry goes into the new last slot, then gets that
                        ' slot's number and the user-defined source, with the laboratory code as
                        ' its displayed source.
                        g_ExpertRulesUserDefined(UBound(g_ExpertRulesUserDefined)) = g_ExpertRulesAlertCombined(l_CurrentExpertRuleNumber)
                        l_RuleNumber = UBound(g_ExpertRulesUserDefined)
                        g_ExpertRulesUserDefined(l_RuleNumber).RuleNumber = l_RuleNumber
                        g_ExpertRulesUserDefined(l_RuleNumber).RuleSource = "User-defined"
                        g_ExpertRulesUserDefined(l_RuleNumber).RuleSourceDisplay = Laboratory.LaboratoryCode
                    Case MsgBoxResult.No
                        l_Cancel = True
                End Select
        End Select

        ' Declining a confirmation or cancelling the dialog leaves the list as it is.
        If Not l_Cancel Then
            ' Called before the redraw, which reads g_ExpertRulesAlertCombined; the empty filter
            ' lists all rules whatever the combo box shows.
            ResetExpertRulesCombined()
            TheFilter = ""
            UpdateExpertRuleList(l_RuleNumber, TheFilter)
        End If

        Exit Sub

cmdExpertRules_Click_Error:
        ' Reports the button index with the error; nothing after the failing step runs.
        errMsg(Err, "cmdExpertRules(" & Trim(Index) & ")", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Lets the user pick predefined rule sets in frmBrowseAlertRules; on acceptance the sets are
    ''' stored on Laboratory, the predefined rules are read again and the whole list is redrawn with
    ''' nothing selected.
    ''' </summary>
    Private Sub cmdPredinedRules_Click(eventSender As System.Object, _
                                       eventArgs As System.EventArgs) Handles cmdPredinedRules.Click
        ' The static flag keeps a second click from opening another dialog while the first is
        ' still running.
        Static inProgress As Boolean

        If inProgress Then
            Return
        End If
        inProgress = True

        Dim l_Cancel As Boolean

        Using frmAlert As New frmBrowseAlertRules
            frmAlert.LoadForm(l_Cancel)
            If Not l_Cancel Then
                ' ToArray stores a new array, so Laboratory does not hold the dialog's own list
                ' after disposal.
                Laboratory.PredefinedExpertRuleSets = frmAlert.m_ExpertRuleSetsSelected.ToArray()
            End If
        End Using

        If Not l_Cancel Then
            Me.Refresh()
            ReadPredefinedExpertRules()

            Dim TheFilter As String = ""
            UpdateExpertRuleList(0, TheFilter)
        End If

        inProgress = False
    End Sub

    ''' <summary>
    ''' Exits when there are no laboratory data fields, otherwise sets g_PrinterAnalysisFont to an
    ''' 8-point line-printer font in the current language's character set.
    ''' </summary>
    Private Sub cmdPrint_Click(eventSender As System.Object, _
                               eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim FontInfo As New FontInfo

        On Error GoTo cmdPrintFields_Error

        ' UBound 0 means only the unused slot exists, so there are no fields.
        If UBound(g_LabDataFields) = 0 Then Exit Sub

        DefineFont(FontInfo, "LINEPRINTER", 8, g_LanguageCharacterSet, False, False, False)
        SetPrinterFont(g_PrinterAnalysisFont, FontInfo)

cmdPrintFields_Exit:
        Exit Sub
cmdPrintFields_Error:
        ' Errors are reported, then execution resumes at the exit label.
        errMsg(Err, "cmdPrintFields", MODULE_NAME, False, False)
        Resume cmdPrintFields_Exit
    End Sub

    ''' <summary>
    ''' Fills the category combo box in the order the filter mapping expects, then shows the first
    ''' rule's details.
    ''' </summary>
    Private Sub frmExpertRulesList_Load(eventSender As System.Object, _
                                   eventArgs As System.EventArgs) Handles MyBase.Load
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal

        txtExpertRulePriority.Text = String.Empty
        lblExpertRuleDescription.Text = String.Empty

        With cmbExpertRuleGroups
            .Items.Add(ivDictTranslate("All rules"))
            .Items.Add(ivDictTranslate("High priority"))
            .Items.Add(ivDictTranslate("Medium priority"))
            .Items.Add(ivDictTranslate("Low priority"))
            .Items.Add(ivDictTranslate("Important species"))
            .Items.Add(ivDictTranslate("Important antibiotic resistance"))
            .Items.Add(ivDictTranslate("Quality control"))
            .Items.Add(ivDictTranslate("Save the isolate"))
            .Items.Add(ivDictTranslate("Send the isolate to a reference laboratory"))
            .Items.Add(ivDictTranslate("Infection control"))
            .Items.Add(ivDictTranslate("Therapy comment"))
            .Items.Add(ivDictTranslate("User defined"))
            ' Setting the index raises SelectedIndexChanged, which fills the grid with all rules
            ' before the next lines run.
            .SelectedIndex = 0
        End With

        If AlertDataGrid.Rows.Count > 0 Then
            ' UpdateExpertRuleDetails fills the panes for this row; edit and delete are then
            ' disabled again whatever its source, until the user clicks a row.
            AlertDataGrid.Rows(0).Selected = True
        End If

        UpdateExpertRuleDetails()
        cmdExpertRules(1).Enabled = False
        cmdExpertRules(2).Enabled = False
    End Sub

    ''' <summary>
    ''' After Cancel, the three globals are replaced by new arrays built from the LoadForm
    ''' snapshots, so rules added, deleted or copied here are dropped.
    ''' </summary>
    Private Sub ResetRulesOnCancel(ByVal s As System.Object, ByVal e As System.EventArgs) Handles Me.Closing
        If (m_Cancel) Then
            g_ExpertRulesUserDefined = l_ExpertRulesUserDefinedOriginal.ToArray()
            g_ExpertRulesPreDefined = l_ExpertRulesPreDefinedOriginal.ToArray()
            g_ExpertRulesAlertCombined = l_ExpertRulesAlertCombinedOriginal.ToArray()
		End If
	End Sub
	
    Private Sub frmExpertRulesList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        UnloadConfigurationForm()
    End Sub

    Private Sub lstExpertRules_SelectedIndexChanged(eventSender As System.Object, _
                                                    eventArgs As System.EventArgs) Handles lstExpertRules.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A click marks that the user has interacted, then shows that row's details.
    ''' </summary>
    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles AlertDataGrid.CellClick
        If AlertDataGrid.Rows.Count > 0 Then
            m_userCliked = True
            UpdateExpertRuleDetails()
        End If
    End Sub

    ''' <summary>
    ''' Before the first click, selection changes are ignored; afterwards, keyboard moves refresh
    ''' the details too.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles AlertDataGrid.SelectionChanged
        If m_userCliked = True Then
            UpdateExpertRuleDetails()
        End If
    End Sub

    ''' <summary>
    ''' Reads the selected row's rule number, maps it into the user-defined or predefined array, and
    ''' fills the description, priority, active flag, organism, criteria, message and alert panes
    ''' from g_ExpertRulesAlertCombined.
    ''' </summary>
    Private Sub UpdateExpertRuleDetails()
		Dim UserDefined As Boolean
		Dim i As Integer
		Dim FormattedText As String
		
		' Whole-row selection makes SelectedRows hold the current row; UpdateExpertRuleList resets
		' the mode on every redraw.
		AlertDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        If AlertDataGrid.Rows.Count > 0 Then
            AlertDataGrid.Rows(AlertDataGrid.CurrentRow.Index).Selected = True
        End If

        ' An empty first cell is treated as no selection.
        If (AlertDataGrid.SelectedRows.Count > 0) AndAlso AlertDataGrid.SelectedRows.Item(0).Cells(0).Value.ToString <> String.Empty Then
            m_CurrentExpertRuleNumberCombined = Convert.ToInt32(AlertDataGrid.SelectedRows.Item(0).Cells(0).Value)
        Else
            m_CurrentExpertRuleNumberCombined = 0
        End If
		
		If m_CurrentExpertRuleNumberCombined = 0 Then
			' No rule is selected
			m_CurrentExpertRuleNumberUserDefined = 0
			m_CurrentExpertRuleNumberPreDefined = 0
			
			lstOrganisms.Items.Clear()
			lstIsolatesCriteria.Items.Clear()
            lstAlerts.Items.Clear()
            lstMessages.Items.Clear()
		Else
			' User-defined rules occupy combined numbers 1 to UBound(g_ExpertRulesUserDefined);
			' with 3 user rules, combined 5 maps to predefined 2.
			If m_CurrentExpertRuleNumberCombined <= UBound(g_ExpertRulesUserDefined) Then
				m_CurrentExpertRuleNumberUserDefined = m_CurrentExpertRuleNumberCombined
				m_CurrentExpertRuleNumberPreDefined = 0
				UserDefined = True
			Else
				m_CurrentExpertRuleNumberUserDefined = 0
				m_CurrentExpertRuleNumberPreDefined = m_CurrentExpertRuleNumberCombined - UBound(g_ExpertRulesUserDefined)
				UserDefined = False
			End If
			
			With g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined)
				' Expert rule details
	            fraExpertRuleDescription.Text = ivOrganismDictTranslate(.OrganismNames)
	            lblExpertRuleDescription.Text = ivFieldDictTranslate(.RuleDescriptionDisplay)
				txtExpertRulePriority.Text = ivDictTranslate(.RulePriority.DisplayText)
				' A True Boolean converts to -1 in Visual Basic, so Abs gives 1 (Checked) and
				' False gives 0 (Unchecked); the CheckStateChanged handler then writes the same
				' value back.
				chkActiveRule.CheckState = System.Math.Abs(.RuleEnabled)
				
				' Selected organisms
				lstOrganisms.Items.Clear()
				With g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined)
	                For i = 1 To UBound(.Organisms)
	                    lstOrganisms.Items.Add(.Organisms(i).Code & vbTab & ivOrganismDictTranslate(.Organisms(i).name))
					Next 
				End With
				
				' Isolate criteria
				lstIsolatesCriteria.Items.Clear()
				With g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined)
					' Add isolates criteria
					For i = 1 To UBound(.Criteria)
						With .Criteria(i)
							' Each criterion reads "field description:   value", with the
							' translated exclude word appended when it excludes isolates.
							FormattedText = ivDictTranslate(g_LabDataFields(.VariableFieldNumber).Description) & ":   " 
							FormattedText = FormattedText & .DisplayText
							If .ExcludeIsolate Then
								FormattedText = FormattedText & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
							End If
							lstIsolatesCriteria.Items.Add(FormattedText)
						End With
					Next 
					' Add drug criteria
	                For i = 1 To UBound(.DrugCriteriaSets)
	                    For j As Integer = 1 To UBound(.DrugCriteriaSets(i).DrugCriteria)
	                        With .DrugCriteriaSets(i).DrugCriteria(j)
	                            ' A number of -1 is shown as ALL and is not used to index
	                            ' g_LabDrugs.
	                            If .AntibioticNumber = -1 Then
	                                FormattedText = "ALL:  "
	                            Else
	                                FormattedText = g_LabDrugs(.AntibioticNumber).DrugCodeCompleteDisplay & ":   "
	                            End If
	                            FormattedText = FormattedText & .DisplayText
	                            If .ExcludeIsolate Then
	                                FormattedText = FormattedText & "  (" & ivDictTranslate(g_IncludeExclude(1)) & ")"
	                            End If
	                            lstIsolatesCriteria.Items.Add(FormattedText)
	                        End With
	                    Next
	                    ' Sets are joined by an AND line between them and not after the last, so
	                    ' three sets produce two AND lines.
	                    If i < UBound(.DrugCriteriaSets) Then
	                        lstIsolatesCriteria.Items.Add("  AND")
	                    End If
	                Next
				End With
				
				' Messages
				With g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined)
	                lstMessages.Items.Clear()
					' Empty messages are left out, so the list holds zero to two lines.
					If .MicrobiologistMessage <> String.Empty Then
	                    lstMessages.Items.Add(ivExpertRuleDictTranslate(.MicrobiologistMessage))
					End If
					If .ClinicalReportMessage <> String.Empty Then
	                    lstMessages.Items.Add(ivExpertRuleDictTranslate(.ClinicalReportMessage))
					End If
				End With
				
				With g_ExpertRulesAlertCombined(m_CurrentExpertRuleNumberCombined)
	                lstAlerts.Items.Clear()
					If .QualityControlAlert Then
	                    ' The problem text comes from g_QualityControlAlerts, indexed by the
	                    ' rule's QualityControlProblem.
	                    lstAlerts.Items.Add(ivDictTranslate("Quality control alert") & " - " & ivDictTranslate(g_QualityControlAlerts(.QualityControlProblem)))
					End If
					If .ImportantSpecies Then
	                    lstAlerts.Items.Add(ivDictTranslate("Important species"))
					End If
					If .ImportantAbxResistance Then
	                    lstAlerts.Items.Add(ivDictTranslate("Important resistance"))
					End If
					If .SaveIsolate Then
	                    lstAlerts.Items.Add(ivDictTranslate("Save the isolate"))
					End If
					If .SendToReferenceLaboratory Then
	                    lstAlerts.Items.Add(ivDictTranslate("Send to a reference laboratory"))
					End If
					If .InfectionControlAlert Then
	                    lstAlerts.Items.Add(ivDictTranslate("Infection control alert"))
					End If
					If .TherapyComment Then
	                    lstAlerts.Items.Add(ivDictTranslate("Therapy comment"))
					End If
					If .OtherAlert Then
	                    lstAlerts.Items.Add(ivDictTranslate("Other alert"))
					End If
				End With
			End With
		End If
		
        ' Update command buttons
        cmdExpertRules(1).Enabled = UserDefined
        ' UserDefined stays False when nothing is selected, so edit and delete are enabled only
        ' for a selected user-defined rule.
        cmdExpertRules(2).Enabled = UserDefined
	End Sub
End Class
End Namespace
