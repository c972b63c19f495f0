Imports System.Data.OleDb
Namespace CALNEVIO.CALSAZA.Library
''' <summary>
''' Maps specimen codes to export codes through a shared dictionary that is loaded from the
''' CALSAZA_Specimens table only once.
''' </summary>
Friend Class SpecimenCodes
    Private Shared m_SpecimenCodeDictionary As Dictionary(Of String, Integer)
    Public Const DefaultCALSAZACode As Integer = -1

    '-------------------------------------------------------------

    Public Shared Sub Initialize()
        If m_SpecimenCodeDictionary Is Nothing Then m_SpecimenCodeDictionary = GenerateSpecimenDictionary()
    End Sub

    '-------------------------------------------------------------

    Public Shared Function MapSpecimenCode(ByVal CALNEVIO_Code As String) As Integer
        Initialize()

        ' A Nothing code throws here. Codes not in the dictionary return DefaultCALSAZACode.
        Dim loweredCode = CALNEVIO_Code.ToLowerInvariant

        If m_SpecimenCodeDictionary.ContainsKey(loweredCode) Then
            Return m_SpecimenCodeDictionary(loweredCode)
        Else
            Return DefaultCALSAZACode
        End If
    End Function

    '-------------------------------------------------------------

    Private Shared Function GenerateSpecimenDictionary() As Dictionary(Of String, Integer)
        Dim specimenDic As New Dictionary(Of String, Integer)

        Using CALNEVIOConnection As New OleDbConnection(Library.DatabaseHelper.GetCalnevioCodesConnectionString)
            Using command As New OleDbCommand("SELECT CALSAZA_Code, CALNEVIO_Code FROM [CALSAZA_Specimens]", CALNEVIOConnection)
                CALNEVIOConnection.Open()

                Using CALNEVIOReader As OleDbDataReader = command.ExecuteReader

                    Do While CALNEVIOReader.Read
                        Dim calnevioKey As String = CALNEVIOReader("CALNEVIO_Code").ToString
                        ' A null CALSAZA_Code makes this cast throw. The dictionary then stays
                        ' unset, so the next call reloads it.
                        Dim calsazaValue As Integer = CType(CALNEVIOReader("CALSAZA_Code"), Integer)

                        ' Duplicate codes keep the first row read.
                        If Not (specimenDic.ContainsKey(calnevioKey)) Then specimenDic.Add(calnevioKey, calsazaValue)
                    Loop

                End Using
            End Using
        End Using

        Return specimenDic
    End Function

End Class

End Namespace
