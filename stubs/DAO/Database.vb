' Stand-in for DAO (Data Access Objects, a COM library not to be had here): DBEngine, Workspace, Database, TableDef,
' QueryDef and their collections. The VB files open only Access .mdb files (temporary work files made empty by
' CreateAccessFile), which cannot be read here, so a database is an in-memory DataSet kept by file path for the life
' of the program: CreateDatabase starts it empty, OpenDatabase finds it again (or starts it empty), and Close keeps it.
' Only the members the program's VB files call.
Namespace DAO

    Public Enum RecordsetTypeEnum
        dbOpenDynaset = 2
    End Enum

    Public Enum UpdateTypeEnum
        dbUpdateRegular = 1
    End Enum

    Public Class DBEngine
        Private Shared ReadOnly s_Databases As New Dictionary(Of String, Database)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Workspace As New Workspace(Me)

        Public ReadOnly Property Workspaces(ByVal Index As Integer) As Workspace
            Get
                If Index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(Index))
                Return m_Workspace
            End Get
        End Property

        Public Function OpenDatabase(ByVal Name As String) As Database
            SyncLock s_Databases
                Dim db As Database = Nothing
                If Not s_Databases.TryGetValue(Name, db) Then
                    db = New Database(Name)
                    s_Databases(Name) = db
                End If
                Return db
            End SyncLock
        End Function

        Friend Function CreateDatabase(ByVal Name As String) As Database
            SyncLock s_Databases
                Dim db As New Database(Name)
                s_Databases(Name) = db
                Return db
            End SyncLock
        End Function
    End Class

    ''' <summary>The class behind New DAO.DBEngineClass().</summary>
    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspace
        Private ReadOnly m_Engine As DBEngine

        Friend Sub New(ByVal Engine As DBEngine)
            m_Engine = Engine
        End Sub

        ''' <summary>A new, empty database; the locale (sort order) is not used here.</summary>
        Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String, Optional ByVal Options As Object = Nothing) As Database
            Return m_Engine.CreateDatabase(Name)
        End Function
    End Class

    Public Class Database
        Friend ReadOnly Tables As New DataSet

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        ''' <summary>The file path the database was opened with.</summary>
        Public ReadOnly Property Name As String

        Public ReadOnly Property TableDefs As New TableDefs(Me)

        Public ReadOnly Property QueryDefs As New QueryDefs

        Public Function CreateTableDef(ByVal Name As String) As TableDef
            Return New TableDef(Name)
        End Function

        Public Function CreateQueryDef(ByVal Name As String, ByVal SQLText As String) As QueryDef
            Dim qdf As New QueryDef(Name, SQLText)
            QueryDefs.Add(qdf)
            Return qdf
        End Function

        ''' <summary>
        ''' A table, a saved query or a SELECT statement:
        ''' SELECT [DISTINCT] * | [a], [b] FROM [table] [WHERE condition] [ORDER BY [a] [DESC], ...],
        ''' where the condition is written as a DataColumn expression ([a] = 'x' AND [b] = '').
        ''' A table or SELECT * gives an updatable recordset; DISTINCT or a column list gives a copy.
        ''' </summary>
        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing) As Recordset
            If Tables.Tables.Contains(Name) Then Return New Recordset(Name, Tables.Tables(Name), String.Empty, String.Empty)
            Dim sql As String = Name
            Dim qdf As QueryDef = QueryDefs.Find(Name)
            If qdf IsNot Nothing Then sql = qdf.SQL
            Dim m As Match = Regex.Match(sql, "^\s*SELECT\s+(DISTINCT\s+)?(.+?)\s+FROM\s+\[?([^\]]+?)\]?(?:\s+WHERE\s+(.+?))?(?:\s+ORDER\s+BY\s+(.+?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Throw New ArgumentException("Cannot find the input table or query '" & Name & "'.")
            Dim table As DataTable = Tables.Tables(m.Groups(3).Value)
            If table Is Nothing Then Throw New ArgumentException("Cannot find the input table or query '" & m.Groups(3).Value & "'.")
            Dim columns As String = m.Groups(2).Value.Trim()
            If columns = "*" AndAlso Not m.Groups(1).Success Then
                Return New Recordset(Name, table, m.Groups(4).Value, m.Groups(5).Value)
            End If
            Dim view As New DataView(table, m.Groups(4).Value, m.Groups(5).Value, DataViewRowState.CurrentRows)
            Dim names As String() = If(columns = "*",
                (From c As DataColumn In table.Columns Select c.ColumnName).ToArray(),
                (From c In columns.Split(","c) Select c.Trim().Trim("["c, "]"c)).ToArray())
            Return New Recordset(Name, view.ToTable(table.TableName, m.Groups(1).Success, names), String.Empty, String.Empty)
        End Function

        Public Sub Close()
        End Sub
    End Class

    Public Class TableDefs
        Private ReadOnly m_Database As Database

        Friend Sub New(ByVal Database As Database)
            m_Database = Database
        End Sub

        ''' <summary>Makes the table of the definition in the database.</summary>
        Public Sub Append(ByVal Object_ As TableDef)
            Dim table As New DataTable(Object_.Name)
            For i As Integer = 0 To Object_.Fields.Count - 1
                Dim fld As Field = Object_.Fields(i)
                Dim column As DataColumn = table.Columns.Add(fld.Name, Field.ClrType(fld.Type))
                If column.DataType Is GetType(String) AndAlso fld.Size > 0 Then column.MaxLength = fld.Size
            Next
            m_Database.Tables.Tables.Add(table)
        End Sub
    End Class

    Public Class TableDef

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property Fields As New Fields

        Public Function CreateField(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Size As Integer) As Field
            Return New Field(Name, Type, Size)
        End Function
    End Class

    Public Class QueryDefs
        Private ReadOnly m_Items As New Dictionary(Of String, QueryDef)(StringComparer.OrdinalIgnoreCase)

        Friend Sub Add(ByVal Item As QueryDef)
            m_Items.Add(Item.Name, Item)
        End Sub

        Friend Function Find(ByVal Name As String) As QueryDef
            Dim qdf As QueryDef = Nothing
            m_Items.TryGetValue(Name, qdf)
            Return qdf
        End Function

        Public Sub Delete(ByVal Name As String)
            m_Items.Remove(Name)
        End Sub
    End Class

    Public Class QueryDef

        Friend Sub New(ByVal Name As String, ByVal SQLText As String)
            Me.Name = Name
            Me.SQL = SQLText
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property SQL As String
    End Class

End Namespace
