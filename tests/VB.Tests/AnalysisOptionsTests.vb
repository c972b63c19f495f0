Imports CALNEVIO

' frmAnalysisOptions: closing the form keeps its choices in the analysis options.
Public Class AnalysisOptionsTests

    <Fact>
    Public Sub Close_KeepsTheMicRangeInOrder_WhicheverWayTheBoundsWerePicked()
        ' Only these options are set before GetAnalysisOptions, which the test calls before Show.
        Dim options As New AnalysisOptions()
        options.LowMicValue = 0.5!
        options.HighMicValue = 8.0!
        options.LowDiskValue = 6
        options.HighDiskValue = 50
        options.HistogramQCStrain = "atcc25922"
        Globals.s_analysisOptions = options
        Using form As New frmAnalysisOptions()
            form.GetAnalysisOptions()
            form.Show()
            form.txtNumMissingAbxInProfile.Text = "1"
            ' The low box (2) gets the larger value and the high box (3) the smaller one; Close is
            ' expected to store them swapped into order, low 2 and high 16.
            form.cmbMeasurementRange(2).Text = "16"
            form.cmbMeasurementRange(3).Text = "2"
            form.cmdClose.PerformClick()
        End Using
        Assert.Equal(2.0!, Globals.s_analysisOptions.LowMicValue)
        Assert.Equal(16.0!, Globals.s_analysisOptions.HighMicValue)
    End Sub

    <Fact>
    Public Sub Close_WithTheMissingCountBoxCleared_KeepsTheCountAndStillStoresTheOtherOptions()
        Dim options As New AnalysisOptions()
        options.LowMicValue = 0.5!
        options.HighMicValue = 8.0!
        options.LowDiskValue = 6
        options.HighDiskValue = 50
        options.HistogramQCStrain = "atcc25922"
        ' A non-default count of 2 lets the test tell a kept value from a reset one.
        options.ProfilesOmitNumMissingAbx = 2
        Globals.s_analysisOptions = options
        Using form As New frmAnalysisOptions()
            form.GetAnalysisOptions()
            form.Show()
            ' With the count box emptied, the count is expected to stay 2, while the MIC range is
            ' still stored swapped into order.
            form.txtNumMissingAbxInProfile.Text = ""
            form.cmbMeasurementRange(2).Text = "16"
            form.cmbMeasurementRange(3).Text = "2"
            form.cmdClose.PerformClick()
        End Using
        Assert.Equal(2, Globals.s_analysisOptions.ProfilesOmitNumMissingAbx)
        Assert.Equal(2.0!, Globals.s_analysisOptions.LowMicValue)
        Assert.Equal(16.0!, Globals.s_analysisOptions.HighMicValue)
    End Sub
End Class
