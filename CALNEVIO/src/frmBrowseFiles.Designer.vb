Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowseFiles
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
	Public WithEvents cmdSaveDataFileList As System.Windows.Forms.Button
	Public WithEvents cmdClearList As System.Windows.Forms.Button
	Public WithEvents chkSeparateAnalyses As System.Windows.Forms.CheckBox
	Public WithEvents lstAnalysisPaths As System.Windows.Forms.ListBox
	Public WithEvents lstAnalysisFiles As System.Windows.Forms.ListBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmbFileTypes As System.Windows.Forms.ComboBox
	Public WithEvents drvFileDrive As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Public WithEvents filFileList As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Public WithEvents dirFileDirectory As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents txtAnalysisFile As System.Windows.Forms.TextBox
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents lblFileName As System.Windows.Forms.Label
	Public WithEvents lblDirectoryName As System.Windows.Forms.Label
	Public WithEvents lblDirectories As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdFileMoveRight As System.Windows.Forms.Button
	Public WithEvents cmdFileMoveLeft As System.Windows.Forms.Button
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents _lblInstructions_1 As System.Windows.Forms.Label
	Public WithEvents _lblInstructions_0 As System.Windows.Forms.Label
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lblInstructions As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.cmdSaveDataFileList = New System.Windows.Forms.Button
		Me.cmdClearList = New System.Windows.Forms.Button
		Me.chkSeparateAnalyses = New System.Windows.Forms.CheckBox
		Me.lstAnalysisPaths = New System.Windows.Forms.ListBox
		Me.lstAnalysisFiles = New System.Windows.Forms.ListBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.cmbFileTypes = New System.Windows.Forms.ComboBox
		Me.drvFileDrive = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
		Me.filFileList = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
		Me.dirFileDirectory = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
		Me.txtAnalysisFile = New System.Windows.Forms.TextBox
		Me._Label1_1 = New System.Windows.Forms.Label
		Me._Label1_0 = New System.Windows.Forms.Label
		Me.lblFileName = New System.Windows.Forms.Label
		Me.lblDirectoryName = New System.Windows.Forms.Label
		Me.lblDirectories = New System.Windows.Forms.Label
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdFileMoveRight = New System.Windows.Forms.Button
		Me.cmdFileMoveLeft = New System.Windows.Forms.Button
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog
		Me._lblInstructions_1 = New System.Windows.Forms.Label
		Me._lblInstructions_0 = New System.Windows.Forms.Label
		Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.lblInstructions = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblInstructions, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.cmdSaveDataFileList)
		Me.Frame2.Controls.Add(Me.cmdClearList)
		Me.Frame2.Controls.Add(Me.chkSeparateAnalyses)
		Me.Frame2.Controls.Add(Me.lstAnalysisPaths)
		Me.Frame2.Controls.Add(Me.lstAnalysisFiles)
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(382, 64)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(241, 300)
		Me.Frame2.TabIndex = 13
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Files for data analysis"
		Me.cmdSaveDataFileList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSaveDataFileList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSaveDataFileList.Enabled = False
		Me.cmdSaveDataFileList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSaveDataFileList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSaveDataFileList.Location = New System.Drawing.Point(8, 16)
		Me.cmdSaveDataFileList.Name = "cmdSaveDataFileList"
		Me.cmdSaveDataFileList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSaveDataFileList.Size = New System.Drawing.Size(113, 25)
		Me.cmdSaveDataFileList.TabIndex = 21
		Me.cmdSaveDataFileList.Text = "Save list"
		Me.cmdSaveDataFileList.UseVisualStyleBackColor = False
		Me.cmdClearList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClearList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClearList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClearList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClearList.Location = New System.Drawing.Point(121, 16)
		Me.cmdClearList.Name = "cmdClearList"
		Me.cmdClearList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClearList.Size = New System.Drawing.Size(113, 25)
		Me.cmdClearList.TabIndex = 19
		Me.cmdClearList.Text = "Clear list"
		Me.cmdClearList.UseVisualStyleBackColor = False
		Me.chkSeparateAnalyses.BackColor = System.Drawing.SystemColors.Control
		Me.chkSeparateAnalyses.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSeparateAnalyses.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSeparateAnalyses.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSeparateAnalyses.Location = New System.Drawing.Point(8, 269)
		Me.chkSeparateAnalyses.Name = "chkSeparateAnalyses"
		Me.chkSeparateAnalyses.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSeparateAnalyses.Size = New System.Drawing.Size(222, 25)
		Me.chkSeparateAnalyses.TabIndex = 16
		Me.chkSeparateAnalyses.Text = "Separate analysis for each file"
		Me.chkSeparateAnalyses.UseVisualStyleBackColor = False
		Me.lstAnalysisPaths.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisPaths.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAnalysisPaths.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAnalysisPaths.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisPaths.ItemHeight = 14
		Me.lstAnalysisPaths.Location = New System.Drawing.Point(55, 106)
		Me.lstAnalysisPaths.Name = "lstAnalysisPaths"
		Me.lstAnalysisPaths.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAnalysisPaths.Size = New System.Drawing.Size(139, 32)
		Me.lstAnalysisPaths.TabIndex = 15
		Me.lstAnalysisPaths.Visible = False
		Me.lstAnalysisFiles.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAnalysisFiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAnalysisFiles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisFiles.ItemHeight = 14
		Me.lstAnalysisFiles.Location = New System.Drawing.Point(6, 47)
		Me.lstAnalysisFiles.Name = "lstAnalysisFiles"
		Me.lstAnalysisFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAnalysisFiles.Size = New System.Drawing.Size(229, 214)
		Me.lstAnalysisFiles.TabIndex = 14
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.cmbFileTypes)
		Me.Frame1.Controls.Add(Me.drvFileDrive)
		Me.Frame1.Controls.Add(Me.filFileList)
		Me.Frame1.Controls.Add(Me.dirFileDirectory)
		Me.Frame1.Controls.Add(Me.txtAnalysisFile)
		Me.Frame1.Controls.Add(Me._Label1_1)
		Me.Frame1.Controls.Add(Me._Label1_0)
		Me.Frame1.Controls.Add(Me.lblFileName)
		Me.Frame1.Controls.Add(Me.lblDirectoryName)
		Me.Frame1.Controls.Add(Me.lblDirectories)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 64)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(329, 300)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		Me.cmbFileTypes.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbFileTypes.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbFileTypes.BackColor = System.Drawing.SystemColors.Window
		Me.cmbFileTypes.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbFileTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFileTypes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFileTypes.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbFileTypes.Location = New System.Drawing.Point(8, 271)
		Me.cmbFileTypes.Name = "cmbFileTypes"
		Me.cmbFileTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbFileTypes.Size = New System.Drawing.Size(161, 22)
		Me.cmbFileTypes.TabIndex = 5
		Me.drvFileDrive.BackColor = System.Drawing.SystemColors.Window
		Me.drvFileDrive.Cursor = System.Windows.Forms.Cursors.Default
		Me.drvFileDrive.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.drvFileDrive.ForeColor = System.Drawing.SystemColors.WindowText
		Me.drvFileDrive.FormattingEnabled = True
		Me.drvFileDrive.Location = New System.Drawing.Point(179, 271)
		Me.drvFileDrive.Name = "drvFileDrive"
		Me.drvFileDrive.Size = New System.Drawing.Size(145, 21)
		Me.drvFileDrive.TabIndex = 10
		Me.filFileList.BackColor = System.Drawing.SystemColors.Window
		Me.filFileList.Cursor = System.Windows.Forms.Cursors.Default
		Me.filFileList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.filFileList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.filFileList.FormattingEnabled = True
		Me.filFileList.Location = New System.Drawing.Point(8, 56)
		Me.filFileList.Name = "filFileList"
		Me.filFileList.Pattern = "*.*"
		Me.filFileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.filFileList.Size = New System.Drawing.Size(159, 186)
		Me.filFileList.TabIndex = 4
		Me.dirFileDirectory.BackColor = System.Drawing.SystemColors.Window
		Me.dirFileDirectory.Cursor = System.Windows.Forms.Cursors.Default
		Me.dirFileDirectory.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.dirFileDirectory.ForeColor = System.Drawing.SystemColors.WindowText
		Me.dirFileDirectory.FormattingEnabled = True
		Me.dirFileDirectory.IntegralHeight = False
		Me.dirFileDirectory.Location = New System.Drawing.Point(171, 58)
		Me.dirFileDirectory.Name = "dirFileDirectory"
		Me.dirFileDirectory.Size = New System.Drawing.Size(152, 186)
		Me.dirFileDirectory.TabIndex = 8
		Me.txtAnalysisFile.AcceptsReturn = True
		Me.txtAnalysisFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtAnalysisFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAnalysisFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAnalysisFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAnalysisFile.Location = New System.Drawing.Point(8, 32)
		Me.txtAnalysisFile.MaxLength = 0
		Me.txtAnalysisFile.Name = "txtAnalysisFile"
		Me.txtAnalysisFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAnalysisFile.Size = New System.Drawing.Size(145, 20)
		Me.txtAnalysisFile.TabIndex = 3
		Me.txtAnalysisFile.Text = "txtAnalysisFile"
		Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
		Me._Label1_1.Location = New System.Drawing.Point(8, 255)
		Me._Label1_1.Name = "_Label1_1"
		Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_1.Size = New System.Drawing.Size(135, 15)
		Me._Label1_1.TabIndex = 20
		Me._Label1_1.Text = "Files of &type:"
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
		Me._Label1_0.Location = New System.Drawing.Point(180, 255)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(135, 15)
		Me._Label1_0.TabIndex = 9
		Me._Label1_0.Text = "Dri&ves:"
		Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
		Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFileName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFileName.Location = New System.Drawing.Point(8, 15)
		Me.lblFileName.Name = "lblFileName"
		Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFileName.Size = New System.Drawing.Size(73, 17)
		Me.lblFileName.TabIndex = 2
		Me.lblFileName.Text = "File &name:"
		Me.lblDirectoryName.BackColor = System.Drawing.SystemColors.Control
		Me.lblDirectoryName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDirectoryName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDirectoryName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDirectoryName.Location = New System.Drawing.Point(171, 38)
		Me.lblDirectoryName.Name = "lblDirectoryName"
		Me.lblDirectoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDirectoryName.Size = New System.Drawing.Size(145, 17)
		Me.lblDirectoryName.TabIndex = 7
		Me.lblDirectoryName.Text = "lblDirectoryName"
		Me.lblDirectories.BackColor = System.Drawing.SystemColors.Control
		Me.lblDirectories.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDirectories.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDirectories.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDirectories.Location = New System.Drawing.Point(171, 17)
		Me.lblDirectories.Name = "lblDirectories"
		Me.lblDirectories.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDirectories.Size = New System.Drawing.Size(150, 17)
		Me.lblDirectories.TabIndex = 6
		Me.lblDirectories.Text = "&Folders:"
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(517, 375)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(104, 25)
		Me.cmdClose.TabIndex = 17
		Me.cmdClose.Text = "&OK"
		Me.cmdClose.UseVisualStyleBackColor = False
		Me.cmdFileMoveRight.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFileMoveRight.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFileMoveRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdFileMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFileMoveRight.Location = New System.Drawing.Point(337, 147)
		Me.cmdFileMoveRight.Name = "cmdFileMoveRight"
		Me.cmdFileMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFileMoveRight.Size = New System.Drawing.Size(41, 25)
		Me.cmdFileMoveRight.TabIndex = 11
		Me.cmdFileMoveRight.Text = "-->"
		Me.cmdFileMoveRight.UseVisualStyleBackColor = False
		Me.cmdFileMoveLeft.BackColor = System.Drawing.SystemColors.Control
		Me.cmdFileMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdFileMoveLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdFileMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdFileMoveLeft.Location = New System.Drawing.Point(337, 200)
		Me.cmdFileMoveLeft.Name = "cmdFileMoveLeft"
		Me.cmdFileMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdFileMoveLeft.Size = New System.Drawing.Size(41, 25)
		Me.cmdFileMoveLeft.TabIndex = 12
		Me.cmdFileMoveLeft.Text = "<--"
		Me.cmdFileMoveLeft.UseVisualStyleBackColor = False
		Me._lblInstructions_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblInstructions_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblInstructions_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblInstructions_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.SetIndex(Me._lblInstructions_1, CType(1, Short))
		Me._lblInstructions_1.Location = New System.Drawing.Point(8, 37)
		Me._lblInstructions_1.Name = "_lblInstructions_1"
		Me._lblInstructions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblInstructions_1.Size = New System.Drawing.Size(615, 34)
		Me._lblInstructions_1.TabIndex = 18
		Me._lblInstructions_1.Text = "Make your selections by double-clicking or by typing the file names and pressing " & _
		"<Enter> after each one."
		Me._lblInstructions_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblInstructions_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblInstructions_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblInstructions_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.SetIndex(Me._lblInstructions_0, CType(0, Short))
		Me._lblInstructions_0.Location = New System.Drawing.Point(8, 8)
		Me._lblInstructions_0.Name = "_lblInstructions_0"
		Me._lblInstructions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblInstructions_0.Size = New System.Drawing.Size(615, 25)
		Me._lblInstructions_0.TabIndex = 0
		Me._lblInstructions_0.Text = "Select the data files that you want to include in the analysis."
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(627, 408)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdFileMoveRight)
		Me.Controls.Add(Me.cmdFileMoveLeft)
		Me.Controls.Add(Me._lblInstructions_1)
		Me.Controls.Add(Me._lblInstructions_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(38, 131)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBrowseFiles"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Select data files"
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblInstructions, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
