Imports CALNEVIO

' DataFields, the screen of the standard quick analysis report: picking a section in the list shows that
' section's output box alone.
Public Class QuickAnalysisOutputTests

    <Fact>
    Public Sub Section_ShowsOnlyItsOwnOutputBox()
        Using form As New DataFields()
            form.LoadForm("STANDARD")
            form.Show()
            Assert.Equal(9, form.lstQuickAnalysisSections.Items.Count)
            form.lstQuickAnalysisSections.SelectedIndex = 3
            For i As Integer = 0 To form.lstQuickAnalysisOutput.Count - 1
                Assert.Equal(i = 3, form.lstQuickAnalysisOutput(i).Visible)
            Next
        End Using
    End Sub
End Class
