Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAnalysisAlerts
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents chkShowMicrobiologicalAlerts As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_7 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlertPriority_0 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlertPriority_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlertPriority_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_6 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_0 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_4 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_5 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkAlert_3 As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents chkShowInvalidData As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents chkShowLowFrequencyAlerts As System.Windows.Forms.CheckBox
    Public WithEvents _txtBacTrackPerct_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtBacTrackPerct_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtBacTrackPerct_3 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents chkAlert As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents chkAlertPriority As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents txtBacTrackPerct As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray

    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.chkShowMicrobiologicalAlerts = New System.Windows.Forms.CheckBox()
		Me._chkAlert_7 = New System.Windows.Forms.CheckBox()
		Me._chkAlertPriority_0 = New System.Windows.Forms.CheckBox()
		Me._chkAlertPriority_2 = New System.Windows.Forms.CheckBox()
		Me._chkAlertPriority_1 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_6 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_0 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_4 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_5 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_2 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_1 = New System.Windows.Forms.CheckBox()
		Me._chkAlert_3 = New System.Windows.Forms.CheckBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.chkShowInvalidData = New System.Windows.Forms.CheckBox()
		Me.Frame6 = New System.Windows.Forms.GroupBox()
		Me.chkShowLowFrequencyAlerts = New System.Windows.Forms.CheckBox()
		Me._txtBacTrackPerct_1 = New System.Windows.Forms.TextBox()
		Me._txtBacTrackPerct_2 = New System.Windows.Forms.TextBox()
		Me._txtBacTrackPerct_3 = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Label20 = New System.Windows.Forms.Label()
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me.chkAlert = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.chkAlertPriority = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.txtBacTrackPerct = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame6.SuspendLayout()
		CType(Me.chkAlert, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkAlertPriority, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtBacTrackPerct, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(452, 54)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(111, 25)
		Me._cmdAction_1.TabIndex = 32
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.chkShowMicrobiologicalAlerts)
		Me.Frame1.Controls.Add(Me._chkAlert_7)
		Me.Frame1.Controls.Add(Me._chkAlertPriority_0)
		Me.Frame1.Controls.Add(Me._chkAlertPriority_2)
		Me.Frame1.Controls.Add(Me._chkAlertPriority_1)
		Me.Frame1.Controls.Add(Me._chkAlert_6)
		Me.Frame1.Controls.Add(Me._chkAlert_0)
		Me.Frame1.Controls.Add(Me._chkAlert_4)
		Me.Frame1.Controls.Add(Me._chkAlert_5)
		Me.Frame1.Controls.Add(Me._chkAlert_2)
		Me.Frame1.Controls.Add(Me._chkAlert_1)
		Me.Frame1.Controls.Add(Me._chkAlert_3)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(10, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(426, 247)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Microbiological alerts"
		'
		'chkShowMicrobiologicalAlerts
		'
		Me.chkShowMicrobiologicalAlerts.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowMicrobiologicalAlerts.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowMicrobiologicalAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowMicrobiologicalAlerts.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowMicrobiologicalAlerts.Location = New System.Drawing.Point(15, 16)
		Me.chkShowMicrobiologicalAlerts.Name = "chkShowMicrobiologicalAlerts"
		Me.chkShowMicrobiologicalAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowMicrobiologicalAlerts.Size = New System.Drawing.Size(226, 18)
		Me.chkShowMicrobiologicalAlerts.TabIndex = 1
		Me.chkShowMicrobiologicalAlerts.Text = "Show microbiological alerts"
		Me.chkShowMicrobiologicalAlerts.UseVisualStyleBackColor = False
		'
		'_chkAlert_7
		'
		Me._chkAlert_7.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_7, CType(7, Short))
		Me._chkAlert_7.Location = New System.Drawing.Point(193, 217)
		Me._chkAlert_7.Name = "_chkAlert_7"
		Me._chkAlert_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_7.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_7.TabIndex = 9
		Me._chkAlert_7.Text = "Other alert"
		Me._chkAlert_7.UseVisualStyleBackColor = False
		'
		'_chkAlertPriority_0
		'
		Me._chkAlertPriority_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlertPriority_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlertPriority_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlertPriority_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlertPriority.SetIndex(Me._chkAlertPriority_0, CType(0, Short))
		Me._chkAlertPriority_0.Location = New System.Drawing.Point(35, 56)
		Me._chkAlertPriority_0.Name = "_chkAlertPriority_0"
		Me._chkAlertPriority_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlertPriority_0.Size = New System.Drawing.Size(157, 20)
		Me._chkAlertPriority_0.TabIndex = 10
		Me._chkAlertPriority_0.Text = "High priority"
		Me._chkAlertPriority_0.UseVisualStyleBackColor = False
		'
		'_chkAlertPriority_2
		'
		Me._chkAlertPriority_2.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlertPriority_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlertPriority_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlertPriority_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlertPriority.SetIndex(Me._chkAlertPriority_2, CType(2, Short))
		Me._chkAlertPriority_2.Location = New System.Drawing.Point(35, 108)
		Me._chkAlertPriority_2.Name = "_chkAlertPriority_2"
		Me._chkAlertPriority_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlertPriority_2.Size = New System.Drawing.Size(157, 20)
		Me._chkAlertPriority_2.TabIndex = 12
		Me._chkAlertPriority_2.Text = "Low priority"
		Me._chkAlertPriority_2.UseVisualStyleBackColor = False
		'
		'_chkAlertPriority_1
		'
		Me._chkAlertPriority_1.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlertPriority_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlertPriority_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlertPriority_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlertPriority.SetIndex(Me._chkAlertPriority_1, CType(1, Short))
		Me._chkAlertPriority_1.Location = New System.Drawing.Point(35, 82)
		Me._chkAlertPriority_1.Name = "_chkAlertPriority_1"
		Me._chkAlertPriority_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlertPriority_1.Size = New System.Drawing.Size(157, 20)
		Me._chkAlertPriority_1.TabIndex = 11
		Me._chkAlertPriority_1.Text = "Medium priority"
		Me._chkAlertPriority_1.UseVisualStyleBackColor = False
		'
		'_chkAlert_6
		'
		Me._chkAlert_6.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_6, CType(6, Short))
		Me._chkAlert_6.Location = New System.Drawing.Point(193, 191)
		Me._chkAlert_6.Name = "_chkAlert_6"
		Me._chkAlert_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_6.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_6.TabIndex = 8
		Me._chkAlert_6.Text = "Therapy comment"
		Me._chkAlert_6.UseVisualStyleBackColor = False
		'
		'_chkAlert_0
		'
		Me._chkAlert_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_0, CType(0, Short))
		Me._chkAlert_0.Location = New System.Drawing.Point(193, 35)
		Me._chkAlert_0.Name = "_chkAlert_0"
		Me._chkAlert_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_0.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_0.TabIndex = 2
		Me._chkAlert_0.Text = "Quality control alert"
		Me._chkAlert_0.UseVisualStyleBackColor = False
		'
		'_chkAlert_4
		'
		Me._chkAlert_4.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_4, CType(4, Short))
		Me._chkAlert_4.Location = New System.Drawing.Point(193, 139)
		Me._chkAlert_4.Name = "_chkAlert_4"
		Me._chkAlert_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_4.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_4.TabIndex = 6
		Me._chkAlert_4.Text = "Send to a reference laboratory"
		Me._chkAlert_4.UseVisualStyleBackColor = False
		'
		'_chkAlert_5
		'
		Me._chkAlert_5.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_5, CType(5, Short))
		Me._chkAlert_5.Location = New System.Drawing.Point(193, 165)
		Me._chkAlert_5.Name = "_chkAlert_5"
		Me._chkAlert_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_5.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_5.TabIndex = 7
		Me._chkAlert_5.Text = "Infection control"
		Me._chkAlert_5.UseVisualStyleBackColor = False
		'
		'_chkAlert_2
		'
		Me._chkAlert_2.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_2, CType(2, Short))
		Me._chkAlert_2.Location = New System.Drawing.Point(193, 87)
		Me._chkAlert_2.Name = "_chkAlert_2"
		Me._chkAlert_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_2.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_2.TabIndex = 4
		Me._chkAlert_2.Text = "Important antibiotic resistance"
		Me._chkAlert_2.UseVisualStyleBackColor = False
		'
		'_chkAlert_1
		'
		Me._chkAlert_1.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_1, CType(1, Short))
		Me._chkAlert_1.Location = New System.Drawing.Point(193, 61)
		Me._chkAlert_1.Name = "_chkAlert_1"
		Me._chkAlert_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_1.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_1.TabIndex = 3
		Me._chkAlert_1.Text = "Important species"
		Me._chkAlert_1.UseVisualStyleBackColor = False
		'
		'_chkAlert_3
		'
		Me._chkAlert_3.BackColor = System.Drawing.SystemColors.Control
		Me._chkAlert_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkAlert_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkAlert_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlert.SetIndex(Me._chkAlert_3, CType(3, Short))
		Me._chkAlert_3.Location = New System.Drawing.Point(193, 113)
		Me._chkAlert_3.Name = "_chkAlert_3"
		Me._chkAlert_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkAlert_3.Size = New System.Drawing.Size(225, 20)
		Me._chkAlert_3.TabIndex = 5
		Me._chkAlert_3.Text = "Save the isolate"
		Me._chkAlert_3.UseVisualStyleBackColor = False
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(247, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(86, 19)
		Me.Label4.TabIndex = 34
		Me.Label4.Text = "Alert type"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(32, 40)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(86, 13)
		Me.Label3.TabIndex = 33
		Me.Label3.Text = "Priority"
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.chkShowInvalidData)
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(12, 430)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(558, 60)
		Me.Frame2.TabIndex = 29
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Invalid data"
		'
		'chkShowInvalidData
		'
		Me.chkShowInvalidData.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowInvalidData.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowInvalidData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowInvalidData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowInvalidData.Location = New System.Drawing.Point(14, 23)
		Me.chkShowInvalidData.Name = "chkShowInvalidData"
		Me.chkShowInvalidData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowInvalidData.Size = New System.Drawing.Size(406, 19)
		Me.chkShowInvalidData.TabIndex = 30
		Me.chkShowInvalidData.Text = "Show records with invalid data"
		Me.chkShowInvalidData.UseVisualStyleBackColor = False
		'
		'Frame6
		'
		Me.Frame6.BackColor = System.Drawing.SystemColors.Control
		Me.Frame6.Controls.Add(Me.chkShowLowFrequencyAlerts)
		Me.Frame6.Controls.Add(Me._txtBacTrackPerct_1)
		Me.Frame6.Controls.Add(Me._txtBacTrackPerct_2)
		Me.Frame6.Controls.Add(Me._txtBacTrackPerct_3)
		Me.Frame6.Controls.Add(Me.Label2)
		Me.Frame6.Controls.Add(Me.Label1)
		Me.Frame6.Controls.Add(Me.Label8)
		Me.Frame6.Controls.Add(Me.Label9)
		Me.Frame6.Controls.Add(Me.Label10)
		Me.Frame6.Controls.Add(Me.Label13)
		Me.Frame6.Controls.Add(Me.Label14)
		Me.Frame6.Controls.Add(Me.Label15)
		Me.Frame6.Controls.Add(Me.Label18)
		Me.Frame6.Controls.Add(Me.Label19)
		Me.Frame6.Controls.Add(Me.Label20)
		Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame6.Location = New System.Drawing.Point(12, 261)
		Me.Frame6.Name = "Frame6"
		Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame6.Size = New System.Drawing.Size(559, 163)
		Me.Frame6.TabIndex = 13
		Me.Frame6.TabStop = False
		Me.Frame6.Text = "Frequency alerts"
		'
		'chkShowLowFrequencyAlerts
		'
		Me.chkShowLowFrequencyAlerts.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowLowFrequencyAlerts.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowLowFrequencyAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowLowFrequencyAlerts.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowLowFrequencyAlerts.Location = New System.Drawing.Point(15, 22)
		Me.chkShowLowFrequencyAlerts.Name = "chkShowLowFrequencyAlerts"
		Me.chkShowLowFrequencyAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowLowFrequencyAlerts.Size = New System.Drawing.Size(409, 18)
		Me.chkShowLowFrequencyAlerts.TabIndex = 14
		Me.chkShowLowFrequencyAlerts.Text = "Show low frequency results"
		Me.chkShowLowFrequencyAlerts.UseVisualStyleBackColor = False
		'
		'_txtBacTrackPerct_1
		'
		Me._txtBacTrackPerct_1.AcceptsReturn = True
		Me._txtBacTrackPerct_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtBacTrackPerct_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtBacTrackPerct_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtBacTrackPerct_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBacTrackPerct.SetIndex(Me._txtBacTrackPerct_1, CType(1, Short))
		Me._txtBacTrackPerct_1.Location = New System.Drawing.Point(257, 42)
		Me._txtBacTrackPerct_1.MaxLength = 0
		Me._txtBacTrackPerct_1.Name = "_txtBacTrackPerct_1"
		Me._txtBacTrackPerct_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtBacTrackPerct_1.Size = New System.Drawing.Size(25, 19)
		Me._txtBacTrackPerct_1.TabIndex = 17
		Me._txtBacTrackPerct_1.Text = "5"
		'
		'_txtBacTrackPerct_2
		'
		Me._txtBacTrackPerct_2.AcceptsReturn = True
		Me._txtBacTrackPerct_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtBacTrackPerct_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtBacTrackPerct_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtBacTrackPerct_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBacTrackPerct.SetIndex(Me._txtBacTrackPerct_2, CType(2, Short))
		Me._txtBacTrackPerct_2.Location = New System.Drawing.Point(257, 58)
		Me._txtBacTrackPerct_2.MaxLength = 0
		Me._txtBacTrackPerct_2.Name = "_txtBacTrackPerct_2"
		Me._txtBacTrackPerct_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtBacTrackPerct_2.Size = New System.Drawing.Size(25, 19)
		Me._txtBacTrackPerct_2.TabIndex = 21
		Me._txtBacTrackPerct_2.Text = "5"
		'
		'_txtBacTrackPerct_3
		'
		Me._txtBacTrackPerct_3.AcceptsReturn = True
		Me._txtBacTrackPerct_3.BackColor = System.Drawing.SystemColors.Window
		Me._txtBacTrackPerct_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtBacTrackPerct_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtBacTrackPerct_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBacTrackPerct.SetIndex(Me._txtBacTrackPerct_3, CType(3, Short))
		Me._txtBacTrackPerct_3.Location = New System.Drawing.Point(257, 74)
		Me._txtBacTrackPerct_3.MaxLength = 0
		Me._txtBacTrackPerct_3.Name = "_txtBacTrackPerct_3"
		Me._txtBacTrackPerct_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtBacTrackPerct_3.Size = New System.Drawing.Size(25, 19)
		Me._txtBacTrackPerct_3.TabIndex = 25
		Me._txtBacTrackPerct_3.Text = "5"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(13, 135)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(540, 16)
		Me.Label2.TabIndex = 28
		Me.Label2.Text = "To use this feature, select BacTrack and Build Dictionary."
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(13, 119)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(540, 16)
		Me.Label1.TabIndex = 27
		Me.Label1.Text = "Frequency alerts are based on historic data from your laboratory."
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(46, 44)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(198, 17)
		Me.Label8.TabIndex = 15
		Me.Label8.Text = "Infrequently tested antibiotic"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(45, 60)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(198, 18)
		Me.Label9.TabIndex = 19
		Me.Label9.Text = "Non-susceptible infrequent"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(45, 77)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(198, 17)
		Me.Label10.TabIndex = 23
		Me.Label10.Text = "Susceptible infrequent"
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(248, 43)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(9, 17)
		Me.Label13.TabIndex = 16
		Me.Label13.Text = "<"
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(247, 58)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(9, 17)
		Me.Label14.TabIndex = 20
		Me.Label14.Text = "<"
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(247, 74)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(9, 17)
		Me.Label15.TabIndex = 24
		Me.Label15.Text = "<"
		'
		'Label18
		'
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label18.Location = New System.Drawing.Point(288, 44)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(20, 17)
		Me.Label18.TabIndex = 18
		Me.Label18.Text = "%"
		'
		'Label19
		'
		Me.Label19.BackColor = System.Drawing.SystemColors.Control
		Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label19.Location = New System.Drawing.Point(288, 58)
		Me.Label19.Name = "Label19"
		Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label19.Size = New System.Drawing.Size(19, 17)
		Me.Label19.TabIndex = 22
		Me.Label19.Text = "%"
		'
		'Label20
		'
		Me.Label20.BackColor = System.Drawing.SystemColors.Control
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label20.Location = New System.Drawing.Point(288, 74)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(19, 17)
		Me.Label20.TabIndex = 26
		Me.Label20.Text = "%"
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(451, 22)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(113, 25)
		Me._cmdAction_0.TabIndex = 31
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'frmAnalysisAlerts
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(577, 502)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame6)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(35, 68)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAnalysisAlerts"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Alerts"
		Me.Frame1.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame6.ResumeLayout(False)
		CType(Me.chkAlert, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkAlertPriority, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtBacTrackPerct, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
