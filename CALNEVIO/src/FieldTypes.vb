' Publishes fixed uppercase code strings that name field data types, one shared read-only property
' per type. Trailing underscores keep names such as Boolean_ and Date_ from clashing with Visual
' Basic keywords. Each value is set once when the type initialises and cannot be reassigned.
Namespace TorroTec
Public Class FieldTypes
    Public Shared ReadOnly Property Antibiotic As String = "ANTIBIOTIC"
    Public Shared ReadOnly Property Boolean_ As String = "BOOLEAN"
    Public Shared ReadOnly Property Byte_ As String = "BYTE"
    Public Shared ReadOnly Property Currency As String = "CURR"
    Public Shared ReadOnly Property Date_ As String = "DATE"
    Public Shared ReadOnly Property Double_ As String = "DOUBLE"
    Public Shared ReadOnly Property Integer_ As String = "INTEGER"
    Public Shared ReadOnly Property Long_ As String = "LONG"
    Public Shared ReadOnly Property Memo As String = "MEMO"
    Public Shared ReadOnly Property Numeric As String = "NUMERIC"
    Public Shared ReadOnly Property OLE As String = "OLE"
    Public Shared ReadOnly Property Single_ As String = "SINGLE"
    Public Shared ReadOnly Property Text As String = "TEXT"
End Class
End Namespace
