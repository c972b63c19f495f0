Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuickAnalysisStandardOptions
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
	Public WithEvents txtStartDate As System.Windows.Forms.TextBox
	Public WithEvents txtEndDate As System.Windows.Forms.TextBox
    Public WithEvents _chkIncludeSection_8 As System.Windows.Forms.CheckBox
    Public WithEvents _chkIncludeSection_7 As System.Windows.Forms.CheckBox
    Public WithEvents _chkIncludeSection_6 As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents _chkIncludeSection_3 As System.Windows.Forms.CheckBox
    Public WithEvents _chkIncludeSection_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkIncludeSection_1 As System.Windows.Forms.CheckBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _chkIncludeSection_0 As System.Windows.Forms.CheckBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents cmdAction As System.Windows.Forms.Button
    Public WithEvents _chkIncludeSection_5 As System.Windows.Forms.CheckBox
    Public WithEvents _chkIncludeSection_4 As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents chkIncludeSection As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmQuickAnalysisStandardOptions))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.txtStartDate = New System.Windows.Forms.TextBox
        Me.txtEndDate = New System.Windows.Forms.TextBox
        Me._chkIncludeSection_8 = New System.Windows.Forms.CheckBox
        Me._chkIncludeSection_7 = New System.Windows.Forms.CheckBox
        Me._chkIncludeSection_6 = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me._chkIncludeSection_3 = New System.Windows.Forms.CheckBox
        Me._chkIncludeSection_2 = New System.Windows.Forms.CheckBox
        Me._chkIncludeSection_1 = New System.Windows.Forms.CheckBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me._chkIncludeSection_0 = New System.Windows.Forms.CheckBox
        Me.cmdAction = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._chkIncludeSection_5 = New System.Windows.Forms.CheckBox
        Me._chkIncludeSection_4 = New System.Windows.Forms.CheckBox
        Me.chkIncludeSection = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        CType(Me.chkIncludeSection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Text = "Options"
        Me.ClientSize = New System.Drawing.Size(484, 378)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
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
        Me.Name = "frmQuickAnalysisStandardOptions"
        Me.Frame5.Text = "Data alerts"
        Me.Frame5.Size = New System.Drawing.Size(357, 145)
        Me.Frame5.Location = New System.Drawing.Point(10, 226)
        Me.Frame5.TabIndex = 9
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Enabled = True
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Visible = True
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.Name = "Frame5"
        Me.txtStartDate.AutoSize = False
        Me.txtStartDate.Size = New System.Drawing.Size(116, 21)
        Me.txtStartDate.Location = New System.Drawing.Point(168, 91)
        Me.txtStartDate.TabIndex = 15
        Me.txtStartDate.Text = "txtStartDate"
        Me.txtStartDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartDate.AcceptsReturn = True
        Me.txtStartDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtStartDate.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartDate.CausesValidation = True
        Me.txtStartDate.Enabled = True
        Me.txtStartDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartDate.HideSelection = True
        Me.txtStartDate.ReadOnly = False
        Me.txtStartDate.MaxLength = 0
        Me.txtStartDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartDate.MultiLine = False
        Me.txtStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStartDate.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtStartDate.TabStop = True
        Me.txtStartDate.Visible = True
        Me.txtStartDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStartDate.Name = "txtStartDate"
        Me.txtEndDate.AutoSize = False
        Me.txtEndDate.Size = New System.Drawing.Size(116, 21)
        Me.txtEndDate.Location = New System.Drawing.Point(167, 114)
        Me.txtEndDate.TabIndex = 17
        Me.txtEndDate.Text = "txtEndDate"
        Me.txtEndDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndDate.AcceptsReturn = True
        Me.txtEndDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndDate.CausesValidation = True
        Me.txtEndDate.Enabled = True
        Me.txtEndDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndDate.HideSelection = True
        Me.txtEndDate.ReadOnly = False
        Me.txtEndDate.MaxLength = 0
        Me.txtEndDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndDate.MultiLine = False
        Me.txtEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEndDate.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtEndDate.TabStop = True
        Me.txtEndDate.Visible = True
        Me.txtEndDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEndDate.Name = "txtEndDate"
        Me._chkIncludeSection_8.Text = "Invalid data"
        Me._chkIncludeSection_8.Size = New System.Drawing.Size(250, 17)
        Me._chkIncludeSection_8.Location = New System.Drawing.Point(17, 52)
        Me._chkIncludeSection_8.TabIndex = 12
        Me._chkIncludeSection_8.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_8.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_8.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_8.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_8.CausesValidation = True
        Me._chkIncludeSection_8.Enabled = True
        Me._chkIncludeSection_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_8.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_8.TabStop = True
        Me._chkIncludeSection_8.Visible = True
        Me._chkIncludeSection_8.Name = "_chkIncludeSection_8"
        Me._chkIncludeSection_7.Text = "Data file configuration"
        Me._chkIncludeSection_7.Size = New System.Drawing.Size(250, 17)
        Me._chkIncludeSection_7.Location = New System.Drawing.Point(17, 36)
        Me._chkIncludeSection_7.TabIndex = 11
        Me._chkIncludeSection_7.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_7.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_7.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_7.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_7.CausesValidation = True
        Me._chkIncludeSection_7.Enabled = True
        Me._chkIncludeSection_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_7.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_7.TabStop = True
        Me._chkIncludeSection_7.Visible = True
        Me._chkIncludeSection_7.Name = "_chkIncludeSection_7"
        Me._chkIncludeSection_6.Text = "Laboratory configuration"
        Me._chkIncludeSection_6.Size = New System.Drawing.Size(250, 17)
        Me._chkIncludeSection_6.Location = New System.Drawing.Point(17, 19)
        Me._chkIncludeSection_6.TabIndex = 10
        Me._chkIncludeSection_6.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_6.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_6.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_6.CausesValidation = True
        Me._chkIncludeSection_6.Enabled = True
        Me._chkIncludeSection_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_6.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_6.TabStop = True
        Me._chkIncludeSection_6.Visible = True
        Me._chkIncludeSection_6.Name = "_chkIncludeSection_6"
        Me.Label2.Text = "Expected specimen dates"
        Me.Label2.Size = New System.Drawing.Size(260, 12)
        Me.Label2.Location = New System.Drawing.Point(31, 75)
        Me.Label2.TabIndex = 13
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
        Me.Label4.Text = "Start date"
        Me.Label4.Size = New System.Drawing.Size(113, 19)
        Me.Label4.Location = New System.Drawing.Point(37, 94)
        Me.Label4.TabIndex = 14
        Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Enabled = True
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.UseMnemonic = True
        Me.Label4.Visible = True
        Me.Label4.AutoSize = False
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label4.Name = "Label4"
        Me.Label1.Text = "End date"
        Me.Label1.Size = New System.Drawing.Size(113, 19)
        Me.Label1.Location = New System.Drawing.Point(38, 116)
        Me.Label1.TabIndex = 16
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
        Me.Frame4.Text = "Statistics"
        Me.Frame4.Size = New System.Drawing.Size(357, 88)
        Me.Frame4.Location = New System.Drawing.Point(10, 61)
        Me.Frame4.TabIndex = 2
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Enabled = True
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Visible = True
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.Name = "Frame4"
        Me._chkIncludeSection_3.Text = "Antibiotic results"
        Me._chkIncludeSection_3.Size = New System.Drawing.Size(227, 17)
        Me._chkIncludeSection_3.Location = New System.Drawing.Point(21, 59)
        Me._chkIncludeSection_3.TabIndex = 5
        Me._chkIncludeSection_3.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_3.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_3.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_3.CausesValidation = True
        Me._chkIncludeSection_3.Enabled = True
        Me._chkIncludeSection_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_3.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_3.TabStop = True
        Me._chkIncludeSection_3.Visible = True
        Me._chkIncludeSection_3.Name = "_chkIncludeSection_3"
        Me._chkIncludeSection_2.Text = "Organisms"
        Me._chkIncludeSection_2.Size = New System.Drawing.Size(227, 17)
        Me._chkIncludeSection_2.Location = New System.Drawing.Point(21, 41)
        Me._chkIncludeSection_2.TabIndex = 4
        Me._chkIncludeSection_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_2.CausesValidation = True
        Me._chkIncludeSection_2.Enabled = True
        Me._chkIncludeSection_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_2.TabStop = True
        Me._chkIncludeSection_2.Visible = True
        Me._chkIncludeSection_2.Name = "_chkIncludeSection_2"
        Me._chkIncludeSection_1.Text = "Data fields"
        Me._chkIncludeSection_1.Size = New System.Drawing.Size(227, 17)
        Me._chkIncludeSection_1.Location = New System.Drawing.Point(22, 23)
        Me._chkIncludeSection_1.TabIndex = 3
        Me._chkIncludeSection_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_1.CausesValidation = True
        Me._chkIncludeSection_1.Enabled = True
        Me._chkIncludeSection_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_1.TabStop = True
        Me._chkIncludeSection_1.Visible = True
        Me._chkIncludeSection_1.Name = "_chkIncludeSection_1"
        Me.Frame3.Text = "Analysis summary"
        Me.Frame3.Size = New System.Drawing.Size(357, 48)
        Me.Frame3.Location = New System.Drawing.Point(10, 5)
        Me.Frame3.TabIndex = 0
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Enabled = True
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Visible = True
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Name = "Frame3"
        Me._chkIncludeSection_0.Text = "Summary"
        Me._chkIncludeSection_0.Size = New System.Drawing.Size(276, 17)
        Me._chkIncludeSection_0.Location = New System.Drawing.Point(23, 18)
        Me._chkIncludeSection_0.TabIndex = 1
        Me._chkIncludeSection_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_0.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_0.CausesValidation = True
        Me._chkIncludeSection_0.Enabled = True
        Me._chkIncludeSection_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_0.TabStop = True
        Me._chkIncludeSection_0.Visible = True
        Me._chkIncludeSection_0.Name = "_chkIncludeSection_0"
        Me.cmdAction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAction.Text = "&OK"
        Me.cmdAction.Size = New System.Drawing.Size(105, 25)
        Me.cmdAction.Location = New System.Drawing.Point(372, 12)
        Me.cmdAction.TabIndex = 18
        Me.cmdAction.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAction.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAction.CausesValidation = True
        Me.cmdAction.Enabled = True
        Me.cmdAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAction.TabStop = True
        Me.cmdAction.Name = "cmdAction"
        Me.Frame2.Text = "Isolate alerts"
        Me.Frame2.Size = New System.Drawing.Size(357, 64)
        Me.Frame2.Location = New System.Drawing.Point(10, 155)
        Me.Frame2.TabIndex = 6
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Enabled = True
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Visible = True
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Name = "Frame2"
        Me._chkIncludeSection_5.Text = "Low frequency results"
        Me._chkIncludeSection_5.Size = New System.Drawing.Size(298, 17)
        Me._chkIncludeSection_5.Location = New System.Drawing.Point(20, 36)
        Me._chkIncludeSection_5.TabIndex = 8
        Me._chkIncludeSection_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_5.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_5.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_5.CausesValidation = True
        Me._chkIncludeSection_5.Enabled = True
        Me._chkIncludeSection_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_5.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_5.TabStop = True
        Me._chkIncludeSection_5.Visible = True
        Me._chkIncludeSection_5.Name = "_chkIncludeSection_5"
        Me._chkIncludeSection_4.Text = "Microbiological alerts"
        Me._chkIncludeSection_4.Size = New System.Drawing.Size(298, 17)
        Me._chkIncludeSection_4.Location = New System.Drawing.Point(20, 20)
        Me._chkIncludeSection_4.TabIndex = 7
        Me._chkIncludeSection_4.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkIncludeSection_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkIncludeSection_4.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkIncludeSection_4.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkIncludeSection_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkIncludeSection_4.CausesValidation = True
        Me._chkIncludeSection_4.Enabled = True
        Me._chkIncludeSection_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkIncludeSection_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkIncludeSection_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkIncludeSection_4.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkIncludeSection_4.TabStop = True
        Me._chkIncludeSection_4.Visible = True
        Me._chkIncludeSection_4.Name = "_chkIncludeSection_4"
        Me.Controls.Add(Frame5)
        Me.Controls.Add(Frame4)
        Me.Controls.Add(Frame3)
        Me.Controls.Add(cmdAction)
        Me.Controls.Add(Frame2)
        Me.Frame5.Controls.Add(txtStartDate)
        Me.Frame5.Controls.Add(txtEndDate)
        Me.Frame5.Controls.Add(_chkIncludeSection_8)
        Me.Frame5.Controls.Add(_chkIncludeSection_7)
        Me.Frame5.Controls.Add(_chkIncludeSection_6)
        Me.Frame5.Controls.Add(Label2)
        Me.Frame5.Controls.Add(Label4)
        Me.Frame5.Controls.Add(Label1)
        Me.Frame4.Controls.Add(_chkIncludeSection_3)
        Me.Frame4.Controls.Add(_chkIncludeSection_2)
        Me.Frame4.Controls.Add(_chkIncludeSection_1)
        Me.Frame3.Controls.Add(_chkIncludeSection_0)
        Me.Frame2.Controls.Add(_chkIncludeSection_5)
        Me.Frame2.Controls.Add(_chkIncludeSection_4)
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_8, CType(8, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_7, CType(7, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_6, CType(6, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_3, CType(3, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_2, CType(2, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_1, CType(1, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_0, CType(0, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_5, CType(5, Short))
        Me.chkIncludeSection.SetIndex(_chkIncludeSection_4, CType(4, Short))
        CType(Me.chkIncludeSection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
