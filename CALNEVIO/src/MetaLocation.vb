' Pairs one String with a String array and contains no logic.
Namespace CALNEVIO
Friend Structure MetaLocation
    Public ms As String
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Public MetaLocationComponents() As String
End Structure
End Namespace
