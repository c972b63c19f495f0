Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataEntryReportHeader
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
	Public WithEvents cmbBeginReport As System.Windows.Forms.ComboBox
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Frame1_1 As System.Windows.Forms.GroupBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents _cmbAlignment_3 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAlignment_2 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAlignment_1 As System.Windows.Forms.ComboBox
	Public WithEvents _cmbAlignment_0 As System.Windows.Forms.ComboBox
	Public WithEvents _cmdSelectFont_3 As System.Windows.Forms.Button
	Public WithEvents _cmdSelectFont_2 As System.Windows.Forms.Button
	Public WithEvents _cmdSelectFont_1 As System.Windows.Forms.Button
	Public WithEvents _cmdSelectFont_0 As System.Windows.Forms.Button
	Public WithEvents _txtReportHeading_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtReportHeading_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtReportHeading_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtReportHeading_3 As System.Windows.Forms.TextBox
	Public WithEvents _Frame2_0 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents Frame1 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
    Public WithEvents Frame2 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmbAlignment As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdSelectFont As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents txtReportHeading As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Frame1_1 = New System.Windows.Forms.GroupBox()
        Me.cmbBeginReport = New System.Windows.Forms.ComboBox()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me._Frame2_0 = New System.Windows.Forms.GroupBox()
        Me._cmbAlignment_3 = New System.Windows.Forms.ComboBox()
        Me._cmbAlignment_2 = New System.Windows.Forms.ComboBox()
        Me._cmbAlignment_1 = New System.Windows.Forms.ComboBox()
        Me._cmbAlignment_0 = New System.Windows.Forms.ComboBox()
        Me._cmdSelectFont_3 = New System.Windows.Forms.Button()
        Me._cmdSelectFont_2 = New System.Windows.Forms.Button()
        Me._cmdSelectFont_1 = New System.Windows.Forms.Button()
        Me._cmdSelectFont_0 = New System.Windows.Forms.Button()
        Me._txtReportHeading_0 = New System.Windows.Forms.TextBox()
        Me._txtReportHeading_1 = New System.Windows.Forms.TextBox()
        Me._txtReportHeading_2 = New System.Windows.Forms.TextBox()
        Me._txtReportHeading_3 = New System.Windows.Forms.TextBox()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me.Frame1 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.Frame2 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmbAlignment = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdSelectFont = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.txtReportHeading = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me._Frame1_1.SuspendLayout()
        Me._Frame2_0.SuspendLayout()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbAlignment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReportHeading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Frame1_1
        '
        Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_1.Controls.Add(Me.cmbBeginReport)
        Me._Frame1_1.Controls.Add(Me._Label1_2)
        Me._Frame1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_1, CType(1, Short))
        Me._Frame1_1.Location = New System.Drawing.Point(7, 7)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(150, 49)
        Me._Frame1_1.TabIndex = 0
        Me._Frame1_1.TabStop = False
        Me._Frame1_1.Text = "Begin report"
        '
        'cmbBeginReport
        '
        Me.cmbBeginReport.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBeginReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbBeginReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeginReport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBeginReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbBeginReport.Location = New System.Drawing.Point(72, 16)
        Me.cmbBeginReport.Name = "cmbBeginReport"
        Me.cmbBeginReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbBeginReport.Size = New System.Drawing.Size(61, 22)
        Me.cmbBeginReport.TabIndex = 2
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(10, 20)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(61, 17)
        Me._Label1_2.TabIndex = 1
        Me._Label1_2.Text = "Line"
        '
        '_Frame2_0
        '
        Me._Frame2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame2_0.Controls.Add(Me._cmbAlignment_3)
        Me._Frame2_0.Controls.Add(Me._cmbAlignment_2)
        Me._Frame2_0.Controls.Add(Me._cmbAlignment_1)
        Me._Frame2_0.Controls.Add(Me._cmbAlignment_0)
        Me._Frame2_0.Controls.Add(Me._cmdSelectFont_3)
        Me._Frame2_0.Controls.Add(Me._cmdSelectFont_2)
        Me._Frame2_0.Controls.Add(Me._cmdSelectFont_1)
        Me._Frame2_0.Controls.Add(Me._cmdSelectFont_0)
        Me._Frame2_0.Controls.Add(Me._txtReportHeading_0)
        Me._Frame2_0.Controls.Add(Me._txtReportHeading_1)
        Me._Frame2_0.Controls.Add(Me._txtReportHeading_2)
        Me._Frame2_0.Controls.Add(Me._txtReportHeading_3)
        Me._Frame2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.SetIndex(Me._Frame2_0, CType(0, Short))
        Me._Frame2_0.Location = New System.Drawing.Point(7, 67)
        Me._Frame2_0.Name = "_Frame2_0"
        Me._Frame2_0.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame2_0.Size = New System.Drawing.Size(579, 113)
        Me._Frame2_0.TabIndex = 3
        Me._Frame2_0.TabStop = False
        Me._Frame2_0.Text = "Report header"
        '
        '_cmbAlignment_3
        '
        Me._cmbAlignment_3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAlignment_3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAlignment_3.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAlignment_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAlignment_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAlignment_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAlignment_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAlignment.SetIndex(Me._cmbAlignment_3, CType(3, Short))
        Me._cmbAlignment_3.Location = New System.Drawing.Point(493, 87)
        Me._cmbAlignment_3.Name = "_cmbAlignment_3"
        Me._cmbAlignment_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAlignment_3.Size = New System.Drawing.Size(82, 22)
        Me._cmbAlignment_3.TabIndex = 15
        '
        '_cmbAlignment_2
        '
        Me._cmbAlignment_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAlignment_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAlignment_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAlignment_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAlignment_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAlignment_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAlignment_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAlignment.SetIndex(Me._cmbAlignment_2, CType(2, Short))
        Me._cmbAlignment_2.Location = New System.Drawing.Point(493, 62)
        Me._cmbAlignment_2.Name = "_cmbAlignment_2"
        Me._cmbAlignment_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAlignment_2.Size = New System.Drawing.Size(82, 22)
        Me._cmbAlignment_2.TabIndex = 14
        '
        '_cmbAlignment_1
        '
        Me._cmbAlignment_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAlignment_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAlignment_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAlignment_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAlignment_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAlignment_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAlignment_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAlignment.SetIndex(Me._cmbAlignment_1, CType(1, Short))
        Me._cmbAlignment_1.Location = New System.Drawing.Point(493, 38)
        Me._cmbAlignment_1.Name = "_cmbAlignment_1"
        Me._cmbAlignment_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAlignment_1.Size = New System.Drawing.Size(82, 22)
        Me._cmbAlignment_1.TabIndex = 13
        '
        '_cmbAlignment_0
        '
        Me._cmbAlignment_0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAlignment_0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAlignment_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAlignment_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAlignment_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAlignment_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAlignment_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAlignment.SetIndex(Me._cmbAlignment_0, CType(0, Short))
        Me._cmbAlignment_0.Location = New System.Drawing.Point(493, 13)
        Me._cmbAlignment_0.Name = "_cmbAlignment_0"
        Me._cmbAlignment_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAlignment_0.Size = New System.Drawing.Size(82, 22)
        Me._cmbAlignment_0.TabIndex = 12
        '
        '_cmdSelectFont_3
        '
        Me._cmdSelectFont_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSelectFont_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSelectFont_3.Enabled = False
        Me._cmdSelectFont_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSelectFont_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_3, CType(3, Short))
        Me._cmdSelectFont_3.Location = New System.Drawing.Point(387, 84)
        Me._cmdSelectFont_3.Name = "_cmdSelectFont_3"
        Me._cmdSelectFont_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSelectFont_3.Size = New System.Drawing.Size(103, 25)
        Me._cmdSelectFont_3.TabIndex = 11
        Me._cmdSelectFont_3.Text = "Font"
        Me._cmdSelectFont_3.UseVisualStyleBackColor = False
        '
        '_cmdSelectFont_2
        '
        Me._cmdSelectFont_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSelectFont_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSelectFont_2.Enabled = False
        Me._cmdSelectFont_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSelectFont_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_2, CType(2, Short))
        Me._cmdSelectFont_2.Location = New System.Drawing.Point(387, 60)
        Me._cmdSelectFont_2.Name = "_cmdSelectFont_2"
        Me._cmdSelectFont_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSelectFont_2.Size = New System.Drawing.Size(103, 25)
        Me._cmdSelectFont_2.TabIndex = 10
        Me._cmdSelectFont_2.Text = "Font"
        Me._cmdSelectFont_2.UseVisualStyleBackColor = False
        '
        '_cmdSelectFont_1
        '
        Me._cmdSelectFont_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSelectFont_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSelectFont_1.Enabled = False
        Me._cmdSelectFont_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSelectFont_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_1, CType(1, Short))
        Me._cmdSelectFont_1.Location = New System.Drawing.Point(387, 36)
        Me._cmdSelectFont_1.Name = "_cmdSelectFont_1"
        Me._cmdSelectFont_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSelectFont_1.Size = New System.Drawing.Size(103, 25)
        Me._cmdSelectFont_1.TabIndex = 9
        Me._cmdSelectFont_1.Text = "Font"
        Me._cmdSelectFont_1.UseVisualStyleBackColor = False
        '
        '_cmdSelectFont_0
        '
        Me._cmdSelectFont_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSelectFont_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSelectFont_0.Enabled = False
        Me._cmdSelectFont_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSelectFont_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_0, CType(0, Short))
        Me._cmdSelectFont_0.Location = New System.Drawing.Point(387, 12)
        Me._cmdSelectFont_0.Name = "_cmdSelectFont_0"
        Me._cmdSelectFont_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSelectFont_0.Size = New System.Drawing.Size(103, 25)
        Me._cmdSelectFont_0.TabIndex = 8
        Me._cmdSelectFont_0.Text = "Font"
        Me._cmdSelectFont_0.UseVisualStyleBackColor = False
        '
        '_txtReportHeading_0
        '
        Me._txtReportHeading_0.AcceptsReturn = True
        Me._txtReportHeading_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtReportHeading_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtReportHeading_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtReportHeading_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportHeading.SetIndex(Me._txtReportHeading_0, CType(0, Short))
        Me._txtReportHeading_0.Location = New System.Drawing.Point(6, 14)
        Me._txtReportHeading_0.MaxLength = 0
        Me._txtReportHeading_0.Name = "_txtReportHeading_0"
        Me._txtReportHeading_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtReportHeading_0.Size = New System.Drawing.Size(377, 20)
        Me._txtReportHeading_0.TabIndex = 4
        Me._txtReportHeading_0.Text = "txtReportHeading"
        Me._txtReportHeading_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtReportHeading_1
        '
        Me._txtReportHeading_1.AcceptsReturn = True
        Me._txtReportHeading_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtReportHeading_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtReportHeading_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtReportHeading_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportHeading.SetIndex(Me._txtReportHeading_1, CType(1, Short))
        Me._txtReportHeading_1.Location = New System.Drawing.Point(6, 40)
        Me._txtReportHeading_1.MaxLength = 0
        Me._txtReportHeading_1.Name = "_txtReportHeading_1"
        Me._txtReportHeading_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtReportHeading_1.Size = New System.Drawing.Size(377, 20)
        Me._txtReportHeading_1.TabIndex = 5
        Me._txtReportHeading_1.Text = "txtReportHeading"
        Me._txtReportHeading_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtReportHeading_2
        '
        Me._txtReportHeading_2.AcceptsReturn = True
        Me._txtReportHeading_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtReportHeading_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtReportHeading_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtReportHeading_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportHeading.SetIndex(Me._txtReportHeading_2, CType(2, Short))
        Me._txtReportHeading_2.Location = New System.Drawing.Point(6, 62)
        Me._txtReportHeading_2.MaxLength = 0
        Me._txtReportHeading_2.Name = "_txtReportHeading_2"
        Me._txtReportHeading_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtReportHeading_2.Size = New System.Drawing.Size(377, 20)
        Me._txtReportHeading_2.TabIndex = 6
        Me._txtReportHeading_2.Text = "txtReportHeading"
        Me._txtReportHeading_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_txtReportHeading_3
        '
        Me._txtReportHeading_3.AcceptsReturn = True
        Me._txtReportHeading_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtReportHeading_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtReportHeading_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtReportHeading_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportHeading.SetIndex(Me._txtReportHeading_3, CType(3, Short))
        Me._txtReportHeading_3.Location = New System.Drawing.Point(6, 84)
        Me._txtReportHeading_3.MaxLength = 0
        Me._txtReportHeading_3.Name = "_txtReportHeading_3"
        Me._txtReportHeading_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtReportHeading_3.Size = New System.Drawing.Size(377, 20)
        Me._txtReportHeading_3.TabIndex = 7
        Me._txtReportHeading_3.Text = "txtReportHeading"
        Me._txtReportHeading_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(294, 186)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(142, 25)
        Me._cmdAction_0.TabIndex = 16
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(440, 185)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(142, 25)
        Me._cmdAction_1.TabIndex = 17
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        'frmDataEntryReportHeader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(592, 216)
        Me.Controls.Add(Me._Frame1_1)
        Me.Controls.Add(Me._Frame2_0)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmDataEntryReportHeader"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report header"
        Me._Frame1_1.ResumeLayout(False)
        Me._Frame2_0.ResumeLayout(False)
        Me._Frame2_0.PerformLayout()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbAlignment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtReportHeading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
