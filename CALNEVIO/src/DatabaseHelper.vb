' Builds Jet OLE DB connection strings for Access databases and reads the identity value created
' by the last insert on a connection.
Imports System.Data.OleDb

Namespace CALNEVIO
Friend Class DatabaseHelper

    Public Shared Function GetAccessConnectionString(ByVal dbPath As String) As String
        Return String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';", dbPath)
    End Function

    Public Shared Function GetCalnevioCodesConnectionString() As String
        ' g_ApplicationCodePath is joined to the file name with no separator, so it must end with
        ' a backslash.
        Return GetAccessConnectionString(String.Format("{0}{1}", MainModule.g_ApplicationCodePath, "CalnevioCodes.mdb"))
    End Function

    Public Shared Function GetLastInsertID(ByVal connection As OleDbConnection, Optional ByVal defaultID As Integer = -1) As Integer
        Using command As New OleDbCommand("SELECT @@IDENTITY", connection)
            Try
                ' Any failure returns defaultID, including a scalar that is not a boxed Integer.
                Return DirectCast(command.ExecuteScalar, Integer)
            Catch ex As Exception
                Return defaultID
            End Try
        End Using
    End Function

End Class
End Namespace
