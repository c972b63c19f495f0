' Shows a dialog for choosing the antibiotic guidelines a laboratory uses and writes the choice to
' the shared import-file configuration, where other code can read it after the form closes.
Namespace BacLink
Friend Class frmGetGuidelines
	Inherits TorroTec.FormTemplate

    Private Sub frmGetGuidelines_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        LoadGuidelines(cmbGuidelines)
    End Sub

    Protected Overrides Sub ApplyTranslations()
            cmdCancel.Text = TorroTec.TorroTec_Resources.Resources.Cancel1
            cmdOK.Text = TorroTec.TorroTec_Resources.Resources.OK1
            Label1.Text = TorroTec.TorroTec_Resources.Resources.SelectTheAntibioticGuidelinesUsedByTheLaboratory
            Me.Text = TorroTec.TorroTec_Resources.Resources.Guidelines
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancelling blanks the setting rather than keeping an earlier value, so an empty string
        ' marks "no guideline chosen".
        BaclinkConfig.ImportFile.TestGuidelines = ""
        Me.Close()
	End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Upper-casing the combo text means "clsi" and "CLSI" are stored alike.
        BaclinkConfig.ImportFile.TestGuidelines = UCase(cmbGuidelines.Text)
        Me.Close()
    End Sub

End Class
End Namespace
