Namespace CALNEVIO
Partial Friend NotInheritable Class frmAnalysisSelect
    ' The form's buttons that open the program's option screens (C#), as AnalysisSelection opens them.

    Private Sub cmdClusterAlertType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClusterAlertType.Click
        ' GetIndex gives the position of the clicked button in its control array. Positions 0 and
        ' 1 pick the listing-summary and resistance-profile analyses, and any other position picks
        ' cluster alerts.
        Dim Index As Integer = cmdClusterAlertType.GetIndex(eventSender)
        Dim study As AnalysisStudyTypes
        Dim row1, row2, row3 As Integer
        With Globals.Analysis
            Select Case Index
                ' Each case copies the three row groupings stored for its analysis, so the options
                ' form opens with that analysis's current groupings.
                Case 0 : study = AnalysisStudyTypes.LineListingAndSummary : row1 = .ListingSummaryRowVariable1 : row2 = .ListingSummaryRowVariable2 : row3 = .ListingSummaryRowVariable3
                Case 1 : study = AnalysisStudyTypes.ResistanceProfiles : row1 = .ProfileSummaryRowVariable1 : row2 = .ProfileSummaryRowVariable2 : row3 = .ProfileSummaryRowVariable3
                Case Else : study = AnalysisStudyTypes.ClusterAlerts : row1 = .ClusterAlertsRowVariable1 : row2 = .ClusterAlertsRowVariable2 : row3 = .ClusterAlertsRowVariable3
            End Select
        End With
        ' The stored options change only on OK.
        Using form As New ClusterDetectionOptions(study, row1, row2, row3, s_analysisClusterDetectionOptions)
            ' The same options object is shared by all three buttons, so saving from any one of
            ' them replaces what the others show too.
            If FormHelper.ShowModalChild(Me, form) = DialogResult.OK Then s_analysisClusterDetectionOptions = form.RetrieveFormOptions()
        End Using
        ' This runs after Cancel as well. The stored method number indexes
        ' s_clusterDetectionAlgorithms for its display text, and only this button's label is
        ' refreshed.
        lblClusterAlertMethod(Index).Text = s_clusterDetectionAlgorithms(s_analysisClusterDetectionOptions.AnalysisMethod)
    End Sub

    Private Sub cmdEditProfiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditProfiles.Click
        Using profileForm As New ProfileConfiguration()
            ' The dialog result is not read; the form is disposed when the Using block ends.
            FormHelper.ShowModalChild(Me, profileForm)
        End Using
    End Sub
End Class
End Namespace
