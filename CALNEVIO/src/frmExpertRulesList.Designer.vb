Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmExpertRulesList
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
	Public WithEvents txtExpertRulePriority As System.Windows.Forms.TextBox
	Public WithEvents lstAlerts As System.Windows.Forms.ListBox
	Public WithEvents lstMessages As System.Windows.Forms.ListBox
	Public WithEvents _Label1_5 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents lstOrganisms As System.Windows.Forms.ListBox
	Public WithEvents lstIsolatesCriteria As System.Windows.Forms.ListBox
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents chkActiveRule As System.Windows.Forms.CheckBox
	Public WithEvents lblExpertRuleDescription As System.Windows.Forms.Label
	Public WithEvents fraExpertRuleDescription As System.Windows.Forms.GroupBox
	Public WithEvents cmdPredinedRules As System.Windows.Forms.Button
	Public WithEvents _cmdExpertRules_0 As System.Windows.Forms.Button
	Public WithEvents lstExpertRules As System.Windows.Forms.ListBox
	Public WithEvents cmbExpertRuleGroups As System.Windows.Forms.ComboBox
	Public WithEvents _cmdExpertRules_1 As System.Windows.Forms.Button
	Public WithEvents _cmdExpertRules_2 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
    Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
    Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
    Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
    Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdExpertRules As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraExpertRuleDescription = New System.Windows.Forms.GroupBox
		Me.txtExpertRulePriority = New System.Windows.Forms.TextBox
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.lstAlerts = New System.Windows.Forms.ListBox
		Me.lstMessages = New System.Windows.Forms.ListBox
		Me._Label1_5 = New System.Windows.Forms.Label
		Me._Label1_0 = New System.Windows.Forms.Label
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.lstOrganisms = New System.Windows.Forms.ListBox
		Me.lstIsolatesCriteria = New System.Windows.Forms.ListBox
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_3 = New System.Windows.Forms.Label
		Me.chkActiveRule = New System.Windows.Forms.CheckBox
		Me.lblExpertRuleDescription = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.AlertDataGrid = New CALNEVIO.DoubleBufferedDataGridView()
		Me.cmdPredinedRules = New System.Windows.Forms.Button
		Me._cmdExpertRules_0 = New System.Windows.Forms.Button
		Me.lstExpertRules = New System.Windows.Forms.ListBox
		Me.cmbExpertRuleGroups = New System.Windows.Forms.ComboBox
		Me._cmdExpertRules_1 = New System.Windows.Forms.Button
		Me._cmdExpertRules_2 = New System.Windows.Forms.Button
		Me.cmdPrint = New System.Windows.Forms.Button
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog
		Me._cmdAction_0 = New System.Windows.Forms.Button
		Me._cmdAction_1 = New System.Windows.Forms.Button
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.cmdExpertRules = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.fraExpertRuleDescription.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.Frame1.SuspendLayout()
		CType(Me.AlertDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdExpertRules, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraExpertRuleDescription
		'
		Me.fraExpertRuleDescription.BackColor = System.Drawing.SystemColors.Control
		Me.fraExpertRuleDescription.Controls.Add(Me.txtExpertRulePriority)
		Me.fraExpertRuleDescription.Controls.Add(Me.Frame4)
		Me.fraExpertRuleDescription.Controls.Add(Me.Frame3)
		Me.fraExpertRuleDescription.Controls.Add(Me.chkActiveRule)
		Me.fraExpertRuleDescription.Controls.Add(Me.lblExpertRuleDescription)
		Me.fraExpertRuleDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraExpertRuleDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraExpertRuleDescription.Location = New System.Drawing.Point(7, 230)
		Me.fraExpertRuleDescription.Name = "fraExpertRuleDescription"
		Me.fraExpertRuleDescription.Padding = New System.Windows.Forms.Padding(0)
		Me.fraExpertRuleDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraExpertRuleDescription.Size = New System.Drawing.Size(613, 177)
		Me.fraExpertRuleDescription.TabIndex = 2
		Me.fraExpertRuleDescription.TabStop = False
		'
		'txtExpertRulePriority
		'
		Me.txtExpertRulePriority.AcceptsReturn = True
		Me.txtExpertRulePriority.BackColor = System.Drawing.SystemColors.Control
		Me.txtExpertRulePriority.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtExpertRulePriority.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtExpertRulePriority.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtExpertRulePriority.Location = New System.Drawing.Point(443, 10)
		Me.txtExpertRulePriority.MaxLength = 0
		Me.txtExpertRulePriority.Name = "txtExpertRulePriority"
		Me.txtExpertRulePriority.ReadOnly = True
		Me.txtExpertRulePriority.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtExpertRulePriority.Size = New System.Drawing.Size(164, 20)
		Me.txtExpertRulePriority.TabIndex = 5
		Me.txtExpertRulePriority.Text = "txtExpertRulePriority"
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.lstAlerts)
		Me.Frame4.Controls.Add(Me.lstMessages)
		Me.Frame4.Controls.Add(Me._Label1_5)
		Me.Frame4.Controls.Add(Me._Label1_0)
		Me.Frame4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(313, 29)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(293, 141)
		Me.Frame4.TabIndex = 21
		Me.Frame4.TabStop = False
		'
		'lstAlerts
		'
		Me.lstAlerts.BackColor = System.Drawing.SystemColors.Control
		Me.lstAlerts.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAlerts.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAlerts.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAlerts.ItemHeight = 14
		Me.lstAlerts.Location = New System.Drawing.Point(83, 14)
		Me.lstAlerts.Name = "lstAlerts"
		Me.lstAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAlerts.Size = New System.Drawing.Size(204, 32)
		Me.lstAlerts.TabIndex = 11
		'
		'lstMessages
		'
		Me.lstMessages.BackColor = System.Drawing.SystemColors.Control
		Me.lstMessages.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstMessages.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstMessages.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstMessages.ItemHeight = 14
		Me.lstMessages.Location = New System.Drawing.Point(83, 62)
		Me.lstMessages.Name = "lstMessages"
		Me.lstMessages.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstMessages.Size = New System.Drawing.Size(204, 62)
		Me.lstMessages.TabIndex = 13
		'
		'_Label1_5
		'
		Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(_Label1_5, CType(5, Short))
		Me._Label1_5.Location = New System.Drawing.Point(8, 14)
		Me._Label1_5.Name = "_Label1_5"
		Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_5.Size = New System.Drawing.Size(121, 17)
		Me._Label1_5.TabIndex = 10
		Me._Label1_5.Text = "Alerts"
		'
		'_Label1_0
		'
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(_Label1_0, CType(0, Short))
		Me._Label1_0.Location = New System.Drawing.Point(8, 62)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(121, 17)
		Me._Label1_0.TabIndex = 12
		Me._Label1_0.Text = "Messages"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.lstOrganisms)
		Me.Frame3.Controls.Add(Me.lstIsolatesCriteria)
		Me.Frame3.Controls.Add(Me._Label1_1)
		Me.Frame3.Controls.Add(Me._Label1_3)
		Me.Frame3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(5, 29)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(293, 141)
		Me.Frame3.TabIndex = 20
		Me.Frame3.TabStop = False
		'
		'lstOrganisms
		'
		Me.lstOrganisms.BackColor = System.Drawing.SystemColors.Control
		Me.lstOrganisms.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstOrganisms.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstOrganisms.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstOrganisms.ItemHeight = 14
		Me.lstOrganisms.Location = New System.Drawing.Point(83, 13)
		Me.lstOrganisms.Name = "lstOrganisms"
		Me.lstOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstOrganisms.Size = New System.Drawing.Size(203, 32)
		Me.lstOrganisms.TabIndex = 7
		'
		'lstIsolatesCriteria
		'
		Me.lstIsolatesCriteria.BackColor = System.Drawing.SystemColors.Control
		Me.lstIsolatesCriteria.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIsolatesCriteria.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIsolatesCriteria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIsolatesCriteria.ItemHeight = 14
		Me.lstIsolatesCriteria.Location = New System.Drawing.Point(83, 61)
		Me.lstIsolatesCriteria.Name = "lstIsolatesCriteria"
		Me.lstIsolatesCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIsolatesCriteria.Size = New System.Drawing.Size(203, 62)
		Me.lstIsolatesCriteria.TabIndex = 9
		'
		'_Label1_1
		'
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(_Label1_1, CType(1, Short))
		Me._Label1_1.Location = New System.Drawing.Point(7, 61)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(121, 17)
		Me._Label1_1.TabIndex = 8
		Me._Label1_1.Text = "Isolates"
		'
		'_Label1_3
		'
		Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(_Label1_3, CType(3, Short))
		Me._Label1_3.Location = New System.Drawing.Point(7, 13)
		Me._Label1_3.Name = "_Label1_3"
		Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_3.Size = New System.Drawing.Size(121, 17)
		Me._Label1_3.TabIndex = 6
		Me._Label1_3.Text = "Organisms"
		'
		'chkActiveRule
		'
		Me.chkActiveRule.BackColor = System.Drawing.SystemColors.Control
		Me.chkActiveRule.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkActiveRule.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkActiveRule.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkActiveRule.Location = New System.Drawing.Point(314, 12)
		Me.chkActiveRule.Name = "chkActiveRule"
		Me.chkActiveRule.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkActiveRule.Size = New System.Drawing.Size(122, 20)
		Me.chkActiveRule.TabIndex = 4
		Me.chkActiveRule.Text = "Active rule"
		Me.chkActiveRule.UseVisualStyleBackColor = False
		'
		'lblExpertRuleDescription
		'
		Me.lblExpertRuleDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblExpertRuleDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpertRuleDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExpertRuleDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblExpertRuleDescription.Location = New System.Drawing.Point(9, 14)
		Me.lblExpertRuleDescription.Name = "lblExpertRuleDescription"
		Me.lblExpertRuleDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpertRuleDescription.Size = New System.Drawing.Size(303, 30)
		Me.lblExpertRuleDescription.TabIndex = 3
		Me.lblExpertRuleDescription.Text = "lblExpertRuleDescription"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.AlertDataGrid)
		Me.Frame1.Controls.Add(Me.cmdPredinedRules)
		Me.Frame1.Controls.Add(Me._cmdExpertRules_0)
		Me.Frame1.Controls.Add(Me.lstExpertRules)
		Me.Frame1.Controls.Add(Me.cmbExpertRuleGroups)
		Me.Frame1.Controls.Add(Me._cmdExpertRules_1)
		Me.Frame1.Controls.Add(Me._cmdExpertRules_2)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(6, 1)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(615, 230)
		Me.Frame1.TabIndex = 17
		Me.Frame1.TabStop = False
		'
		'AlertDataGrid
		'
		Me.AlertDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.AlertDataGrid.Location = New System.Drawing.Point(285, 127)
		Me.AlertDataGrid.Name = "DataGridView1"
		Me.AlertDataGrid.RowTemplate.Height = 24
		Me.AlertDataGrid.Size = New System.Drawing.Size(64, 10)
		Me.AlertDataGrid.TabIndex = 24
		'
		'cmdPredinedRules
		'
		Me.cmdPredinedRules.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPredinedRules.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPredinedRules.Enabled = False
		Me.cmdPredinedRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPredinedRules.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPredinedRules.Location = New System.Drawing.Point(365, 12)
		Me.cmdPredinedRules.Name = "cmdPredinedRules"
		Me.cmdPredinedRules.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPredinedRules.Size = New System.Drawing.Size(243, 25)
		Me.cmdPredinedRules.TabIndex = 23
		Me.cmdPredinedRules.Text = "&Select pre-defined alerts"
		Me.cmdPredinedRules.UseVisualStyleBackColor = False
		'
		'_cmdExpertRules_0
		'
		Me._cmdExpertRules_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdExpertRules_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdExpertRules_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdExpertRules_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpertRules.SetIndex(_cmdExpertRules_0, CType(0, Short))
		Me._cmdExpertRules_0.Location = New System.Drawing.Point(6, 12)
		Me._cmdExpertRules_0.Name = "_cmdExpertRules_0"
		Me._cmdExpertRules_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdExpertRules_0.Size = New System.Drawing.Size(96, 25)
		Me._cmdExpertRules_0.TabIndex = 22
		Me._cmdExpertRules_0.Text = "&New"
		Me._cmdExpertRules_0.UseVisualStyleBackColor = False
		'
		'lstExpertRules
		'
		Me.lstExpertRules.BackColor = System.Drawing.SystemColors.Window
		Me.lstExpertRules.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstExpertRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstExpertRules.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstExpertRules.ItemHeight = 14
		Me.lstExpertRules.Location = New System.Drawing.Point(5, 65)
		Me.lstExpertRules.Name = "lstExpertRules"
		Me.lstExpertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstExpertRules.Size = New System.Drawing.Size(159, 130)
		Me.lstExpertRules.TabIndex = 0
		'
		'cmbExpertRuleGroups
		'
		Me.cmbExpertRuleGroups.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbExpertRuleGroups.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbExpertRuleGroups.BackColor = System.Drawing.SystemColors.Window
		Me.cmbExpertRuleGroups.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbExpertRuleGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbExpertRuleGroups.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbExpertRuleGroups.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbExpertRuleGroups.Location = New System.Drawing.Point(6, 40)
		Me.cmbExpertRuleGroups.Name = "cmbExpertRuleGroups"
		Me.cmbExpertRuleGroups.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbExpertRuleGroups.Size = New System.Drawing.Size(300, 22)
		Me.cmbExpertRuleGroups.TabIndex = 1
		'
		'_cmdExpertRules_1
		'
		Me._cmdExpertRules_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdExpertRules_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdExpertRules_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdExpertRules_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpertRules.SetIndex(_cmdExpertRules_1, CType(1, Short))
		Me._cmdExpertRules_1.Location = New System.Drawing.Point(107, 12)
		Me._cmdExpertRules_1.Name = "_cmdExpertRules_1"
		Me._cmdExpertRules_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdExpertRules_1.Size = New System.Drawing.Size(96, 25)
		Me._cmdExpertRules_1.TabIndex = 18
		Me._cmdExpertRules_1.Text = "&Edit"
		Me._cmdExpertRules_1.UseVisualStyleBackColor = False
		'
		'_cmdExpertRules_2
		'
		Me._cmdExpertRules_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdExpertRules_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdExpertRules_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdExpertRules_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExpertRules.SetIndex(_cmdExpertRules_2, CType(2, Short))
		Me._cmdExpertRules_2.Location = New System.Drawing.Point(209, 12)
		Me._cmdExpertRules_2.Name = "_cmdExpertRules_2"
		Me._cmdExpertRules_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdExpertRules_2.Size = New System.Drawing.Size(96, 25)
		Me._cmdExpertRules_2.TabIndex = 19
		Me._cmdExpertRules_2.Text = "&Delete"
		Me._cmdExpertRules_2.UseVisualStyleBackColor = False
		'
		'cmdPrint
		'
		Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.Enabled = False
		Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Location = New System.Drawing.Point(319, 380)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(98, 25)
		Me.cmdPrint.TabIndex = 14
		Me.cmdPrint.Text = "Print"
		Me.cmdPrint.UseVisualStyleBackColor = False
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(_cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(421, 380)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(98, 25)
		Me._cmdAction_0.TabIndex = 15
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(_cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(523, 380)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(98, 25)
		Me._cmdAction_1.TabIndex = 16
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'frmExpertRulesList
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me._cmdAction_1
		Me.ClientSize = New System.Drawing.Size(626, 411)
		Me.Controls.Add(Me.fraExpertRuleDescription)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdPrint)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(18, 31)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmExpertRulesList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Alerts"
		Me.fraExpertRuleDescription.ResumeLayout(False)
		Me.fraExpertRuleDescription.PerformLayout()
		Me.Frame4.ResumeLayout(False)
		Me.Frame3.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		CType(Me.AlertDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdExpertRules, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents AlertDataGrid As DoubleBufferedDataGridView
#End Region 
End Class
End Namespace
