Namespace BacLink
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmConfigFields
    Inherits TorroTec.FormTemplate

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            If SampleTextFileReader IsNot Nothing Then
                SampleTextFileReader.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents cmdMatchFields As System.Windows.Forms.Button
    Public WithEvents cmbDateFormats As System.Windows.Forms.ComboBox
    Public WithEvents txtFixedValue As System.Windows.Forms.TextBox
    Public WithEvents _cmdSampleFile_0 As System.Windows.Forms.Button
    Public WithEvents hscParseFixedLine As System.Windows.Forms.HScrollBar
    Public WithEvents picParseFixedLine As System.Windows.Forms.PictureBox
    Public WithEvents picParseFixedLineContainer As System.Windows.Forms.Panel
    Public WithEvents lstLocalFields As System.Windows.Forms.ListBox
    Public WithEvents _cmdSampleFile_1 As System.Windows.Forms.Button
    Public WithEvents _cmdSampleFile_2 As System.Windows.Forms.Button
    Public WithEvents lblDateFormat As System.Windows.Forms.Label
    Public WithEvents lblFixedValue As System.Windows.Forms.Label
    Public WithEvents fraLocalFields As System.Windows.Forms.GroupBox
    Public WithEvents _cmdModifyAntibioticList_3 As System.Windows.Forms.Button
    Public WithEvents _cmdModifyAntibioticList_1 As System.Windows.Forms.Button
    Public WithEvents DefineFieldButton As System.Windows.Forms.Button
    Public WithEvents _cmdModifyAntibioticList_0 As System.Windows.Forms.Button
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents fraCalnevioFields As System.Windows.Forms.GroupBox
    Public WithEvents OkButton As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.cmdMatchFields = New System.Windows.Forms.Button()
        Me.fraLocalFields = New System.Windows.Forms.GroupBox()
        Me.cmbDateFormats = New System.Windows.Forms.ComboBox()
        Me.txtFixedValue = New System.Windows.Forms.TextBox()
        Me._cmdSampleFile_0 = New System.Windows.Forms.Button()
        Me.picParseFixedLineContainer = New System.Windows.Forms.Panel()
        Me.hscParseFixedLine = New System.Windows.Forms.HScrollBar()
        Me.picParseFixedLine = New System.Windows.Forms.PictureBox()
        Me.lstLocalFields = New System.Windows.Forms.ListBox()
        Me._cmdSampleFile_1 = New System.Windows.Forms.Button()
        Me._cmdSampleFile_2 = New System.Windows.Forms.Button()
        Me.lblDateFormat = New System.Windows.Forms.Label()
        Me.lblFixedValue = New System.Windows.Forms.Label()
        Me.fraCalnevioFields = New System.Windows.Forms.GroupBox()
        Me.ModifyTheListOfDataFieldsButton = New System.Windows.Forms.Button()
        Me._cmdModifyAntibioticList_3 = New System.Windows.Forms.Button()
        Me.lvCalnevioFields = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._cmdModifyAntibioticList_1 = New System.Windows.Forms.Button()
        Me.DefineFieldButton = New System.Windows.Forms.Button()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me._cmdModifyAntibioticList_0 = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.InstructionsSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.fraLocalFields.SuspendLayout()
        Me.picParseFixedLineContainer.SuspendLayout()
        CType(Me.picParseFixedLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCalnevioFields.SuspendLayout()
        CType(Me.InstructionsSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InstructionsSplitContainer.Panel1.SuspendLayout()
        Me.InstructionsSplitContainer.Panel2.SuspendLayout()
        Me.InstructionsSplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Label1_2
        '
        Me._Label1_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(3, 1)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(319, 20)
        Me._Label1_2.TabIndex = 18
        Me._Label1_2.Text = "Click on a CALNEVIO data field and on the corresponding field from your data file."
        '
        '_Label1_3
        '
        Me._Label1_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(3, 28)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(319, 20)
        Me._Label1_3.TabIndex = 17
        Me._Label1_3.Text = "Click '=' to match the two fields."
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Dock = System.Windows.Forms.DockStyle.Fill
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(0, 0)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(291, 49)
        Me._Label1_0.TabIndex = 20
        Me._Label1_0.Text = "Select a sample data file"
        '
        'cmdMatchFields
        '
        Me.cmdMatchFields.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdMatchFields.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMatchFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMatchFields.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMatchFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMatchFields.Location = New System.Drawing.Point(356, 218)
        Me.cmdMatchFields.Name = "cmdMatchFields"
        Me.cmdMatchFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMatchFields.Size = New System.Drawing.Size(26, 32)
        Me.cmdMatchFields.TabIndex = 1
        Me.cmdMatchFields.Text = "="
        Me.cmdMatchFields.UseVisualStyleBackColor = True
        '
        'fraLocalFields
        '
        Me.fraLocalFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLocalFields.BackColor = System.Drawing.SystemColors.Control
        Me.fraLocalFields.Controls.Add(Me.cmbDateFormats)
        Me.fraLocalFields.Controls.Add(Me.txtFixedValue)
        Me.fraLocalFields.Controls.Add(Me._cmdSampleFile_0)
        Me.fraLocalFields.Controls.Add(Me.picParseFixedLineContainer)
        Me.fraLocalFields.Controls.Add(Me.lstLocalFields)
        Me.fraLocalFields.Controls.Add(Me._cmdSampleFile_1)
        Me.fraLocalFields.Controls.Add(Me._cmdSampleFile_2)
        Me.fraLocalFields.Controls.Add(Me.lblDateFormat)
        Me.fraLocalFields.Controls.Add(Me.lblFixedValue)
        Me.fraLocalFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLocalFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLocalFields.Location = New System.Drawing.Point(395, 67)
        Me.fraLocalFields.Name = "fraLocalFields"
        Me.fraLocalFields.Padding = New System.Windows.Forms.Padding(0)
        Me.fraLocalFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLocalFields.Size = New System.Drawing.Size(358, 460)
        Me.fraLocalFields.TabIndex = 2
        Me.fraLocalFields.TabStop = False
        Me.fraLocalFields.Text = "Data fields in the &original file"
        '
        'cmbDateFormats
        '
        Me.cmbDateFormats.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDateFormats.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDateFormats.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDateFormats.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDateFormats.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateFormats.Location = New System.Drawing.Point(172, 393)
        Me.cmbDateFormats.Name = "cmbDateFormats"
        Me.cmbDateFormats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDateFormats.Size = New System.Drawing.Size(183, 22)
        Me.cmbDateFormats.TabIndex = 4
        Me.cmbDateFormats.Text = "cmbDateFormats"
        Me.cmbDateFormats.Visible = False
        '
        'txtFixedValue
        '
        Me.txtFixedValue.AcceptsReturn = True
        Me.txtFixedValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFixedValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtFixedValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFixedValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFixedValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFixedValue.Location = New System.Drawing.Point(172, 367)
        Me.txtFixedValue.MaxLength = 0
        Me.txtFixedValue.Name = "txtFixedValue"
        Me.txtFixedValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFixedValue.Size = New System.Drawing.Size(183, 20)
        Me.txtFixedValue.TabIndex = 3
        Me.txtFixedValue.Text = "txtFixedValue"
        '
        '_cmdSampleFile_0
        '
        Me._cmdSampleFile_0.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me._cmdSampleFile_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSampleFile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSampleFile_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSampleFile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdSampleFile_0.Location = New System.Drawing.Point(3, 16)
        Me._cmdSampleFile_0.Name = "_cmdSampleFile_0"
        Me._cmdSampleFile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSampleFile_0.Size = New System.Drawing.Size(352, 23)
        Me._cmdSampleFile_0.TabIndex = 2
        Me._cmdSampleFile_0.Text = "Select a sample data file"
        Me._cmdSampleFile_0.UseVisualStyleBackColor = True
        '
        'picParseFixedLineContainer
        '
        Me.picParseFixedLineContainer.BackColor = System.Drawing.SystemColors.Control
        Me.picParseFixedLineContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picParseFixedLineContainer.Controls.Add(Me.hscParseFixedLine)
        Me.picParseFixedLineContainer.Controls.Add(Me.picParseFixedLine)
        Me.picParseFixedLineContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.picParseFixedLineContainer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picParseFixedLineContainer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picParseFixedLineContainer.Location = New System.Drawing.Point(20, 150)
        Me.picParseFixedLineContainer.Name = "picParseFixedLineContainer"
        Me.picParseFixedLineContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picParseFixedLineContainer.Size = New System.Drawing.Size(322, 92)
        Me.picParseFixedLineContainer.TabIndex = 2
        Me.picParseFixedLineContainer.TabStop = True
        Me.picParseFixedLineContainer.Visible = False
        '
        'hscParseFixedLine
        '
        Me.hscParseFixedLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.hscParseFixedLine.LargeChange = 1
        Me.hscParseFixedLine.Location = New System.Drawing.Point(0, 60)
        Me.hscParseFixedLine.Maximum = 32767
        Me.hscParseFixedLine.Name = "hscParseFixedLine"
        Me.hscParseFixedLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hscParseFixedLine.Size = New System.Drawing.Size(322, 22)
        Me.hscParseFixedLine.TabIndex = 13
        Me.hscParseFixedLine.TabStop = True
        '
        'picParseFixedLine
        '
        Me.picParseFixedLine.BackColor = System.Drawing.SystemColors.Control
        Me.picParseFixedLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picParseFixedLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.picParseFixedLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picParseFixedLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picParseFixedLine.Location = New System.Drawing.Point(0, 0)
        Me.picParseFixedLine.Name = "picParseFixedLine"
        Me.picParseFixedLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picParseFixedLine.Size = New System.Drawing.Size(192, 52)
        Me.picParseFixedLine.TabIndex = 12
        Me.picParseFixedLine.TabStop = False
        '
        'lstLocalFields
        '
        Me.lstLocalFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLocalFields.BackColor = System.Drawing.Color.White
        Me.lstLocalFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstLocalFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLocalFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLocalFields.ForeColor = System.Drawing.Color.Black
        Me.lstLocalFields.ItemHeight = 14
        Me.lstLocalFields.Location = New System.Drawing.Point(3, 16)
        Me.lstLocalFields.Name = "lstLocalFields"
        Me.lstLocalFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLocalFields.Size = New System.Drawing.Size(352, 338)
        Me.lstLocalFields.TabIndex = 1
        Me.lstLocalFields.Visible = False
        '
        '_cmdSampleFile_1
        '
        Me._cmdSampleFile_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cmdSampleFile_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSampleFile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSampleFile_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSampleFile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdSampleFile_1.Location = New System.Drawing.Point(3, 434)
        Me._cmdSampleFile_1.Name = "_cmdSampleFile_1"
        Me._cmdSampleFile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSampleFile_1.Size = New System.Drawing.Size(132, 23)
        Me._cmdSampleFile_1.TabIndex = 5
        Me._cmdSampleFile_1.Text = "&Next"
        Me._cmdSampleFile_1.UseVisualStyleBackColor = True
        '
        '_cmdSampleFile_2
        '
        Me._cmdSampleFile_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdSampleFile_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdSampleFile_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdSampleFile_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdSampleFile_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdSampleFile_2.Location = New System.Drawing.Point(224, 434)
        Me._cmdSampleFile_2.Name = "_cmdSampleFile_2"
        Me._cmdSampleFile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdSampleFile_2.Size = New System.Drawing.Size(131, 23)
        Me._cmdSampleFile_2.TabIndex = 6
        Me._cmdSampleFile_2.Text = "&Close"
        Me._cmdSampleFile_2.UseVisualStyleBackColor = True
        Me._cmdSampleFile_2.Visible = False
        '
        'lblDateFormat
        '
        Me.lblDateFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDateFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblDateFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDateFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateFormat.Location = New System.Drawing.Point(3, 396)
        Me.lblDateFormat.Name = "lblDateFormat"
        Me.lblDateFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDateFormat.Size = New System.Drawing.Size(152, 22)
        Me.lblDateFormat.TabIndex = 26
        Me.lblDateFormat.Text = "Date format"
        Me.lblDateFormat.Visible = False
        '
        'lblFixedValue
        '
        Me.lblFixedValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFixedValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblFixedValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFixedValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFixedValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFixedValue.Location = New System.Drawing.Point(3, 370)
        Me.lblFixedValue.Name = "lblFixedValue"
        Me.lblFixedValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFixedValue.Size = New System.Drawing.Size(138, 22)
        Me.lblFixedValue.TabIndex = 22
        Me.lblFixedValue.Text = "Fixed value"
        '
        'fraCalnevioFields
        '
        Me.fraCalnevioFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fraCalnevioFields.BackColor = System.Drawing.SystemColors.Control
        Me.fraCalnevioFields.Controls.Add(Me.ModifyTheListOfDataFieldsButton)
        Me.fraCalnevioFields.Controls.Add(Me._cmdModifyAntibioticList_3)
        Me.fraCalnevioFields.Controls.Add(Me.lvCalnevioFields)
        Me.fraCalnevioFields.Controls.Add(Me._cmdModifyAntibioticList_1)
        Me.fraCalnevioFields.Controls.Add(Me.DefineFieldButton)
        Me.fraCalnevioFields.Controls.Add(Me._Label2_1)
        Me.fraCalnevioFields.Controls.Add(Me._cmdModifyAntibioticList_0)
        Me.fraCalnevioFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCalnevioFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCalnevioFields.Location = New System.Drawing.Point(12, 67)
        Me.fraCalnevioFields.Name = "fraCalnevioFields"
        Me.fraCalnevioFields.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCalnevioFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCalnevioFields.Size = New System.Drawing.Size(335, 460)
        Me.fraCalnevioFields.TabIndex = 0
        Me.fraCalnevioFields.TabStop = False
        Me.fraCalnevioFields.Text = "Data fields in the &new file"
        '
        'ModifyTheListOfDataFieldsButton
        '
        Me.ModifyTheListOfDataFieldsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModifyTheListOfDataFieldsButton.Location = New System.Drawing.Point(3, 347)
        Me.ModifyTheListOfDataFieldsButton.Name = "ModifyTheListOfDataFieldsButton"
        Me.ModifyTheListOfDataFieldsButton.Size = New System.Drawing.Size(329, 23)
        Me.ModifyTheListOfDataFieldsButton.TabIndex = 2
        Me.ModifyTheListOfDataFieldsButton.Text = "&Modify the list of data fields"
        Me.ModifyTheListOfDataFieldsButton.UseVisualStyleBackColor = True
        '
        '_cmdModifyAntibioticList_3
        '
        Me._cmdModifyAntibioticList_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdModifyAntibioticList_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdModifyAntibioticList_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdModifyAntibioticList_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdModifyAntibioticList_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdModifyAntibioticList_3.Location = New System.Drawing.Point(218, 434)
        Me._cmdModifyAntibioticList_3.Name = "_cmdModifyAntibioticList_3"
        Me._cmdModifyAntibioticList_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdModifyAntibioticList_3.Size = New System.Drawing.Size(114, 23)
        Me._cmdModifyAntibioticList_3.TabIndex = 7
        Me._cmdModifyAntibioticList_3.Text = "&Insert"
        Me._cmdModifyAntibioticList_3.UseVisualStyleBackColor = True
        '
        'lvCalnevioFields
        '
        Me.lvCalnevioFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvCalnevioFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvCalnevioFields.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lvCalnevioFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvCalnevioFields.HideSelection = False
        Me.lvCalnevioFields.Location = New System.Drawing.Point(3, 16)
        Me.lvCalnevioFields.MultiSelect = False
        Me.lvCalnevioFields.Name = "lvCalnevioFields"
        Me.lvCalnevioFields.Size = New System.Drawing.Size(329, 325)
        Me.lvCalnevioFields.TabIndex = 1
        Me.lvCalnevioFields.UseCompatibleStateImageBehavior = False
        Me.lvCalnevioFields.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Name = "ColumnHeader1"
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 288
        '
        '_cmdModifyAntibioticList_1
        '
        Me._cmdModifyAntibioticList_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdModifyAntibioticList_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdModifyAntibioticList_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdModifyAntibioticList_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdModifyAntibioticList_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdModifyAntibioticList_1.Location = New System.Drawing.Point(218, 405)
        Me._cmdModifyAntibioticList_1.Name = "_cmdModifyAntibioticList_1"
        Me._cmdModifyAntibioticList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdModifyAntibioticList_1.Size = New System.Drawing.Size(114, 23)
        Me._cmdModifyAntibioticList_1.TabIndex = 5
        Me._cmdModifyAntibioticList_1.Text = "&Delete"
        Me._cmdModifyAntibioticList_1.UseVisualStyleBackColor = True
        '
        'DefineFieldButton
        '
        Me.DefineFieldButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DefineFieldButton.BackColor = System.Drawing.SystemColors.Control
        Me.DefineFieldButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DefineFieldButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefineFieldButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DefineFieldButton.Location = New System.Drawing.Point(3, 434)
        Me.DefineFieldButton.Name = "DefineFieldButton"
        Me.DefineFieldButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DefineFieldButton.Size = New System.Drawing.Size(114, 23)
        Me.DefineFieldButton.TabIndex = 6
        Me.DefineFieldButton.Text = "De&fine"
        Me.DefineFieldButton.UseVisualStyleBackColor = True
        '
        '_Label2_1
        '
        Me._Label2_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(3, 382)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(329, 20)
        Me._Label2_1.TabIndex = 3
        Me._Label2_1.Text = "Antibiotics"
        '
        '_cmdModifyAntibioticList_0
        '
        Me._cmdModifyAntibioticList_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cmdModifyAntibioticList_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdModifyAntibioticList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdModifyAntibioticList_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdModifyAntibioticList_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdModifyAntibioticList_0.Location = New System.Drawing.Point(3, 405)
        Me._cmdModifyAntibioticList_0.Name = "_cmdModifyAntibioticList_0"
        Me._cmdModifyAntibioticList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdModifyAntibioticList_0.Size = New System.Drawing.Size(114, 23)
        Me._cmdModifyAntibioticList_0.TabIndex = 4
        Me._cmdModifyAntibioticList_0.Text = "&Add"
        Me._cmdModifyAntibioticList_0.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OkButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(620, 12)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(128, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'InstructionsSplitContainer
        '
        Me.InstructionsSplitContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstructionsSplitContainer.Location = New System.Drawing.Point(12, 12)
        Me.InstructionsSplitContainer.Name = "InstructionsSplitContainer"
        '
        'InstructionsSplitContainer.Panel1
        '
        Me.InstructionsSplitContainer.Panel1.Controls.Add(Me._Label1_0)
        Me.InstructionsSplitContainer.Panel1MinSize = 20
        '
        'InstructionsSplitContainer.Panel2
        '
        Me.InstructionsSplitContainer.Panel2.Controls.Add(Me._Label1_3)
        Me.InstructionsSplitContainer.Panel2.Controls.Add(Me._Label1_2)
        Me.InstructionsSplitContainer.Panel2MinSize = 20
        Me.InstructionsSplitContainer.Size = New System.Drawing.Size(602, 49)
        Me.InstructionsSplitContainer.SplitterDistance = 291
        Me.InstructionsSplitContainer.SplitterWidth = 1
        Me.InstructionsSplitContainer.TabIndex = 29
        '
        'frmConfigFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.OkButton
        Me.ClientSize = New System.Drawing.Size(760, 539)
        Me.Controls.Add(Me.InstructionsSplitContainer)
        Me.Controls.Add(Me.cmdMatchFields)
        Me.Controls.Add(Me.fraLocalFields)
        Me.Controls.Add(Me.fraCalnevioFields)
        Me.Controls.Add(Me.OkButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(5, 25)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigFields"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DataFields"
        Me.fraLocalFields.ResumeLayout(False)
        Me.fraLocalFields.PerformLayout()
        Me.picParseFixedLineContainer.ResumeLayout(False)
        CType(Me.picParseFixedLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCalnevioFields.ResumeLayout(False)
        Me.InstructionsSplitContainer.Panel1.ResumeLayout(False)
        Me.InstructionsSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.InstructionsSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InstructionsSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvCalnevioFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents InstructionsSplitContainer As SplitContainer
    Friend WithEvents ModifyTheListOfDataFieldsButton As Button
End Class
End Namespace
