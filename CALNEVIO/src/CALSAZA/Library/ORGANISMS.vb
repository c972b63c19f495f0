Option Explicit On
Option Strict On

Imports System.Data.OleDb

Namespace CALNEVIO.CALSAZA.Library

    ''' <summary>
    ''' Maps CALNEVIO organism codes to CALSAZA organism codes from CALSAZA_Organisms, the same table
    ''' GenerateSQL joins to select isolates.
    ''' </summary>
    Class Organisms

#Region " Member Variables "

        '' Utilizing a dictionary for fast mapping of CALNEVIO codes into CALSAZA codes
        Private Shared m_OrganismDictionary As Dictionary(Of String, Integer)
        Private Const ParameterTemplate As String = "@org{0}"

#End Region

#Region " Constants "

        '' Value returned when a organism code entry is not found
        Public Const DefaultCALSAZACode As Integer = -1

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' The table is read on first use and kept for the life of the process.
        ''' </summary>
        Public Shared Sub Initialize()

            '' Create dictionary if it does not yet exist
            If (m_OrganismDictionary Is Nothing) Then m_OrganismDictionary = GenerateOrganismDictionary()

        End Sub

        ''' <summary>
        ''' The input is lowercased, but keys are stored as read from the table, so only lowercase
        ''' table codes can match. Anything else returns DefaultCALSAZACode (-1). The code must not be
        ''' Nothing.
        ''' </summary>
        Public Shared Function MapOrganismCode(ByVal CALNEVIO_Code As String) As Integer

            '' Initialize dictionary
            Initialize()

            '' Convert organism to lowercase for comparison
            CALNEVIO_Code = CALNEVIO_Code.ToLowerInvariant()

            If (m_OrganismDictionary.ContainsKey(CALNEVIO_Code)) Then

                Return m_OrganismDictionary(CALNEVIO_Code)

            Else

                Return DefaultCALSAZACode

            End If

        End Function

#End Region

#Region " Private Methods "

        Private Shared Function GenerateOrganismDictionary() As Dictionary(Of String, Integer)

            '' Declarations
            Dim organismDictionary As Dictionary(Of String, Integer)
            Dim query As String
            Dim CALNEVIO_Code As String
            Dim CALSAZA_Code As Integer

            '' Instantiate dictionary
            organismDictionary = New Dictionary(Of String, Integer)

            '' Read table of organisms from CALNEVIO codes file and update dictionary accordingly
            Using connection As New OleDbConnection(DatabaseHelper.GetCalnevioCodesConnectionString())
                query = "SELECT CALSAZA_Code, CALNEVIO_Code FROM [CALSAZA_Organisms]"

                Using cmd As New OleDbCommand(query, connection)
                    connection.Open()

                    Using reader As OleDbDataReader = cmd.ExecuteReader()

                        While (reader.Read())
                            CALNEVIO_Code = reader("CALNEVIO_Code").ToString()
                            ' A null CALSAZA_Code makes CInt throw, which aborts the whole load.
                            CALSAZA_Code = CInt(reader("CALSAZA_Code"))
                            ' For a repeated CALNEVIO code, the first row read wins.
                            If (Not organismDictionary.ContainsKey(CALNEVIO_Code)) Then
                                organismDictionary.Add(CALNEVIO_Code, CALSAZA_Code)
                            End If
                        End While

                    End Using
                End Using
            End Using

            Return organismDictionary

        End Function

#End Region

    End Class

End Namespace
