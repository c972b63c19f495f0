Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSaveIsolate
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
	Public WithEvents IvTranslator1 As Object
	Public WithEvents lstAlertRules As System.Windows.Forms.ListBox
	Public WithEvents _chkAlert_0 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_7 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_6 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_5 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_4 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAlert_1 As System.Windows.Forms.CheckBox
	Public WithEvents _lblAlert_4 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_0 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_7 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_6 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_1 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_2 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_3 As System.Windows.Forms.Label
	Public WithEvents _lblAlert_5 As System.Windows.Forms.Label
	Public WithEvents fraAlerts As System.Windows.Forms.GroupBox
	Public WithEvents _optSaveIsolate_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optSaveIsolate_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optSaveIsolate_0 As System.Windows.Forms.RadioButton
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _fraSaveIsolate_0 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents chkAlert As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents fraSaveIsolate As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents lblAlert As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents optSaveIsolate As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraAlerts = New System.Windows.Forms.GroupBox
        Me.lstAlertRules = New System.Windows.Forms.ListBox
        Me._chkAlert_0 = New System.Windows.Forms.CheckBox
        Me._chkAlert_7 = New System.Windows.Forms.CheckBox
        Me._chkAlert_6 = New System.Windows.Forms.CheckBox
        Me._chkAlert_2 = New System.Windows.Forms.CheckBox
        Me._chkAlert_5 = New System.Windows.Forms.CheckBox
        Me._chkAlert_4 = New System.Windows.Forms.CheckBox
        Me._chkAlert_3 = New System.Windows.Forms.CheckBox
        Me._chkAlert_1 = New System.Windows.Forms.CheckBox
        Me._lblAlert_4 = New System.Windows.Forms.Label
        Me._lblAlert_0 = New System.Windows.Forms.Label
        Me._lblAlert_7 = New System.Windows.Forms.Label
        Me._lblAlert_6 = New System.Windows.Forms.Label
        Me._lblAlert_1 = New System.Windows.Forms.Label
        Me._lblAlert_2 = New System.Windows.Forms.Label
        Me._lblAlert_3 = New System.Windows.Forms.Label
        Me._lblAlert_5 = New System.Windows.Forms.Label
        Me._fraSaveIsolate_0 = New System.Windows.Forms.GroupBox
        Me._optSaveIsolate_2 = New System.Windows.Forms.RadioButton
        Me._optSaveIsolate_1 = New System.Windows.Forms.RadioButton
        Me._optSaveIsolate_0 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me._cmdAction_1 = New System.Windows.Forms.Button
        Me._cmdAction_0 = New System.Windows.Forms.Button
        Me.chkAlert = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraSaveIsolate = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.lblAlert = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optSaveIsolate = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.fraAlerts.SuspendLayout()
        Me._fraSaveIsolate_0.SuspendLayout()
        CType(Me.chkAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fraSaveIsolate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optSaveIsolate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraAlerts
        '
        Me.fraAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlerts.Controls.Add(Me.lstAlertRules)
        Me.fraAlerts.Controls.Add(Me._chkAlert_0)
        Me.fraAlerts.Controls.Add(Me._chkAlert_7)
        Me.fraAlerts.Controls.Add(Me._chkAlert_6)
        Me.fraAlerts.Controls.Add(Me._chkAlert_2)
        Me.fraAlerts.Controls.Add(Me._chkAlert_5)
        Me.fraAlerts.Controls.Add(Me._chkAlert_4)
        Me.fraAlerts.Controls.Add(Me._chkAlert_3)
        Me.fraAlerts.Controls.Add(Me._chkAlert_1)
        Me.fraAlerts.Controls.Add(Me._lblAlert_4)
        Me.fraAlerts.Controls.Add(Me._lblAlert_0)
        Me.fraAlerts.Controls.Add(Me._lblAlert_7)
        Me.fraAlerts.Controls.Add(Me._lblAlert_6)
        Me.fraAlerts.Controls.Add(Me._lblAlert_1)
        Me.fraAlerts.Controls.Add(Me._lblAlert_2)
        Me.fraAlerts.Controls.Add(Me._lblAlert_3)
        Me.fraAlerts.Controls.Add(Me._lblAlert_5)
        Me.fraAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAlerts.Location = New System.Drawing.Point(9, 127)
        Me.fraAlerts.Name = "fraAlerts"
        Me.fraAlerts.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAlerts.Size = New System.Drawing.Size(442, 208)
        Me.fraAlerts.TabIndex = 7
        Me.fraAlerts.TabStop = False
        Me.fraAlerts.Text = "Alerts"
        '
        'lstAlertRules
        '
        Me.lstAlertRules.BackColor = System.Drawing.SystemColors.Window
        Me.lstAlertRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAlertRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAlertRules.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAlertRules.ItemHeight = 16
        Me.lstAlertRules.Location = New System.Drawing.Point(8, 128)
        Me.lstAlertRules.Name = "lstAlertRules"
        Me.lstAlertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAlertRules.Size = New System.Drawing.Size(399, 68)
        Me.lstAlertRules.TabIndex = 24
        '
        '_chkAlert_0
        '
        Me._chkAlert_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_0.Enabled = False
        Me._chkAlert_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_0, CType(0, Short))
        Me._chkAlert_0.Location = New System.Drawing.Point(10, 19)
        Me._chkAlert_0.Name = "_chkAlert_0"
        Me._chkAlert_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_0.Size = New System.Drawing.Size(19, 22)
        Me._chkAlert_0.TabIndex = 21
        Me._chkAlert_0.UseVisualStyleBackColor = False
        '
        '_chkAlert_7
        '
        Me._chkAlert_7.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_7.Enabled = False
        Me._chkAlert_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_7, CType(7, Short))
        Me._chkAlert_7.Location = New System.Drawing.Point(221, 87)
        Me._chkAlert_7.Name = "_chkAlert_7"
        Me._chkAlert_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_7.Size = New System.Drawing.Size(19, 22)
        Me._chkAlert_7.TabIndex = 20
        Me._chkAlert_7.UseVisualStyleBackColor = False
        '
        '_chkAlert_6
        '
        Me._chkAlert_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_6.Enabled = False
        Me._chkAlert_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_6, CType(6, Short))
        Me._chkAlert_6.Location = New System.Drawing.Point(221, 65)
        Me._chkAlert_6.Name = "_chkAlert_6"
        Me._chkAlert_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_6.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_6.TabIndex = 19
        Me._chkAlert_6.UseVisualStyleBackColor = False
        '
        '_chkAlert_2
        '
        Me._chkAlert_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_2.Enabled = False
        Me._chkAlert_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_2, CType(2, Short))
        Me._chkAlert_2.Location = New System.Drawing.Point(10, 62)
        Me._chkAlert_2.Name = "_chkAlert_2"
        Me._chkAlert_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_2.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_2.TabIndex = 12
        Me._chkAlert_2.UseVisualStyleBackColor = False
        '
        '_chkAlert_5
        '
        Me._chkAlert_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_5.Enabled = False
        Me._chkAlert_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_5, CType(5, Short))
        Me._chkAlert_5.Location = New System.Drawing.Point(221, 43)
        Me._chkAlert_5.Name = "_chkAlert_5"
        Me._chkAlert_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_5.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_5.TabIndex = 11
        Me._chkAlert_5.UseVisualStyleBackColor = False
        '
        '_chkAlert_4
        '
        Me._chkAlert_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_4.Enabled = False
        Me._chkAlert_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_4, CType(4, Short))
        Me._chkAlert_4.Location = New System.Drawing.Point(221, 19)
        Me._chkAlert_4.Name = "_chkAlert_4"
        Me._chkAlert_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_4.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_4.TabIndex = 10
        Me._chkAlert_4.UseVisualStyleBackColor = False
        '
        '_chkAlert_3
        '
        Me._chkAlert_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_3.Enabled = False
        Me._chkAlert_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_3, CType(3, Short))
        Me._chkAlert_3.Location = New System.Drawing.Point(10, 87)
        Me._chkAlert_3.Name = "_chkAlert_3"
        Me._chkAlert_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_3.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_3.TabIndex = 9
        Me._chkAlert_3.UseVisualStyleBackColor = False
        '
        '_chkAlert_1
        '
        Me._chkAlert_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkAlert_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAlert_1.Enabled = False
        Me._chkAlert_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkAlert_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlert.SetIndex(Me._chkAlert_1, CType(1, Short))
        Me._chkAlert_1.Location = New System.Drawing.Point(10, 37)
        Me._chkAlert_1.Name = "_chkAlert_1"
        Me._chkAlert_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAlert_1.Size = New System.Drawing.Size(19, 30)
        Me._chkAlert_1.TabIndex = 8
        Me._chkAlert_1.UseVisualStyleBackColor = False
        '
        '_lblAlert_4
        '
        Me._lblAlert_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_4, CType(4, Short))
        Me._lblAlert_4.Location = New System.Drawing.Point(244, 27)
        Me._lblAlert_4.Name = "_lblAlert_4"
        Me._lblAlert_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_4.Size = New System.Drawing.Size(189, 22)
        Me._lblAlert_4.TabIndex = 23
        Me._lblAlert_4.Text = "Send to a reference laboratory"
        '
        '_lblAlert_0
        '
        Me._lblAlert_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_0, CType(0, Short))
        Me._lblAlert_0.Location = New System.Drawing.Point(29, 23)
        Me._lblAlert_0.Name = "_lblAlert_0"
        Me._lblAlert_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_0.Size = New System.Drawing.Size(136, 22)
        Me._lblAlert_0.TabIndex = 22
        Me._lblAlert_0.Text = "Quality control alert"
        '
        '_lblAlert_7
        '
        Me._lblAlert_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_7, CType(7, Short))
        Me._lblAlert_7.Location = New System.Drawing.Point(244, 93)
        Me._lblAlert_7.Name = "_lblAlert_7"
        Me._lblAlert_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_7.Size = New System.Drawing.Size(189, 22)
        Me._lblAlert_7.TabIndex = 18
        Me._lblAlert_7.Text = "Other alert"
        '
        '_lblAlert_6
        '
        Me._lblAlert_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_6, CType(6, Short))
        Me._lblAlert_6.Location = New System.Drawing.Point(244, 71)
        Me._lblAlert_6.Name = "_lblAlert_6"
        Me._lblAlert_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_6.Size = New System.Drawing.Size(189, 22)
        Me._lblAlert_6.TabIndex = 17
        Me._lblAlert_6.Text = "Therapy comment"
        '
        '_lblAlert_1
        '
        Me._lblAlert_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_1, CType(1, Short))
        Me._lblAlert_1.Location = New System.Drawing.Point(29, 47)
        Me._lblAlert_1.Name = "_lblAlert_1"
        Me._lblAlert_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_1.Size = New System.Drawing.Size(136, 22)
        Me._lblAlert_1.TabIndex = 16
        Me._lblAlert_1.Text = "Important species"
        '
        '_lblAlert_2
        '
        Me._lblAlert_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_2, CType(2, Short))
        Me._lblAlert_2.Location = New System.Drawing.Point(29, 70)
        Me._lblAlert_2.Name = "_lblAlert_2"
        Me._lblAlert_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_2.Size = New System.Drawing.Size(136, 22)
        Me._lblAlert_2.TabIndex = 15
        Me._lblAlert_2.Text = "Important resistance"
        '
        '_lblAlert_3
        '
        Me._lblAlert_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_3, CType(3, Short))
        Me._lblAlert_3.Location = New System.Drawing.Point(29, 94)
        Me._lblAlert_3.Name = "_lblAlert_3"
        Me._lblAlert_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_3.Size = New System.Drawing.Size(151, 22)
        Me._lblAlert_3.TabIndex = 14
        Me._lblAlert_3.Text = "Save the isolate"
        '
        '_lblAlert_5
        '
        Me._lblAlert_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblAlert_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAlert_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAlert_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlert.SetIndex(Me._lblAlert_5, CType(5, Short))
        Me._lblAlert_5.Location = New System.Drawing.Point(244, 49)
        Me._lblAlert_5.Name = "_lblAlert_5"
        Me._lblAlert_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAlert_5.Size = New System.Drawing.Size(189, 22)
        Me._lblAlert_5.TabIndex = 13
        Me._lblAlert_5.Text = "Infection control alert"
        '
        '_fraSaveIsolate_0
        '
        Me._fraSaveIsolate_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraSaveIsolate_0.Controls.Add(Me._optSaveIsolate_2)
        Me._fraSaveIsolate_0.Controls.Add(Me._optSaveIsolate_1)
        Me._fraSaveIsolate_0.Controls.Add(Me._optSaveIsolate_0)
        Me._fraSaveIsolate_0.Controls.Add(Me.Label1)
        Me._fraSaveIsolate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraSaveIsolate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSaveIsolate.SetIndex(Me._fraSaveIsolate_0, CType(0, Short))
        Me._fraSaveIsolate_0.Location = New System.Drawing.Point(9, 0)
        Me._fraSaveIsolate_0.Name = "_fraSaveIsolate_0"
        Me._fraSaveIsolate_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fraSaveIsolate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraSaveIsolate_0.Size = New System.Drawing.Size(442, 121)
        Me._fraSaveIsolate_0.TabIndex = 2
        Me._fraSaveIsolate_0.TabStop = False
        '
        '_optSaveIsolate_2
        '
        Me._optSaveIsolate_2.BackColor = System.Drawing.SystemColors.Control
        Me._optSaveIsolate_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSaveIsolate_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optSaveIsolate_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSaveIsolate.SetIndex(Me._optSaveIsolate_2, CType(2, Short))
        Me._optSaveIsolate_2.Location = New System.Drawing.Point(16, 88)
        Me._optSaveIsolate_2.Name = "_optSaveIsolate_2"
        Me._optSaveIsolate_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSaveIsolate_2.Size = New System.Drawing.Size(401, 21)
        Me._optSaveIsolate_2.TabIndex = 6
        Me._optSaveIsolate_2.TabStop = True
        Me._optSaveIsolate_2.Text = "Save the isolate and continue with the same patient"
        Me._optSaveIsolate_2.UseVisualStyleBackColor = False
        '
        '_optSaveIsolate_1
        '
        Me._optSaveIsolate_1.BackColor = System.Drawing.SystemColors.Control
        Me._optSaveIsolate_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSaveIsolate_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optSaveIsolate_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSaveIsolate.SetIndex(Me._optSaveIsolate_1, CType(1, Short))
        Me._optSaveIsolate_1.Location = New System.Drawing.Point(16, 64)
        Me._optSaveIsolate_1.Name = "_optSaveIsolate_1"
        Me._optSaveIsolate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSaveIsolate_1.Size = New System.Drawing.Size(401, 21)
        Me._optSaveIsolate_1.TabIndex = 5
        Me._optSaveIsolate_1.TabStop = True
        Me._optSaveIsolate_1.Text = "Save the isolate and continue with the same specimen"
        Me._optSaveIsolate_1.UseVisualStyleBackColor = False
        '
        '_optSaveIsolate_0
        '
        Me._optSaveIsolate_0.BackColor = System.Drawing.SystemColors.Control
        Me._optSaveIsolate_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSaveIsolate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optSaveIsolate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSaveIsolate.SetIndex(Me._optSaveIsolate_0, CType(0, Short))
        Me._optSaveIsolate_0.Location = New System.Drawing.Point(16, 40)
        Me._optSaveIsolate_0.Name = "_optSaveIsolate_0"
        Me._optSaveIsolate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSaveIsolate_0.Size = New System.Drawing.Size(401, 21)
        Me._optSaveIsolate_0.TabIndex = 4
        Me._optSaveIsolate_0.TabStop = True
        Me._optSaveIsolate_0.Text = "Save the isolate"
        Me._optSaveIsolate_0.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(18, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(221, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Do you want to save this isolate?"
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(456, 55)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_1.TabIndex = 1
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(458, 13)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_0.TabIndex = 0
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        'frmSaveIsolate
        '
        Me.AcceptButton = Me._cmdAction_0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdAction_1
        Me.ClientSize = New System.Drawing.Size(573, 345)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraAlerts)
        Me.Controls.Add(Me._fraSaveIsolate_0)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveIsolate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save the isolate"
        Me.fraAlerts.ResumeLayout(False)
        Me._fraSaveIsolate_0.ResumeLayout(False)
        CType(Me.chkAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fraSaveIsolate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblAlert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optSaveIsolate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
