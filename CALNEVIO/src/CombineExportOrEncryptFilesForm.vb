' Holds the designer-generated part of a form for combining, exporting or encrypting data files,
' plus the state its options are kept in. The constructor builds the controls, and Dispose
' releases both the component container and the background worker held in WorkerThread. The
' private fields and auto-properties keep the option values with their starting defaults:
' patient-information encryption, report-period dates, IXROVIO-NET month, hashing and
' facility-code settings, GLASS macro, year and date-filter choices, and the line-list layout.
' Progress is exposed to listeners through the CombineReportProgress event.
Option Explicit On

Imports CALNEVIO.GLASS.Library
Imports CALNEVIO.GLASS.Library.MacroPreparation
Imports DocumentFormat.OpenXml
Imports System.Drawing
Imports CALNEVIO.Interpretation
Imports System.ComponentModel

Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New must come first in a VB constructor, so the TorroTec.FormTemplate base is fully
    ''' built before InitializeComponent creates this form's controls and wires them up.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed objects are released only when Disposing is True. On the finalizer path (False)
        ' both blocks are skipped and only the base call runs.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose
            End If
            ' WorkerThread stays Nothing until a BackgroundWorker is assigned to it, so this check
            ' stops a NullReferenceException when the form closes without one.
            If Not (WorkerThread Is Nothing) Then
                WorkerThread.Dispose
            End If
        End If
        ' The base call runs whatever Disposing is, so the inherited form always releases its own
        ' resources.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
    Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind directly to the events of these
    ''' controls.
    ''' </summary>
    Public WithEvents StopAnalysisButton As System.Windows.Forms.Button
    Public WithEvents EARSNetDataSourceTextBox As System.Windows.Forms.TextBox
    Public WithEvents EncryptPatientInformationCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents CombineFileFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UseDalmeRixDateRangeCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents DalmeRix_DatePanel As System.Windows.Forms.Panel
    Friend WithEvents HashDalmeRixSpecimenNumber As System.Windows.Forms.CheckBox
    Friend WithEvents GLASS_UseDateFilterCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents ConfigureEncryptionSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ExportDatesPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportDates_ReportPeriodEndDateLabel As System.Windows.Forms.Label
    Friend WithEvents ExportDates_ReportPeriodStartDateLabel As System.Windows.Forms.Label
    Friend WithEvents ExportDates_ReportPeriodEndDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ExportDates_ReportPeriodStartDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ExportOptions_VerticalAntimicrobialsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportOptions_HorizontalAntimicrobialsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportOptions_TestInterpretationsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportOptions_TestResultsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportOptions_MeasurementsAndInterpretationsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExportOptions_HorizontalVerticalGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExportOptions_IsolatesButton As System.Windows.Forms.Button
    Friend WithEvents ExportOptions_OrganismsButton As System.Windows.Forms.Button
    Friend WithEvents OutputFileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GLASS_ExportToDHIS2Checkbox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents DalmeRixFacilityCodeOverrideTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DalmeRixFacilityCodeOverrideLabel As System.Windows.Forms.Label
    Friend WithEvents RIS_CSF As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Anorectal As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_LowerRespiratoryTract As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Pharyngeal As System.Windows.Forms.CheckBox
    Friend WithEvents SamplePharyngeal As System.Windows.Forms.CheckBox
    Friend WithEvents SampleLowerResp As System.Windows.Forms.CheckBox
    Friend WithEvents SampleCSF As System.Windows.Forms.CheckBox
    Friend WithEvents SampleAnorectal As System.Windows.Forms.CheckBox
    Friend WithEvents EGASP_Panel As System.Windows.Forms.Panel
    Friend WithEvents EGASP_InstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents PrilaLia_Panel As System.Windows.Forms.Panel
    Friend WithEvents PrilaLia_SurveillanceProgramDropDown As System.Windows.Forms.ComboBox
    Friend WithEvents PrilaLia_SurveillanceProgramLabel As System.Windows.Forms.Label
    Friend WithEvents PrilaLia_DataYear As System.Windows.Forms.ComboBox
    Friend WithEvents PrilaLia_DataYearLabel As System.Windows.Forms.Label
    Friend WithEvents PrilaLia_DataRepresentativenessLabel As System.Windows.Forms.Label
    Friend WithEvents PrilaLia_DataRepresentativenessDropDown As System.Windows.Forms.ComboBox
    Friend WithEvents WelveTecs_DataYearPanel As System.Windows.Forms.Panel
    Friend WithEvents WelveTecs_DataYearLabel As System.Windows.Forms.Label
    Friend WithEvents WelveTecs_DataYearSelection As System.Windows.Forms.ComboBox
    Friend WithEvents PrilaLia_ApplySurvProgFilterCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents PrilaLia_ApplyDataRepFilterCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents PrilaLia_ApplyDataYearFilterCheckbox As System.Windows.Forms.CheckBox
#End Region

    Private Const MODULE_NAME As String = "CombineExportOrEncryptFilesForm"

    ''' <summary>
    ''' An array declared without bounds is Nothing until it is sized or assigned, so code must
    ''' check it before reading its length.
    ''' </summary>
    Private m_CombineDataFiles() As TorroTec.FileName
    Private m_CombineFileFormat As String
    Private m_OutputFilePath As String
    Private m_OutputFileName As String
    Private m_InputDataFileFormat As String

    ' Encryption / Text export properties
    Private Property EncryptPatientInformation As Boolean = True
    ''' <summary>
    ''' The data source starts as an empty string rather than Nothing, so length checks and
    ''' comparisons on it work without a null test.
    ''' </summary>
    Private Property EARSNetDataSource As String = String.Empty
    ''' <summary>
    ''' Nothing assigned to a Date gives Date.MinValue, not a null. An unset start or end date
    ''' therefore compares as earlier than every real date and cannot be told apart from MinValue
    ''' itself. The same holds for the other Date properties here, including DalmeRixMonth.
    ''' </summary>
    Private Property WHO_BloodCulture_ReportPeriodStartDate As Date = Nothing
    Private Property WHO_BloodCulture_ReportPeriodEndDate As Date = Nothing
    Private Property CALTELIO_ReportPeriodStartDate As Date = Nothing
    Private Property CALTELIO_ReportPeriodEndDate As Date = Nothing

    ' Data Year for QUARIVAN-Oies

    ' Apply Data Year filter for QUARIVAN-Oies

    ' Data Representativeness filter for QUARIVAN-Oies
    Private Property TelviRen_DataRepresentativeness As String = String.Empty

    ' Surveillance Program filter for QUARIVAN-Oies
    Private Property TelviRen_SurveillanceProgram As String = String.Empty

    ' IXROVIO-NET
    Private Property DalmeRixMonth As Date = Nothing
    ''' <summary>
    ''' Both hashing flags start as True, so the patient ID and specimen number options begin
    ''' switched on until the user clears them.
    ''' </summary>
    Private Property DalmeRixHashPatientID As Boolean = True
    Private Property DalmeRixHashSpecimenNumber As Boolean = True

    ' IXROVIO-NET Facility Code Override
    Private Shared ReadOnly DalmeRixFacilityCodeRegex As New Text.RegularExpressions.Regex("^\d{4,5}$", Text.RegularExpressions.RegexOptions.Compiled)
    ''' <summary>
    ''' The value -1 can never come from text the regex accepts, which is four or five digits only.
    ''' For example, "1234" and "12345" match, while "123", "123456" and "12a4" do not. It therefore
    ''' marks that no override has been set, and any accepted code, at most 99999, fits in an
    ''' Integer.
    ''' </summary>
    Private Property DalmeRixFacilityCodeOverride As Integer = -1

    ' GLASS
    ''' <summary>
    ''' The list is created with the form, so items can be added without a null check.
    ''' </summary>
    Private Property GlassSelectedMacroList As New List(Of String)
    ''' <summary>
    ''' The value -1 is not a real year, so it keeps a year that has not been chosen apart from any
    ''' valid selection.
    ''' </summary>
    Private Property GlassSelectedYear As Integer = -1
    ''' <summary>
    ''' The GLASS date filter starts switched on.
    ''' </summary>
    Private Property GlassUseDateFilter As Boolean = True

    ' WHO LineList Export Options
    Private Property TextExport_HorizontalAntimicrobialResults As Boolean = True
    ''' <summary>
    ''' The defaults pair a horizontal antimicrobial layout with test results rather than
    ''' interpretations, matching the two radio-button groups in the export options.
    ''' </summary>
    Private Property ExportOptions_TestInterpretations As Boolean = False

#Region "Export File Fields"

#End Region

    ''' <summary>
    ''' The DHIS2 options object is Nothing until it is assigned, so it must be checked before any
    ''' of its members are read.
    ''' </summary>
    Private GLASS_DHIS2_Options As TorroTec.DHIS2.Options

    ''' <summary>
    ''' The worker is declared without WithEvents, so its DoWork, ProgressChanged and
    ''' RunWorkerCompleted handlers have to be attached with AddHandler.
    ''' </summary>
    Private WorkerThread As BackgroundWorker
    ''' <summary>
    ''' If no handler is attached, a RaiseEvent on this event does nothing, so progress reports are
    ''' optional for callers.
    ''' </summary>
    Public Event CombineReportProgress As CombineReportProgressEventHandler

End Class
End Namespace
