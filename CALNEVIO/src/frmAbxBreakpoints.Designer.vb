Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbxBreakpoints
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
	Public WithEvents cmdAdditionalRules As System.Windows.Forms.Button
	Public WithEvents _cmdGeneralBreakpoints_0 As System.Windows.Forms.Button
	Public WithEvents _cmdSpeciesBreakpoints_0 As System.Windows.Forms.Button
	Public WithEvents _cmdGeneralBreakpoints_1 As System.Windows.Forms.Button
	Public WithEvents _cmdSpeciesBreakpoints_1 As System.Windows.Forms.Button
	Public WithEvents _lblEditTestMethod_2 As System.Windows.Forms.Label
	Public WithEvents _lblEditTestMethod_0 As System.Windows.Forms.Label
	Public WithEvents _lblEditTestMethod_1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdUpdateBreakpoints As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents cmdGeneralBreakpoints As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdSpeciesBreakpoints As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblEditTestMethod As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.cmdAdditionalRules = New System.Windows.Forms.Button
		Me._cmdGeneralBreakpoints_0 = New System.Windows.Forms.Button
		Me._cmdSpeciesBreakpoints_0 = New System.Windows.Forms.Button
		Me._cmdGeneralBreakpoints_1 = New System.Windows.Forms.Button
		Me._cmdSpeciesBreakpoints_1 = New System.Windows.Forms.Button
		Me._lblEditTestMethod_2 = New System.Windows.Forms.Label
		Me._lblEditTestMethod_0 = New System.Windows.Forms.Label
		Me._lblEditTestMethod_1 = New System.Windows.Forms.Label
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdUpdateBreakpoints = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdGeneralBreakpoints = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdSpeciesBreakpoints = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.lblEditTestMethod = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Frame1.SuspendLayout()
		CType(Me.cmdGeneralBreakpoints, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdSpeciesBreakpoints, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblEditTestMethod, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmdAdditionalRules)
		Me.Frame1.Controls.Add(Me._cmdGeneralBreakpoints_0)
		Me.Frame1.Controls.Add(Me._cmdSpeciesBreakpoints_0)
		Me.Frame1.Controls.Add(Me._cmdGeneralBreakpoints_1)
		Me.Frame1.Controls.Add(Me._cmdSpeciesBreakpoints_1)
		Me.Frame1.Controls.Add(Me._lblEditTestMethod_2)
		Me.Frame1.Controls.Add(Me._lblEditTestMethod_0)
		Me.Frame1.Controls.Add(Me._lblEditTestMethod_1)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 63)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(425, 247)
		Me.Frame1.TabIndex = 2
		Me.Frame1.TabStop = False
		Me.cmdAdditionalRules.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdditionalRules.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdditionalRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdditionalRules.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdditionalRules.Location = New System.Drawing.Point(38, 203)
		Me.cmdAdditionalRules.Name = "cmdAdditionalRules"
		Me.cmdAdditionalRules.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdditionalRules.Size = New System.Drawing.Size(318, 33)
		Me.cmdAdditionalRules.TabIndex = 10
		Me.cmdAdditionalRules.Text = "Expert interpretation rules"
		Me.cmdAdditionalRules.UseVisualStyleBackColor = False
		Me._cmdGeneralBreakpoints_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdGeneralBreakpoints_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdGeneralBreakpoints_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdGeneralBreakpoints_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGeneralBreakpoints.SetIndex(Me._cmdGeneralBreakpoints_0, CType(0, Short))
		Me._cmdGeneralBreakpoints_0.Location = New System.Drawing.Point(40, 40)
		Me._cmdGeneralBreakpoints_0.Name = "_cmdGeneralBreakpoints_0"
		Me._cmdGeneralBreakpoints_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdGeneralBreakpoints_0.Size = New System.Drawing.Size(121, 33)
		Me._cmdGeneralBreakpoints_0.TabIndex = 4
		Me._cmdGeneralBreakpoints_0.Text = "General"
		Me._cmdGeneralBreakpoints_0.UseVisualStyleBackColor = False
		Me._cmdSpeciesBreakpoints_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdSpeciesBreakpoints_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdSpeciesBreakpoints_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdSpeciesBreakpoints_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSpeciesBreakpoints.SetIndex(Me._cmdSpeciesBreakpoints_0, CType(0, Short))
		Me._cmdSpeciesBreakpoints_0.Location = New System.Drawing.Point(192, 40)
		Me._cmdSpeciesBreakpoints_0.Name = "_cmdSpeciesBreakpoints_0"
		Me._cmdSpeciesBreakpoints_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdSpeciesBreakpoints_0.Size = New System.Drawing.Size(225, 33)
		Me._cmdSpeciesBreakpoints_0.TabIndex = 5
		Me._cmdSpeciesBreakpoints_0.Text = "Species-specific"
		Me._cmdSpeciesBreakpoints_0.UseVisualStyleBackColor = False
		Me._cmdGeneralBreakpoints_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdGeneralBreakpoints_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdGeneralBreakpoints_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdGeneralBreakpoints_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGeneralBreakpoints.SetIndex(Me._cmdGeneralBreakpoints_1, CType(1, Short))
		Me._cmdGeneralBreakpoints_1.Location = New System.Drawing.Point(40, 120)
		Me._cmdGeneralBreakpoints_1.Name = "_cmdGeneralBreakpoints_1"
		Me._cmdGeneralBreakpoints_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdGeneralBreakpoints_1.Size = New System.Drawing.Size(121, 33)
		Me._cmdGeneralBreakpoints_1.TabIndex = 7
		Me._cmdGeneralBreakpoints_1.Text = "General"
		Me._cmdGeneralBreakpoints_1.UseVisualStyleBackColor = False
		Me._cmdSpeciesBreakpoints_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdSpeciesBreakpoints_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdSpeciesBreakpoints_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdSpeciesBreakpoints_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSpeciesBreakpoints.SetIndex(Me._cmdSpeciesBreakpoints_1, CType(1, Short))
		Me._cmdSpeciesBreakpoints_1.Location = New System.Drawing.Point(192, 120)
		Me._cmdSpeciesBreakpoints_1.Name = "_cmdSpeciesBreakpoints_1"
		Me._cmdSpeciesBreakpoints_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdSpeciesBreakpoints_1.Size = New System.Drawing.Size(225, 33)
		Me._cmdSpeciesBreakpoints_1.TabIndex = 8
		Me._cmdSpeciesBreakpoints_1.Text = "Species-specific"
		Me._cmdSpeciesBreakpoints_1.UseVisualStyleBackColor = False
		Me._lblEditTestMethod_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblEditTestMethod_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblEditTestMethod_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblEditTestMethod_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEditTestMethod.SetIndex(Me._lblEditTestMethod_2, CType(2, Short))
		Me._lblEditTestMethod_2.Location = New System.Drawing.Point(17, 179)
		Me._lblEditTestMethod_2.Name = "_lblEditTestMethod_2"
		Me._lblEditTestMethod_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblEditTestMethod_2.Size = New System.Drawing.Size(401, 17)
		Me._lblEditTestMethod_2.TabIndex = 9
		Me._lblEditTestMethod_2.Text = "Expert interpretation rules"
		Me._lblEditTestMethod_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblEditTestMethod_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblEditTestMethod_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblEditTestMethod_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEditTestMethod.SetIndex(Me._lblEditTestMethod_0, CType(0, Short))
		Me._lblEditTestMethod_0.Location = New System.Drawing.Point(16, 16)
		Me._lblEditTestMethod_0.Name = "_lblEditTestMethod_0"
		Me._lblEditTestMethod_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblEditTestMethod_0.Size = New System.Drawing.Size(401, 17)
		Me._lblEditTestMethod_0.TabIndex = 3
		Me._lblEditTestMethod_0.Text = "&Disk diffusion"
		Me._lblEditTestMethod_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblEditTestMethod_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblEditTestMethod_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblEditTestMethod_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEditTestMethod.SetIndex(Me._lblEditTestMethod_1, CType(1, Short))
		Me._lblEditTestMethod_1.Location = New System.Drawing.Point(16, 96)
		Me._lblEditTestMethod_1.Name = "_lblEditTestMethod_1"
		Me._lblEditTestMethod_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblEditTestMethod_1.Size = New System.Drawing.Size(401, 17)
		Me._lblEditTestMethod_1.TabIndex = 6
		Me._lblEditTestMethod_1.Text = "&MIC and Etest"
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(309, 316)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(119, 25)
		Me.cmdClose.TabIndex = 12
		Me.cmdClose.Text = "&OK"
		Me.cmdClose.UseVisualStyleBackColor = False
		Me.cmdUpdateBreakpoints.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUpdateBreakpoints.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUpdateBreakpoints.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUpdateBreakpoints.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUpdateBreakpoints.Location = New System.Drawing.Point(8, 316)
		Me.cmdUpdateBreakpoints.Name = "cmdUpdateBreakpoints"
		Me.cmdUpdateBreakpoints.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUpdateBreakpoints.Size = New System.Drawing.Size(199, 25)
		Me.cmdUpdateBreakpoints.TabIndex = 11
		Me.cmdUpdateBreakpoints.Text = "&Update breakpoints"
		Me.cmdUpdateBreakpoints.UseVisualStyleBackColor = False
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(16, 44)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(409, 17)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "Make any necessary changes."
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(416, 33)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Compare the breakpoints defined by CALNEVIO to the breakpoints used in your laborat" & _
		"ory."
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(442, 352)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdUpdateBreakpoints)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(61, 80)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAbxBreakpoints"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Antibiotic Breakpoints"
		Me.Frame1.ResumeLayout(False)
		CType(Me.cmdGeneralBreakpoints, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdSpeciesBreakpoints, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblEditTestMethod, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
