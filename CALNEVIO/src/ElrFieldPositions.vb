' Holds one Integer per report field, with further values grouped under a CoreFieldPositions
' member. The structure has no logic, so the code that fills it decides what each number means. As
' a Structure it is a value type, so assigning it to another variable copies every Integer.
Namespace CALNEVIO
Friend Structure ElrFieldPositions
    Public CoreFields As CoreFieldPositions
    ''' <summary>
    ''' Any field left unassigned stays at the Integer default of 0, which cannot be told apart from
    ''' a deliberate 0.
    ''' </summary>
    Public Race, Ethnicity, DeathIndicator, DeathDate, DeathTime As Integer
    Public PatientStreet, PatientStreet2, PatientCity, PatientState As Integer
    Public PatientZipcode, PatientPhone, PatientCounty, PatientSSN As Integer
    Public PatientClass, VisitNumber, AdmissionType As Integer
    Public ReportDate, ReportTime, ReportStatus, SpecimenSite As Integer
    Public OrderingProviderCode, OrderingProviderFirstName, OrderingProviderLastName, OrderingProviderMiddleName, OrderingProviderDegree As Integer
    Public OrderingProviderStreet, OrderingProviderStreet2, OrderingProviderCity, OrderingProviderState, OrderingProviderZipcode, OrderingProviderPhone As Integer
    Public OrderingFacilityName, OrderingFacilityStreet, OrderingFacilityStreet2 As Integer
    Public OrderingFacilityCity, OrderingFacilityState, OrderingFacilityPhone As Integer
    Public LoincCode, TestResult As Integer
End Structure
End Namespace
