' Drives an analysis-selection form: a choice of analysis type sets up a matching set of
' output-format radio buttons, and a choice of format then enables or disables the table, graph
' and cluster-alert controls for that analysis. The analysis handler stores its index in
' m_AnalysisButton before it forces a format button to re-check, so the format handler always
' reads the new analysis. The format handler stores m_FormatButton and then calls
' SetSummaryVariables. FillSummaryVariableComboBox reads both fields, plus m_LabHasDateFields'
' sibling date-field list, to decide which entries each summary-variable combo box offers.
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Partial Friend NotInheritable Class frmAnalysisSelect
	Inherits System.Windows.Forms.Form

    ' m_AnalysisButton, m_FormatButton, m_LabHasDateFields: declared in frmAnalysisSelect.vb


#Region "Radio Buttons"

    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and for the one being set, so work
    ''' happens only for the newly checked one. The result depends on m_AnalysisButton, which
    ''' optAnalysisOptions must already have set.
    ''' </summary>
    Private Sub optAnalysisFormat_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAnalysisFormat.CheckedChanged
        Dim eventSenderButton As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
        If eventSenderButton.Checked Then
            Dim Index As Integer = optAnalysisFormat.GetIndex(eventSenderButton)

            m_FormatButton = Index

            ' Both cluster-alert type buttons start disabled so that only the branch for the
            ' current analysis can turn one back on; for analyses 1, 5 and 6 they stay off.
            cmdClusterAlertType(0).Enabled = False
            cmdClusterAlertType(1).Enabled = False

            Select Case m_AnalysisButton
                Case 0 'listing and summary
                    chkTablesGraphs(0).Enabled = True
                    chkTablesGraphs(1).Enabled = True
                    ' Follows the include-alerts checkbox, whatever format is chosen.
                    cmdIsolateAlerts.Enabled = chkLineListingIncludeIsolateAlerts.CheckState = System.Windows.Forms.CheckState.Checked
                    ' Format 5 disables the include-alerts option and its label; formats 4 and 6
                    ' enable them.
                    chkLineListingIncludeIsolateAlerts.Enabled = Index <> 5
                    lblListing.Enabled = Index <> 5

                    If g_SaTScan Then
                        chkClusterAlertOptions(0).Enabled = Index <> 4 And m_LabHasDateFields
                        cmdClusterAlertType(0).Enabled = (chkClusterAlertOptions(0).CheckState = CheckState.Checked) And m_LabHasDateFields AndAlso chkClusterAlertOptions(0).Enabled
                        lblSummary(0).Enabled = Index <> 4 And m_LabHasDateFields
                        ' The method label's text comes from the algorithm-name table at the
                        ' current AnalysisMethod. It is shown only when the option applies (format
                        ' other than 4, date fields present) and is ticked.
                        lblClusterAlertMethod(0).Text = s_clusterDetectionAlgorithms(s_analysisClusterDetectionOptions.AnalysisMethod)
                        lblClusterAlertMethod(0).Visible = Index <> 4 And m_LabHasDateFields AndAlso chkClusterAlertOptions(0).CheckState = CheckState.Checked
                    End If

                    Select Case Index
                        Case 4 'summary only
                            chkTablesGraphs(0).Enabled = False
                            chkTablesGraphs(1).Enabled = False
                        Case 5 'listing only
                            chkTablesGraphs(0).Enabled = True
                            chkTablesGraphs(1).Enabled = True
                        Case 6 'both
                            chkTablesGraphs(0).Enabled = True
                            chkTablesGraphs(1).Enabled = True
                    End Select

                ' Format 7 turns on checkboxes 2 and 3 and turns off 4 and 5; format 8 does the
                ' reverse. Any other index leaves them as they were.
                Case 1 'antibiotic profile
                    Select Case Index
                        Case 7 'isolate data
                            chkTablesGraphs(2).Enabled = True
                            chkTablesGraphs(3).Enabled = True
                            chkTablesGraphs(4).Enabled = False
                            chkTablesGraphs(5).Enabled = False
                        Case 8 'summary
                            chkTablesGraphs(2).Enabled = False
                            chkTablesGraphs(3).Enabled = False
                            chkTablesGraphs(4).Enabled = True
                            chkTablesGraphs(5).Enabled = True
                    End Select


                ' Analysis 4 uses the same formats 4-6 as analysis 0, but works on the second
                ' cluster-alert option set (index 1). Checkboxes 0 and 1 are disabled first, and
                ' formats 5 and 6 re-enable them.
                Case 4 'cluster alert
                    chkTablesGraphs(0).Enabled = False
                    chkTablesGraphs(1).Enabled = False

                    If g_SaTScan Then
                        chkClusterAlertOptions(1).Enabled = Index <> 4 And m_LabHasDateFields
                        cmdClusterAlertType(1).Enabled = (chkClusterAlertOptions(1).CheckState = CheckState.Checked) And m_LabHasDateFields AndAlso chkClusterAlertOptions(1).Enabled
                        lblSummary(1).Enabled = Index <> 4 And m_LabHasDateFields
                        lblClusterAlertMethod(1).Text = s_clusterDetectionAlgorithms(s_analysisClusterDetectionOptions.AnalysisMethod)
                        lblClusterAlertMethod(1).Visible = Index <> 4 And m_LabHasDateFields AndAlso chkClusterAlertOptions(1).CheckState = CheckState.Checked
                    End If

                    Select Case Index
                        Case 4 'summary only
                            chkTablesGraphs(0).Enabled = False
                            chkTablesGraphs(1).Enabled = False
                        Case 5, 6 'listing only
                            chkTablesGraphs(0).Enabled = True
                            chkTablesGraphs(1).Enabled = True
                    End Select
                ' Only format 11 enables the alert listing, alert summary and alert button; format
                ' 10 disables all three.
                Case 5 'isolate alerts
                    chkIsolateAlertListing.Enabled = (Index = 11)
                    chkIsolateAlertSummary.Enabled = (Index = 11)
                    cmdIsolateAlerts.Enabled = (Index = 11)
                Case 6 'custom summary report
                    If g_SaTScan Then
                        cmdClusterAlertType(2).Enabled = m_LabHasDateFields
                        lblClusterAlertMethod(2).Text = s_clusterDetectionAlgorithms(s_analysisClusterDetectionOptions.AnalysisMethod)
                        Select Case Index
                            Case 7 'isolate data
                                chkTablesGraphs(2).Enabled = True
                                chkTablesGraphs(3).Enabled = True
                                chkTablesGraphs(4).Enabled = False
                                chkTablesGraphs(5).Enabled = False
                            Case 8 'summary
                                chkTablesGraphs(2).Enabled = False
                                chkTablesGraphs(3).Enabled = False
                                chkTablesGraphs(4).Enabled = True
                                chkTablesGraphs(5).Enabled = True
                            Case 9 'both
                                chkTablesGraphs(2).Enabled = True
                                chkTablesGraphs(3).Enabled = True
                                chkTablesGraphs(4).Enabled = True
                                chkTablesGraphs(5).Enabled = True
                        End Select
                    End If
            End Select


            ' Frame visibility is worked out again from the analysis index after the branch.
            ' Example: analysis 4 gives the listing frame off, the cluster frame off and the
            ' antibiotic frame on.
            fraListingSummaryOptions.Visible = (m_AnalysisButton = 0) Or (m_AnalysisButton = 5)
            fraClusterAlertOptions.Visible = (m_AnalysisButton = 6)
            fraAntibioticParameters.Visible = (m_AnalysisButton <> 0) And (m_AnalysisButton <> 5) And (m_AnalysisButton <> 6)
            chkLineListingIncludeIsolateAlerts.Visible = (m_AnalysisButton = 0)

            ' Runs last, so it sees the m_FormatButton and control states set above.
            SetSummaryVariables()
        End If
    End Sub

    ''' <summary>
    ''' Resets every analysis-specific control, shows only those for the chosen analysis, and then,
    ''' if the form is on screen, selects a default format so the format handler sets up the
    ''' dependent controls.
    ''' </summary>
    Private Sub optAnalysisOptions_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAnalysisOptions.CheckedChanged
        ' Index of the format button selected by default. An analysis index outside 0-6 leaves it
        ' at 0.
        Dim SwitchOff As Integer
        Try
            Dim eventSenderButton As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)

            If eventSenderButton.Checked Then
                Dim Index As Integer = optAnalysisOptions.GetIndex(eventSenderButton)

                ' Everything specific to one analysis is hidden first, so each branch below only
                ' has to show its own controls.
                _picAntibioticParameters_1.Visible = False
                cmdEditProfiles.Visible = False
                _lblAnalysisSummaryVariable_4.Visible = False
                _cmbAnalysisSummaryVariable_4.Visible = False
                _cmbDateSummaryFormat_4.Visible = False

                _optHistogramAntibiotics_0.Visible = False
                _optHistogramAntibiotics_1.Visible = False
                cmdBrowseHistogramAntibiotics.Visible = False

                _Label1_0.Visible = False
                cmbProfileNames.Visible = False
                _lblSummary_1.Visible = False
                _chkClusterAlertOptions_1.Visible = False

                For i = 0 To 3
                    picAnalysisFormats(i).Visible = False
                Next i
                ' Only format buttons 0-3 are cleared. Buttons 4 and up keep their text between
                ' selections, which is why cases 1 and 6 set button 9's visibility explicitly.
                For i = 0 To 3
                    With optAnalysisFormat(i)
                        .Text = String.Empty
                        .Checked = False
                        .Enabled = True
                    End With
                Next i
                fraAntibioticParameters.Visible = True
                fraListingSummaryOptions.Visible = False
                fraClusterAlertOptions.Visible = False

                For i As Integer = 0 To 1
                    chkClusterAlertOptions(i).Visible = False
                    cmdClusterAlertType(i).Visible = False
                Next
                optAnalysisOptions(5).Text = "&BacTrack - " + ivDictTranslate("Isolate alerts")

                m_AnalysisButton = Index

                Select Case m_AnalysisButton
                    ' Analyses 0 and 4 share formats 4-6 and default to 6. Analysis 0 shows
                    ' cluster option 0, while analysis 4 shows option 1 and antibiotic parameter
                    ' panel 2.
                    Case 0, 4 'isolate data, surveillance
                        picAnalysisFormats(1).Visible = True
                        optAnalysisFormat(4).Text = "&1. " & ivDictTranslate("Listing")
                        optAnalysisFormat(5).Text = "&2. " & ivDictTranslate("Summary")
                        optAnalysisFormat(6).Text = "&3. " & ivDictTranslate("Both")
                        SwitchOff = 6
                        fraListingSummaryOptions.Visible = (m_AnalysisButton = 0)
                        fraListingSummaryOptions.Text = ivDictTranslate("Options")
                        If m_AnalysisButton = 0 Then
                            chkClusterAlertOptions(0).Visible = True
                            cmdClusterAlertType(0).Visible = True
                        Else
                            chkClusterAlertOptions(1).Visible = True
                            cmdClusterAlertType(1).Visible = True
                            picAntibioticParameters(2).Visible = True
                        End If
                        cmdEditProfiles.Visible = True
                        _optHistogramAntibiotics_0.Visible = False
                        _optHistogramAntibiotics_1.Visible = False
                        cmdBrowseHistogramAntibiotics.Visible = False

                        _picAntibioticParameters_2.Visible = True
                        _picAntibioticParameters_0.Visible = False
                        _Label1_0.Visible = True
                        cmbProfileNames.Visible = True
                        _lblSummary_1.Visible = True
                        _chkClusterAlertOptions_1.Visible = True

                    ' Offers formats 7 and 8 and hides 9, which case 6 may have left visible. The
                    ' browse button is placed 8 pixels below the second histogram radio button.
                    Case 1 'ris
                        picAnalysisFormats(2).Visible = True
                        optAnalysisFormat(7).Text = "&1. " & ivDictTranslate("%RIS and test measurements")
                        optAnalysisFormat(8).Text = "&2. " & ivDictTranslate("Summary")
                        optAnalysisFormat(8).Visible = True
                        optAnalysisFormat(9).Text = String.Empty
                        optAnalysisFormat(9).Visible = False
                        SwitchOff = 7
                        _optHistogramAntibiotics_0.Visible = True
                        _optHistogramAntibiotics_1.Visible = True
                        cmdBrowseHistogramAntibiotics.Visible = True
                        cmdBrowseHistogramAntibiotics.Top = _optHistogramAntibiotics_1.Bottom + 8

                        picAntibioticParameters(0).Visible = True
                        chkTablesGraphs(4).Visible = True
                        chkTablesGraphs(5).Visible = True
                        If Globals.Analysis.AllAntibiotics Then optHistogramAntibiotics(0).Checked = True Else optHistogramAntibiotics(1).Checked = True
                        cmdBrowseHistogramAntibiotics.Enabled = Not Globals.Analysis.AllAntibiotics
                        chkTablesGraphs(2).Checked = Globals.Analysis.RisShowTables
                        chkTablesGraphs(3).Checked = Globals.Analysis.RisShowGraphs
                        chkTablesGraphs(4).Checked = Globals.Analysis.RisSummaryShowTables
                        chkTablesGraphs(5).Checked = Globals.Analysis.RisSummaryShowGraphs

                    ' Uses format buttons 0-2 and defaults to button 2.
                    Case 2 'antibiotic coverage
                        picAnalysisFormats(0).Visible = True
                        optAnalysisFormat(0).Text = "&1. " & ivDictTranslate("RIS")
                        optAnalysisFormat(1).Text = "&2. " & ivDictTranslate("Summary")
                        optAnalysisFormat(2).Text = "&3. " & ivDictTranslate("Both")
                        SwitchOff = 2
                        picAntibioticParameters(0).Visible = True
                        _optHistogramAntibiotics_0.Visible = True
                        _optHistogramAntibiotics_1.Visible = True
                        cmdBrowseHistogramAntibiotics.Visible = True
                        cmdBrowseHistogramAntibiotics.Top = _optHistogramAntibiotics_1.Bottom + 8

                    Case 3 'resistotyping
                        picAnalysisFormats(0).Visible = True
                        optAnalysisFormat(0).Text = "&1. " & ivDictTranslate("with test measurements")
                        optAnalysisFormat(1).Text = "&2. " & ivDictTranslate("with test interpretations")
                        SwitchOff = 0
                        optAnalysisFormat(0).Visible = True
                        optAnalysisFormat(1).Visible = True
                        picAntibioticParameters(1).Visible = True
                        picAntibioticParameters(1).BringToFront()

                    ' Defaults to format 10, which the format handler treats as disabling the
                    ' alert controls.
                    Case 5 'isolate alerts
                        picAnalysisFormats(3).Visible = True
                        optAnalysisFormat(10).Text = "&1. " & ivDictTranslate("Create dictionary")
                        optAnalysisFormat(11).Text = "&2. " & ivDictTranslate("Isolate alerts")
                        SwitchOff = 10
                        fraListingSummaryOptions.Text = ivDictTranslate("Alerts")
                        fraListingSummaryOptions.Visible = True

                    ' Button 9 is made visible again here because case 1 may have hidden it. The
                    ' cluster frame replaces the antibiotic frame, and the format handler
                    ' recomputes both frames from the analysis index anyway.
                    Case 6 'cluster alert
                        picAnalysisFormats(2).Visible = True
                        optAnalysisFormat(7).Text = "&1. " & ivDictTranslate("Daily signals")
                        optAnalysisFormat(8).Text = "&2. " & ivDictTranslate("Signal summary")
                        optAnalysisFormat(9).Text = "&3. " & ivDictTranslate("Both")
                        optAnalysisFormat(9).Visible = True

                        chkTablesGraphs(4).Visible = True
                        chkTablesGraphs(5).Visible = True

                        fraClusterAlertOptions.Visible = True
                        fraAntibioticParameters.Visible = False
                        SwitchOff = 7
                        fraListingSummaryOptions.Text = ivDictTranslate("Options")
                        cmdClusterAlertType(0).Visible = True
                End Select

                ' A format button among 0-3 stays visible only if this case gave it text. Example:
                ' analysis 2 labels buttons 0-2, so only button 3 is hidden.
                For i As Integer = 0 To 3
                    optAnalysisFormat(i).Visible = Not String.IsNullOrEmpty(optAnalysisFormat(i).Text)
                Next
                ' Setting Checked to True on a button that is already checked raises no event.
                ' Clearing it first makes sure the format handler runs for the new analysis. This
                ' is skipped while the form is hidden, for example during setup.
                If Me.Visible Then
                    optAnalysisFormat(SwitchOff).Checked = False
                    optAnalysisFormat(SwitchOff).Checked = True
                    For i As Integer = 0 To 5
                        chkTablesGraphs(i).Checked = True
                    Next
                End If


            End If
        Catch ex As Exception
            ' Any error is shown in a message box and not rethrown, so the form stays open with
            ' whatever controls were updated before the failure.
            System.Windows.Forms.MessageBox.Show(ex.Message.ToString + Environment.NewLine + "Source:  " + ex.Source.ToString)
        End Try
    End Sub

    Private Sub optHistogramAntibiotics_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optHistogramAntibiotics.CheckedChanged
        Dim eventSenderButton As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
        If eventSenderButton.Checked Then
            Dim Index As Integer = optHistogramAntibiotics.GetIndex(eventSenderButton)
            cmdBrowseHistogramAntibiotics.Enabled = (Index = 1)
        End If
    End Sub

#End Region

    Private Sub FillSummaryVariableComboBox(ByVal summaryVariableIndex As Integer)
        Dim blHasNone As Boolean = False
        Dim strFieldList As String = String.Empty
        Dim blAllowResistanceProfile As Boolean = False
        With cmbAnalysisSummaryVariable(summaryVariableIndex)
            .Items.Clear()
            ' Analysis 0: indexes 0 and 4 get the field list, 1 and 2 get it with a leading
            ' "(None)", and 3 stays empty.
            Select Case m_AnalysisButton
                Case 0 'listing only
                    Select Case summaryVariableIndex
                        Case 0
                            strFieldList = "FIELDLIST"
                        Case 1, 2
                            blHasNone = True
                            strFieldList = "FIELDLIST"
                        Case 3
                            'do nothing
                        Case 4 'groupby2
                            strFieldList = "FIELDLIST"
                    End Select
                ' Only formats 7 and 8 fill anything. Format 7 index 0 holds just "Antibiotic";
                ' format 8 index 0 holds just "Organism", and format 8 index 4 gets the
                ' susceptibility percentages.
                Case 1 'antibiotic profile
                    Select Case m_FormatButton
                        Case 7
                            Select Case summaryVariableIndex
                                Case 0 ' groupby
                                    .Items.Add(ivDictTranslate("Antibiotic"))

                                Case 1, 2, 3 'subgroupby1/2,3
                                    blHasNone = True
                                    strFieldList = "FIELDLIST"
                                Case 4 'subgroupby4
                                    'do not use resistance profile
                            End Select
                        Case 8
                            Select Case summaryVariableIndex
                                Case 0 'group by antibiotic
                                    .Items.Add(ivDictTranslate("Organism"))
                                Case 1, 2 'subgroupby1/2
                                    blHasNone = True
                                    strFieldList = "FIELDLIST"

                                Case 3 'subgroupby3
                                    'do nothing
                                Case 4 'subgroupby4 surveillance
                                    strFieldList = "SUSCOPTIONS"

                            End Select
                    End Select
                ' Index 0 always gets "File name"; index 1 gets the susceptibility options only
                ' when format 1 is chosen.
                Case 2 'coverage analysis only
                    Select Case summaryVariableIndex
                        Case 0
                            .Items.Add(ivDictTranslate("File name")) 'groupby
                        Case 1 'breakdownby
                            Select Case m_FormatButton
                                Case 1 'summary
                                    strFieldList = "SUSCOPTIONS" 'groupby1/2
                            End Select
                    End Select
                Case 3 'resistotyping only
                    'no summary variables
                Case 4 'cluster alert
                    ' Index 0 gets four fixed resistance groupings, so it is shown and enabled
                    ' without any field list.
                    Select Case summaryVariableIndex
                        Case 0  'groupby
                            .Items.Add(ivDictTranslate("Resistance profile"))
                            .Items.Add(ivDictTranslate("Resistance classes"))
                            .Items.Add(ivDictTranslate("Number of antibiotics"))
                            .Items.Add(ivDictTranslate("Number of classes"))
                        Case 1, 2 'subgroupby 1/2
                            blHasNone = True
                            strFieldList = "FIELDLIST"
                        Case 3 'subgroupby3
                            'do nothing
                        Case 4 'subgroupby4
                            strFieldList = "FIELDLIST"
                    End Select

                Case 5 'isolate alert
                    'no summary variables

                Case 6 'custom summary report
                    ' Indexes 0-2 share the field list, with "(None)" first on 1 and 2 and
                    ' "Resistance profile" added last on all three.
                    Select Case summaryVariableIndex
                        Case 0, 1, 2 'groupby
                            Select Case summaryVariableIndex
                                Case 1, 2 'groupby2
                                    blHasNone = True
                            End Select
                            strFieldList = "FIELDLIST"
                            blAllowResistanceProfile = True
                        Case 3 'group by 3
                            'do nothing
                        Case 4 'group by 4
                            ' Lists the lab date fields through the index table m_LabDateFields,
                            ' starting at element 1, so element 0 is never used.
                            For L = 1 To UBound(m_LabDateFields)
                                .Items.Add(ivFieldDictTranslate(s_labDataFields(m_LabDateFields(L)).Description))
                            Next
                    End Select
            End Select
        
            ' The selector recorded above decides the main block of items. "(None)" is added
            ' before the fields so that it heads the list.
            Select Case strFieldList
                Case "FIELDLIST"
                    With cmbAnalysisSummaryVariable(summaryVariableIndex)
                        If blHasNone Then
                            .Items.Add("(" & ivDictTranslate("None") & ")")
                        End If
                        ' Lab data fields are numbered from 1. Only the first
                        ' s_numLabDataFieldsWithoutAbx are offered, so any fields after that
                        ' count never appear.
                        For L = 1 To s_numLabDataFieldsWithoutAbx
                            .Items.Add(ivFieldDictTranslate(s_labDataFields(L).Description))
                        Next
                    End With
                ' Four fixed susceptibility percentages. Each label is translated and then
                ' prefixed with "%".
                Case "SUSCOPTIONS"
                    With cmbAnalysisSummaryVariable(summaryVariableIndex)
                        .Items.Add("%" & ivDictTranslate("Susceptible"))
                        .Items.Add("%" & ivDictTranslate("Resistant"))
                        .Items.Add("%" & ivDictTranslate("Non-susceptible"))
                        .Items.Add("%" & ivDictTranslate("Non-resistant"))
                    End With
            End Select

            ' Added after the field list, so it is always the last entry.
            If blAllowResistanceProfile Then
                .Items.Add(ivDictTranslate("Resistance profile"))
            End If

            ' An empty combo box and its label are hidden. A list with a single item is shown but
            ' disabled because there is no choice to make. Example: analysis 1, format 7, index 0
            ' holds only "Antibiotic", so it is visible but locked.
            .Visible = (.Items.Count > 0)
            lblAnalysisSummaryVariable(summaryVariableIndex).Visible = (.Items.Count > 0)

            .Enabled = (.Items.Count > 1)
        End With
    End Sub

End Class
End Namespace
