' Turns a three-letter English month abbreviation into its month number through the ByRef MM. Any
' other text gives 0 and a fallback date parsed from a separate string.
Imports System.Data.SqlClient
Imports System.Math
Namespace BacLink
Partial Module modImportRoutines


    Private Sub ConvertEnglishMonthNames(l_Month As String, ByRef MM As Integer, l_LocalDateTemp As String, ByRef l_TempDateWindows As Object)
        ' UCase makes the match case-insensitive, so "jan" and "Jan" both give 1.
        Select Case UCase(l_Month)
            Case "JAN"
                MM = 1
            Case "FEB"
                MM = 2
            Case "MAR"
                MM = 3
            Case "APR"
                MM = 4
            Case "MAY"
                MM = 5
            Case "JUN"
                MM = 6
            Case "JUL"
                MM = 7
            Case "AUG"
                MM = 8
            Case "SEP"
                MM = 9
            Case "OCT"
                MM = 10
            Case "NOV"
                MM = 11
            Case "DEC"
                MM = 12
            ' MM = 0 marks an unrecognised month. Only here is l_TempDateWindows assigned. CDate
            ' parses with the current culture and throws if the string is not a valid date.
            Case Else
                MM = 0
                l_TempDateWindows = CDate(l_LocalDateTemp)
        End Select

    End Sub

End Module
End Namespace
