' Declares the state of a data-entry form, builds the form, and shows the TESSy name for a data
' field. The constructor creates the designer controls and then passes its four ByRef flags on to
' LoadDataEntryForm. The private fields hold DAO databases and recordsets, per-field and per-drug
' arrays, text-box and frame counts, and editing flags for the form's other methods to share.
' AddTessFieldNames writes into a list box the caller supplies, and it does so only when
' GetIsoCountryCode2Letter reports a match for the laboratory's country code.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Windows.Forms.MouseEventArgs
Imports My.Resources.LocalizedResources
Imports CALNEVIO.WGlobal
Imports Microsoft.VisualBasic.Compatibility
Imports CALNEVIO.DataImport
Imports ADODB

Namespace CALNEVIO
Partial Friend Class frmDataEntry

    Inherits System.Windows.Forms.Form


#Region " Form level variables"

#Region " Form Variables"



#Region " Field Values Collection"

    Private m_CurrentDataEntryField As Integer
    Private m_CurrentTextBoxNumber As Integer

    Private m_FieldTextBoxNumber() As Integer
    Private m_CurrentTextBoxIndex As Integer

    Private FrameCount As Integer
    Private m_ResultsFrame As Integer

    Private TextBoxesPerFrame() As Integer
    Private m_NormalTextBoxCount As Integer

    Private m_UsingBacTrack As Boolean
    Private m_FirstAntibioticTextBoxNumber As Integer


    Private PreviousSearchText As String
    Private DataIsModified As Boolean

    Private colDataEntryFields As New Collection
#End Region


#Region " Database Name / Record and Recordset Variables"

    Private m_dbDataEntryFile As DAO.Database
    Private m_rstDataEntryFile As DAO.Recordset
    Private m_WorkingOnDatabaseCopy As Boolean

    Private m_dbDbaseAccessFile As DAO.Database


#End Region


#Region " Grid Display Values/Grid Field Locations Collections"

    Private DataEntryFields() As DataField
    Private m_DataEntryHiddenFieldValue() As Object

    Private m_DataEntryFieldsOtherInfo() As DataFieldOtherInfo
    Private m_DataEntryDrugs() As Drug
    Private m_DataEntryCurrentDrugs() As CurrentDrug
    Private m_DataEntrySpeciesBreakpoints() As SpecialBreakpoint
    Private m_DataEntryAdditionalBreakpoints() As CurrentDrug
    Private m_ShowAlertsListBox As Boolean
    Private m_HighPriorityAlert() As Boolean
    Private m_DrugToField() As Integer

#End Region

#Region "Form Field/Character Position Array"

    Private m_TextBoxFieldNumber As New CoreFieldPositions
    Private m_DataFileFieldNumber As New CoreFieldPositions
    Private m_GridColumnsFieldNumber() As Integer

#End Region

#Region " Data Entry Form Globals"

    Private m_DefaultTestMethod As Integer
    Private m_NumDrugsInFile As Integer

    Private m_F9KeyOn As Boolean

    Private m_PrintFormatOption As Integer
    Private m_PrintIsolatesOption As Integer
    Private m_PrintFieldNumber As Integer
    Private m_SelectiveAntibioticReporting As Boolean

#End Region

#Region "Drug Panel and Drug Counter"

    Private m_DataEntryLaboratoryCode As String
    Private m_DataEntryCountryCode As String
    Private m_DataEntryEntryDate As String
    Private m_DataEntrySpecimenCodeNumber As String
    Private m_DataEntryOrigin As String
    Private m_DataEntryElretiaEsbl As String
    Private m_DataEntryLocationType As String
    Private m_DataEntryInstitution As String
    Private m_DataEntryDepartment As String


    Private m_EditingIsolate As Boolean
    Private m_EditingTableMode As Boolean
    Private m_QCStrainFound As Boolean
    Private m_CurrentPanelNumber As Integer
    Private m_CaliperFlag As Boolean
    Private m_ShowVerticlaToolBar As Boolean
#End Region


    Private m_dbBacTrack_Lookup As DAO.Database

    Private m_rstRisDictionary_Lookup As DAO.Recordset
    Private m_rstProfileDictionary_Lookup As DAO.Recordset

    Private m_IfSearchingText As Boolean
    Private m_DifferencesFound As Boolean
    Private m_SameSequence As Boolean


    Private m_OriginType As String

    Private edit_table As New Boolean
    Private m_MadagascarEntry As String
    Private m_ODA As New OleDbDataAdapter

    Private IsolateDataTable As New DataTable

    ''' <summary>
    ''' These fields have explicit initializers, which run before the constructor body, so they hold
    ''' these defaults by the time LoadDataEntryForm is called.
    ''' </summary>
    Private m_tabIdx As Integer = 0
    Private m_fileHdle As String = String.Empty
    Private m_modified As Boolean = False
    Private m_selectionChanged As Boolean = False
    Private m_oldCellValue As String = String.Empty
    Private m_validated As Boolean = False
    Private m_setAbLoc As Boolean = True
    Private m_DVsearch As New DataView
    Private m_setvalue As Boolean = False

#End Region

#End Region

    ''' <summary>
    ''' All four flags are ByRef, so the caller's own variables, not copies, are the arguments
    ''' handed on to LoadDataEntryForm.
    ''' </summary>
    Public Sub New(ByRef BacTrackFileOutOfDate As Boolean, ByRef GiveBacTrackOutOfDateMessage As Boolean, ByRef DifferencesFound As Boolean, ByRef SameSequence As Boolean)

        InitializeComponent()

        ' This call comes after InitializeComponent, so the form's controls already exist when
        ' loading begins.
        LoadDataEntryForm(BacTrackFileOutOfDate, GiveBacTrackOutOfDateMessage, DifferencesFound, SameSequence)

    End Sub

    ''' <summary>
    ''' Both arguments are ByRef, but neither is reassigned here, so the caller's variables keep
    ''' their values. Only the items of the list box change.
    ''' </summary>
    Private Sub AddTessFieldNames(ByRef TheFieldName As String, ByRef TheListBox As System.Windows.Forms.ListBox)
        Dim bFound As Boolean
        Dim strTessFieldName As String


        ' Only the found flag is used, and the returned code is discarded. When no match is found,
        ' the method does nothing, and the list box keeps whatever items it already had.
        GetIsoCountryCode2Letter(Laboratory.CountryCode, bFound)

        If bFound Then

            ' Starting from empty means a field name that matches none of the cases below leaves
            ' the string empty, so nothing is added.
            strTessFieldName = String.Empty

            With TheListBox
                ' The items are cleared before the name is matched. So an unmatched field name
                ' still leaves the box empty rather than showing a previous field's TESSy name.
                .Items.Clear()

                ' Matching is on the exact field names listed. Each known name maps to one fixed
                ' TESSy name, for example "SEX" to "Gender" and "SPEC_DATE" to
                ' "DateUsedForStatistics".
                Select Case TheFieldName
                    Case "COUNTRY_A"
                        strTessFieldName = "ReportingCountry"
                    Case "LABORATORY"
                        strTessFieldName = "LaboratoryCode"
                    Case "PATIENT_ID"
                        strTessFieldName = "PatientCounter"
                    Case "SEX"
                        strTessFieldName = "Gender"
                    Case "AGE"
                        strTessFieldName = "Age"
                    Case "INSTITUT"
                        strTessFieldName = "HospitalId"
                    Case "DEPRTMENT"
                        strTessFieldName = "HospitalUnitType"
                    Case "WARD_TYPE"
                        strTessFieldName = "PatientType"
                    Case "DATE_ADMIS"
                        strTessFieldName = "DateOfHospitalisation"
                    Case "SPEC_NUM"
                        strTessFieldName = "IsolateId"
                    Case "SPEC_DATE"
                        strTessFieldName = "DateUsedForStatistics"
                    Case "SPEC_TYPE"
                        strTessFieldName = "Specimen"
                    Case "ORGANISM"
                        strTessFieldName = "Pathogen"
                    Case "SEROTYPE"
                        strTessFieldName = "Serotype"
                    Case "MECA_PCR"
                        strTessFieldName = "ResultPCRmec"
                    Case "PBP2A_AGGL"
                        strTessFieldName = "ResultPbp2aAggl"
                    Case "ESBL"
                        strTessFieldName = "ESBL"
                    Case "CARBAPENEM"
                        strTessFieldName = "ResultCarbapenemases"
                End Select

                ' For "SEX", the box ends with two items: " TESSy name = Gender" followed by an
                ' empty line.
                If strTessFieldName <> String.Empty Then
                    .Items.Add(" TESSy name = " & strTessFieldName)
                    .Items.Add("")
                End If
            End With

        End If

    End Sub

End Class
End Namespace
