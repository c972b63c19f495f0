' Stand-in for DAO's Recordset, Fields and Field (DAO, a COM library, is not to be had here): a recordset is a view
' of an in-memory DataTable (see Database.vb) with a current record. As in DAO, it opens on the first record, MoveFirst,
' MoveLast and reading a field fail with "No current record." where there is none, AddNew starts a record that Update
' adds. Only the members the program's VB files call.
Namespace DAO

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbText = 10
    End Enum

    Public Class Recordset
        Private ReadOnly m_Table As DataTable
        Private ReadOnly m_View As DataView
        Private m_Position As Integer
        Private m_NewRow As DataRow

        Friend Sub New(ByVal Name As String, ByVal Table As DataTable, ByVal Filter As String, ByVal Sort As String)
            Me.Name = Name
            m_Table = Table
            m_View = New DataView(Table, Filter, Sort, DataViewRowState.CurrentRows)
            For Each column As DataColumn In Table.Columns
                Fields.Append(New Field(Me, column))
            Next
        End Sub

        ''' <summary>The table, query or SQL text the recordset was opened on.</summary>
        Public ReadOnly Property Name As String

        Public ReadOnly Property Fields As New Fields

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return m_View.Count
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                Return m_Position >= m_View.Count
            End Get
        End Property

        Public Sub MoveFirst()
            If m_View.Count = 0 Then Throw New InvalidOperationException("No current record.")
            m_Position = 0
        End Sub

        Public Sub MoveLast(Optional ByVal Options As Integer = 0)
            If m_View.Count = 0 Then Throw New InvalidOperationException("No current record.")
            m_Position = m_View.Count - 1
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("No current record.")
            m_Position += 1
        End Sub

        Public Sub AddNew()
            m_NewRow = m_Table.NewRow()
        End Sub

        ''' <summary>Saves the record begun by AddNew; changes to a present record are saved as they are made.</summary>
        Public Sub Update(Optional ByVal UpdateType As Integer = UpdateTypeEnum.dbUpdateRegular, Optional ByVal Force As Boolean = False)
            If m_NewRow Is Nothing Then Return
            m_Table.Rows.Add(m_NewRow)
            m_NewRow = Nothing
        End Sub

        Public Sub Close()
            m_NewRow = Nothing
        End Sub

        Friend Function CurrentRow() As DataRow
            If m_NewRow IsNot Nothing Then Return m_NewRow
            If EOF Then Throw New InvalidOperationException("No current record.")
            Return m_View(m_Position).Row
        End Function
    End Class

    Public Class Fields
        Private ReadOnly m_Items As New List(Of Field)

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>A field by position (from 0) or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For Each fld As Field In m_Items
                        If String.Equals(fld.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return fld
                    Next
                    Throw New ArgumentException("Item not found in this collection: " & CStr(Index))
                End If
                Return m_Items(CInt(Index))
            End Get
        End Property

        Public Sub Append(ByVal Object_ As Field)
            m_Items.Add(Object_)
        End Sub
    End Class

    ''' <summary>A field of a table definition (name, type, size) or of a recordset (its value in the current record).</summary>
    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Column As DataColumn
        Private ReadOnly m_Type As DataTypeEnum

        Friend Sub New(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Size As Integer)
            Me.Name = Name
            m_Type = Type
            Me.Size = Size
        End Sub

        Friend Sub New(ByVal Recordset As Recordset, ByVal Column As DataColumn)
            m_Recordset = Recordset
            m_Column = Column
            Me.Name = Column.ColumnName
            m_Type = DaoType(Column.DataType)
            Me.Size = If(Column.DataType Is GetType(String), If(Column.MaxLength > 0, Column.MaxLength, 255), SizeOf(m_Type))
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property Type() As Short
            Get
                Return m_Type
            End Get
        End Property

        Public ReadOnly Property Size As Integer

        ''' <summary>Kept as set; zero-length text is always allowed here.</summary>
        Public Property AllowZeroLength() As Boolean

        ''' <summary>The value in the current record (DBNull where empty).</summary>
        Public Property Value() As Object
            Get
                Return m_Recordset.CurrentRow()(m_Column)
            End Get
            Set(ByVal value As Object)
                m_Recordset.CurrentRow()(m_Column) = If(value, DBNull.Value)
            End Set
        End Property

        Friend Shared Function ClrType(ByVal Type As DataTypeEnum) As System.Type
            Select Case Type
                Case DataTypeEnum.dbBoolean : Return GetType(Boolean)
                Case DataTypeEnum.dbByte : Return GetType(Byte)
                Case DataTypeEnum.dbInteger : Return GetType(Short)
                Case DataTypeEnum.dbLong : Return GetType(Integer)
                Case DataTypeEnum.dbSingle : Return GetType(Single)
                Case DataTypeEnum.dbDouble : Return GetType(Double)
                Case DataTypeEnum.dbDate : Return GetType(Date)
                Case Else : Return GetType(String)
            End Select
        End Function

        Private Shared Function DaoType(ByVal Type As System.Type) As DataTypeEnum
            For Each t As DataTypeEnum In [Enum].GetValues(GetType(DataTypeEnum))
                If ClrType(t) Is Type Then Return t
            Next
            Return DataTypeEnum.dbText
        End Function

        Private Shared Function SizeOf(ByVal Type As DataTypeEnum) As Integer
            Select Case Type
                Case DataTypeEnum.dbBoolean, DataTypeEnum.dbByte : Return 1
                Case DataTypeEnum.dbInteger : Return 2
                Case DataTypeEnum.dbLong, DataTypeEnum.dbSingle : Return 4
                Case Else : Return 8
            End Select
        End Function
    End Class

End Namespace
