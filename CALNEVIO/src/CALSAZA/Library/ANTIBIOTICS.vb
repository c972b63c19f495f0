Option Explicit On
Option Strict On

Imports System.Data.OleDb

Namespace CALNEVIO.CALSAZA.Library

    ''' <summary>
    ''' Maps CALNEVIO antibiotic codes to integer CALSAZA codes read from the CALSAZA_Antibiotics table of
    ''' the CALNEVIO codes database.
    ''' </summary>
    Class Antibiotics

#Region " Member Variables "

        '' Utilizing a dictionary for fast mapping of CALNEVIO codes into CALSAZA codes
        Private Shared m_AntibioticDictionary As Dictionary(Of String, Integer)

#End Region

#Region " Constants "

        '' Value returned when a drug code entry is not found
        Public Const DefaultCALSAZACode As Integer = -1

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' The table is read on first use and kept for the life of the process. Edits to the table
        ''' after that are not seen.
        ''' </summary>
        Public Shared Sub Initialize()

            '' Create dictionary if it does not yet exist
            If (m_AntibioticDictionary Is Nothing) Then m_AntibioticDictionary = GenerateAntibioticDictionary()

        End Sub

        ''' <summary>
        ''' Lookup is an exact, case-sensitive match, unlike Departments and Organisms, which
        ''' lowercase the input. Unknown codes return DefaultCALSAZACode (-1), and a Nothing code
        ''' makes ContainsKey throw.
        ''' </summary>
        Public Shared Function MapAntibioticCode(ByVal CALNEVIO_Code As String) As Integer

            '' Initialize dictionary
            Initialize()

            If (m_AntibioticDictionary.ContainsKey(CALNEVIO_Code)) Then

                Return m_AntibioticDictionary(CALNEVIO_Code)

            Else

                Return DefaultCALSAZACode

            End If

        End Function

#End Region

#Region " Private Methods "

        Private Shared Function GenerateAntibioticDictionary() As Dictionary(Of String, Integer)

            '' Declarations
            Dim antibioticDictionary As Dictionary(Of String, Integer)
            Dim query As String
            Dim CALNEVIO_Code As String
            Dim CALSAZA_Code As Integer

            '' Instantiate dictionary
            antibioticDictionary = New Dictionary(Of String, Integer)

            '' Read table of antibiotics from CALNEVIO codes file and update dictionary accordingly
            Using connection As New OleDbConnection(DatabaseHelper.GetCalnevioCodesConnectionString())
                query = "SELECT CALSAZA_Code, CALNEVIO_Code FROM [CALSAZA_Antibiotics]"

                Using cmd As New OleDbCommand(query, connection)
                    connection.Open()

                    Using reader As OleDbDataReader = cmd.ExecuteReader()

                        While (reader.Read())
                            CALNEVIO_Code = reader("CALNEVIO_Code").ToString()
                            ' A null CALSAZA_Code makes CInt throw, which aborts the whole load.
                            CALSAZA_Code = CInt(reader("CALSAZA_Code"))
                            ' When a CALNEVIO code appears more than once, the first row read wins
                            ' and later rows are ignored.
                            If (Not antibioticDictionary.ContainsKey(CALNEVIO_Code)) Then
                                antibioticDictionary.Add(CALNEVIO_Code, CALSAZA_Code)
                            End If
                        End While

                    End Using
                End Using
            End Using

            Return antibioticDictionary

        End Function

#End Region

    End Class

End Namespace
