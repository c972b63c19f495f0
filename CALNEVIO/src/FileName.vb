' Holds one file location twice: the Display fields give the original, and FilePath/FileName give
' the copy actually opened. When the file is not mapped, both pairs are equal.
Namespace TorroTec
Public Structure FileName

    Public Sub New(Optional ByVal DisplayName_ As String = "", Optional ByVal DisplayPath_ As String = "", Optional ByVal FilePath_ As String = "", Optional ByVal FileName_ As String = "")
        Me.DisplayName = DisplayName_
        Me.DisplayPath = DisplayPath_
        Me.FilePath = FilePath_
        Me.FileName = FileName_
    End Sub

    Public DisplayName As String
    Public DisplayPath As String
    Public FilePath As String
    Public FileName As String

End Structure
End Namespace
