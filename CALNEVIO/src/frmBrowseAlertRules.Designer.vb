Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmBrowseAlertRules
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents cmdMoveRight As System.Windows.Forms.Button
	Public WithEvents cmdMoveLeft As System.Windows.Forms.Button
	Public WithEvents lstAlertRules As System.Windows.Forms.ListBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lstLocalAlertRules As System.Windows.Forms.ListBox
	Public WithEvents fraLocalAlertRules As System.Windows.Forms.GroupBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _lblInstructions_0 As System.Windows.Forms.Label
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblInstructions As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBrowseAlertRules))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.cmdMoveRight = New System.Windows.Forms.Button()
        Me.cmdMoveLeft = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.lstAlertRules = New System.Windows.Forms.ListBox()
        Me.fraLocalAlertRules = New System.Windows.Forms.GroupBox()
        Me.lstLocalAlertRules = New System.Windows.Forms.ListBox()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._lblInstructions_0 = New System.Windows.Forms.Label()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lblInstructions = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.fraLocalAlertRules.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblInstructions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Alerts"
        Me.ClientSize = New System.Drawing.Size(598, 330)
        Me.Location = New System.Drawing.Point(42, 118)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmBrowseAlertRules"
        Me._cmdAction_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_1.Location = New System.Drawing.Point(496, 299)
        Me._cmdAction_1.TabIndex = 10
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.CausesValidation = True
        Me._cmdAction_1.Enabled = True
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.TabStop = True
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me.Frame3.Size = New System.Drawing.Size(585, 233)
        Me.Frame3.Location = New System.Drawing.Point(8, 62)
        Me.Frame3.TabIndex = 1
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Enabled = True
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Visible = True
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Name = "Frame3"
        Me.cmdMoveRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdMoveRight.Text = "-->"
        Me.cmdMoveRight.Size = New System.Drawing.Size(41, 25)
        Me.cmdMoveRight.Location = New System.Drawing.Point(269, 88)
        Me.cmdMoveRight.TabIndex = 4
        Me.cmdMoveRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveRight.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveRight.CausesValidation = True
        Me.cmdMoveRight.Enabled = True
        Me.cmdMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveRight.TabStop = True
        Me.cmdMoveRight.Name = "cmdMoveRight"
        Me.cmdMoveLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdMoveLeft.Text = "<--"
        Me.cmdMoveLeft.Size = New System.Drawing.Size(41, 25)
        Me.cmdMoveLeft.Location = New System.Drawing.Point(269, 144)
        Me.cmdMoveLeft.TabIndex = 5
        Me.cmdMoveLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveLeft.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveLeft.CausesValidation = True
        Me.cmdMoveLeft.Enabled = True
        Me.cmdMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveLeft.TabStop = True
        Me.cmdMoveLeft.Name = "cmdMoveLeft"
        Me.Frame1.Text = "Alert rules"
        Me.Frame1.Size = New System.Drawing.Size(254, 217)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.TabIndex = 2
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me.lstAlertRules.Size = New System.Drawing.Size(233, 189)
        Me.lstAlertRules.Location = New System.Drawing.Point(8, 16)
        Me.lstAlertRules.TabIndex = 3
        Me.lstAlertRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAlertRules.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstAlertRules.BackColor = System.Drawing.SystemColors.Window
        Me.lstAlertRules.CausesValidation = True
        Me.lstAlertRules.Enabled = True
        Me.lstAlertRules.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAlertRules.IntegralHeight = True
        Me.lstAlertRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAlertRules.SelectionMode = System.Windows.Forms.SelectionMode.One
        Me.lstAlertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAlertRules.Sorted = False
        Me.lstAlertRules.TabStop = True
        Me.lstAlertRules.Visible = True
        Me.lstAlertRules.MultiColumn = False
        Me.lstAlertRules.Name = "lstAlertRules"
        Me.fraLocalAlertRules.Text = "fraLocalExpertRules"
        Me.fraLocalAlertRules.Size = New System.Drawing.Size(254, 220)
        Me.fraLocalAlertRules.Location = New System.Drawing.Point(320, 8)
        Me.fraLocalAlertRules.TabIndex = 6
        Me.fraLocalAlertRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLocalAlertRules.BackColor = System.Drawing.SystemColors.Control
        Me.fraLocalAlertRules.Enabled = True
        Me.fraLocalAlertRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLocalAlertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLocalAlertRules.Visible = True
        Me.fraLocalAlertRules.Padding = New System.Windows.Forms.Padding(0)
        Me.fraLocalAlertRules.Name = "fraLocalAlertRules"
        Me.lstLocalAlertRules.Size = New System.Drawing.Size(233, 189)
        Me.lstLocalAlertRules.Location = New System.Drawing.Point(8, 16)
        Me.lstLocalAlertRules.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstLocalAlertRules.TabIndex = 7
        Me.lstLocalAlertRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLocalAlertRules.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstLocalAlertRules.BackColor = System.Drawing.SystemColors.Window
        Me.lstLocalAlertRules.CausesValidation = True
        Me.lstLocalAlertRules.Enabled = True
        Me.lstLocalAlertRules.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLocalAlertRules.IntegralHeight = True
        Me.lstLocalAlertRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLocalAlertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLocalAlertRules.Sorted = False
        Me.lstLocalAlertRules.TabStop = True
        Me.lstLocalAlertRules.Visible = True
        Me.lstLocalAlertRules.MultiColumn = False
        Me.lstLocalAlertRules.Name = "lstLocalAlertRules"
        Me._cmdAction_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_0.Location = New System.Drawing.Point(392, 299)
        Me._cmdAction_0.TabIndex = 8
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.CausesValidation = True
        Me._cmdAction_0.Enabled = True
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.TabStop = True
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me.Label2.Text = "Pre-defined alerts cannot be modified."
        Me.Label2.Size = New System.Drawing.Size(497, 19)
        Me.Label2.Location = New System.Drawing.Point(14, 29)
        Me.Label2.TabIndex = 11
        Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Enabled = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.UseMnemonic = True
        Me.Label2.Visible = True
        Me.Label2.AutoSize = False
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Name = "Label2"
        Me.Label1.Text = "You can activate or inactivate Pre-defined alerts."
        Me.Label1.Size = New System.Drawing.Size(497, 19)
        Me.Label1.Location = New System.Drawing.Point(14, 49)
        Me.Label1.TabIndex = 9
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        Me._lblInstructions_0.Text = "Select the alerts that you want to use."
        Me._lblInstructions_0.Size = New System.Drawing.Size(577, 19)
        Me._lblInstructions_0.Location = New System.Drawing.Point(14, 8)
        Me._lblInstructions_0.TabIndex = 0
        Me._lblInstructions_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblInstructions_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me._lblInstructions_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblInstructions_0.Enabled = True
        Me._lblInstructions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblInstructions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblInstructions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblInstructions_0.UseMnemonic = True
        Me._lblInstructions_0.Visible = True
        Me._lblInstructions_0.AutoSize = False
        Me._lblInstructions_0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._lblInstructions_0.Name = "_lblInstructions_0"
        Me.Controls.Add(_cmdAction_1)
        Me.Controls.Add(Frame3)
        Me.Controls.Add(_cmdAction_0)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(_lblInstructions_0)
        Me.Frame3.Controls.Add(cmdMoveRight)
        Me.Frame3.Controls.Add(cmdMoveLeft)
        Me.Frame3.Controls.Add(Frame1)
        Me.Frame3.Controls.Add(fraLocalAlertRules)
        Me.Frame1.Controls.Add(lstAlertRules)
        Me.fraLocalAlertRules.Controls.Add(lstLocalAlertRules)
        Me.cmdAction.SetIndex(_cmdAction_1, CType(1, Short))
        Me.cmdAction.SetIndex(_cmdAction_0, CType(0, Short))
        Me.lblInstructions.SetIndex(_lblInstructions_0, CType(0, Short))
        CType(Me.lblInstructions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.fraLocalAlertRules.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
