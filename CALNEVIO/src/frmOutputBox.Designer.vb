Namespace CALNEVIO
Partial Class frmOutputBox
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents chkShowHiddenColumns As System.Windows.Forms.CheckBox
    Public WithEvents _cmdCopy_1 As System.Windows.Forms.Button
    Public WithEvents lstSelectionCriteria As System.Windows.Forms.ListBox
    Public WithEvents lstProfileAbxLegend As System.Windows.Forms.ListBox
    Public WithEvents _cmdCopy_0 As System.Windows.Forms.Button
    Public WithEvents lblOrganismName As System.Windows.Forms.Label
    Public WithEvents fraToolBar As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdCopy As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdPrint As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents datOutputBox As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblRowsColumns As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lstGraphSelection As Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray
    Public WithEvents mnuCopy As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuPrint As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuSave As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents dataGrid As CALNEVIO.DoubleBufferedDataGridView
#End Region
End Class
End Namespace
