' Edits the shared quick-analysis standard options: six report-section flags and an optional
' expected specimen date range. Form_Load copies the global values into the checkboxes and date
' textboxes. OkButton_Click writes them back, validates them, and closes the form only when every
' check passes. A blank date box stands for an open bound, stored as Date.MinValue for the start
' and Date.MaxValue for the end.
Imports TorroTec

Namespace CALNEVIO
Class QuickAnalysisStandardReportConfiguration
    Inherits FormTemplate

    ''' <summary>
    ''' Sets each visible caption from the TorroTec_Resources strings.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()
        Me.Text = TorroTec_Resources.Resources.Options
        DataAlertsFrame.Text = TorroTec_Resources.Resources.DataAlerts
        DataAlertsDataFileConfigCheckbox.Text = TorroTec_Resources.Resources.DataFileConfiguration
        DataAlertsLabConfigCheckbox.Text = TorroTec_Resources.Resources.LaboratoryConfiguration
        ExpectedSpecimenDatesLabel.Text = TorroTec_Resources.Resources.ExpectedSpecimenDates
        StartDateLabel.Text = TorroTec_Resources.Resources.StartDate
        EndDateLabel.Text = TorroTec_Resources.Resources.EndDate
        StatisticsLabel.Text = TorroTec_Resources.Resources.Statistics
        StatisticsAntibioticResultsCheckbox.Text = TorroTec_Resources.Resources.AntibioticResults
        StatisticsOrganismsCheckbox.Text = TorroTec_Resources.Resources.Organisms1
        StatisticsDataFieldsCheckbox.Text = TorroTec_Resources.Resources.DataFields
        AnalysisSummaryFrame.Text = TorroTec_Resources.Resources.AnalysisSummary
        AnalysisSummaryCheckbox.Text = TorroTec_Resources.Resources.Summary
        OkButton.Text = TorroTec_Resources.Resources.OK1
    End Sub

    Private Sub Form_Load(eventSender As Object, EventArgs As EventArgs) Handles MyBase.Load
        With Globals.s_quickAnalysisStandardOptions
            AnalysisSummaryCheckbox.Checked = .SectionA
            StatisticsDataFieldsCheckbox.Checked = .SectionB
            StatisticsOrganismsCheckbox.Checked = .SectionC
            StatisticsAntibioticResultsCheckbox.Checked = .SectionD
            DataAlertsLabConfigCheckbox.Checked = .SectionE
            DataAlertsDataFileConfigCheckbox.Checked = .SectionF

            ' The MinValue and MaxValue sentinels mean no bound, so the box stays empty; otherwise
            ' a date such as 5 January 2021 appears as 5-Jan-2021.
            If .StartValidDate <> Date.MinValue Then DataAlertsExpectedSpecimenStartDateTextbox.Text = .StartValidDate.ToInvarientString("d-MMM-yyyy")
            If .EndValidDate <> Date.MaxValue Then DataAlertsExpectedSpecimenEndDateTextbox.Text = .EndValidDate.ToInvarientString("d-MMM-yyyy")
        End With
    End Sub

    Private Sub OkButton_Click(eventSender As Object, eventArgs As EventArgs) Handles OkButton.Click
        With Globals.s_quickAnalysisStandardOptions
            ' The flags are stored before the dates are checked, so they stay in the globals even
            ' when the validation below keeps the form open.
            .SectionA = AnalysisSummaryCheckbox.Checked
            .SectionB = StatisticsDataFieldsCheckbox.Checked
            .SectionC = StatisticsOrganismsCheckbox.Checked
            .SectionD = StatisticsAntibioticResultsCheckbox.Checked
            .SectionE = DataAlertsLabConfigCheckbox.Checked
            .SectionF = DataAlertsDataFileConfigCheckbox.Checked
            'Ensure dates are valid
            If Not String.IsNullOrWhiteSpace(DataAlertsExpectedSpecimenStartDateTextbox.Text) AndAlso Not Date.TryParse(DataAlertsExpectedSpecimenStartDateTextbox.Text, .StartValidDate) Then
                ' Reached only for non-blank text that does not parse; TryParse has already
                ' written its failure value into StartValidDate, and the form stays open with
                ' focus on the box.
                MessageBox.Show(TorroTec_Resources.Resources.InvalidDate)
                DataAlertsExpectedSpecimenStartDateTextbox.Focus()
            ElseIf Not String.IsNullOrWhiteSpace(DataAlertsExpectedSpecimenEndDateTextbox.Text) AndAlso Not Date.TryParse(DataAlertsExpectedSpecimenEndDateTextbox.Text, .EndValidDate) Then
                MessageBox.Show(TorroTec_Resources.Resources.InvalidDate)
                DataAlertsExpectedSpecimenEndDateTextbox.Focus()
            Else
                ' Blank boxes are turned back into the open-bound sentinels here, so clearing a
                ' box removes a previously stored date.
                If String.IsNullOrWhiteSpace(DataAlertsExpectedSpecimenStartDateTextbox.Text) Then .StartValidDate = Date.MinValue
                If String.IsNullOrWhiteSpace(DataAlertsExpectedSpecimenEndDateTextbox.Text) Then .EndValidDate = Date.MaxValue
                ' With start 10-Mar-2020 and end 1-Mar-2020 this check fails and focus moves to
                ' the end box; a blank start (MinValue) or blank end (MaxValue) always passes
                ' against the other bound.
                If .StartValidDate > .EndValidDate Then
                    MessageBox.Show(TorroTec_Resources.Resources.InvalidData)
                    DataAlertsExpectedSpecimenEndDateTextbox.Focus()
                ElseIf Not .SectionA AndAlso Not .SectionB AndAlso
                    Not .SectionC AndAlso Not .SectionD AndAlso Not .SectionE AndAlso Not .SectionF Then
                    ' A configuration with all six sections disabled is refused, so at least one
                    ' must be checked.
                    MessageBox.Show(TorroTec_Resources.Resources.YouMustEnableAtLeastOneReportSection)
                Else
                    ' Closing happens only on this path, so every failed check leaves the form
                    ' open for correction.
                    Me.Close()
                End If
            End If
        End With
    End Sub

End Class
End Namespace
