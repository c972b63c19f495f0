Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataEntryReportData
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
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents cmbAntibioticResultsFormat As System.Windows.Forms.ComboBox
	Public WithEvents _Frame1_3 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdSelectFont_4 As System.Windows.Forms.Button
	Public WithEvents _cmdArrow_2 As System.Windows.Forms.Button
	Public WithEvents _cmdArrow_3 As System.Windows.Forms.Button
	Public WithEvents _lstFieldList_2 As System.Windows.Forms.ListBox
	Public WithEvents _Frame1_1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdArrow_4 As System.Windows.Forms.Button
	Public WithEvents _cmdArrow_5 As System.Windows.Forms.Button
	Public WithEvents _lstFieldList_3 As System.Windows.Forms.ListBox
	Public WithEvents _Frame1_2 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdArrow_1 As System.Windows.Forms.Button
	Public WithEvents _cmdArrow_0 As System.Windows.Forms.Button
	Public WithEvents _lstFieldList_1 As System.Windows.Forms.ListBox
	Public WithEvents _Frame1_0 As System.Windows.Forms.GroupBox
	Public WithEvents _lstFieldList_0 As System.Windows.Forms.ListBox
	Public WithEvents _cmdMoveUpDown_1 As System.Windows.Forms.Button
	Public WithEvents _cmdMoveUpDown_0 As System.Windows.Forms.Button
	Public WithEvents _Frame2_1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents Frame1 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents Frame2 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdArrow As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdMoveUpDown As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdSelectFont As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lstFieldList As Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me._Frame1_3 = New System.Windows.Forms.GroupBox()
        Me.cmbAntibioticResultsFormat = New System.Windows.Forms.ComboBox()
        Me._Frame2_1 = New System.Windows.Forms.GroupBox()
        Me._cmdSelectFont_4 = New System.Windows.Forms.Button()
        Me._Frame1_1 = New System.Windows.Forms.GroupBox()
        Me._cmdArrow_2 = New System.Windows.Forms.Button()
        Me._cmdArrow_3 = New System.Windows.Forms.Button()
        Me._lstFieldList_2 = New System.Windows.Forms.ListBox()
        Me._Frame1_2 = New System.Windows.Forms.GroupBox()
        Me._cmdArrow_4 = New System.Windows.Forms.Button()
        Me._cmdArrow_5 = New System.Windows.Forms.Button()
        Me._lstFieldList_3 = New System.Windows.Forms.ListBox()
        Me._Frame1_0 = New System.Windows.Forms.GroupBox()
        Me._cmdArrow_1 = New System.Windows.Forms.Button()
        Me._cmdArrow_0 = New System.Windows.Forms.Button()
        Me._lstFieldList_1 = New System.Windows.Forms.ListBox()
        Me._lstFieldList_0 = New System.Windows.Forms.ListBox()
        Me._cmdMoveUpDown_1 = New System.Windows.Forms.Button()
        Me._cmdMoveUpDown_0 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me.Frame1 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.Frame2 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdArrow = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdMoveUpDown = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdSelectFont = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lstFieldList = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me._Frame1_3.SuspendLayout()
        Me._Frame2_1.SuspendLayout()
        Me._Frame1_1.SuspendLayout()
        Me._Frame1_2.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdMoveUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstFieldList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Frame1_3
        '
        Me._Frame1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_3.Controls.Add(Me.cmbAntibioticResultsFormat)
        Me._Frame1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_3, CType(3, Short))
        Me._Frame1_3.Location = New System.Drawing.Point(6, 247)
        Me._Frame1_3.Name = "_Frame1_3"
        Me._Frame1_3.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_3.Size = New System.Drawing.Size(332, 67)
        Me._Frame1_3.TabIndex = 17
        Me._Frame1_3.TabStop = False
        Me._Frame1_3.Text = "Antibiotic results"
        '
        'cmbAntibioticResultsFormat
        '
        Me.cmbAntibioticResultsFormat.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbAntibioticResultsFormat.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbAntibioticResultsFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAntibioticResultsFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAntibioticResultsFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAntibioticResultsFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAntibioticResultsFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAntibioticResultsFormat.Location = New System.Drawing.Point(7, 26)
        Me.cmbAntibioticResultsFormat.Name = "cmbAntibioticResultsFormat"
        Me.cmbAntibioticResultsFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAntibioticResultsFormat.Size = New System.Drawing.Size(314, 22)
        Me.cmbAntibioticResultsFormat.TabIndex = 18
        '
        '_Frame2_1
        '
        Me._Frame2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame2_1.Controls.Add(Me._cmdSelectFont_4)
        Me._Frame2_1.Controls.Add(Me._Frame1_1)
        Me._Frame2_1.Controls.Add(Me._Frame1_2)
        Me._Frame2_1.Controls.Add(Me._Frame1_0)
        Me._Frame2_1.Controls.Add(Me._lstFieldList_0)
        Me._Frame2_1.Controls.Add(Me._cmdMoveUpDown_1)
        Me._Frame2_1.Controls.Add(Me._cmdMoveUpDown_0)
        Me._Frame2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.SetIndex(Me._Frame2_1, CType(1, Short))
        Me._Frame2_1.Location = New System.Drawing.Point(3, 7)
        Me._Frame2_1.Name = "_Frame2_1"
        Me._Frame2_1.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame2_1.Size = New System.Drawing.Size(587, 235)
        Me._Frame2_1.TabIndex = 0
        Me._Frame2_1.TabStop = False
        Me._Frame2_1.Text = "Select data fields"
        '
        '_cmdSelectFont_4
        '
        Me._cmdSelectFont_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSelectFont_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSelectFont_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSelectFont_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_4, CType(4, Short))
        Me._cmdSelectFont_4.Location = New System.Drawing.Point(370, 194)
        Me._cmdSelectFont_4.Name = "_cmdSelectFont_4"
        Me._cmdSelectFont_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSelectFont_4.Size = New System.Drawing.Size(191, 25)
        Me._cmdSelectFont_4.TabIndex = 16
        Me._cmdSelectFont_4.Text = "Font"
        Me._cmdSelectFont_4.UseVisualStyleBackColor = False
        '
        '_Frame1_1
        '
        Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_1.Controls.Add(Me._cmdArrow_2)
        Me._Frame1_1.Controls.Add(Me._cmdArrow_3)
        Me._Frame1_1.Controls.Add(Me._lstFieldList_2)
        Me._Frame1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_1, CType(1, Short))
        Me._Frame1_1.Location = New System.Drawing.Point(364, 14)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(205, 103)
        Me._Frame1_1.TabIndex = 6
        Me._Frame1_1.TabStop = False
        Me._Frame1_1.Text = "Top right"
        '
        '_cmdArrow_2
        '
        Me._cmdArrow_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_2, CType(2, Short))
        Me._cmdArrow_2.Location = New System.Drawing.Point(10, 25)
        Me._cmdArrow_2.Name = "_cmdArrow_2"
        Me._cmdArrow_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_2.Size = New System.Drawing.Size(33, 27)
        Me._cmdArrow_2.TabIndex = 7
        Me._cmdArrow_2.Text = "-->"
        Me._cmdArrow_2.UseVisualStyleBackColor = False
        '
        '_cmdArrow_3
        '
        Me._cmdArrow_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_3, CType(3, Short))
        Me._cmdArrow_3.Location = New System.Drawing.Point(10, 58)
        Me._cmdArrow_3.Name = "_cmdArrow_3"
        Me._cmdArrow_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_3.Size = New System.Drawing.Size(33, 25)
        Me._cmdArrow_3.TabIndex = 8
        Me._cmdArrow_3.Text = "<--"
        Me._cmdArrow_3.UseVisualStyleBackColor = False
        '
        '_lstFieldList_2
        '
        Me._lstFieldList_2.BackColor = System.Drawing.SystemColors.Window
        Me._lstFieldList_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstFieldList_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstFieldList_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFieldList.SetIndex(Me._lstFieldList_2, CType(2, Short))
        Me._lstFieldList_2.IntegralHeight = False
        Me._lstFieldList_2.ItemHeight = 14
        Me._lstFieldList_2.Location = New System.Drawing.Point(49, 16)
        Me._lstFieldList_2.Name = "_lstFieldList_2"
        Me._lstFieldList_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstFieldList_2.Size = New System.Drawing.Size(149, 85)
        Me._lstFieldList_2.TabIndex = 9
        '
        '_Frame1_2
        '
        Me._Frame1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_2.Controls.Add(Me._cmdArrow_4)
        Me._Frame1_2.Controls.Add(Me._cmdArrow_5)
        Me._Frame1_2.Controls.Add(Me._lstFieldList_3)
        Me._Frame1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_2, CType(2, Short))
        Me._Frame1_2.Location = New System.Drawing.Point(159, 121)
        Me._Frame1_2.Name = "_Frame1_2"
        Me._Frame1_2.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_2.Size = New System.Drawing.Size(200, 103)
        Me._Frame1_2.TabIndex = 10
        Me._Frame1_2.TabStop = False
        Me._Frame1_2.Text = "Results"
        '
        '_cmdArrow_4
        '
        Me._cmdArrow_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_4, CType(4, Short))
        Me._cmdArrow_4.Location = New System.Drawing.Point(6, 27)
        Me._cmdArrow_4.Name = "_cmdArrow_4"
        Me._cmdArrow_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_4.Size = New System.Drawing.Size(33, 25)
        Me._cmdArrow_4.TabIndex = 11
        Me._cmdArrow_4.Text = "-->"
        Me._cmdArrow_4.UseVisualStyleBackColor = False
        '
        '_cmdArrow_5
        '
        Me._cmdArrow_5.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_5, CType(5, Short))
        Me._cmdArrow_5.Location = New System.Drawing.Point(6, 57)
        Me._cmdArrow_5.Name = "_cmdArrow_5"
        Me._cmdArrow_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_5.Size = New System.Drawing.Size(33, 25)
        Me._cmdArrow_5.TabIndex = 12
        Me._cmdArrow_5.Text = "<--"
        Me._cmdArrow_5.UseVisualStyleBackColor = False
        '
        '_lstFieldList_3
        '
        Me._lstFieldList_3.BackColor = System.Drawing.SystemColors.Window
        Me._lstFieldList_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstFieldList_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstFieldList_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFieldList.SetIndex(Me._lstFieldList_3, CType(3, Short))
        Me._lstFieldList_3.IntegralHeight = False
        Me._lstFieldList_3.ItemHeight = 14
        Me._lstFieldList_3.Location = New System.Drawing.Point(45, 14)
        Me._lstFieldList_3.Name = "_lstFieldList_3"
        Me._lstFieldList_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstFieldList_3.Size = New System.Drawing.Size(149, 87)
        Me._lstFieldList_3.TabIndex = 13
        '
        '_Frame1_0
        '
        Me._Frame1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_0.Controls.Add(Me._cmdArrow_1)
        Me._Frame1_0.Controls.Add(Me._cmdArrow_0)
        Me._Frame1_0.Controls.Add(Me._lstFieldList_1)
        Me._Frame1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.SetIndex(Me._Frame1_0, CType(0, Short))
        Me._Frame1_0.Location = New System.Drawing.Point(159, 15)
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_0.Size = New System.Drawing.Size(200, 103)
        Me._Frame1_0.TabIndex = 2
        Me._Frame1_0.TabStop = False
        Me._Frame1_0.Text = "Top left"
        '
        '_cmdArrow_1
        '
        Me._cmdArrow_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_1, CType(1, Short))
        Me._cmdArrow_1.Location = New System.Drawing.Point(6, 57)
        Me._cmdArrow_1.Name = "_cmdArrow_1"
        Me._cmdArrow_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_1.Size = New System.Drawing.Size(33, 25)
        Me._cmdArrow_1.TabIndex = 4
        Me._cmdArrow_1.Text = "<--"
        Me._cmdArrow_1.UseVisualStyleBackColor = False
        '
        '_cmdArrow_0
        '
        Me._cmdArrow_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdArrow_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdArrow_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdArrow_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArrow.SetIndex(Me._cmdArrow_0, CType(0, Short))
        Me._cmdArrow_0.Location = New System.Drawing.Point(6, 26)
        Me._cmdArrow_0.Name = "_cmdArrow_0"
        Me._cmdArrow_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdArrow_0.Size = New System.Drawing.Size(33, 25)
        Me._cmdArrow_0.TabIndex = 3
        Me._cmdArrow_0.Text = "-->"
        Me._cmdArrow_0.UseVisualStyleBackColor = False
        '
        '_lstFieldList_1
        '
        Me._lstFieldList_1.BackColor = System.Drawing.SystemColors.Window
        Me._lstFieldList_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstFieldList_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstFieldList_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFieldList.SetIndex(Me._lstFieldList_1, CType(1, Short))
        Me._lstFieldList_1.IntegralHeight = False
        Me._lstFieldList_1.ItemHeight = 14
        Me._lstFieldList_1.Location = New System.Drawing.Point(45, 15)
        Me._lstFieldList_1.Name = "_lstFieldList_1"
        Me._lstFieldList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstFieldList_1.Size = New System.Drawing.Size(149, 85)
        Me._lstFieldList_1.TabIndex = 5
        '
        '_lstFieldList_0
        '
        Me._lstFieldList_0.BackColor = System.Drawing.SystemColors.Window
        Me._lstFieldList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstFieldList_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstFieldList_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFieldList.SetIndex(Me._lstFieldList_0, CType(0, Short))
        Me._lstFieldList_0.ItemHeight = 14
        Me._lstFieldList_0.Location = New System.Drawing.Point(5, 17)
        Me._lstFieldList_0.Name = "_lstFieldList_0"
        Me._lstFieldList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstFieldList_0.Size = New System.Drawing.Size(149, 214)
        Me._lstFieldList_0.TabIndex = 1
        '
        '_cmdMoveUpDown_1
        '
        Me._cmdMoveUpDown_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveUpDown_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveUpDown_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveUpDown_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUpDown.SetIndex(Me._cmdMoveUpDown_1, CType(1, Short))
        Me._cmdMoveUpDown_1.Location = New System.Drawing.Point(371, 155)
        Me._cmdMoveUpDown_1.Name = "_cmdMoveUpDown_1"
        Me._cmdMoveUpDown_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveUpDown_1.Size = New System.Drawing.Size(191, 25)
        Me._cmdMoveUpDown_1.TabIndex = 15
        Me._cmdMoveUpDown_1.Text = "Move do&wn"
        Me._cmdMoveUpDown_1.UseVisualStyleBackColor = False
        '
        '_cmdMoveUpDown_0
        '
        Me._cmdMoveUpDown_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveUpDown_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveUpDown_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveUpDown_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUpDown.SetIndex(Me._cmdMoveUpDown_0, CType(0, Short))
        Me._cmdMoveUpDown_0.Location = New System.Drawing.Point(371, 127)
        Me._cmdMoveUpDown_0.Name = "_cmdMoveUpDown_0"
        Me._cmdMoveUpDown_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveUpDown_0.Size = New System.Drawing.Size(191, 25)
        Me._cmdMoveUpDown_0.TabIndex = 14
        Me._cmdMoveUpDown_0.Text = "Move &up"
        Me._cmdMoveUpDown_0.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(296, 317)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(142, 25)
        Me._cmdAction_0.TabIndex = 19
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
        Me._cmdAction_1.Location = New System.Drawing.Point(442, 316)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(142, 25)
        Me._cmdAction_1.TabIndex = 20
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        'frmDataEntryReportData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(592, 347)
        Me.Controls.Add(Me._Frame1_3)
        Me.Controls.Add(Me._Frame2_1)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmDataEntryReportData"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data fields"
        Me._Frame1_3.ResumeLayout(False)
        Me._Frame2_1.ResumeLayout(False)
        Me._Frame1_1.ResumeLayout(False)
        Me._Frame1_2.ResumeLayout(False)
        Me._Frame1_0.ResumeLayout(False)
        CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdArrow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdMoveUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstFieldList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
