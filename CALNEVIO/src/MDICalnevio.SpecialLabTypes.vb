' Opens the configured documentation folder with the shell when the Documentation menu item is
' clicked; if that folder is missing, it asks the user to configure it and calls the
' file-locations menu handler. It also holds fixed, shared laboratory type codes for use inside
' the form.
Imports System.IO

Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form

    Private Class SpecialLabTypes
        Public Shared ReadOnly LabFromData As String = "LABFROMDATA"
        Public Shared ReadOnly EarssLab As String = "EARSSLAB"
        Public Shared ReadOnly TessyLab As String = "TESSYLAB"
        Public Shared ReadOnly ElretiaLab As String = "ELRETIALAB"
        Public Shared ReadOnly EucastLab As String = "EUCASTLAB"
        Public Shared ReadOnly GlassLab As String = "GLASSLAB"
    End Class

    Private Sub DocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationToolStripMenuItem.Click
        If Directory.Exists(g_ApplicationDocumentPath) Then
            Process.Start(g_ApplicationDocumentPath)
        Else
            MessageBox.Show("Please configure the documentation path.")
            ' The same sender and event arguments are passed through, so the file-locations
            ' handler runs just as a direct click on its menu item would.
            mnuFileLocations_Click(sender, e)
        End If
    End Sub
End Class
End Namespace
