Namespace CALNEVIO
Partial Friend NotInheritable Class frmAnalysisSelect
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Public WithEvents chkIsolateAlertSummary As System.Windows.Forms.CheckBox
	Public WithEvents chkIsolateAlertListing As System.Windows.Forms.CheckBox
	Public WithEvents _optAnalysisFormat_11 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_10 As System.Windows.Forms.RadioButton
	Public WithEvents _picAnalysisFormats_3 As System.Windows.Forms.Panel
	Public WithEvents _optAnalysisFormat_4 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_5 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_6 As System.Windows.Forms.RadioButton
	Public WithEvents _chkTablesGraphs_0 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTablesGraphs_1 As System.Windows.Forms.CheckBox
	Public WithEvents _picAnalysisFormats_1 As System.Windows.Forms.Panel
	Public WithEvents _optAnalysisFormat_9 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_7 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_8 As System.Windows.Forms.RadioButton
	Public WithEvents _chkTablesGraphs_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTablesGraphs_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTablesGraphs_4 As System.Windows.Forms.CheckBox
	Public WithEvents _chkTablesGraphs_5 As System.Windows.Forms.CheckBox
	Public WithEvents _picAnalysisFormats_2 As System.Windows.Forms.Panel
	Public WithEvents _cmdClusterAlertType_2 As System.Windows.Forms.Button
	Public WithEvents _lblClusterAlertMethod_2 As System.Windows.Forms.Label
	Public WithEvents fraClusterAlertOptions As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents _cmdClusterAlertType_1 As System.Windows.Forms.Button
	Public WithEvents cmdEditProfiles As System.Windows.Forms.Button
	Public WithEvents cmbProfileNames As System.Windows.Forms.ComboBox
	Public WithEvents _chkClusterAlertOptions_1 As System.Windows.Forms.CheckBox
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents _lblSummary_1 As System.Windows.Forms.Label
	Public WithEvents _lblClusterAlertMethod_1 As System.Windows.Forms.Label
	Public WithEvents _picAntibioticParameters_2 As System.Windows.Forms.Panel
	Public WithEvents _cmdClusterAlertType_0 As System.Windows.Forms.Button
	Public WithEvents _chkClusterAlertOptions_0 As System.Windows.Forms.CheckBox
	Public WithEvents cmdIsolateAlerts As System.Windows.Forms.Button
	Public WithEvents chkLineListingIncludeIsolateAlerts As System.Windows.Forms.CheckBox
	Public WithEvents _lblClusterAlertMethod_0 As System.Windows.Forms.Label
	Public WithEvents _lblSummary_0 As System.Windows.Forms.Label
	Public WithEvents lblListing As System.Windows.Forms.Label
	Public WithEvents fraListingSummaryOptions As System.Windows.Forms.GroupBox
	Public WithEvents _optAnalysisOptions_6 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_4 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_5 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisOptions_2 As System.Windows.Forms.RadioButton
	Public WithEvents fraAnalysisTypes As System.Windows.Forms.GroupBox
	Public WithEvents _cmbAnalysisSummaryVariable_0 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbDateSummaryFormat_0 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbDateSummaryFormat_4 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAnalysisSummaryVariable_4 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbDateSummaryFormat_1 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAnalysisSummaryVariable_1 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAnalysisSummaryVariable_2 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbDateSummaryFormat_2 As System.Windows.Forms.ComboBox
	Public WithEvents _lblAnalysisSummaryVariable_0 As System.Windows.Forms.Label
	Public WithEvents _lblAnalysisSummaryVariable_4 As System.Windows.Forms.Label
	Public WithEvents _Label5_3 As System.Windows.Forms.Label
	Public WithEvents _Label5_2 As System.Windows.Forms.Label
	Public WithEvents _lblAnalysisSummaryVariable_1 As System.Windows.Forms.Label
	Public WithEvents _lblAnalysisSummaryVariable_2 As System.Windows.Forms.Label
	Public WithEvents picSummaryVariables As System.Windows.Forms.Panel
	Public WithEvents _optAnalysisFormat_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisFormat_3 As System.Windows.Forms.RadioButton
	Public WithEvents _picAnalysisFormats_0 As System.Windows.Forms.Panel
	Public WithEvents fraAnalysisFormats As System.Windows.Forms.GroupBox
	Public WithEvents cmbXAxisAntibiotic As System.Windows.Forms.ComboBox
	Public WithEvents cmbYAxisAntibiotic As System.Windows.Forms.ComboBox
End Class
End Namespace
