' A DataGridView that paints through an off-screen buffer to reduce flicker.
Namespace CALNEVIO
Friend Class DoubleBufferedDataGridView
    Inherits System.Windows.Forms.DataGridView


    Public Sub New()
        Me.DoubleBuffered = True
    End Sub

End Class
End Namespace
