Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmQuickAnalysis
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
	Public WithEvents filReportFileList As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Public WithEvents _cmdBrowse_0 As System.Windows.Forms.Button
	Public WithEvents _cmdReports_3 As System.Windows.Forms.Button
	Public WithEvents _cmdReports_2 As System.Windows.Forms.Button
	Public WithEvents _cmdReports_1 As System.Windows.Forms.Button
	Public WithEvents lstReports As System.Windows.Forms.ListBox
	Public WithEvents _cmdReports_0 As System.Windows.Forms.Button
	Public WithEvents lblReportPath As System.Windows.Forms.Label
	Public WithEvents fraReports As System.Windows.Forms.GroupBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents cmbOutputDestinations As System.Windows.Forms.ComboBox
	Public WithEvents txtOutputFilename As System.Windows.Forms.TextBox
	Public WithEvents _cmdBrowse_1 As System.Windows.Forms.Button
	Public WithEvents lblFileName As System.Windows.Forms.Label
	Public WithEvents lblOutputDestinations As System.Windows.Forms.Label
	Public WithEvents fraOutputDestinations As System.Windows.Forms.GroupBox
	Public WithEvents cmdDateCriteria As System.Windows.Forms.Button
	Public WithEvents cmdSelectFiles As System.Windows.Forms.Button
	Public WithEvents lstDataFiles As System.Windows.Forms.ListBox
	Public WithEvents fraDataFiles As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents picMessageBox As System.Windows.Forms.PictureBox
	Public WithEvents cmdBeginAnalysis As System.Windows.Forms.Button
	Public WithEvents _lblIntroduction_1 As System.Windows.Forms.Label
	Public WithEvents _lblIntroduction_0 As System.Windows.Forms.Label
	Public WithEvents cmdBrowse As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdReports As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblIntroduction As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.filReportFileList = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox()
		Me.fraReports = New System.Windows.Forms.GroupBox()
		Me._cmdBrowse_0 = New System.Windows.Forms.Button()
		Me._cmdReports_3 = New System.Windows.Forms.Button()
		Me._cmdReports_2 = New System.Windows.Forms.Button()
		Me._cmdReports_1 = New System.Windows.Forms.Button()
		Me.lstReports = New System.Windows.Forms.ListBox()
		Me._cmdReports_0 = New System.Windows.Forms.Button()
		Me.lblReportPath = New System.Windows.Forms.Label()
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
		Me.fraOutputDestinations = New System.Windows.Forms.GroupBox()
		Me.cmbOutputDestinations = New System.Windows.Forms.ComboBox()
		Me.txtOutputFilename = New System.Windows.Forms.TextBox()
		Me._cmdBrowse_1 = New System.Windows.Forms.Button()
		Me.lblFileName = New System.Windows.Forms.Label()
		Me.lblOutputDestinations = New System.Windows.Forms.Label()
		Me.fraDataFiles = New System.Windows.Forms.GroupBox()
		Me.cmdDateCriteria = New System.Windows.Forms.Button()
		Me.cmdSelectFiles = New System.Windows.Forms.Button()
		Me.lstDataFiles = New System.Windows.Forms.ListBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdExit = New System.Windows.Forms.Button()
		Me.picMessageBox = New System.Windows.Forms.PictureBox()
		Me.cmdBeginAnalysis = New System.Windows.Forms.Button()
		Me._lblIntroduction_1 = New System.Windows.Forms.Label()
		Me._lblIntroduction_0 = New System.Windows.Forms.Label()
		Me.cmdBrowse = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdReports = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.lblIntroduction = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Label1 = New System.Windows.Forms.Label()
		Me.fraReports.SuspendLayout()
		Me.fraOutputDestinations.SuspendLayout()
		Me.fraDataFiles.SuspendLayout()
		CType(Me.picMessageBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdReports, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblIntroduction, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'filReportFileList
		'
		Me.filReportFileList.BackColor = System.Drawing.SystemColors.Window
		Me.filReportFileList.Cursor = System.Windows.Forms.Cursors.Default
		Me.filReportFileList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.filReportFileList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.filReportFileList.FormattingEnabled = True
		Me.filReportFileList.Location = New System.Drawing.Point(455, 79)
		Me.filReportFileList.Name = "filReportFileList"
		Me.filReportFileList.Pattern = "*.*"
		Me.filReportFileList.Size = New System.Drawing.Size(119, 32)
		Me.filReportFileList.TabIndex = 23
		Me.filReportFileList.Visible = False
		'
		'fraReports
		'
		Me.fraReports.BackColor = System.Drawing.SystemColors.Control
		Me.fraReports.Controls.Add(Me._cmdBrowse_0)
		Me.fraReports.Controls.Add(Me._cmdReports_3)
		Me.fraReports.Controls.Add(Me._cmdReports_2)
		Me.fraReports.Controls.Add(Me._cmdReports_1)
		Me.fraReports.Controls.Add(Me.lstReports)
		Me.fraReports.Controls.Add(Me._cmdReports_0)
		Me.fraReports.Controls.Add(Me.lblReportPath)
		Me.fraReports.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReports.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraReports.Location = New System.Drawing.Point(7, 50)
		Me.fraReports.Name = "fraReports"
		Me.fraReports.Padding = New System.Windows.Forms.Padding(0)
		Me.fraReports.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraReports.Size = New System.Drawing.Size(736, 126)
		Me.fraReports.TabIndex = 2
		Me.fraReports.TabStop = False
		'
		'_cmdBrowse_0
		'
		Me._cmdBrowse_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_0.Enabled = False
		Me._cmdBrowse_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_0, CType(0, Short))
		Me._cmdBrowse_0.Location = New System.Drawing.Point(451, 97)
		Me._cmdBrowse_0.Name = "_cmdBrowse_0"
		Me._cmdBrowse_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_0.Size = New System.Drawing.Size(114, 25)
		Me._cmdBrowse_0.TabIndex = 5
		Me._cmdBrowse_0.Text = "Browse"
		Me._cmdBrowse_0.UseVisualStyleBackColor = False
		'
		'_cmdReports_3
		'
		Me._cmdReports_3.BackColor = System.Drawing.SystemColors.Control
		Me._cmdReports_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdReports_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdReports_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReports.SetIndex(Me._cmdReports_3, CType(3, Short))
		Me._cmdReports_3.Location = New System.Drawing.Point(611, 96)
		Me._cmdReports_3.Name = "_cmdReports_3"
		Me._cmdReports_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdReports_3.Size = New System.Drawing.Size(114, 25)
		Me._cmdReports_3.TabIndex = 9
		Me._cmdReports_3.Text = "&Copy"
		Me._cmdReports_3.UseVisualStyleBackColor = False
		'
		'_cmdReports_2
		'
		Me._cmdReports_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdReports_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdReports_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdReports_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReports.SetIndex(Me._cmdReports_2, CType(2, Short))
		Me._cmdReports_2.Location = New System.Drawing.Point(611, 68)
		Me._cmdReports_2.Name = "_cmdReports_2"
		Me._cmdReports_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdReports_2.Size = New System.Drawing.Size(114, 25)
		Me._cmdReports_2.TabIndex = 8
		Me._cmdReports_2.Text = "Delete"
		Me._cmdReports_2.UseVisualStyleBackColor = False
		'
		'_cmdReports_1
		'
		Me._cmdReports_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdReports_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdReports_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdReports_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReports.SetIndex(Me._cmdReports_1, CType(1, Short))
		Me._cmdReports_1.Location = New System.Drawing.Point(611, 40)
		Me._cmdReports_1.Name = "_cmdReports_1"
		Me._cmdReports_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdReports_1.Size = New System.Drawing.Size(114, 25)
		Me._cmdReports_1.TabIndex = 7
		Me._cmdReports_1.Text = "&Edit"
		Me._cmdReports_1.UseVisualStyleBackColor = False
		'
		'lstReports
		'
		Me.lstReports.BackColor = System.Drawing.SystemColors.Window
		Me.lstReports.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstReports.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstReports.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstReports.ItemHeight = 14
		Me.lstReports.Location = New System.Drawing.Point(7, 13)
		Me.lstReports.Name = "lstReports"
		Me.lstReports.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstReports.Size = New System.Drawing.Size(578, 74)
		Me.lstReports.TabIndex = 3
		'
		'_cmdReports_0
		'
		Me._cmdReports_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdReports_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdReports_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdReports_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReports.SetIndex(Me._cmdReports_0, CType(0, Short))
		Me._cmdReports_0.Location = New System.Drawing.Point(611, 11)
		Me._cmdReports_0.Name = "_cmdReports_0"
		Me._cmdReports_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdReports_0.Size = New System.Drawing.Size(114, 25)
		Me._cmdReports_0.TabIndex = 6
		Me._cmdReports_0.Text = "&New report"
		Me._cmdReports_0.UseVisualStyleBackColor = False
		'
		'lblReportPath
		'
		Me.lblReportPath.BackColor = System.Drawing.SystemColors.Control
		Me.lblReportPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReportPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReportPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblReportPath.Location = New System.Drawing.Point(10, 100)
		Me.lblReportPath.Name = "lblReportPath"
		Me.lblReportPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReportPath.Size = New System.Drawing.Size(440, 23)
		Me.lblReportPath.TabIndex = 4
		Me.lblReportPath.Text = "lblReportPath"
		'
		'fraOutputDestinations
		'
		Me.fraOutputDestinations.BackColor = System.Drawing.SystemColors.Control
		Me.fraOutputDestinations.Controls.Add(Me.cmbOutputDestinations)
		Me.fraOutputDestinations.Controls.Add(Me.txtOutputFilename)
		Me.fraOutputDestinations.Controls.Add(Me._cmdBrowse_1)
		Me.fraOutputDestinations.Controls.Add(Me.lblFileName)
		Me.fraOutputDestinations.Controls.Add(Me.lblOutputDestinations)
		Me.fraOutputDestinations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraOutputDestinations.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraOutputDestinations.Location = New System.Drawing.Point(249, 170)
		Me.fraOutputDestinations.Name = "fraOutputDestinations"
		Me.fraOutputDestinations.Padding = New System.Windows.Forms.Padding(0)
		Me.fraOutputDestinations.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraOutputDestinations.Size = New System.Drawing.Size(494, 125)
		Me.fraOutputDestinations.TabIndex = 13
		Me.fraOutputDestinations.TabStop = False
		'
		'cmbOutputDestinations
		'
		Me.cmbOutputDestinations.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbOutputDestinations.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbOutputDestinations.BackColor = System.Drawing.SystemColors.Window
		Me.cmbOutputDestinations.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbOutputDestinations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbOutputDestinations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbOutputDestinations.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbOutputDestinations.Location = New System.Drawing.Point(90, 15)
		Me.cmbOutputDestinations.Name = "cmbOutputDestinations"
		Me.cmbOutputDestinations.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbOutputDestinations.Size = New System.Drawing.Size(394, 22)
		Me.cmbOutputDestinations.TabIndex = 15
		'
		'txtOutputFilename
		'
		Me.txtOutputFilename.AcceptsReturn = True
		Me.txtOutputFilename.BackColor = System.Drawing.SystemColors.Window
		Me.txtOutputFilename.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtOutputFilename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtOutputFilename.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtOutputFilename.Location = New System.Drawing.Point(10, 64)
		Me.txtOutputFilename.MaxLength = 0
		Me.txtOutputFilename.Name = "txtOutputFilename"
		Me.txtOutputFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtOutputFilename.Size = New System.Drawing.Size(474, 20)
		Me.txtOutputFilename.TabIndex = 17
		Me.txtOutputFilename.Text = "txtOutputFilename"
		'
		'_cmdBrowse_1
		'
		Me._cmdBrowse_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdBrowse_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdBrowse_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdBrowse_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.SetIndex(Me._cmdBrowse_1, CType(1, Short))
		Me._cmdBrowse_1.Location = New System.Drawing.Point(382, 89)
		Me._cmdBrowse_1.Name = "_cmdBrowse_1"
		Me._cmdBrowse_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdBrowse_1.Size = New System.Drawing.Size(102, 26)
		Me._cmdBrowse_1.TabIndex = 18
		Me._cmdBrowse_1.Text = "Browse"
		Me._cmdBrowse_1.UseVisualStyleBackColor = False
		'
		'lblFileName
		'
		Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFileName.Location = New System.Drawing.Point(11, 50)
		Me.lblFileName.Name = "lblFileName"
		Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFileName.Size = New System.Drawing.Size(65, 24)
		Me.lblFileName.TabIndex = 16
		Me.lblFileName.Text = "File name"
		'
		'lblOutputDestinations
		'
		Me.lblOutputDestinations.BackColor = System.Drawing.SystemColors.Control
		Me.lblOutputDestinations.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOutputDestinations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOutputDestinations.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOutputDestinations.Location = New System.Drawing.Point(11, 21)
		Me.lblOutputDestinations.Name = "lblOutputDestinations"
		Me.lblOutputDestinations.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOutputDestinations.Size = New System.Drawing.Size(65, 24)
		Me.lblOutputDestinations.TabIndex = 14
		Me.lblOutputDestinations.Text = "Output &to:"
		'
		'fraDataFiles
		'
		Me.fraDataFiles.BackColor = System.Drawing.SystemColors.Control
		Me.fraDataFiles.Controls.Add(Me.cmdDateCriteria)
		Me.fraDataFiles.Controls.Add(Me.cmdSelectFiles)
		Me.fraDataFiles.Controls.Add(Me.lstDataFiles)
		Me.fraDataFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraDataFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDataFiles.Location = New System.Drawing.Point(7, 170)
		Me.fraDataFiles.Name = "fraDataFiles"
		Me.fraDataFiles.Padding = New System.Windows.Forms.Padding(0)
		Me.fraDataFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDataFiles.Size = New System.Drawing.Size(247, 125)
		Me.fraDataFiles.TabIndex = 10
		Me.fraDataFiles.TabStop = False
		'
		'cmdDateCriteria
		'
		Me.cmdDateCriteria.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDateCriteria.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDateCriteria.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDateCriteria.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDateCriteria.Location = New System.Drawing.Point(124, 16)
		Me.cmdDateCriteria.Name = "cmdDateCriteria"
		Me.cmdDateCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDateCriteria.Size = New System.Drawing.Size(112, 25)
		Me.cmdDateCriteria.TabIndex = 24
		Me.cmdDateCriteria.Text = "Dates"
		Me.cmdDateCriteria.UseVisualStyleBackColor = False
		'
		'cmdSelectFiles
		'
		Me.cmdSelectFiles.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelectFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelectFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSelectFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelectFiles.Location = New System.Drawing.Point(7, 16)
		Me.cmdSelectFiles.Name = "cmdSelectFiles"
		Me.cmdSelectFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelectFiles.Size = New System.Drawing.Size(112, 25)
		Me.cmdSelectFiles.TabIndex = 11
		Me.cmdSelectFiles.Text = "&Data files"
		Me.cmdSelectFiles.UseVisualStyleBackColor = False
		'
		'lstDataFiles
		'
		Me.lstDataFiles.BackColor = System.Drawing.SystemColors.Window
		Me.lstDataFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstDataFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstDataFiles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstDataFiles.ItemHeight = 14
		Me.lstDataFiles.Location = New System.Drawing.Point(8, 48)
		Me.lstDataFiles.Name = "lstDataFiles"
		Me.lstDataFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstDataFiles.Size = New System.Drawing.Size(228, 60)
		Me.lstDataFiles.TabIndex = 12
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(7, 298)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(120, 26)
		Me.cmdCancel.TabIndex = 19
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdCancel.Visible = False
		'
		'cmdExit
		'
		Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExit.Location = New System.Drawing.Point(612, 298)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdExit.Size = New System.Drawing.Size(120, 26)
		Me.cmdExit.TabIndex = 21
		Me.cmdExit.Text = "E&xit"
		Me.cmdExit.UseVisualStyleBackColor = False
		'
		'picMessageBox
		'
		Me.picMessageBox.BackColor = System.Drawing.Color.White
		Me.picMessageBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picMessageBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.picMessageBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picMessageBox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picMessageBox.Location = New System.Drawing.Point(307, 397)
		Me.picMessageBox.Name = "picMessageBox"
		Me.picMessageBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picMessageBox.Size = New System.Drawing.Size(57, 41)
		Me.picMessageBox.TabIndex = 22
		Me.picMessageBox.TabStop = False
		Me.picMessageBox.Visible = False
		'
		'cmdBeginAnalysis
		'
		Me.cmdBeginAnalysis.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBeginAnalysis.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBeginAnalysis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBeginAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBeginAnalysis.Location = New System.Drawing.Point(486, 298)
		Me.cmdBeginAnalysis.Name = "cmdBeginAnalysis"
		Me.cmdBeginAnalysis.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBeginAnalysis.Size = New System.Drawing.Size(120, 26)
		Me.cmdBeginAnalysis.TabIndex = 20
		Me.cmdBeginAnalysis.Text = "&Begin analysis"
		Me.cmdBeginAnalysis.UseVisualStyleBackColor = False
		'
		'_lblIntroduction_1
		'
		Me._lblIntroduction_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblIntroduction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblIntroduction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblIntroduction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIntroduction.SetIndex(Me._lblIntroduction_1, CType(1, Short))
		Me._lblIntroduction_1.Location = New System.Drawing.Point(11, 32)
		Me._lblIntroduction_1.Name = "_lblIntroduction_1"
		Me._lblIntroduction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblIntroduction_1.Size = New System.Drawing.Size(495, 18)
		Me._lblIntroduction_1.TabIndex = 1
		Me._lblIntroduction_1.Text = "You may define a new report or select one of the reports listed below."
		'
		'_lblIntroduction_0
		'
		Me._lblIntroduction_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblIntroduction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblIntroduction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblIntroduction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIntroduction.SetIndex(Me._lblIntroduction_0, CType(0, Short))
		Me._lblIntroduction_0.Location = New System.Drawing.Point(13, 8)
		Me._lblIntroduction_0.Name = "_lblIntroduction_0"
		Me._lblIntroduction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblIntroduction_0.Size = New System.Drawing.Size(495, 18)
		Me._lblIntroduction_0.TabIndex = 0
		Me._lblIntroduction_0.Text = "A report is a collection of several analyses."
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(282, 441)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(184, 18)
		Me.Label1.TabIndex = 24
		Me.Label1.Text = "Analysis in progress....."
		Me.Label1.Visible = False
		'
		'frmQuickAnalysis
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(749, 394)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.filReportFileList)
		Me.Controls.Add(Me.fraReports)
		Me.Controls.Add(Me.fraOutputDestinations)
		Me.Controls.Add(Me.fraDataFiles)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdExit)
		Me.Controls.Add(Me.picMessageBox)
		Me.Controls.Add(Me.cmdBeginAnalysis)
		Me.Controls.Add(Me._lblIntroduction_1)
		Me.Controls.Add(Me._lblIntroduction_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(89, 116)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmQuickAnalysis"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Quick analysis"
		Me.fraReports.ResumeLayout(False)
		Me.fraOutputDestinations.ResumeLayout(False)
		Me.fraOutputDestinations.PerformLayout()
		Me.fraDataFiles.ResumeLayout(False)
		CType(Me.picMessageBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdBrowse, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdReports, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblIntroduction, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents Label1 As System.Windows.Forms.Label
#End Region 
End Class
End Namespace
