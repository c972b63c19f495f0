Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileStructureWarning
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
	Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents lblConfigurationFileName As System.Windows.Forms.Label
	Public WithEvents lblDataFileName As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFileStructureWarning))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me._cmdAction_2 = New System.Windows.Forms.Button()
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.lblConfigurationFileName = New System.Windows.Forms.Label()
		Me.lblDataFileName = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Text = "Data file structure"
		Me.ClientSize = New System.Drawing.Size(410, 235)
		Me.Location = New System.Drawing.Point(166, 87)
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
		Me.Name = "frmFileStructureWarning"
		Me.Frame2.Size = New System.Drawing.Size(398, 121)
		Me.Frame2.Location = New System.Drawing.Point(3, 104)
		Me.Frame2.TabIndex = 2
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Enabled = True
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Visible = True
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.Name = "Frame2"
		Me._cmdAction_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me._cmdAction_2
		Me._cmdAction_2.Text = "Cancel"
		Me.AcceptButton = Me._cmdAction_2
		Me._cmdAction_2.Size = New System.Drawing.Size(213, 29)
		Me._cmdAction_2.Location = New System.Drawing.Point(178, 87)
		Me._cmdAction_2.TabIndex = 6
		Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_2.CausesValidation = True
		Me._cmdAction_2.Enabled = True
		Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_2.TabStop = True
		Me._cmdAction_2.Name = "_cmdAction_2"
		Me._cmdAction_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me._cmdAction_1.Text = "Continue with data &entry"
		Me._cmdAction_1.Size = New System.Drawing.Size(213, 29)
		Me._cmdAction_1.Location = New System.Drawing.Point(178, 51)
		Me._cmdAction_1.TabIndex = 5
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.CausesValidation = True
		Me._cmdAction_1.Enabled = True
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.TabStop = True
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me._cmdAction_0.Text = "Review the differences"
		Me._cmdAction_0.Size = New System.Drawing.Size(213, 29)
		Me._cmdAction_0.Location = New System.Drawing.Point(178, 15)
		Me._cmdAction_0.TabIndex = 4
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.CausesValidation = True
		Me._cmdAction_0.Enabled = True
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.TabStop = True
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me.Label2.Text = "What do you want to do?"
		Me.Label2.Size = New System.Drawing.Size(158, 31)
		Me.Label2.Location = New System.Drawing.Point(13, 21)
		Me.Label2.TabIndex = 3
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
		Me.Frame1.Size = New System.Drawing.Size(398, 95)
		Me.Frame1.Location = New System.Drawing.Point(3, 4)
		Me.Frame1.TabIndex = 0
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Enabled = True
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Visible = True
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.Name = "Frame1"
		Me.lblConfigurationFileName.Text = "Laboratory"
		Me.lblConfigurationFileName.Size = New System.Drawing.Size(281, 17)
		Me.lblConfigurationFileName.Location = New System.Drawing.Point(110, 29)
		Me.lblConfigurationFileName.TabIndex = 10
		Me.lblConfigurationFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConfigurationFileName.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblConfigurationFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblConfigurationFileName.Enabled = True
		Me.lblConfigurationFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConfigurationFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConfigurationFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConfigurationFileName.UseMnemonic = True
		Me.lblConfigurationFileName.Visible = True
		Me.lblConfigurationFileName.AutoSize = False
		Me.lblConfigurationFileName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblConfigurationFileName.Name = "lblConfigurationFileName"
		Me.lblDataFileName.Text = "Data file"
		Me.lblDataFileName.Size = New System.Drawing.Size(282, 17)
		Me.lblDataFileName.Location = New System.Drawing.Point(109, 13)
		Me.lblDataFileName.TabIndex = 9
		Me.lblDataFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDataFileName.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblDataFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblDataFileName.Enabled = True
		Me.lblDataFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDataFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDataFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDataFileName.UseMnemonic = True
		Me.lblDataFileName.Visible = True
		Me.lblDataFileName.AutoSize = False
		Me.lblDataFileName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblDataFileName.Name = "lblDataFileName"
		Me.Label5.Text = "Data file"
		Me.Label5.Size = New System.Drawing.Size(97, 17)
		Me.Label5.Location = New System.Drawing.Point(9, 13)
		Me.Label5.TabIndex = 8
		Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Enabled = True
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.UseMnemonic = True
		Me.Label5.Visible = True
		Me.Label5.AutoSize = False
		Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label5.Name = "Label5"
		Me.Label6.Text = "Laboratory"
		Me.Label6.Size = New System.Drawing.Size(96, 17)
		Me.Label6.Location = New System.Drawing.Point(9, 29)
		Me.Label6.TabIndex = 7
		Me.Label6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Enabled = True
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.UseMnemonic = True
		Me.Label6.Visible = True
		Me.Label6.AutoSize = False
		Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label6.Name = "Label6"
		Me.Label1.Text = "The data file and the laboratory configuration have different data fields."
		Me.Label1.Size = New System.Drawing.Size(381, 26)
		Me.Label1.Location = New System.Drawing.Point(7, 64)
		Me.Label1.TabIndex = 1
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
		Me.Controls.Add(Frame2)
		Me.Controls.Add(Frame1)
		Me.Frame2.Controls.Add(_cmdAction_2)
		Me.Frame2.Controls.Add(_cmdAction_1)
		Me.Frame2.Controls.Add(_cmdAction_0)
		Me.Frame2.Controls.Add(Label2)
		Me.Frame1.Controls.Add(lblConfigurationFileName)
		Me.Frame1.Controls.Add(lblDataFileName)
		Me.Frame1.Controls.Add(Label5)
		Me.Frame1.Controls.Add(Label6)
		Me.Frame1.Controls.Add(Label1)
		cmdAction.SetIndex(_cmdAction_2, CType(2, Short))
		cmdAction.SetIndex(_cmdAction_1, CType(1, Short))
		cmdAction.SetIndex(_cmdAction_0, CType(0, Short))
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
