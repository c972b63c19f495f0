Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.DataVisualization.Charting

Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend NotInheritable Class frmAnalysisSelect
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
  Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents _cmbAnalysisSummaryVariable_3 As System.Windows.Forms.ComboBox
	Friend WithEvents _cmbDateSummaryFormat_3 As System.Windows.Forms.ComboBox
	Friend WithEvents _lblAnalysisSummaryVariable_3 As System.Windows.Forms.Label


  ''' <summary>
  ''' Starts at 0 until something assigns it. Code that reads it cannot tell an unset value from a
  ''' stored 0.
  ''' </summary>
  Private Property m_AnalysisButton As Integer

  Private Property m_FormatButton As Integer

  ''' <summary>
  ''' Starts as False, so a lab counts as having no date fields until this is set.
  ''' </summary>
  Private Property m_LabHasDateFields As Boolean

  ''' <summary>
  ''' Starts as False like any Boolean property. Being private, only this form can change it.
  ''' </summary>
  Private Property m_ClusterAlgorithm As Boolean

  ''' <summary>
  ''' Holds Nothing until it is given a size with ReDim. Reading an element or its upper bound
  ''' before that raises an exception, so guard it with a Nothing check.
  ''' </summary>
  Private m_LabDateFields() As Integer

End Class
End Namespace
