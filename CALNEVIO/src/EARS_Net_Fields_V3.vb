' Holds a fixed set of field-name strings as shared read-only properties. Each one returns text
' identical to its own property name, so other code can name a field through a compile-checked
' member rather than a typed literal.
Namespace CALNEVIO
''' <summary>
''' Every member is shared, so values are read through the class name without creating an instance.
''' Each auto-property is set once by its initialiser and cannot be reassigned.
''' </summary>
Public Class EARS_Net_Fields_V3

#Region "Property"
    'EARS-Net fields
    Public Shared ReadOnly Property RecordID As String = "RecordID"
    ''' <summary>
    ''' The returned text comes from the initialiser, not the member name, so renaming a property
    ''' leaves its string unchanged; edit both to keep them equal.
    ''' </summary>
    Public Shared ReadOnly Property RecordType As String = "RecordType"
    Public Shared ReadOnly Property RecordTypeVersion As String = "RecordTypeVersion"
    Public Shared ReadOnly Property ReportingCountry As String = "ReportingCountry"
    Public Shared ReadOnly Property Status As String = "Status"
    Public Shared ReadOnly Property Subject As String = "Subject"
    Public Shared ReadOnly Property DateUsedForStatistics As String = "DateUsedForStatistics"
    Public Shared ReadOnly Property DataSource As String = "DataSource"
    Public Shared ReadOnly Property Antibiotic As String = "Antibiotic"
    Public Shared ReadOnly Property Age As String = "Age"
    Public Shared ReadOnly Property DateOfHospitalisation As String = "DateOfHospitalisation"
    Public Shared ReadOnly Property DiskLoad As String = "DiskLoad"
    Public Shared ReadOnly Property ESBL As String = "ESBL"
    Public Shared ReadOnly Property Gender As String = "Gender"
    Public Shared ReadOnly Property HospitalID As String = "HospitalID"
    Public Shared ReadOnly Property HospitalUnitType As String = "HospitalUnitType"
    Public Shared ReadOnly Property IsolateID As String = "IsolateID"
    Public Shared ReadOnly Property LaboratoryCode As String = "LaboratoryCode"
    Public Shared ReadOnly Property Pathogen As String = "Pathogen"
    Public Shared ReadOnly Property PatientCounter As String = "PatientCounter"
    Public Shared ReadOnly Property PatientType As String = "PatientType"
    Public Shared ReadOnly Property ResultCarbapenemases As String = "ResultCarbapenemases"
    ''' <summary>
    ''' The gradient, MIC and zone result groups share the "Result" prefix and differ by suffix.
    ''' Gradient and MIC each have Sign, SIR and Value, while zone has only SIR and Value.
    ''' </summary>
    Public Shared ReadOnly Property ResultGradSign As String = "ResultGradSign"
    Public Shared ReadOnly Property ResultGradSIR As String = "ResultGradSIR"
    Public Shared ReadOnly Property ResultGradValue As String = "ResultGradValue"
    Public Shared ReadOnly Property ResultMICSign As String = "ResultMICSign"
    Public Shared ReadOnly Property ResultMICSIR As String = "ResultMICSIR"
    Public Shared ReadOnly Property ResultMICValue As String = "ResultMICValue"
    Public Shared ReadOnly Property ResultPbp2aAggl As String = "ResultPbp2aAggl"
    Public Shared ReadOnly Property ResultPCRMec As String = "ResultPCRMec"
    Public Shared ReadOnly Property ResultZoneSIR As String = "ResultZoneSIR"
    Public Shared ReadOnly Property ResultZoneValue As String = "ResultZoneValue"
    Public Shared ReadOnly Property Serotype As String = "Serotype"
    ''' <summary>
    ''' This plain SIR field is separate from the per-method SIR fields above.
    ''' </summary>
    Public Shared ReadOnly Property SIR As String = "SIR"
    Public Shared ReadOnly Property Specimen As String = "Specimen"
    Public Shared ReadOnly Property ReferenceGuidelinesSIR As String = "ReferenceGuidelinesSIR"
#End Region

End Class
End Namespace
