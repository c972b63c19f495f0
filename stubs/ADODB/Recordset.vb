' Stand-in for ADODB (ActiveX Data Objects, a COM library not to be had here): Connection, Recordset, Fields, Field
' and the cursor, lock and command enums. The VB files read the code tables through ADODB from CalnevioCodes.mdb, an
' Access file that cannot be read here, so a connection holds in-memory DataTables (empty until rows are added) and a
' recordset opened on a table (adCmdTable) is a view of one of them. As in ADO, setting Filter takes effect at once and
' moves to the first record; String.Empty clears it. Only the members the program's VB files call.
Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum CommandTypeEnum
        adCmdTable = 2
    End Enum

    Public Class Connection
        Friend ReadOnly Tables As New DataSet
    End Class

    Public Class Recordset
        Private m_View As New DataView(New DataTable)
        Private m_Position As Integer

        ''' <summary>Opens the table named Source of the connection (made empty if it has none).</summary>
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, ByVal CursorType As CursorTypeEnum, ByVal LockType As LockTypeEnum, ByVal Options As CommandTypeEnum)
            If Not ActiveConnection.Tables.Tables.Contains(Source) Then ActiveConnection.Tables.Tables.Add(Source)
            m_View = New DataView(ActiveConnection.Tables.Tables(Source))
            m_Position = 0
        End Sub

        ''' <summary>A condition such as [CODE]='X' AND [CLSI]='X'; String.Empty shows every record.</summary>
        Public Property Filter() As Object
            Get
                Return m_View.RowFilter
            End Get
            Set(ByVal value As Object)
                m_View.RowFilter = CStr(value)
                m_Position = 0
            End Set
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return m_View.Count
            End Get
        End Property

        Public ReadOnly Property Fields As New Fields(Me)

        Friend ReadOnly Property Table() As DataTable
            Get
                Return m_View.Table
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If m_Position >= m_View.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return m_View(m_Position).Row
        End Function
    End Class

    Public Class Fields
        Private ReadOnly m_Recordset As Recordset

        Friend Sub New(ByVal Recordset As Recordset)
            m_Recordset = Recordset
        End Sub

        ''' <summary>A field by position (from 0) or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim columns As DataColumnCollection = m_Recordset.Table.Columns
                Dim column As DataColumn = If(TypeOf Index Is String, columns(CStr(Index)), columns(CInt(Index)))
                If column Is Nothing Then Throw New ArgumentException("Item cannot be found in the collection: " & CStr(Index))
                Return New Field(m_Recordset, column)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Column As DataColumn

        Friend Sub New(ByVal Recordset As Recordset, ByVal Column As DataColumn)
            m_Recordset = Recordset
            m_Column = Column
        End Sub

        ''' <summary>The value in the current record (DBNull where empty).</summary>
        Public ReadOnly Property Value() As Object
            Get
                Return m_Recordset.CurrentRow()(m_Column)
            End Get
        End Property
    End Class

End Namespace
