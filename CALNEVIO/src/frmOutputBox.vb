Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Drawing


Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmOutputBox
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Owned components are disposed only on an explicit Dispose. When the finalizer runs,
		' other managed objects may already be gone.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, so its window handle is released even during
		' finalization.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    ''' <summary>
    ''' Typed Object, so every call on it is late bound and resolved only at run time. Option Strict
    ''' Off allows this, but a wrong member name fails only when the call runs.
    ''' </summary>
    Public WithEvents IvTranslator1 As Object
#End Region

    Private m_PrintPart As Integer
    Private m_CurrentResultsTable As String 'name of tmp table being displayed

    Private m1_DisplayMessageBoxes As Boolean
    Private m1_dbAnalysisTempFile As DAO.Database
    Private m1_rstAnalysisTempFile As DAO.Recordset
    Private m1_rstAnalysisTempFileShort As DAO.Recordset

    Private m_DatabaseFields() As DataField
    Private m_DatabaseFieldsOtherInfo() As DataFieldOtherInfo
    Private m_DatabaseFieldsShort() As DataField
    Private m_DatabaseFieldsShortOtherInfo() As DataFieldOtherInfo

    Private m_DatabaseFieldsDisplay() As DataField
    Private m_DatabaseFieldsDisplayOtherInfo() As DataFieldOtherInfo
    Private m_ColumnHasData() As Boolean
    Private m_ColumnHasDataShort() As Boolean
    Private m_ColumnHasDataDisplay() As Boolean
    ''' <summary>
    ''' Declared as a 1 by 1 array so it is never Nothing before its first resize. ReDim Preserve
    ''' can only change the last dimension, so changing the row count needs a plain ReDim, which
    ''' drops the stored widths.
    ''' </summary>
    Private m_ColumnWidths(0, 0) As Type_ColumnWidths
    Private m_SortFieldNames() As String
    Private m_SortFieldAscending() As Boolean
    Private m_SummaryColumnFieldType As String
    Private m_ClusterDates() As Type_ClusterDates
    ''' <summary>
    ''' Typed Object rather than Date, so it can hold Nothing as well as a date.
    ''' </summary>
    Private m_LowestDate As Object
    Private m1_AnalysisSummaryColumnTimeInterval As String 'Interval (months, quarters, years) for data summary time column, null if there is no summary time column
    Private m_NumSummaryColumns As Integer
    Private m_RetrieveClusterInfo As Boolean
    Private m_ImportantSpeciesFieldNumber() As Integer

    Private m_GraphType As String
    ''' <summary>
    ''' False at start, so no chart is shown until this is set.
    ''' </summary>
    Private m_ShowGraph As Boolean = False

    Private m_RisStats() As Type_RisStats
    Private m_RisSummaryStats() As Type_RisSummary 'DEADWOOD
    Private m_LineListSummary() As Type_LineListSummary
    ''' <summary>
    ''' Two-dimensional, so the same ReDim rule applies: ReDim Preserve keeps values only when the
    ''' last dimension alone changes.
    ''' </summary>
    Private m_DrugQuantResults(0, 0) As Single
    Private m_MethodHasQuant() As Boolean
    Private m_NumIsolates As Integer
    Private m_GraphTot As Integer
    ''' <summary>
    ''' Starts as a single element and must be resized before any index above zero is used.
    ''' </summary>
    Private m_NXY(0, 0) As Integer 'for OKP/GRAMN plots; added 2/18/03
    Private m_RegressTot As Integer '             "
    Private m_Beta0 As Single '                   "
    Private m_Beta1 As Single '                   "
    Private m_RegressionR As Single '             "

    Private m_AnalysisOrganismText As String
    Private m_CurrentRisStatsIndexFromList() As Integer

	Private m_PerctUnk As Single
	Private m_PerctInt As Single
	Private m_PerctRes As Single
	Private m_PerctSusc As Single
	Private m_PerctNonSusc As Single

    Private m_ProfileAbxHeadings() As String

    Private m_SplitPrintoutVariable As String
    Private m_CurrentRecordsetIndex As Integer
    Private m_StatsIndexSelected() As Integer

	'Summary stats arrays
    Private m_ODA As New System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Created with the form, so the table exists before any fill.
    ''' </summary>
    Private m_Table As New System.Data.DataTable
    ''' <summary>
    ''' False at start, so no table is shown until this is set.
    ''' </summary>
    Private m_showTable As Boolean = False

    Protected lblRowsColumn As New List(Of Label)

    ''' <summary>
    ''' Each form instance has its own print document.
    ''' </summary>
    Private m_PD As New Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Nothing until assigned, so it must be created before any page is looked up.
    ''' </summary>
    Private pages As Dictionary(Of Integer, pageDetails)
    Private maxPagesWide As Integer
    Private maxPagesTall As Integer

End Class
End Namespace
