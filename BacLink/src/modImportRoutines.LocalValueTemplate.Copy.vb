' Builds a new string array with one slot per split field index and every slot set to an empty
' string.
Option Explicit On
Imports TorroTec
Imports BacLink.modGlobal
Imports BacLink.modCommon

Namespace BacLink
Partial Module modImportRoutines
    Private Function InitializeLocalValueTemplate() As String()
        ' Visual Basic array bounds are inclusive, so a maximum of 5 gives six slots, indexed 0 to
        ' 5.
        Dim t(CommonFields.MaximumSplitFieldCount) As String
        For i As Integer = 0 To CommonFields.MaximumSplitFieldCount
            ' String slots start as Nothing, so each one is filled explicitly.
            t(i) = String.Empty
        Next
        Return t
    End Function
End Module
End Namespace
