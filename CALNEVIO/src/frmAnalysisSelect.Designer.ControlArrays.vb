Namespace CALNEVIO
Friend NotInheritable Partial Class frmAnalysisSelect
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Every field is declared WithEvents, so any method whose Handles clause names it is attached
	''' automatically and is re-attached whenever the field is assigned another control.
	''' </summary>
	Public WithEvents lblXAxis As System.Windows.Forms.Label
	Public WithEvents _Label2_0 As System.Windows.Forms.Label
	Public WithEvents _picAntibioticParameters_1 As System.Windows.Forms.Panel
	Public WithEvents cmdBrowseHistogramAntibiotics As System.Windows.Forms.Button
	''' <summary>
	''' Windows Forms radio buttons exclude each other only within one parent container, so these
	''' two do so only if they share the same panel.
	''' </summary>
	Public WithEvents _optHistogramAntibiotics_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optHistogramAntibiotics_0 As System.Windows.Forms.RadioButton
	Public WithEvents _picAntibioticParameters_0 As System.Windows.Forms.Panel
	Public WithEvents fraAntibioticParameters As System.Windows.Forms.GroupBox
	''' <summary>
	''' The VB6 compatibility arrays raise one event for all their members and pass the member's
	''' index, so one handler per array serves every control it holds.
	''' </summary>
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents Label5 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents chkClusterAlertOptions As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents chkTablesGraphs As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents cmbAnalysisSummaryVariable As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents cmbDateSummaryFormat As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents cmdClusterAlertType As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblAnalysisSummaryVariable As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lblClusterAlertMethod As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lblSummary As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents optAnalysisFormat As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optAnalysisOptions As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optHistogramAntibiotics As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents picAnalysisFormats As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	''' <summary>
	''' A panel holds child controls, so hiding or disabling it also hides or disables every control
	''' placed inside it.
	''' </summary>
	Public WithEvents picAntibioticParameters As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
#End Region
End Class
End Namespace
