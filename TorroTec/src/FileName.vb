' Stores a file's directory and name separately and rebuilds the full path by joining them.
Namespace TorroTec
Public Class FileName
    Private _FilePath As String
    Private _FileName As String

    Sub New(Optional FileName_ As String = "", Optional FilePath_ As String = "")
        _FilePath = FilePath_
        _FileName = FileName_
    End Sub
    ''' <summary>
    ''' A one-string call binds here rather than to the optional-parameter constructor; "C:\a\b.txt"
    ''' gives name "b.txt" and path "C:\a\".
    ''' </summary>
    Sub New(fullPath_ As String)
        _FileName = IO.Path.GetFileName(fullPath_)
        _FilePath = IO.Path.GetDirectoryName(fullPath_) & IO.Path.DirectorySeparatorChar
    End Sub
    Public ReadOnly Property FilePath As String
        Get
            Return _FilePath
        End Get
    End Property
    Public ReadOnly Property FileName As String
        Get
            Return _FileName
        End Get
    End Property

    Public ReadOnly Property FullPath As String
        Get
            ' Plain concatenation, so FilePath must already end with a separator.
            Return FilePath & FileName
        End Get
    End Property

End Class
End Namespace
