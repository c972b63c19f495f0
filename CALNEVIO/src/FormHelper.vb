' Opens a form as a centred modal dialog owned by the parent and returns its DialogResult.
Namespace CALNEVIO
Friend Class FormHelper
    Public Shared Function ShowModalChild(ByVal parent As System.Windows.Forms.Form, ByVal child As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
        child.Owner = parent
        child.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        Return child.ShowDialog()
    End Function
End Class
End Namespace
