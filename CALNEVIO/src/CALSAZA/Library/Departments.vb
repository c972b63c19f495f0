Option Explicit On
Option Strict On

Imports System.Data.OleDb

Namespace CALNEVIO.CALSAZA.Library

    ''' <summary>
    ''' Maps CALNEVIO department (patient type) codes to CALSAZA department codes read from the
    ''' CALSAZA_Departments table.
    ''' </summary>
    Class Departments

#Region " Member Variables "

        '' Utilizing a dictionary for fast mapping of CALNEVIO codes into CALSAZA codes
        Private Shared m_DepartmentDictionary As Dictionary(Of String, Integer)

#End Region

#Region " Constants "

        '' Value returned when a department code entry is not found
        Public Const DefaultCALSAZACode As Integer = -1
        ''' <summary>
        ''' This is the fallback key for unmapped codes. The table must contain a row whose
        ''' CALNEVIO_Code is "unk" in any letter case, or every unmapped lookup throws KeyNotFoundException.
        ''' </summary>
        Private Const UnknownCALNEVIODepartment As String = "unk"

#End Region

#Region " Public Methods "

        Public Shared Sub Initialize()

            '' Create dictionary if it does not yet exist
            If (m_DepartmentDictionary Is Nothing) Then m_DepartmentDictionary = GenerateDepartmentDictionary()

        End Sub

        ''' <summary>
        ''' The input is lowercased, and table keys are stored lowercased, so matching ignores
        ''' letter case. Unknown codes return the "unk" row's value rather than
        ''' DefaultCALSAZACode. The code must not be Nothing.
        ''' </summary>
        Public Shared Function MapDepartment(ByVal CALNEVIO_Code As String) As Integer

            '' Initialize dictionary
            Initialize()

            '' Convert department code to lowercase for comparison
            CALNEVIO_Code = CALNEVIO_Code.ToLowerInvariant()

            If (m_DepartmentDictionary.ContainsKey(CALNEVIO_Code)) Then

                Return m_DepartmentDictionary(CALNEVIO_Code)

            Else

                Return m_DepartmentDictionary(UnknownCALNEVIODepartment)

            End If

        End Function


#End Region

#Region " Private Methods "

        Private Shared Function GenerateDepartmentDictionary() As Dictionary(Of String, Integer)

            '' Declarations
            Dim departmentDictionary As Dictionary(Of String, Integer)
            Dim query As String
            Dim CALNEVIO_Code As String
            Dim CALSAZA_Code As Integer

            '' Instantiate dictionary
            departmentDictionary = New Dictionary(Of String, Integer)

            '' Read table of departments from CALNEVIO codes file and update dictionary accordingly
            Using connection As New OleDbConnection(DatabaseHelper.GetCalnevioCodesConnectionString())
                query = "SELECT CALSAZA_Code, CALNEVIO_Code FROM [CALSAZA_Departments]"

                Using cmd As New OleDbCommand(query, connection)
                    connection.Open()

                    Using reader As OleDbDataReader = cmd.ExecuteReader()

                        While (reader.Read())
                            CALNEVIO_Code = reader("CALNEVIO_Code").ToString().ToLowerInvariant()
                            CALSAZA_Code = CInt(reader("CALSAZA_Code"))
                            ' For a repeated CALNEVIO code, the first row wins. Codes that differ
                            ' only in case are treated as the same key.
                            If (Not departmentDictionary.ContainsKey(CALNEVIO_Code)) Then
                                departmentDictionary.Add(CALNEVIO_Code, CALSAZA_Code)
                            End If
                        End While

                    End Using
                End Using
            End Using

            Return departmentDictionary

        End Function

#End Region

    End Class

End Namespace
