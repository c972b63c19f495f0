Namespace CALNEVIO
Partial Class MDICalnevio
    Inherits System.Windows.Forms.Form

    Public WithEvents mnuOpenData As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuDataFilesCombine_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuDataFilesCombine_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileConvertOptions_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileConvertOptions_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSepRecentDataFile As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuModifyReportFormat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuModifyDataFileStructure As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuSepEditReport_1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuRecentData_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRecentData_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRecentData_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuRecentData_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuMain_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAnalysis As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuQuickAnalysis As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuMain_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuMain_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuDataFilesCombine As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuFileConvertOptions As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuLaboratoryAction As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuLaboratoryCreate As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuMain As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuRecentData As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuSepEditReport As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents mnuUpdateLabEUCAST As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
End Class
End Namespace
