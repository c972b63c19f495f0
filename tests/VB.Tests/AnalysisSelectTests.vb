Imports CALNEVIO

' frmAnalysisSelect's handlers, raised through its controls (the form is shown under Xvfb). The check boxes
' are set by CheckState: Mono raises CheckStateChanged for that, not for Checked.
Public Class AnalysisSelectTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets a fresh form from
    ''' the constructor, and Dispose gets rid of it.
    ''' </summary>
    Private ReadOnly m_Form As frmAnalysisSelect

    ''' <summary>
    ''' The globals are filled before the form is created and shown, so the form starts from these
    ''' fields, drugs and a new Analysis.
    ''' </summary>
    Public Sub New()
        ' Lab fields 1 to 3: organism, specimen date, ward; antibiotics 1 and 2: ampicillin (disk), ciprofloxacin (MIC).
        Globals.s_labDataFields = {New DataField(), Field("ORGANISM", "Organism", FieldTypes.Text), Field("SPEC_DATE", "Specimen date", FieldTypes.Date_), Field("WARD", "Location", FieldTypes.Text)}
        ' Counts the fields before the antibiotics; entry 0 of s_labDataFields is a placeholder,
        ' so the fields are numbered 1 to 3.
        Globals.s_numLabDataFieldsWithoutAbx = 3
        Globals.s_labDrugs = {New Drug(), New Drug With {.DrugNameComplete = "Ampicillin", .TestMethod = Drug.TestCodes.Zone}, New Drug With {.DrugNameComplete = "Ciprofloxacin", .TestMethod = Drug.TestCodes.MIC}}
        ' Ten blank algorithm names; the cluster alert type test replaces them with names it can
        ' recognise.
        Globals.s_clusterDetectionAlgorithms = {"", "", "", "", "", "", "", "", "", ""}
        Globals.Analysis = New Analysis()
        m_Form = New frmAnalysisSelect()
        m_Form.Show()
    End Sub

    Private Shared Function Field(ByVal name As String, ByVal description As String, ByVal type As String) As DataField
        Dim f As New DataField()
        f.dbName = name
        f.Description = description
        f.dbType = type
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
    End Sub

    <Fact>
    Public Sub Load_OffersTheFiveDateIntervalsAndDefaultsTheRowsToOrganismAndColumnsToSpecimenDate()
        ' Field numbers count from 1 as in s_labDataFields: the row default 1 is Organism, the
        ' column default 2 is Specimen date.
        Assert.Equal(5, m_Form.cmbDateSummaryFormat(4).Items.Count)
        Assert.Equal(1, Globals.Analysis.ListingSummaryRowVariable1)
        Assert.Equal(2, Globals.Analysis.ListingSummaryColumnVariable)
    End Sub

    <Fact>
    Public Sub IncludingIsolateAlerts_EnablesTheIsolateAlertsButton()
        m_Form.chkLineListingIncludeIsolateAlerts.CheckState = CheckState.Checked
        Assert.True(m_Form.cmdIsolateAlerts.Enabled)
        m_Form.chkLineListingIncludeIsolateAlerts.CheckState = CheckState.Unchecked
        Assert.False(m_Form.cmdIsolateAlerts.Enabled)
    End Sub

    <Fact>
    Public Sub ClusterAlertOption_EnablesItsAlertTypeButton()
        m_Form.chkClusterAlertOptions(0).CheckState = CheckState.Checked
        Assert.True(m_Form.cmdClusterAlertType(0).Enabled)
        m_Form.chkClusterAlertOptions(0).CheckState = CheckState.Unchecked
        Assert.False(m_Form.cmdClusterAlertType(0).Enabled)
    End Sub

    <Fact>
    Public Sub SummaryVariable_StoresTheChosenFieldAndShowsIntervalsOnlyForADate()
        ' The list starts at field 1, so the stored number is the index + 1: index 2 gives 3
        ' (Location) and index 1 gives 2.
        m_Form.cmbAnalysisSummaryVariable(4).SelectedIndex = 2 ' third field: Location
        Assert.Equal(3, Globals.Analysis.ListingSummaryColumnVariable)
        Assert.False(m_Form.cmbDateSummaryFormat(4).Visible)
        m_Form.cmbAnalysisSummaryVariable(4).SelectedIndex = 1 ' Specimen date
        Assert.Equal(2, Globals.Analysis.ListingSummaryColumnVariable)
        Assert.True(m_Form.cmbDateSummaryFormat(4).Visible)
    End Sub

    <Fact>
    Public Sub DateSummaryFormat_StoresTheIntervalCode()
        ' Only index 3's code, "q", is checked here.
        m_Form.cmbDateSummaryFormat(4).SelectedIndex = 3
        Assert.Equal("q", Globals.Analysis.ListingSummaryColumnTimeInterval)
    End Sub

    <Fact>
    Public Sub Close_ClosesTheFormAndKeepsItsChoicesInTheAnalysisSettings()
        m_Form.chkLineListingIncludeIsolateAlerts.CheckState = CheckState.Checked
        ' Set through Checked, not CheckState, because only what Close reads is tested here, not a
        ' change handler.
        m_Form._chkTablesGraphs_1.Checked = False
        m_Form.cmdClose.PerformClick()
        Assert.True(m_Form.IsDisposed)
        Assert.True(Globals.Analysis.LineListingIsolateAlerts)
        Assert.False(Globals.Analysis.LineListingSummaryShowGraphs)
    End Sub

    <Fact>
    Public Sub Close_StoresTheChosenAnalysisFormatAndAntibioticsAndTheNextLoadShowsThem()
        m_Form.optAnalysisOptions(1).Checked = True ' %RIS and test measurements
        m_Form.optAnalysisFormat(8).Checked = True ' Summary
        m_Form.optHistogramAntibiotics(1).Checked = True ' Select antibiotics
        m_Form.cmdClose.PerformClick()
        ' Summary format with "%RIS and test measurements" is expected to give the
        ' SusceptibilitySummary study.
        Assert.Equal(AnalysisStudyTypes.SusceptibilitySummary, Globals.Analysis.Study)
        Assert.False(Globals.Analysis.AllAntibiotics)
        ' Globals.Analysis outlives the closed form, so a second form in the same test is expected
        ' to show the stored choices again.
        Using nextForm As New frmAnalysisSelect()
            nextForm.Show()
            Assert.True(nextForm.optAnalysisOptions(1).Checked)
            Assert.True(nextForm.optAnalysisFormat(8).Checked)
            Assert.True(nextForm.optHistogramAntibiotics(1).Checked)
        End Using
    End Sub

    ' The listing (the start) and cluster alert options frames show inside the form; the scatterplot's lists hold the
    ' lab's antibiotics and Close stores the chosen pair (ampicillin disk, ciprofloxacin MIC: different test methods).
    <Fact>
    Public Sub OptionFramesShowInsideTheFormAndCloseStoresTheScatterplotPair()
        ' Checks that the frame's bounds lie inside the form's client area, so the frame is not
        ' placed off the visible form.
        Assert.True(m_Form.fraListingSummaryOptions.Visible AndAlso m_Form.ClientRectangle.Contains(m_Form.fraListingSummaryOptions.Bounds))
        m_Form.optAnalysisOptions(6).Checked = True ' Cluster alerts
        Assert.True(m_Form.fraClusterAlertOptions.Visible AndAlso m_Form.ClientRectangle.Contains(m_Form.fraClusterAlertOptions.Bounds))
        m_Form.optAnalysisOptions(4).Checked = True ' Resistance profiles
        Assert.True(m_Form.ClientRectangle.Contains(m_Form.picAntibioticParameters(2).Bounds))
        m_Form.optAnalysisOptions(3).Checked = True ' Scatterplot
        ' Index 1 of the Y list is antibiotic 2 (Ciprofloxacin); X stays at 1 (Ampicillin).
        ' Because one is a zone test and the other MIC, the study is expected to be the
        ' different-test-method scatterplot.
        m_Form.cmbYAxisAntibiotic.SelectedIndex = 1
        m_Form.cmdClose.PerformClick()
        Assert.Equal((1, 2), (Globals.Analysis.XAxisAntibioticNum, Globals.Analysis.YAxisAntibioticNum))
        Assert.Equal(AnalysisStudyTypes.ScatterplotDifferentTestMethod, Globals.Analysis.Study)
    End Sub

    <Fact>
    Public Sub ClusterAlertType_ShowsTheMethodChosenInTheClusterOptions()
        ' Distinct names show which algorithm the dialog chose: index 2 should appear as "m2" in
        ' the label.
        Globals.s_clusterDetectionAlgorithms = {"m0", "m1", "m2", "m3", "m4", "m5", "m6", "m7", "m8", "m9"}
        m_Form.chkClusterAlertOptions(0).CheckState = CheckState.Checked
        ' AnswerNextWindow clicks the alert type button. Inside the dialog's modal loop it picks
        ' algorithm 2 and presses the dialog's OK button, found by control name.
        Dim dialog As Form = AnswerNextWindow(Sub(f)
                                                  CType(f.Controls.Find("cboClusterAlgorithm", True)(0), ComboBox).SelectedIndex = 2
                                                  CType(f.Controls.Find("Ok_Button", True)(0), Button).PerformClick()
                                              End Sub, Sub() m_Form.cmdClusterAlertType(0).PerformClick())
        Assert.IsType(Of ClusterDetectionOptions)(dialog)
        Assert.Equal("m2", m_Form.lblClusterAlertMethod(0).Text)
    End Sub

    <Fact>
    Public Sub EditProfiles_OpensTheProfileConfiguration()
        Globals.s_profileNames = {String.Empty}
        ' The dialog is closed unanswered; only its type is checked.
        Dim dialog As Form = AnswerNextWindow(Sub(f) f.Close(), Sub() m_Form.cmdEditProfiles.PerformClick())
        Assert.IsType(Of ProfileConfiguration)(dialog)
    End Sub
End Class
