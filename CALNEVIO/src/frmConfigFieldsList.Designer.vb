Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigFieldsList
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
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.
	' Do not modify it using the code editor.
	Public WithEvents _chkOriginType_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkOriginType_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkOriginType_0 As System.Windows.Forms.CheckBox
	Public WithEvents cmbDataEntrySection As System.Windows.Forms.ComboBox
	Public WithEvents chkIsolateListing As System.Windows.Forms.CheckBox
	Public WithEvents _Label1_6 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtFieldLength As System.Windows.Forms.TextBox
	Public WithEvents cmbFieldType As System.Windows.Forms.ComboBox
	Public WithEvents txtFieldName As System.Windows.Forms.TextBox
	Public WithEvents txtFieldDescription As System.Windows.Forms.TextBox
	Public WithEvents cmdDataCodes As System.Windows.Forms.Button
	Public WithEvents lblFieldType As System.Windows.Forms.Label
	Public WithEvents lblFieldDescription As System.Windows.Forms.Label
	Public WithEvents lblFieldLength As System.Windows.Forms.Label
	Public WithEvents lblFieldName As System.Windows.Forms.Label
	Public WithEvents _lblCodeListType_0 As System.Windows.Forms.Label
	Public WithEvents _Label1_5 As System.Windows.Forms.Label
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label1_4 As System.Windows.Forms.Label
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents fraFieldLabels As System.Windows.Forms.GroupBox
	Public WithEvents cmdModifyList As System.Windows.Forms.Button
	Public WithEvents cmdPrintFields As System.Windows.Forms.Button
	Public WithEvents lstLocalDataFields As System.Windows.Forms.ListBox
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents cmdMoveUp As System.Windows.Forms.Button
	Public WithEvents lblNumberOfFields As System.Windows.Forms.Label
	Public WithEvents fraLocalDataFields As System.Windows.Forms.GroupBox
	Public WithEvents cmdAction As System.Windows.Forms.Button
	Public WithEvents _Label1_7 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents chkOriginType As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents lblCodeListType As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
		Me.fraFieldLabels = New System.Windows.Forms.GroupBox()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._chkOriginType_2 = New System.Windows.Forms.CheckBox()
		Me._chkOriginType_1 = New System.Windows.Forms.CheckBox()
		Me._chkOriginType_0 = New System.Windows.Forms.CheckBox()
		Me.cmbDataEntrySection = New System.Windows.Forms.ComboBox()
		Me.chkIsolateListing = New System.Windows.Forms.CheckBox()
		Me._Label1_6 = New System.Windows.Forms.Label()
		Me.txtFieldLength = New System.Windows.Forms.TextBox()
		Me.cmbFieldType = New System.Windows.Forms.ComboBox()
		Me.txtFieldName = New System.Windows.Forms.TextBox()
		Me.txtFieldDescription = New System.Windows.Forms.TextBox()
		Me.cmdDataCodes = New System.Windows.Forms.Button()
		Me.lblFieldType = New System.Windows.Forms.Label()
		Me.lblFieldDescription = New System.Windows.Forms.Label()
		Me.lblFieldLength = New System.Windows.Forms.Label()
		Me.lblFieldName = New System.Windows.Forms.Label()
		Me._lblCodeListType_0 = New System.Windows.Forms.Label()
		Me._Label1_5 = New System.Windows.Forms.Label()
		Me._Label1_2 = New System.Windows.Forms.Label()
		Me._Label1_4 = New System.Windows.Forms.Label()
		Me._Label1_3 = New System.Windows.Forms.Label()
		Me.fraLocalDataFields = New System.Windows.Forms.GroupBox()
		Me.cmdModifyList = New System.Windows.Forms.Button()
		Me.cmdPrintFields = New System.Windows.Forms.Button()
		Me.lstLocalDataFields = New System.Windows.Forms.ListBox()
		Me.cmdMoveDown = New System.Windows.Forms.Button()
		Me.cmdMoveUp = New System.Windows.Forms.Button()
		Me.lblNumberOfFields = New System.Windows.Forms.Label()
		Me.cmdAction = New System.Windows.Forms.Button()
		Me._Label1_7 = New System.Windows.Forms.Label()
		Me._Label1_1 = New System.Windows.Forms.Label()
		Me._Label1_0 = New System.Windows.Forms.Label()
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.chkOriginType = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.lblCodeListType = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.fraFieldLabels.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.fraLocalDataFields.SuspendLayout()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkOriginType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblCodeListType, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraFieldLabels
		'
		Me.fraFieldLabels.BackColor = System.Drawing.SystemColors.Control
		Me.fraFieldLabels.Controls.Add(Me.Frame1)
		Me.fraFieldLabels.Controls.Add(Me.txtFieldLength)
		Me.fraFieldLabels.Controls.Add(Me.cmbFieldType)
		Me.fraFieldLabels.Controls.Add(Me.txtFieldName)
		Me.fraFieldLabels.Controls.Add(Me.txtFieldDescription)
		Me.fraFieldLabels.Controls.Add(Me.cmdDataCodes)
		Me.fraFieldLabels.Controls.Add(Me.lblFieldType)
		Me.fraFieldLabels.Controls.Add(Me.lblFieldDescription)
		Me.fraFieldLabels.Controls.Add(Me.lblFieldLength)
		Me.fraFieldLabels.Controls.Add(Me.lblFieldName)
		Me.fraFieldLabels.Controls.Add(Me._lblCodeListType_0)
		Me.fraFieldLabels.Controls.Add(Me._Label1_5)
		Me.fraFieldLabels.Controls.Add(Me._Label1_2)
		Me.fraFieldLabels.Controls.Add(Me._Label1_4)
		Me.fraFieldLabels.Controls.Add(Me._Label1_3)
		Me.fraFieldLabels.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraFieldLabels.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraFieldLabels.Location = New System.Drawing.Point(344, 69)
		Me.fraFieldLabels.Name = "fraFieldLabels"
		Me.fraFieldLabels.Padding = New System.Windows.Forms.Padding(0)
		Me.fraFieldLabels.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraFieldLabels.Size = New System.Drawing.Size(278, 336)
		Me.fraFieldLabels.TabIndex = 5
		Me.fraFieldLabels.TabStop = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me._chkOriginType_2)
		Me.Frame1.Controls.Add(Me._chkOriginType_1)
		Me.Frame1.Controls.Add(Me._chkOriginType_0)
		Me.Frame1.Controls.Add(Me.cmbDataEntrySection)
		Me.Frame1.Controls.Add(Me.chkIsolateListing)
		Me.Frame1.Controls.Add(Me._Label1_6)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(16, 187)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(244, 133)
		Me.Frame1.TabIndex = 25
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Data entry"
		'
		'_chkOriginType_2
		'
		Me._chkOriginType_2.BackColor = System.Drawing.SystemColors.Control
		Me._chkOriginType_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkOriginType_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkOriginType_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOriginType.SetIndex(Me._chkOriginType_2, CType(2, Short))
		Me._chkOriginType_2.Location = New System.Drawing.Point(7, 75)
		Me._chkOriginType_2.Name = "_chkOriginType_2"
		Me._chkOriginType_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkOriginType_2.Size = New System.Drawing.Size(227, 17)
		Me._chkOriginType_2.TabIndex = 30
		Me._chkOriginType_2.Text = "Food"
		Me._chkOriginType_2.UseVisualStyleBackColor = False
		'
		'_chkOriginType_1
		'
		Me._chkOriginType_1.BackColor = System.Drawing.SystemColors.Control
		Me._chkOriginType_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkOriginType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkOriginType_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOriginType.SetIndex(Me._chkOriginType_1, CType(1, Short))
		Me._chkOriginType_1.Location = New System.Drawing.Point(7, 59)
		Me._chkOriginType_1.Name = "_chkOriginType_1"
		Me._chkOriginType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkOriginType_1.Size = New System.Drawing.Size(228, 17)
		Me._chkOriginType_1.TabIndex = 29
		Me._chkOriginType_1.Text = "Animal"
		Me._chkOriginType_1.UseVisualStyleBackColor = False
		'
		'_chkOriginType_0
		'
		Me._chkOriginType_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkOriginType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkOriginType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkOriginType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOriginType.SetIndex(Me._chkOriginType_0, CType(0, Short))
		Me._chkOriginType_0.Location = New System.Drawing.Point(7, 43)
		Me._chkOriginType_0.Name = "_chkOriginType_0"
		Me._chkOriginType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkOriginType_0.Size = New System.Drawing.Size(228, 17)
		Me._chkOriginType_0.TabIndex = 28
		Me._chkOriginType_0.Text = "Human"
		Me._chkOriginType_0.UseVisualStyleBackColor = False
		'
		'cmbDataEntrySection
		'
		Me.cmbDataEntrySection.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbDataEntrySection.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbDataEntrySection.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDataEntrySection.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDataEntrySection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDataEntrySection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbDataEntrySection.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDataEntrySection.Location = New System.Drawing.Point(86, 17)
		Me.cmbDataEntrySection.Name = "cmbDataEntrySection"
		Me.cmbDataEntrySection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDataEntrySection.Size = New System.Drawing.Size(145, 22)
		Me.cmbDataEntrySection.TabIndex = 27
		'
		'chkIsolateListing
		'
		Me.chkIsolateListing.BackColor = System.Drawing.SystemColors.Control
		Me.chkIsolateListing.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkIsolateListing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIsolateListing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIsolateListing.Location = New System.Drawing.Point(8, 107)
		Me.chkIsolateListing.Name = "chkIsolateListing"
		Me.chkIsolateListing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkIsolateListing.Size = New System.Drawing.Size(228, 17)
		Me.chkIsolateListing.TabIndex = 26
		Me.chkIsolateListing.Text = "Isolate listing"
		Me.chkIsolateListing.UseVisualStyleBackColor = False
		'
		'_Label1_6
		'
		Me._Label1_6.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
		Me._Label1_6.Location = New System.Drawing.Point(7, 20)
		Me._Label1_6.Name = "_Label1_6"
		Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_6.Size = New System.Drawing.Size(121, 17)
		Me._Label1_6.TabIndex = 31
		Me._Label1_6.Text = "Section"
		'
		'txtFieldLength
		'
		Me.txtFieldLength.AcceptsReturn = True
		Me.txtFieldLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtFieldLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFieldLength.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFieldLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFieldLength.Location = New System.Drawing.Point(88, 74)
		Me.txtFieldLength.MaxLength = 0
		Me.txtFieldLength.Name = "txtFieldLength"
		Me.txtFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFieldLength.Size = New System.Drawing.Size(147, 19)
		Me.txtFieldLength.TabIndex = 10
		Me.txtFieldLength.Text = "txtFieldLength"
		'
		'cmbFieldType
		'
		Me.cmbFieldType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbFieldType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbFieldType.BackColor = System.Drawing.SystemColors.Window
		Me.cmbFieldType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFieldType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFieldType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbFieldType.Location = New System.Drawing.Point(88, 54)
		Me.cmbFieldType.Name = "cmbFieldType"
		Me.cmbFieldType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbFieldType.Size = New System.Drawing.Size(187, 22)
		Me.cmbFieldType.TabIndex = 11
		'
		'txtFieldName
		'
		Me.txtFieldName.AcceptsReturn = True
		Me.txtFieldName.BackColor = System.Drawing.SystemColors.Window
		Me.txtFieldName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFieldName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFieldName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFieldName.Location = New System.Drawing.Point(88, 37)
		Me.txtFieldName.MaxLength = 0
		Me.txtFieldName.Name = "txtFieldName"
		Me.txtFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFieldName.Size = New System.Drawing.Size(187, 19)
		Me.txtFieldName.TabIndex = 13
		Me.txtFieldName.Text = "txtFieldName"
		'
		'txtFieldDescription
		'
		Me.txtFieldDescription.AcceptsReturn = True
		Me.txtFieldDescription.BackColor = System.Drawing.SystemColors.Window
		Me.txtFieldDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFieldDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFieldDescription.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFieldDescription.Location = New System.Drawing.Point(88, 19)
		Me.txtFieldDescription.MaxLength = 0
		Me.txtFieldDescription.Name = "txtFieldDescription"
		Me.txtFieldDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFieldDescription.Size = New System.Drawing.Size(187, 19)
		Me.txtFieldDescription.TabIndex = 12
		Me.txtFieldDescription.Text = "txtFieldDescription"
		'
		'cmdDataCodes
		'
		Me.cmdDataCodes.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDataCodes.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDataCodes.Enabled = False
		Me.cmdDataCodes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDataCodes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDataCodes.Location = New System.Drawing.Point(11, 130)
		Me.cmdDataCodes.Name = "cmdDataCodes"
		Me.cmdDataCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDataCodes.Size = New System.Drawing.Size(158, 25)
		Me.cmdDataCodes.TabIndex = 14
		Me.cmdDataCodes.Text = "Code &list"
		Me.cmdDataCodes.UseVisualStyleBackColor = False
		'
		'lblFieldType
		'
		Me.lblFieldType.BackColor = System.Drawing.SystemColors.Control
		Me.lblFieldType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFieldType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFieldType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFieldType.Location = New System.Drawing.Point(68, 56)
		Me.lblFieldType.Name = "lblFieldType"
		Me.lblFieldType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFieldType.Size = New System.Drawing.Size(200, 17)
		Me.lblFieldType.TabIndex = 22
		Me.lblFieldType.Text = "Type"
		'
		'lblFieldDescription
		'
		Me.lblFieldDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblFieldDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFieldDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFieldDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFieldDescription.Location = New System.Drawing.Point(69, 21)
		Me.lblFieldDescription.Name = "lblFieldDescription"
		Me.lblFieldDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFieldDescription.Size = New System.Drawing.Size(200, 17)
		Me.lblFieldDescription.TabIndex = 19
		Me.lblFieldDescription.Text = "Description"
		'
		'lblFieldLength
		'
		Me.lblFieldLength.BackColor = System.Drawing.SystemColors.Control
		Me.lblFieldLength.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFieldLength.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFieldLength.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFieldLength.Location = New System.Drawing.Point(69, 74)
		Me.lblFieldLength.Name = "lblFieldLength"
		Me.lblFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFieldLength.Size = New System.Drawing.Size(200, 17)
		Me.lblFieldLength.TabIndex = 21
		Me.lblFieldLength.Text = "Length"
		'
		'lblFieldName
		'
		Me.lblFieldName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFieldName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFieldName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFieldName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFieldName.Location = New System.Drawing.Point(69, 40)
		Me.lblFieldName.Name = "lblFieldName"
		Me.lblFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFieldName.Size = New System.Drawing.Size(200, 17)
		Me.lblFieldName.TabIndex = 20
		Me.lblFieldName.Text = "Name"
		'
		'_lblCodeListType_0
		'
		Me._lblCodeListType_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblCodeListType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblCodeListType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblCodeListType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCodeListType.SetIndex(Me._lblCodeListType_0, CType(0, Short))
		Me._lblCodeListType_0.Location = New System.Drawing.Point(174, 134)
		Me._lblCodeListType_0.Name = "_lblCodeListType_0"
		Me._lblCodeListType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblCodeListType_0.Size = New System.Drawing.Size(96, 17)
		Me._lblCodeListType_0.TabIndex = 24
		Me._lblCodeListType_0.Text = "None"
		'
		'_Label1_5
		'
		Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
		Me._Label1_5.Location = New System.Drawing.Point(9, 76)
		Me._Label1_5.Name = "_Label1_5"
		Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_5.Size = New System.Drawing.Size(121, 17)
		Me._Label1_5.TabIndex = 9
		Me._Label1_5.Text = "Length"
		'
		'_Label1_2
		'
		Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
		Me._Label1_2.Location = New System.Drawing.Point(9, 39)
		Me._Label1_2.Name = "_Label1_2"
		Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_2.Size = New System.Drawing.Size(123, 17)
		Me._Label1_2.TabIndex = 8
		Me._Label1_2.Text = "Name"
		'
		'_Label1_4
		'
		Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
		Me._Label1_4.Location = New System.Drawing.Point(9, 57)
		Me._Label1_4.Name = "_Label1_4"
		Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_4.Size = New System.Drawing.Size(121, 17)
		Me._Label1_4.TabIndex = 7
		Me._Label1_4.Text = "Type"
		'
		'_Label1_3
		'
		Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
		Me._Label1_3.Location = New System.Drawing.Point(9, 21)
		Me._Label1_3.Name = "_Label1_3"
		Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_3.Size = New System.Drawing.Size(121, 17)
		Me._Label1_3.TabIndex = 6
		Me._Label1_3.Text = "Description"
		'
		'fraLocalDataFields
		'
		Me.fraLocalDataFields.BackColor = System.Drawing.SystemColors.Control
		Me.fraLocalDataFields.Controls.Add(Me.cmdModifyList)
		Me.fraLocalDataFields.Controls.Add(Me.cmdPrintFields)
		Me.fraLocalDataFields.Controls.Add(Me.lstLocalDataFields)
		Me.fraLocalDataFields.Controls.Add(Me.cmdMoveDown)
		Me.fraLocalDataFields.Controls.Add(Me.cmdMoveUp)
		Me.fraLocalDataFields.Controls.Add(Me.lblNumberOfFields)
		Me.fraLocalDataFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLocalDataFields.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLocalDataFields.Location = New System.Drawing.Point(8, 69)
		Me.fraLocalDataFields.Name = "fraLocalDataFields"
		Me.fraLocalDataFields.Padding = New System.Windows.Forms.Padding(0)
		Me.fraLocalDataFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraLocalDataFields.Size = New System.Drawing.Size(330, 336)
		Me.fraLocalDataFields.TabIndex = 0
		Me.fraLocalDataFields.TabStop = False
		Me.fraLocalDataFields.Text = "Data fields in the &new file"
		'
		'cmdModifyList
		'
		Me.cmdModifyList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdModifyList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdModifyList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdModifyList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdModifyList.Location = New System.Drawing.Point(194, 20)
		Me.cmdModifyList.Name = "cmdModifyList"
		Me.cmdModifyList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdModifyList.Size = New System.Drawing.Size(130, 25)
		Me.cmdModifyList.TabIndex = 16
		Me.cmdModifyList.Text = "Modify list"
		Me.cmdModifyList.UseVisualStyleBackColor = False
		'
		'cmdPrintFields
		'
		Me.cmdPrintFields.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrintFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrintFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrintFields.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrintFields.Location = New System.Drawing.Point(194, 53)
		Me.cmdPrintFields.Name = "cmdPrintFields"
		Me.cmdPrintFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrintFields.Size = New System.Drawing.Size(130, 25)
		Me.cmdPrintFields.TabIndex = 15
		Me.cmdPrintFields.Text = "Print"
		Me.cmdPrintFields.UseVisualStyleBackColor = False
		'
		'lstLocalDataFields
		'
		Me.lstLocalDataFields.BackColor = System.Drawing.SystemColors.Window
		Me.lstLocalDataFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstLocalDataFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstLocalDataFields.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstLocalDataFields.ItemHeight = 14
		Me.lstLocalDataFields.Location = New System.Drawing.Point(8, 18)
		Me.lstLocalDataFields.Name = "lstLocalDataFields"
		Me.lstLocalDataFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstLocalDataFields.Size = New System.Drawing.Size(177, 284)
		Me.lstLocalDataFields.TabIndex = 1
		'
		'cmdMoveDown
		'
		Me.cmdMoveDown.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveDown.Location = New System.Drawing.Point(194, 148)
		Me.cmdMoveDown.Name = "cmdMoveDown"
		Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveDown.Size = New System.Drawing.Size(132, 25)
		Me.cmdMoveDown.TabIndex = 3
		Me.cmdMoveDown.Text = "Move do&wn"
		Me.cmdMoveDown.UseVisualStyleBackColor = False
		'
		'cmdMoveUp
		'
		Me.cmdMoveUp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveUp.Location = New System.Drawing.Point(194, 113)
		Me.cmdMoveUp.Name = "cmdMoveUp"
		Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveUp.Size = New System.Drawing.Size(131, 25)
		Me.cmdMoveUp.TabIndex = 2
		Me.cmdMoveUp.Text = "Move &up"
		Me.cmdMoveUp.UseVisualStyleBackColor = False
		'
		'lblNumberOfFields
		'
		Me.lblNumberOfFields.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumberOfFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumberOfFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumberOfFields.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumberOfFields.Location = New System.Drawing.Point(8, 312)
		Me.lblNumberOfFields.Name = "lblNumberOfFields"
		Me.lblNumberOfFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumberOfFields.Size = New System.Drawing.Size(312, 18)
		Me.lblNumberOfFields.TabIndex = 32
		Me.lblNumberOfFields.Text = "Number of fields"
		'
		'cmdAction
		'
		Me.cmdAction.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAction.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAction.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAction.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.Location = New System.Drawing.Point(515, 7)
		Me.cmdAction.Name = "cmdAction"
		Me.cmdAction.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAction.Size = New System.Drawing.Size(101, 25)
		Me.cmdAction.TabIndex = 4
		Me.cmdAction.Text = "&OK"
		Me.cmdAction.UseVisualStyleBackColor = False
		'
		'_Label1_7
		'
		Me._Label1_7.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_7, CType(7, Short))
		Me._Label1_7.Location = New System.Drawing.Point(15, 28)
		Me._Label1_7.Name = "_Label1_7"
		Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_7.Size = New System.Drawing.Size(409, 17)
		Me._Label1_7.TabIndex = 23
		Me._Label1_7.Text = "Make any necessary changes."
		'
		'_Label1_1
		'
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
		Me._Label1_1.Location = New System.Drawing.Point(15, 47)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(608, 18)
		Me._Label1_1.TabIndex = 18
		Me._Label1_1.Text = "If you want to add or remove fields, select 'Modify list'."
		'
		'_Label1_0
		'
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
		Me._Label1_0.Location = New System.Drawing.Point(16, 8)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(401, 17)
		Me._Label1_0.TabIndex = 17
		Me._Label1_0.Text = "Your data fields appear below."
		'
		'frmConfigFieldsList
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(627, 408)
		Me.Controls.Add(Me.fraFieldLabels)
		Me.Controls.Add(Me.fraLocalDataFields)
		Me.Controls.Add(Me.cmdAction)
		Me.Controls.Add(Me._Label1_7)
		Me.Controls.Add(Me._Label1_1)
		Me.Controls.Add(Me._Label1_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(18, 31)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfigFieldsList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Data fields"
		Me.fraFieldLabels.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.fraLocalDataFields.ResumeLayout(False)
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkOriginType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblCodeListType, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
End Namespace
