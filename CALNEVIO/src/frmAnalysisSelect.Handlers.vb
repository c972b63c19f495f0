Namespace CALNEVIO
Partial Friend NotInheritable Class frmAnalysisSelect
    ' The form's event handlers that none of its pieces holds. The summary lists give back what
    ' SetSummaryVariables read from the analysis settings (Globals.Analysis), with its index rules.

    ' The %RIS summary column: the list of %S, %R, %NS, %NR, kept by the analysis settings as a summary type.
    Private Shared ReadOnly SummaryColumnTypes() As SusceptibilitySummaryTypes = {SusceptibilitySummaryTypes.Susceptible, SusceptibilitySummaryTypes.Resistant, SusceptibilitySummaryTypes.NonSusceptible, SusceptibilitySummaryTypes.NonResistant}

    ''' <summary>
    ''' Converts between a %RIS list position and the stored summary type. Positions follow
    ''' SummaryColumnTypes, which matches the order of the "SUSCOPTIONS" items that
    ''' FillSummaryVariableComboBox adds.
    ''' </summary>
    Private Property RisSummaryColumnVariable As Integer
        Get
            ' A missing or empty list reads as position 0, %S.
            If Globals.Analysis.RisSummaryColumnVariables Is Nothing OrElse Globals.Analysis.RisSummaryColumnVariables.Count = 0 Then Return 0
            ' Only the first stored type counts. A type not in the array makes IndexOf return -1,
            ' which is raised to 0. For example, Resistant gives 1.
            Return Math.Max(0, Array.IndexOf(SummaryColumnTypes, Globals.Analysis.RisSummaryColumnVariables(0)))
        End Get
        Set(ByVal value As Integer)
            ' The whole list is replaced by one element. Its value must be 0 to 3, the positions
            ' of the four-item %RIS list.
            Globals.Analysis.RisSummaryColumnVariables = New List(Of SusceptibilitySummaryTypes) From {SummaryColumnTypes(value)}
        End Set
    End Property

    ''' <summary>
    ''' The order of steps matters. The date field table and the lists are built first, and the
    ''' saved analysis and format buttons are checked last. Each change of check state runs its
    ''' CheckedChanged handler, and those handlers set up the rest of the form.
    ''' </summary>
    Private Sub frmAnalysisSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' The lab's date fields are listed from 1; slot 0 holds the first, the default cluster column.
        Dim dateFields As New List(Of Integer)
        For i As Integer = 1 To s_numLabDataFieldsWithoutAbx
            ' Fields are numbered from 1, and only the first s_numLabDataFieldsWithoutAbx are
            ' searched.
            If s_labDataFields(i).dbType = FieldTypes.Date_ Then dateFields.Add(i)
        Next
        ' This flag decides whether the cluster alert buttons and method labels can be enabled.
        m_LabHasDateFields = dateFields.Count > 0
        ' For example, date fields 3 and 7 give {3, 3, 7}, and no date fields give {0}. List
        ' position p in the cluster alert date list maps to element p + 1.
        dateFields.Insert(0, If(m_LabHasDateFields, dateFields(0), 0))
        m_LabDateFields = dateFields.ToArray()

        ' The intervals in the order SetSummaryVariables selects them: d, w, m, q, yyyy.
        For Each dateCombo As ComboBox In cmbDateSummaryFormat
            ' Position p here must match element p of the interval codes in
            ' cmbDateSummaryFormat_SelectedIndexChanged. For example, position 2 ("Month") stores
            ' "m".
            dateCombo.Items.AddRange(New Object() {ivDictTranslate("Day"), ivDictTranslate("Week"), ivDictTranslate("Month"), ivDictTranslate("Quarter"), ivDictTranslate("Year")})
        Next

        ' These five settings are written back from the same controls in FormClosed.
        chkLineListingIncludeIsolateAlerts.Checked = Globals.Analysis.LineListingIsolateAlerts
        chkClusterAlertOptions(0).Checked = Globals.Analysis.LineListingSummaryClusterDetection
        chkClusterAlertOptions(1).Checked = Globals.Analysis.ProfileSummaryClusterDetection
        chkIsolateAlertListing.Checked = Globals.Analysis.IsolateAlertListing
        chkIsolateAlertSummary.Checked = Globals.Analysis.IsolateAlertSummary

        ' The format panels 1 to 3 stand beside the form in the designer: each takes panel 0's place.
        For i As Integer = 1 To 3
            ' Adding a panel to the frame moves it out of its old parent. After that, the copied
            ' Bounds are read in the frame's coordinates.
            fraAnalysisFormats.Controls.Add(picAnalysisFormats(i))
            picAnalysisFormats(i).Bounds = picAnalysisFormats(0).Bounds
        Next
        ' So do the listing and cluster alert options frames: they take turns with the antibiotic parameters frame, in its place.
        ' That frame's panel 1 (the scatterplot's lists) reaches past its right edge, hiding the lists' buttons: it starts where panel 0 does.
        fraListingSummaryOptions.Location = fraAntibioticParameters.Location
        fraClusterAlertOptions.Location = fraAntibioticParameters.Location
        picAntibioticParameters(1).Left = picAntibioticParameters(0).Left
        ' Panel 2 (resistance profiles) stands below that frame, past the form's bottom and under OK: the form grows to hold it, OK below it.
        cmdClose.Top = picAntibioticParameters(2).Bottom + 6
        ' The form's bottom edge follows OK with an 8-pixel margin. For example, a panel Bottom of
        ' 400 puts OK at 406, and the client height becomes 406 plus OK's height plus 8.
        ClientSize = New Size(ClientSize.Width, cmdClose.Bottom + 8)

        ' The scatterplot's antibiotics, the lab's from 1, as AnalysisSelection lists them; the stored pair shows (else the first).
        For i As Integer = 1 To UBound(s_labDrugs)
            ' List position p holds drug p + 1, so stored numbers are always the position plus
            ' one.
            cmbXAxisAntibiotic.Items.Add(s_labDrugs(i).DrugNameComplete)
            cmbYAxisAntibiotic.Items.Add(s_labDrugs(i).DrugNameComplete)
        Next
        ' With no lab drugs, both lists stay empty with nothing selected.
        If cmbXAxisAntibiotic.Items.Count > 0 Then
            ' For example, a stored 3 selects position 2. A stored 0, or a number past the list's
            ' end, selects the first drug.
            cmbXAxisAntibiotic.SelectedIndex = If(Globals.Analysis.XAxisAntibioticNum > 0 AndAlso Globals.Analysis.XAxisAntibioticNum <= cmbXAxisAntibiotic.Items.Count, Globals.Analysis.XAxisAntibioticNum - 1, 0)
            cmbYAxisAntibiotic.SelectedIndex = If(Globals.Analysis.YAxisAntibioticNum > 0 AndAlso Globals.Analysis.YAxisAntibioticNum <= cmbYAxisAntibiotic.Items.Count, Globals.Analysis.YAxisAntibioticNum - 1, 0)
        End If

        ' The current analysis and its format, as AnalysisSelection shows them; by default isolate
        ' listing and summary, both formats.
        Dim analysisButton As Integer = 0
        ' Format 6 is the third button in panel 1. It is kept for the listing when
        ' LineListingAndSummary is set, and for any study type this Select does not name.
        Dim formatButton As Integer = 6
        With Globals.Analysis
            Select Case .Study
                ' Format 4 means the listing alone. FormClosed maps 4 and 6 back to
                ' IsolateListing, using the flag to tell them apart.
                Case AnalysisStudyTypes.IsolateListing : formatButton = If(.LineListingAndSummary, 6, 4)
                Case AnalysisStudyTypes.IsolateListingSummary : formatButton = 5
                Case AnalysisStudyTypes.RIS, AnalysisStudyTypes.SusceptibilitySummary
                    analysisButton = 1 : formatButton = If(.Study = AnalysisStudyTypes.RIS, 7, 8)
                Case AnalysisStudyTypes.MultiFileRisAndDistributions : analysisButton = 2 : formatButton = 0
                ' Format 2 means both outputs and format 1 the summary. FormClosed stores
                ' MultiSuscAndRis as "format = 2".
                Case AnalysisStudyTypes.MultiFileSusceptibilitySummary : analysisButton = 2 : formatButton = If(.MultiSuscAndRis, 2, 1)
                Case AnalysisStudyTypes.ScatterplotSameTestMethod, AnalysisStudyTypes.ScatterplotDifferentTestMethod
                    ' Either scatterplot study opens analysis 3. Its study type is chosen again at
                    ' closing from the two drugs' test methods.
                    analysisButton = 3 : formatButton = If(.ScatterPlotQualitative, 1, 0)
                Case AnalysisStudyTypes.ResistanceProfiles, AnalysisStudyTypes.ResistanceProfileDistributions
                    ' The option value is offset into panel 1. For example, an option of 2 checks
                    ' format 6, and FormClosed subtracts 4 to get it back.
                    analysisButton = 4 : formatButton = 4 + .ProfileListingAndSummaryOption
                Case AnalysisStudyTypes.BacTrack : analysisButton = 5 : formatButton = 10
                Case AnalysisStudyTypes.IsolateAlerts : analysisButton = 5 : formatButton = 11
                Case AnalysisStudyTypes.ClusterAlerts
                    analysisButton = 6
                    With .ClusterAlertsSelectedAnalyses
                        ' Summary with daily signals gives 9, summary alone gives 8, and daily
                        ' signals alone gives 7. These match the flags that FormClosed writes for
                        ' each format.
                        formatButton = If(.Summary, If(.DailySignals, 9, 8), 7)
                    End With
            End Select
        End With
        ' The analysis is checked first so that m_AnalysisButton is already set when the format
        ' handler branches on it.
        optAnalysisOptions(analysisButton).Checked = True
        optAnalysisFormat(formatButton).Checked = True
        ' Only the coverage analysis restores the antibiotic choice here. Analysis 1 sets it
        ' inside optAnalysisOptions_CheckedChanged.
        If analysisButton = 2 AndAlso Not Globals.Analysis.AllAntibiotics Then optHistogramAntibiotics(1).Checked = True
    End Sub

    ''' <summary>
    ''' Writes the form back into Globals.Analysis. It uses m_AnalysisButton and m_FormatButton as
    ''' the radio handlers last left them, so only the settings of the chosen analysis change.
    ''' </summary>
    Private Sub frmAnalysisSelect_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        With Globals.Analysis
            .LineListingIsolateAlerts = chkLineListingIncludeIsolateAlerts.Checked
            .LineListingSummaryClusterDetection = chkClusterAlertOptions(0).Checked
            .ProfileSummaryClusterDetection = chkClusterAlertOptions(1).Checked
            .IsolateAlertListing = chkIsolateAlertListing.Checked
            .IsolateAlertSummary = chkIsolateAlertSummary.Checked
            ' The chosen analysis and format, stored as AnalysisSelection stores them.
            Select Case m_AnalysisButton
                Case 0
                    ' In this branch, format 5 is the only one stored as IsolateListingSummary.
                    .Study = If(m_FormatButton = 5, AnalysisStudyTypes.IsolateListingSummary, AnalysisStudyTypes.IsolateListing)
                    .LineListingAndSummary = m_FormatButton = 6
                    .LineListingSummaryShowTables = chkTablesGraphs(0).Checked
                    .LineListingSummaryShowGraphs = chkTablesGraphs(1).Checked
                Case 1
                    .Study = If(m_FormatButton = 8, AnalysisStudyTypes.SusceptibilitySummary, AnalysisStudyTypes.RIS)
                    .AllAntibiotics = optHistogramAntibiotics(0).Checked
                    .RisShowTables = chkTablesGraphs(2).Checked
                    .RisShowGraphs = chkTablesGraphs(3).Checked
                    .RisSummaryShowTables = chkTablesGraphs(4).Checked
                    .RisSummaryShowGraphs = chkTablesGraphs(5).Checked
                Case 2
                    .Study = If(m_FormatButton = 0, AnalysisStudyTypes.MultiFileRisAndDistributions, AnalysisStudyTypes.MultiFileSusceptibilitySummary)
                    .MultiSuscAndRis = m_FormatButton = 2
                    .AllAntibiotics = optHistogramAntibiotics(0).Checked
                Case 3
                    ' The chosen antibiotics (stored from 1); same or different test method by them.
                    .ScatterPlotQualitative = m_FormatButton = 1
                    ' List positions are stored plus one, the reverse of the Load mapping.
                    .XAxisAntibioticNum = cmbXAxisAntibiotic.SelectedIndex + 1
                    .YAxisAntibioticNum = cmbYAxisAntibiotic.SelectedIndex + 1
                    ' Both stored numbers index s_labDrugs directly. The study is the same-method
                    ' scatterplot only when the two drugs share a TestMethod.
                    .Study = If(s_labDrugs(.XAxisAntibioticNum).TestMethod = s_labDrugs(.YAxisAntibioticNum).TestMethod, AnalysisStudyTypes.ScatterplotSameTestMethod, AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                Case 4
                    .Study = AnalysisStudyTypes.ResistanceProfiles
                    ' Formats 4, 5 and 6 become options 0, 1 and 2.
                    .ProfileListingAndSummaryOption = CType(m_FormatButton - 4, ResistanceProfileAnalysisOptions)
                    .ProfileSummaryShowTables = chkTablesGraphs(0).Checked
                    .ProfileSummaryShowGraphs = chkTablesGraphs(1).Checked
                Case 5
                    .Study = If(m_FormatButton = 11, AnalysisStudyTypes.IsolateAlerts, AnalysisStudyTypes.BacTrack)
                Case 6
                    .Study = AnalysisStudyTypes.ClusterAlerts
                    ' Format 7 stores daily signals only, 8 stores the summary only, and 9 stores
                    ' both.
                    .ClusterAlertsSelectedAnalyses.DailySignals = m_FormatButton <> 8
                    .ClusterAlertsSelectedAnalyses.Summary = m_FormatButton <> 7
                    .ClusterAlertsDetailsShowTables = chkTablesGraphs(2).Checked
                    .ClusterAlertsDetailsShowGraphs = chkTablesGraphs(3).Checked
                    .ClusterAlertsSummaryShowTables = chkTablesGraphs(4).Checked
                    .ClusterAlertsSummaryShowGraphs = chkTablesGraphs(5).Checked
            End Select
        End With
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Closing raises FormClosed, which stores the choices; there is no separate OK path.
        Me.Close()
    End Sub

    Private Sub chkClusterAlertOptions_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkClusterAlertOptions.CheckStateChanged
        Dim Index As Integer = chkClusterAlertOptions.GetIndex(eventSender)
        Dim isChecked As Boolean = chkClusterAlertOptions(Index).CheckState = CheckState.Checked
        ' Without any lab date field, the button and method label stay off even when the box is
        ' checked.
        cmdClusterAlertType(Index).Enabled = isChecked And m_LabHasDateFields
        lblClusterAlertMethod(Index).Visible = isChecked And m_LabHasDateFields
    End Sub

    Private Sub chkLineListingIncludeIsolateAlerts_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLineListingIncludeIsolateAlerts.CheckStateChanged
        ' Enabling here tracks the box directly. optAnalysisFormat_CheckedChanged also resets this
        ' button when the format changes.
        cmdIsolateAlerts.Enabled = chkLineListingIncludeIsolateAlerts.CheckState = CheckState.Checked
    End Sub

    Private Sub cmdBrowseHistogramAntibiotics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseHistogramAntibiotics.Click
        Using abxSelectionForm As New frmBrowseAntibiotics()
            ' The calls run in this order: the reason is set, the antibiotics are loaded, the form
            ' is shown, and its options are read back. The options are read whatever the dialog
            ' result.
            abxSelectionForm.p_BrowseAntibioticsReason = "ANALYSIS: HISTOGRAMS"
            abxSelectionForm.GetAntibiotics()
            FormHelper.ShowModalChild(Me, abxSelectionForm)
            abxSelectionForm.RetrieveFormOptions()
        End Using
    End Sub

    Private Sub cmdIsolateAlerts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIsolateAlerts.Click
        Using alertConfigurationForm As New AlertConfigurationForm()
            FormHelper.ShowModalChild(Me, alertConfigurationForm)
        End Using
    End Sub

    ''' <summary>
    ''' Turns a list position into a stored field number, for the current analysis and list. Lists
    ''' that start with "(None)" store the position as is, so 0 means none and p means field p.
    ''' Lists without it store position + 1; for example, position 3 in list 0 stores field 4.
    ''' </summary>
    Private Sub cmbAnalysisSummaryVariable_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAnalysisSummaryVariable.SelectedIndexChanged
        Dim Index As Integer = cmbAnalysisSummaryVariable.GetIndex(eventSender)
        Dim listIndex As Integer = cmbAnalysisSummaryVariable(Index).SelectedIndex
        ' No selection gives -1, and nothing is stored.
        If listIndex < 0 Then Exit Sub
        ' A value of -1 or below is not a lab field, so the date interval list stays hidden.
        Dim field As Integer = -1
        With Globals.Analysis
            Select Case m_AnalysisButton
                Case 0
                    Select Case Index
                        Case 0 : .ListingSummaryRowVariable1 = listIndex + 1 : field = listIndex + 1
                        Case 1 : .ListingSummaryRowVariable2 = listIndex : field = listIndex
                        Case 2 : .ListingSummaryRowVariable3 = listIndex : field = listIndex
                        Case 4 : .ListingSummaryColumnVariable = listIndex + 1 : field = listIndex + 1
                    End Select
                Case 1
                    If m_FormatButton = 7 Then
                        Select Case Index
                            Case 1 : .RisRowVariable1 = listIndex : field = listIndex
                            Case 2 : .RisRowVariable2 = listIndex : field = listIndex
                            Case 3 : .RisRowVariable3 = listIndex : field = listIndex
                        End Select
                    Else
                        Select Case Index
                            Case 1 : .RisSummaryRowVariable2 = listIndex : field = listIndex
                            Case 2 : .RisSummaryRowVariable3 = listIndex : field = listIndex
                            ' In summary format, list 4 holds the four %RIS types, not fields.
                            Case 4 : RisSummaryColumnVariable = listIndex
                        End Select
                    End If
                Case 2
                    ' Analysis 2 stores only its %RIS column; its other lists change nothing.
                    If Index = 4 Then RisSummaryColumnVariable = listIndex
                Case 4
                    Select Case Index
                        ' Profile list 0 holds four profile groupings, so its position is stored
                        ' with no field, and field stays -1.
                        Case 0 : .ProfileSummaryRowVariable1 = listIndex
                        Case 1 : .ProfileSummaryRowVariable2 = listIndex : field = listIndex
                        Case 2 : .ProfileSummaryRowVariable3 = listIndex : field = listIndex
                        Case 4 : .ProfileSummaryColumnVariable = listIndex + 1 : field = listIndex + 1
                    End Select
                Case 6
                    Select Case Index
                        ' List 0 lists fields from position 0 and "Resistance profile" last, which
                        ' is stored as -1. For example, with 10 fields, positions 0 to 9 store
                        ' fields 1 to 10 and position 10 stores -1.
                        Case 0 : .ClusterAlertsRowVariable1 = If(listIndex = s_numLabDataFieldsWithoutAbx, -1, listIndex + 1) : field = .ClusterAlertsRowVariable1
                        ' This list starts with "(None)", so "Resistance profile" sits one
                        ' position later than in list 0.
                        Case 1 : .ClusterAlertsRowVariable2 = If(listIndex = s_numLabDataFieldsWithoutAbx + 1, -1, listIndex) : field = .ClusterAlertsRowVariable2
                        Case 2 : .ClusterAlertsRowVariable3 = If(listIndex = s_numLabDataFieldsWithoutAbx + 1, -1, listIndex) : field = .ClusterAlertsRowVariable3
                        ' The date list skips element 0, so position p reads element p + 1.
                        Case 4 : .ClusterAlertsColumnVariable = m_LabDateFields(listIndex + 1) : field = .ClusterAlertsColumnVariable
                    End Select
            End Select
        End With
        ' A date field is summarized by an interval: its list shows only for a date field.
        cmbDateSummaryFormat(Index).Visible = field > 0 AndAlso field <= s_numLabDataFieldsWithoutAbx AndAlso s_labDataFields(field).dbType = FieldTypes.Date_
    End Sub

    Private Sub cmbDateSummaryFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDateSummaryFormat.SelectedIndexChanged
        Dim Index As Integer = cmbDateSummaryFormat.GetIndex(eventSender)
        Dim listIndex As Integer = cmbDateSummaryFormat(Index).SelectedIndex
        If listIndex < 0 Then Exit Sub
        ' The order of the interval codes must match the items added in frmAnalysisSelect_Load.
        Dim interval As String = {"d", "w", "m", "q", "yyyy"}(listIndex)
        With Globals.Analysis
            Select Case m_AnalysisButton
                Case 0
                    Select Case Index
                        Case 0 : .ListingSummaryRowTimeInterval1 = interval
                        Case 1 : .ListingSummaryRowTimeInterval2 = interval
                        Case 2 : .ListingSummaryRowTimeInterval3 = interval
                        Case 4 : .ListingSummaryColumnTimeInterval = interval
                    End Select
                Case 1
                    If m_FormatButton = 7 Then
                        Select Case Index
                            Case 1 : .RisRowTimeInterval1 = interval
                            Case 2 : .RisRowTimeInterval2 = interval
                            Case 3 : .RisRowTimeInterval3 = interval
                        End Select
                    Else
                        Select Case Index
                            Case 1 : .RisSummaryRowTimeInterval2 = interval
                            Case 2 : .RisSummaryRowTimeInterval3 = interval
                        End Select
                    End If
                Case 2
                    ' For coverage, list 0 writes the first summary row interval; no other list is
                    ' stored for this analysis.
                    If Index = 0 Then .RisSummaryRowTimeInterval1 = interval
                Case 4
                    Select Case Index
                        Case 1 : .ProfileSummaryRowTimeInterval2 = interval
                        Case 2 : .ProfileSummaryRowTimeInterval3 = interval
                        Case 4 : .ProfileSummaryColumnTimeInterval = interval
                    End Select
                Case 6
                    ' Cluster alerts store an interval only for the date column list.
                    If Index = 4 Then .ClusterAlertsColumnTimeInterval = interval
            End Select
        End With
    End Sub
End Class
End Namespace
