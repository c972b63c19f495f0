Namespace CALNEVIO.CALSAZA.Library
Friend Class TestMethods

    Public Enum TestMethodCode
        DiskDiffusion = 52
        MIC = 39
        Etest = 41

        Other = 99


    End Enum

    '-------------------------------------------------------------

    Public Shared Function MapTestMethod(ByVal CALNEVIO_Code As Integer) As TestMethodCode

        ' Only CALNEVIO codes 0, 1 and 2 have export equivalents. Every other value, negatives
        ' included, becomes Other (99).
        Select Case CALNEVIO_Code
            Case 0 ' DD 
                Return TestMethodCode.DiskDiffusion
            Case 1 ' MIC
                Return TestMethodCode.MIC
            Case 2 ' ETEST
                Return TestMethodCode.Etest
            Case Else
                Return TestMethodCode.Other
        End Select

    End Function


End Class


End Namespace
