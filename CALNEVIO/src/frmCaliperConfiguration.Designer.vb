Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaliperConfiguration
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
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents _optCommPort_4 As System.Windows.Forms.RadioButton
	Public WithEvents _optCommPort_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optCommPort_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optCommPort_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optCommPort_0 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents optCommPort As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCaliperConfiguration))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._optCommPort_4 = New System.Windows.Forms.RadioButton()
		Me._optCommPort_3 = New System.Windows.Forms.RadioButton()
		Me._optCommPort_2 = New System.Windows.Forms.RadioButton()
		Me._optCommPort_1 = New System.Windows.Forms.RadioButton()
		Me._optCommPort_0 = New System.Windows.Forms.RadioButton()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.optCommPort = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.optCommPort, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Text = "Caliper"
		Me.ClientSize = New System.Drawing.Size(381, 159)
		Me.Location = New System.Drawing.Point(133, 140)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmCaliperConfiguration"
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClose.Text = "&OK"
		Me.cmdClose.Size = New System.Drawing.Size(105, 25)
		Me.cmdClose.Location = New System.Drawing.Point(272, 8)
		Me.cmdClose.TabIndex = 3
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.CausesValidation = True
		Me.cmdClose.Enabled = True
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.TabStop = True
		Me.cmdClose.Name = "cmdClose"
		Me.Frame1.Size = New System.Drawing.Size(169, 107)
		Me.Frame1.Location = New System.Drawing.Point(8, 48)
		Me.Frame1.TabIndex = 0
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Enabled = True
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Visible = True
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.Name = "Frame1"
		Me._optCommPort_4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_4.Text = "COM&4"
		Me._optCommPort_4.Size = New System.Drawing.Size(145, 17)
		Me._optCommPort_4.Location = New System.Drawing.Point(16, 79)
		Me._optCommPort_4.TabIndex = 9
		Me._optCommPort_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optCommPort_4.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_4.BackColor = System.Drawing.SystemColors.Control
		Me._optCommPort_4.CausesValidation = True
		Me._optCommPort_4.Enabled = True
		Me._optCommPort_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCommPort_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCommPort_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCommPort_4.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optCommPort_4.TabStop = True
		Me._optCommPort_4.Checked = False
		Me._optCommPort_4.Visible = True
		Me._optCommPort_4.Name = "_optCommPort_4"
		Me._optCommPort_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_3.Text = "COM&3"
		Me._optCommPort_3.Size = New System.Drawing.Size(145, 17)
		Me._optCommPort_3.Location = New System.Drawing.Point(16, 62)
		Me._optCommPort_3.TabIndex = 8
		Me._optCommPort_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optCommPort_3.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_3.BackColor = System.Drawing.SystemColors.Control
		Me._optCommPort_3.CausesValidation = True
		Me._optCommPort_3.Enabled = True
		Me._optCommPort_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCommPort_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCommPort_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCommPort_3.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optCommPort_3.TabStop = True
		Me._optCommPort_3.Checked = False
		Me._optCommPort_3.Visible = True
		Me._optCommPort_3.Name = "_optCommPort_3"
		Me._optCommPort_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_2.Text = "COM&2"
		Me._optCommPort_2.Size = New System.Drawing.Size(145, 17)
		Me._optCommPort_2.Location = New System.Drawing.Point(16, 48)
		Me._optCommPort_2.TabIndex = 5
		Me._optCommPort_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optCommPort_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_2.BackColor = System.Drawing.SystemColors.Control
		Me._optCommPort_2.CausesValidation = True
		Me._optCommPort_2.Enabled = True
		Me._optCommPort_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCommPort_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCommPort_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCommPort_2.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optCommPort_2.TabStop = True
		Me._optCommPort_2.Checked = False
		Me._optCommPort_2.Visible = True
		Me._optCommPort_2.Name = "_optCommPort_2"
		Me._optCommPort_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_1.Text = "COM&1"
		Me._optCommPort_1.Size = New System.Drawing.Size(145, 17)
		Me._optCommPort_1.Location = New System.Drawing.Point(16, 32)
		Me._optCommPort_1.TabIndex = 2
		Me._optCommPort_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optCommPort_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_1.BackColor = System.Drawing.SystemColors.Control
		Me._optCommPort_1.CausesValidation = True
		Me._optCommPort_1.Enabled = True
		Me._optCommPort_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCommPort_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCommPort_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCommPort_1.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optCommPort_1.TabStop = True
		Me._optCommPort_1.Checked = False
		Me._optCommPort_1.Visible = True
		Me._optCommPort_1.Name = "_optCommPort_1"
		Me._optCommPort_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_0.Text = "&No Caliper"
		Me._optCommPort_0.Size = New System.Drawing.Size(145, 17)
		Me._optCommPort_0.Location = New System.Drawing.Point(16, 16)
		Me._optCommPort_0.TabIndex = 1
		Me._optCommPort_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optCommPort_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._optCommPort_0.BackColor = System.Drawing.SystemColors.Control
		Me._optCommPort_0.CausesValidation = True
		Me._optCommPort_0.Enabled = True
		Me._optCommPort_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCommPort_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCommPort_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCommPort_0.Appearance = System.Windows.Forms.Appearance.Normal
		Me._optCommPort_0.TabStop = True
		Me._optCommPort_0.Checked = False
		Me._optCommPort_0.Visible = True
		Me._optCommPort_0.Name = "_optCommPort_0"
		Me.Label3.Text = "4800,e,7,1"
		Me.Label3.Size = New System.Drawing.Size(81, 17)
		Me.Label3.Location = New System.Drawing.Point(192, 80)
		Me.Label3.TabIndex = 7
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = False
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.Label2.Text = "Communication parameters"
		Me.Label2.Size = New System.Drawing.Size(185, 17)
		Me.Label2.Location = New System.Drawing.Point(192, 64)
		Me.Label2.TabIndex = 6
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
		Me.Label1.Text = "In what computer port is the caliper connected?"
		Me.Label1.Size = New System.Drawing.Size(256, 33)
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.TabIndex = 4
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
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(Frame1)
		Me.Controls.Add(Label3)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.Frame1.Controls.Add(_optCommPort_4)
		Me.Frame1.Controls.Add(_optCommPort_3)
		Me.Frame1.Controls.Add(_optCommPort_2)
		Me.Frame1.Controls.Add(_optCommPort_1)
		Me.Frame1.Controls.Add(_optCommPort_0)
		Me.optCommPort.SetIndex(_optCommPort_4, CType(4, Short))
		Me.optCommPort.SetIndex(_optCommPort_3, CType(3, Short))
		Me.optCommPort.SetIndex(_optCommPort_2, CType(2, Short))
		Me.optCommPort.SetIndex(_optCommPort_1, CType(1, Short))
		Me.optCommPort.SetIndex(_optCommPort_0, CType(0, Short))
		CType(Me.optCommPort, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
