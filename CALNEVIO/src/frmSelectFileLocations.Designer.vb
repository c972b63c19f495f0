Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFileLocations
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
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdBrowse_6 As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtDataFileInformation_2 As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_2 As System.Windows.Forms.Button
	Public WithEvents _cmdBrowse_1 As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtDataFileInformation_5 As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_5 As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_4 As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_4 As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_3 As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_3 As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_0 As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_0 As System.Windows.Forms.Button
	Public WithEvents _lblFilenamePrompt_6 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_5 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_1 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_4 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_3 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_2 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_0 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdBrowse As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblFilenamePrompt As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents txtDataFileInformation As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._cmdAction_0 = New System.Windows.Forms.Button
		Me._cmdAction_1 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me._cmdBrowse_6 = New System.Windows.Forms.Button
		Me._txtDataFileInformation_6 = New System.Windows.Forms.TextBox
		Me._txtDataFileInformation_2 = New System.Windows.Forms.TextBox
		Me._cmdBrowse_2 = New System.Windows.Forms.Button
		Me._cmdBrowse_1 = New System.Windows.Forms.Button
		Me._txtDataFileInformation_1 = New System.Windows.Forms.TextBox
		Me._txtDataFileInformation_5 = New System.Windows.Forms.TextBox
		Me._cmdBrowse_5 = New System.Windows.Forms.Button
		Me._txtDataFileInformation_4 = New System.Windows.Forms.TextBox
		Me._cmdBrowse_4 = New System.Windows.Forms.Button
		Me._txtDataFileInformation_3 = New System.Windows.Forms.TextBox
		Me._cmdBrowse_3 = New System.Windows.Forms.Button
		Me._txtDataFileInformation_0 = New System.Windows.Forms.TextBox
		Me._cmdBrowse_0 = New System.Windows.Forms.Button
		Me._lblFilenamePrompt_6 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_5 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_1 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_4 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_3 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_2 = New System.Windows.Forms.Label
		Me._lblFilenamePrompt_0 = New System.Windows.Forms.Label
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.cmdBrowse = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.lblFilenamePrompt = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.txtDataFileInformation = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
		Me.Frame1.SuspendLayout()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblFilenamePrompt, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtDataFileInformation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(292, 287)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(121, 25)
		Me._cmdAction_0.TabIndex = 16
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(428, 287)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(121, 25)
		Me._cmdAction_1.TabIndex = 17
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._cmdBrowse_6)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_6)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_2)
		Me.Frame1.Controls.Add(Me._cmdBrowse_2)
		Me.Frame1.Controls.Add(Me._cmdBrowse_1)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_1)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_5)
		Me.Frame1.Controls.Add(Me._cmdBrowse_5)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_4)
		Me.Frame1.Controls.Add(Me._cmdBrowse_4)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_3)
		Me.Frame1.Controls.Add(Me._cmdBrowse_3)
		Me.Frame1.Controls.Add(Me._txtDataFileInformation_0)
		Me.Frame1.Controls.Add(Me._cmdBrowse_0)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_6)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_5)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_1)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_4)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_3)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_2)
		Me.Frame1.Controls.Add(Me._lblFilenamePrompt_0)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(9, 12)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(537, 268)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		'
		'_cmdBrowse_6
		'
		Me._cmdBrowse_6.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_6, CType(6, Short))
		Me._cmdBrowse_6.Location = New System.Drawing.Point(397, 242)
		Me._cmdBrowse_6.Name = "_cmdBrowse_6"
		Me._cmdBrowse_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_6.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_6.TabIndex = 22
		Me._cmdBrowse_6.Text = "&Browse"
		Me._cmdBrowse_6.UseVisualStyleBackColor = False
		'
		'_txtDataFileInformation_6
		'
		Me._txtDataFileInformation_6.AcceptsReturn = True
		Me._txtDataFileInformation_6.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_6.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_6, CType(6, Short))
		Me._txtDataFileInformation_6.Location = New System.Drawing.Point(130, 243)
		Me._txtDataFileInformation_6.MaxLength = 0
		Me._txtDataFileInformation_6.Name = "_txtDataFileInformation_6"
		Me._txtDataFileInformation_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_6.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_6.TabIndex = 21
		Me._txtDataFileInformation_6.Text = "txtDataFileInformation"
		'
		'_txtDataFileInformation_2
		'
		Me._txtDataFileInformation_2.AcceptsReturn = True
		Me._txtDataFileInformation_2.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_2.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_2, CType(2, Short))
		Me._txtDataFileInformation_2.Location = New System.Drawing.Point(129, 87)
		Me._txtDataFileInformation_2.MaxLength = 0
		Me._txtDataFileInformation_2.Name = "_txtDataFileInformation_2"
		Me._txtDataFileInformation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_2.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_2.TabIndex = 19
		Me._txtDataFileInformation_2.Text = "txtDataFileInformation"
		'
		'_cmdBrowse_2
		'
		Me._cmdBrowse_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_2, CType(2, Short))
		Me._cmdBrowse_2.Location = New System.Drawing.Point(397, 86)
		Me._cmdBrowse_2.Name = "_cmdBrowse_2"
		Me._cmdBrowse_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_2.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_2.TabIndex = 18
		Me._cmdBrowse_2.Text = "&Browse"
		Me._cmdBrowse_2.UseVisualStyleBackColor = False
		'
		'_cmdBrowse_1
		'
		Me._cmdBrowse_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_1, CType(1, Short))
		Me._cmdBrowse_1.Location = New System.Drawing.Point(398, 50)
		Me._cmdBrowse_1.Name = "_cmdBrowse_1"
		Me._cmdBrowse_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_1.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_1.TabIndex = 6
		Me._cmdBrowse_1.Text = "&Browse"
		Me._cmdBrowse_1.UseVisualStyleBackColor = False
		'
		'_txtDataFileInformation_1
		'
		Me._txtDataFileInformation_1.AcceptsReturn = True
		Me._txtDataFileInformation_1.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_1.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_1, CType(1, Short))
		Me._txtDataFileInformation_1.Location = New System.Drawing.Point(130, 51)
		Me._txtDataFileInformation_1.MaxLength = 0
		Me._txtDataFileInformation_1.Name = "_txtDataFileInformation_1"
		Me._txtDataFileInformation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_1.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_1.TabIndex = 5
		Me._txtDataFileInformation_1.Text = "txtDataFileInformation"
		'
		'_txtDataFileInformation_5
		'
		Me._txtDataFileInformation_5.AcceptsReturn = True
		Me._txtDataFileInformation_5.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_5.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_5, CType(5, Short))
		Me._txtDataFileInformation_5.Location = New System.Drawing.Point(130, 212)
		Me._txtDataFileInformation_5.MaxLength = 0
		Me._txtDataFileInformation_5.Name = "_txtDataFileInformation_5"
		Me._txtDataFileInformation_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_5.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_5.TabIndex = 14
		Me._txtDataFileInformation_5.Text = "txtDataFileInformation"
		'
		'_cmdBrowse_5
		'
		Me._cmdBrowse_5.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_5, CType(5, Short))
		Me._cmdBrowse_5.Location = New System.Drawing.Point(397, 211)
		Me._cmdBrowse_5.Name = "_cmdBrowse_5"
		Me._cmdBrowse_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_5.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_5.TabIndex = 15
		Me._cmdBrowse_5.Text = "&Browse"
		Me._cmdBrowse_5.UseVisualStyleBackColor = False
		'
		'_txtDataFileInformation_4
		'
		Me._txtDataFileInformation_4.AcceptsReturn = True
		Me._txtDataFileInformation_4.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_4.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_4, CType(4, Short))
		Me._txtDataFileInformation_4.Location = New System.Drawing.Point(130, 179)
		Me._txtDataFileInformation_4.MaxLength = 0
		Me._txtDataFileInformation_4.Name = "_txtDataFileInformation_4"
		Me._txtDataFileInformation_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_4.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_4.TabIndex = 11
		Me._txtDataFileInformation_4.Text = "txtDataFileInformation"
		'
		'_cmdBrowse_4
		'
		Me._cmdBrowse_4.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_4, CType(4, Short))
		Me._cmdBrowse_4.Location = New System.Drawing.Point(396, 177)
		Me._cmdBrowse_4.Name = "_cmdBrowse_4"
		Me._cmdBrowse_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_4.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_4.TabIndex = 12
		Me._cmdBrowse_4.Text = "&Browse"
		Me._cmdBrowse_4.UseVisualStyleBackColor = False
		'
		'_txtDataFileInformation_3
		'
		Me._txtDataFileInformation_3.AcceptsReturn = True
		Me._txtDataFileInformation_3.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_3.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_3, CType(3, Short))
		Me._txtDataFileInformation_3.Location = New System.Drawing.Point(129, 148)
		Me._txtDataFileInformation_3.MaxLength = 0
		Me._txtDataFileInformation_3.Name = "_txtDataFileInformation_3"
		Me._txtDataFileInformation_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_3.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_3.TabIndex = 8
		Me._txtDataFileInformation_3.Text = "txtDataFileInformation"
		'
		'_cmdBrowse_3
		'
		Me._cmdBrowse_3.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_3, CType(3, Short))
		Me._cmdBrowse_3.Location = New System.Drawing.Point(397, 147)
		Me._cmdBrowse_3.Name = "_cmdBrowse_3"
		Me._cmdBrowse_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_3.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_3.TabIndex = 9
		Me._cmdBrowse_3.Text = "&Browse"
		Me._cmdBrowse_3.UseVisualStyleBackColor = False
		'
		'_txtDataFileInformation_0
		'
		Me._txtDataFileInformation_0.AcceptsReturn = True
		Me._txtDataFileInformation_0.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_0.ForeColor = System.Drawing.Color.Black
		Me.txtDataFileInformation.SetIndex(Me._txtDataFileInformation_0, CType(0, Short))
		Me._txtDataFileInformation_0.Location = New System.Drawing.Point(130, 16)
		Me._txtDataFileInformation_0.MaxLength = 0
		Me._txtDataFileInformation_0.Name = "_txtDataFileInformation_0"
		Me._txtDataFileInformation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_0.Size = New System.Drawing.Size(256, 19)
		Me._txtDataFileInformation_0.TabIndex = 2
		Me._txtDataFileInformation_0.Text = "txtDataFileInformation"
		'
		'_cmdBrowse_0
		'
		Me._cmdBrowse_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_0, CType(0, Short))
		Me._cmdBrowse_0.Location = New System.Drawing.Point(397, 16)
		Me._cmdBrowse_0.Name = "_cmdBrowse_0"
		Me._cmdBrowse_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_0.Size = New System.Drawing.Size(129, 25)
		Me._cmdBrowse_0.TabIndex = 3
		Me._cmdBrowse_0.Text = "&Browse"
		Me._cmdBrowse_0.UseVisualStyleBackColor = False
		'
		'_lblFilenamePrompt_6
		'
		Me._lblFilenamePrompt_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_6, CType(6, Short))
		Me._lblFilenamePrompt_6.Location = New System.Drawing.Point(8, 243)
		Me._lblFilenamePrompt_6.Name = "_lblFilenamePrompt_6"
		Me._lblFilenamePrompt_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_6.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_6.TabIndex = 23
		Me._lblFilenamePrompt_6.Text = "Alerts"
		'
		'_lblFilenamePrompt_5
		'
		Me._lblFilenamePrompt_5.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_5, CType(5, Short))
		Me._lblFilenamePrompt_5.Location = New System.Drawing.Point(7, 90)
		Me._lblFilenamePrompt_5.Name = "_lblFilenamePrompt_5"
		Me._lblFilenamePrompt_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_5.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_5.TabIndex = 20
		Me._lblFilenamePrompt_5.Text = "Macros"
		'
		'_lblFilenamePrompt_1
		'
		Me._lblFilenamePrompt_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_1, CType(1, Short))
		Me._lblFilenamePrompt_1.Location = New System.Drawing.Point(8, 54)
		Me._lblFilenamePrompt_1.Name = "_lblFilenamePrompt_1"
		Me._lblFilenamePrompt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_1.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_1.TabIndex = 4
		Me._lblFilenamePrompt_1.Text = "Output files"
		'
		'_lblFilenamePrompt_4
		'
		Me._lblFilenamePrompt_4.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_4, CType(4, Short))
		Me._lblFilenamePrompt_4.Location = New System.Drawing.Point(8, 212)
		Me._lblFilenamePrompt_4.Name = "_lblFilenamePrompt_4"
		Me._lblFilenamePrompt_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_4.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_4.TabIndex = 13
		Me._lblFilenamePrompt_4.Text = "Documentation"
		'
		'_lblFilenamePrompt_3
		'
		Me._lblFilenamePrompt_3.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_3, CType(3, Short))
		Me._lblFilenamePrompt_3.Location = New System.Drawing.Point(8, 180)
		Me._lblFilenamePrompt_3.Name = "_lblFilenamePrompt_3"
		Me._lblFilenamePrompt_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_3.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_3.TabIndex = 10
		Me._lblFilenamePrompt_3.Text = "Languages"
		'
		'_lblFilenamePrompt_2
		'
		Me._lblFilenamePrompt_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_2, CType(2, Short))
		Me._lblFilenamePrompt_2.Location = New System.Drawing.Point(8, 148)
		Me._lblFilenamePrompt_2.Name = "_lblFilenamePrompt_2"
		Me._lblFilenamePrompt_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_2.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_2.TabIndex = 7
		Me._lblFilenamePrompt_2.Text = "Codes"
		'
		'_lblFilenamePrompt_0
		'
		Me._lblFilenamePrompt_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFilenamePrompt.SetIndex(Me._lblFilenamePrompt_0, CType(0, Short))
		Me._lblFilenamePrompt_0.Location = New System.Drawing.Point(8, 17)
		Me._lblFilenamePrompt_0.Name = "_lblFilenamePrompt_0"
		Me._lblFilenamePrompt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_0.Size = New System.Drawing.Size(112, 16)
		Me._lblFilenamePrompt_0.TabIndex = 1
		Me._lblFilenamePrompt_0.Text = "Data"
		'
		'frmSelectFileLocations
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(554, 320)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmSelectFileLocations"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "File locations"
		Me.Frame1.ResumeLayout(False)
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdBrowse, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblFilenamePrompt, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtDataFileInformation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 

End Class
End Namespace
