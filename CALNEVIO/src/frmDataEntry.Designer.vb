Namespace CALNEVIO
Partial Class frmDataEntry
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents cmbAntibioticPanels As System.Windows.Forms.ComboBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents cmdView As System.Windows.Forms.Button
    Public WithEvents cmdSaveIsolate As System.Windows.Forms.Button
    Public WithEvents _cmdPrintIsolates_0 As System.Windows.Forms.Button
    Public WithEvents cmdCaliper As System.Windows.Forms.Button
    Public WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents cmdBacTrackSummary As System.Windows.Forms.Button
    Public WithEvents _picDataEntryCommands_0 As System.Windows.Forms.Panel
    Public WithEvents cmdContinue As System.Windows.Forms.Button
    Public WithEvents cmdDeleteIsolate As System.Windows.Forms.Button
    Public WithEvents _cmdEditIsolate_0 As System.Windows.Forms.Button
    Public WithEvents _cmdPrintIsolates_1 As System.Windows.Forms.Button
    Public WithEvents _cmdEditIsolate_1 As System.Windows.Forms.Button
    Public WithEvents _cmdFindReplace_1 As System.Windows.Forms.Button
    Public WithEvents _cmdFindReplace_0 As System.Windows.Forms.Button
    Public WithEvents _picDataEntryCommands_1 As System.Windows.Forms.Panel
    Public WithEvents lstAlerts As System.Windows.Forms.ListBox
    Public WithEvents txtSearchValue As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lstValueList As System.Windows.Forms.ListBox
    Public WithEvents lblAlerts As System.Windows.Forms.Label
    Public WithEvents fraValidEntries As System.Windows.Forms.GroupBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fraSelectiveAntibioticReporting As System.Windows.Forms.GroupBox
    Public WithEvents cmdOriginType As System.Windows.Forms.ComboBox
    Public WithEvents _picAntibioticResults_2 As System.Windows.Forms.Panel
    Public WithEvents _picAntibioticResults_1 As System.Windows.Forms.Panel
    Public WithEvents _optTestMethod_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optTestMethod_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optTestMethod_0 As System.Windows.Forms.RadioButton
    Public WithEvents _txtAntibioticInterpretation_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtAntibiotics_0 As System.Windows.Forms.TextBox
    Public WithEvents _lblAntibiotics_0 As System.Windows.Forms.Label
    Public WithEvents _picAntibioticResults_0 As System.Windows.Forms.Panel
    Public WithEvents _txtDataEntry_0 As System.Windows.Forms.TextBox
    Public WithEvents lblAntibioticPanels As System.Windows.Forms.Label
    Public WithEvents _lblDataEntryDescription_0 As System.Windows.Forms.Label
    Public WithEvents _lblDataEntry_0 As System.Windows.Forms.Label
    Public WithEvents _fraDataEntry_0 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents picDataEntry As System.Windows.Forms.Panel
    Public WithEvents cmdEditIsolate As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdFindReplace As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdPrintIsolates As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents Frames As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
    Public WithEvents lblAntibiotics As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents FieldNames As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents CodeDescriptions As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents optTestMethod As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents picAntibioticResults As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents picDataEntryCommands As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents txtAntibioticInterpretation As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents txtAntibiotics As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents FieldValues As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
End Class
End Namespace
