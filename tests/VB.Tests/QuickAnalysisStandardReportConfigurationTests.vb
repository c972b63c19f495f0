Imports CALNEVIO

' QuickAnalysisStandardReportConfiguration: the options of the standard quick analysis report (sections, expected dates).
Public Class QuickAnalysisStandardReportConfigurationTests

    <Fact>
    Public Sub Ok_ABlankStartDateIsStoredAsAnOpenBound_TheEndDateAsTyped()
        Dim options As New QuickAnalysisStandardOptions()
        options.SectionB = True
        options.StartValidDate = New Date(2020, 1, 1)
        options.EndValidDate = New Date(2020, 12, 31)
        Globals.s_quickAnalysisStandardOptions = options
        Using form As New QuickAnalysisStandardReportConfiguration()
            form.Show()
            ' The stored start date is shown as day, abbreviated month and year, so 1 January 2020
            ' reads 1-Jan-2020.
            Assert.Equal("1-Jan-2020", form.DataAlertsExpectedSpecimenStartDateTextbox.Text)
            form.DataAlertsExpectedSpecimenStartDateTextbox.Text = String.Empty
            form.DataAlertsExpectedSpecimenEndDateTextbox.Text = "30-Jun-2021"
            form.OkButton.PerformClick()
            Assert.False(form.Visible)
        End Using
        ' A blank start box is kept as Date.MinValue, an open lower bound, while the typed
        ' 30-Jun-2021 is parsed to 30 June 2021. SectionB is not touched by this form, so it stays
        ' True.
        Assert.Equal(Date.MinValue, Globals.s_quickAnalysisStandardOptions.StartValidDate)
        Assert.Equal(New Date(2021, 6, 30), Globals.s_quickAnalysisStandardOptions.EndValidDate)
        Assert.True(Globals.s_quickAnalysisStandardOptions.SectionB)
    End Sub
End Class
