' Shared read-only strings give one fixed uppercase spelling for each output file format name.
Namespace BacLink
Public Class BacLinkOutputFileFormats
    Public Shared ReadOnly Property dBASE As String = "DBASE"
    ''' <summary>
    ''' Only this value contains a space.
    ''' </summary>
    Public Shared ReadOnly Property CALNEVIO_5 As String = "CALNEVIO 5"
    Public Shared ReadOnly Property Access As String = "ACCESS"
    Public Shared ReadOnly Property NARMS As String = "NARMS"
    Public Shared ReadOnly Property SQLite As String = "SQLITE"
End Class
End Namespace
