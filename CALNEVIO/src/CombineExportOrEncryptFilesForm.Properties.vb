Imports System.Data.SQLite
Imports TorroTec

Imports CALNEVIO.GLASS.Library

Namespace CALNEVIO
Partial Friend Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

#Region "Constants"

#End Region

#Region "Private Properties"
    Private Property EncryptPatientInformation As Boolean
    Private Property EARSNetDataSource As String
    ''' <summary>
    ''' Date properties hold Date.MinValue until assigned, so an unset report period is
    ''' indistinguishable from a real date of that value.
    ''' </summary>
    Private Property WHO_BloodCulture_ReportPeriodStartDate As Date
    Private Property WHO_BloodCulture_ReportPeriodEndDate As Date
    Private Property CALTELIO_ReportPeriodStartDate As Date
    Private Property CALTELIO_ReportPeriodEndDate As Date
    ''' <summary>
    ''' Each PrilaLia value has its own Apply flag, so a value can be held while its filter is off; an
    ''' unset year reads as 0.
    ''' </summary>
    Private Property TelviRen_DataYear As Integer
    Private Property TelviRen_ApplyDataYearFilter As Boolean
    Private Property TelviRen_DataRepresentativeness As String
    Private Property TelviRen_ApplyDataRepresentativenessFilter As Boolean
    Private Property TelviRen_SurveillanceProgram As String
    Private Property TelviRen_ApplySurveillanceProgramFilter As Boolean
    Private Property DalmeRixMonth As Date
    Private Property DalmeRixHashPatientID As Boolean
    Private Property DalmeRixHashSpecimenNumber As Boolean
    ''' <summary>
    ''' As an Integer, this reads 0 when unset and cannot keep leading zeros a user types into the
    ''' override text box.
    ''' </summary>
    Private Property DalmeRixFacilityCodeOverride As Integer


    'Variables to hold GLASS related data.
    Private Property GlassFiles As GLASS.Library.MacroPreparation.AnalysisFiles
    ''' <summary>
    ''' This list is Nothing until assigned, so it must be set before it is enumerated.
    ''' </summary>
    Private Property GlassSelectedMacroList As List(Of String)
    Private Property GlassSelectedYear As Integer

#End Region
End Class
End Namespace
