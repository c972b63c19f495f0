' Holds report data in three nested levels: titled sections, each with titled blocks, each block
' with MessageAndData entries pairing a message with a DataTable.
Namespace CALNEVIO.CALTELIO
Public Class SectionedData
    Public Sub New(sections_() As Section)
        ' ToList copies the array into a new list, so later changes to the caller's array don't
        ' show here; a Nothing array makes ToList throw.
        Sections = sections_.ToList
    End Sub
    ''' <summary>
    ''' Only the reference is read-only; callers can still add or remove sections through the
    ''' returned list.
    ''' </summary>
    ReadOnly Property Sections As List(Of Section)

    Public Class Section
        Public Sub New(sectionTitle_ As String, blocks_() As Block)
            SectionTitle = sectionTitle_
            Blocks = blocks_.ToList
        End Sub

        ReadOnly Property SectionTitle As String
        ReadOnly Property Blocks As List(Of Block)

        Public Class Block
            Public Sub New(blockTitle_ As String, data_() As MessageAndData)
                BlockTitle = blockTitle_
                Data = data_.ToList
            End Sub
            ReadOnly Property BlockTitle As String
            ReadOnly Property Data As List(Of MessageAndData)
        End Class
    End Class

End Class


Public Class MessageAndData
    ''' <summary>
    ''' IncludePercentages is True unless the caller passes False.
    ''' </summary>
    Public Sub New(message_ As String, data_ As DataTable, Optional fieldName_ As String = "", Optional includePercentages_ As Boolean = True)
        Message = message_
        FieldName = fieldName_
        Data = data_
        IncludePercentages = includePercentages_
    End Sub
    Public ReadOnly Property Message As String
    Public ReadOnly Property FieldName As String
    Public ReadOnly Property Data As DataTable
    Public ReadOnly Property IncludePercentages As Boolean
End Class
End Namespace
