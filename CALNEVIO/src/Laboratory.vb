' Holds laboratory settings as mutable properties. String values default to empty, and the other
' values default to False or zero.
Namespace CALNEVIO
Friend Class Laboratory
    Property ConfigurationFile() As String = String.Empty
    Property ConfigFileVersion() As String = String.Empty
    Property CountryName() As String = String.Empty
    Property CountryCode() As String = String.Empty
    Property LaboratoryName() As String = String.Empty
    Property LaboratoryCode() As String = String.Empty
    Property DefaultTestMethod() As Integer
    Property HumanLab() As Boolean
    Property VeterinaryLab() As Boolean
    Property FoodLab() As Boolean
    Property Caliper() As Boolean
    Property CaliperPort() As String = String.Empty
    Property BreakpointReference() As String = String.Empty

    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so callers can read Length or loop over it
    ''' without a null check.
    ''' </summary>
    Public PredefinedExpertRuleSets() As String = New String() {}

    Property GlassMode() As Boolean

End Class
End Namespace
