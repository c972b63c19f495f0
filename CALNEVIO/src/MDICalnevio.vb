' Declares the controls of a Windows Forms form as fields: a tooltip, a menu of separators and
' items, and a file-open dialog. The constructor runs InitializeComponent. Dispose releases the
' component container before the base form's own cleanup.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so the components container is
        ' released there and skipped on the finalizer path.
        If Disposing Then
            ' The components field may still be Nothing, so it is checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form cleans up on both paths.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Because these menu fields are WithEvents, Handles clauses can bind to them, and assigning a
    ''' new item moves those handlers to it.
    ''' </summary>
    Public WithEvents _mnuLaboratoryAction_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuLaboratoryAction_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuLaboratoryAction_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSep0 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents LabFromDataMenuOption As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuUpdateLabEUCAST_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileLocations As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSelectLanguage As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFonts As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSelectAntibioticCodes As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSepRecentLab As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuRecentLab As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSepExit As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuMain_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuNewData As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The dialog is not WithEvents, so no Handles clause can attach to it.
    ''' </summary>
    Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog

    Private Const MODULE_NAME As String = "mdiCalnevio"

    ''' <summary>
    ''' The debugger steps over this constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
