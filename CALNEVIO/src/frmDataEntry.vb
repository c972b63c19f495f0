Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility

Imports ADODB
Imports DAO

Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents OriginPanel As System.Windows.Forms.Panel
    Friend WithEvents IsolateDisplayGrid As DoubleBufferedDataGridView
    Friend WithEvents dgvSearch As DoubleBufferedDataGridView
    Friend WithEvents ListLengthBox As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Kept equal to the class name.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmDataEntry"
    ''' <summary>
    ''' A panel fills this many columns before starting a new row, so 10 antibiotics take 3 rows,
    ''' the last holding 2. Changing the value changes how many rows each panel needs.
    ''' </summary>
    Private Const AbxPerRow As Integer = 4 'Number of antibiotic columns in record entry table
    ''' <summary>
    ''' These strings are matched by value at run time. Each must stay identical to the key or
    ''' control name it is compared with, or the lookup finds nothing.
    ''' </summary>
    Private Const OriginalRowIndexKey As String = "OriginalRowIndex"
    Private Const GlassOriginFieldControlName As String = "GLASS_Origin"
    Private Const GlassOriginLabelControlName As String = "GLASS_Origin_Label"
    Private Const DataEntryContainerLabel As String = "picDataEntry"

#Region "Form Layout Variables"
    Dim m_FrameFieldNumbers(,) As Integer
#End Region

#Region "Form Definition Variables"
    Dim m_DataEntryClinicalReportFormat As ClinicalReportFormat

    Dim m_DataEntryDrugPanels(,) As Integer                  'This is the array for drug panels for all test methods
    Dim m_DataEntryDrugPanelsSelective(,) As Integer          'This is entire drug panel for selective antibiotic reporting
    ''' <summary>
    ''' Holds the subset of m_DataEntryDrugPanelsSelective currently shown, so it changes whenever
    ''' the selective sets are applied again.
    ''' </summary>
    Dim m_DataEntryDrugPanelsSelectiveCurrent(,) As Integer   'This is the current selection of antibiotics based on selective sets
    Dim m_DrugNumberInPanelSequence(,) As Integer      'This is the drug number in the panel sequence
#End Region

    Dim m_DataEntryOrg As Organism

End Class
End Namespace
