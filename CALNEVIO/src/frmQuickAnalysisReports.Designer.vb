Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuickAnalysisReports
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
	Public WithEvents txtReportName As System.Windows.Forms.TextBox
	Public WithEvents cmdMoveUp As System.Windows.Forms.Button
	Public WithEvents cmdMoveDown As System.Windows.Forms.Button
	Public WithEvents lstReportComponentsSelected As System.Windows.Forms.ListBox
	Public WithEvents lblReportComponentSelectedFilename As System.Windows.Forms.Label
	Public WithEvents fraReport As System.Windows.Forms.GroupBox
	Public WithEvents cmbReportComponents As System.Windows.Forms.ComboBox
	Public WithEvents filReportComponentList As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Public WithEvents lstReportComponents As System.Windows.Forms.ListBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents lblReportComponentPath As System.Windows.Forms.Label
	Public WithEvents fraComponents As System.Windows.Forms.GroupBox
	Public WithEvents cmdMoveRight As System.Windows.Forms.Button
	Public WithEvents cmdMoveLeft As System.Windows.Forms.Button
	Public WithEvents cmdExit As System.Windows.Forms.Button
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents lblReportFilename As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdSave As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtReportName = New System.Windows.Forms.TextBox
        Me.fraReport = New System.Windows.Forms.GroupBox
        Me.cmdMoveUp = New System.Windows.Forms.Button
        Me.cmdMoveDown = New System.Windows.Forms.Button
        Me.lstReportComponentsSelected = New System.Windows.Forms.ListBox
        Me.lblReportComponentSelectedFilename = New System.Windows.Forms.Label
        Me.fraComponents = New System.Windows.Forms.GroupBox
        Me.cmbReportComponents = New System.Windows.Forms.ComboBox
        Me.filReportComponentList = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.lstReportComponents = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblReportComponentPath = New System.Windows.Forms.Label
        Me.cmdMoveRight = New System.Windows.Forms.Button
        Me.cmdMoveLeft = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog
        Me.lblReportFilename = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdSave = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraReport.SuspendLayout()
        Me.fraComponents.SuspendLayout()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtReportName
        '
        Me.txtReportName.AcceptsReturn = True
        Me.txtReportName.BackColor = System.Drawing.SystemColors.Window
        Me.txtReportName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReportName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReportName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportName.Location = New System.Drawing.Point(134, 5)
        Me.txtReportName.MaxLength = 0
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReportName.Size = New System.Drawing.Size(275, 20)
        Me.txtReportName.TabIndex = 1
        Me.txtReportName.Text = "txtReportName"
        '
        'fraReport
        '
        Me.fraReport.BackColor = System.Drawing.SystemColors.Control
        Me.fraReport.Controls.Add(Me.cmdMoveUp)
        Me.fraReport.Controls.Add(Me.cmdMoveDown)
        Me.fraReport.Controls.Add(Me.lstReportComponentsSelected)
        Me.fraReport.Controls.Add(Me.lblReportComponentSelectedFilename)
        Me.fraReport.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraReport.Location = New System.Drawing.Point(337, 57)
        Me.fraReport.Name = "fraReport"
        Me.fraReport.Padding = New System.Windows.Forms.Padding(0)
        Me.fraReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraReport.Size = New System.Drawing.Size(286, 296)
        Me.fraReport.TabIndex = 14
        Me.fraReport.TabStop = False
        Me.fraReport.Text = "fraReport"
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveUp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUp.Location = New System.Drawing.Point(6, 16)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveUp.Size = New System.Drawing.Size(92, 25)
        Me.cmdMoveUp.TabIndex = 15
        Me.cmdMoveUp.Text = "Move &up"
        Me.cmdMoveUp.UseVisualStyleBackColor = False
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveDown.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveDown.Location = New System.Drawing.Point(100, 16)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveDown.Size = New System.Drawing.Size(92, 25)
        Me.cmdMoveDown.TabIndex = 16
        Me.cmdMoveDown.Text = "Move do&wn"
        Me.cmdMoveDown.UseVisualStyleBackColor = False
        '
        'lstReportComponentsSelected
        '
        Me.lstReportComponentsSelected.BackColor = System.Drawing.SystemColors.Window
        Me.lstReportComponentsSelected.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstReportComponentsSelected.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReportComponentsSelected.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstReportComponentsSelected.ItemHeight = 14
        Me.lstReportComponentsSelected.Location = New System.Drawing.Point(6, 43)
        Me.lstReportComponentsSelected.Name = "lstReportComponentsSelected"
        Me.lstReportComponentsSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstReportComponentsSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstReportComponentsSelected.Size = New System.Drawing.Size(275, 228)
        Me.lstReportComponentsSelected.TabIndex = 17
        '
        'lblReportComponentSelectedFilename
        '
        Me.lblReportComponentSelectedFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportComponentSelectedFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportComponentSelectedFilename.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportComponentSelectedFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportComponentSelectedFilename.Location = New System.Drawing.Point(6, 272)
        Me.lblReportComponentSelectedFilename.Name = "lblReportComponentSelectedFilename"
        Me.lblReportComponentSelectedFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportComponentSelectedFilename.Size = New System.Drawing.Size(272, 22)
        Me.lblReportComponentSelectedFilename.TabIndex = 18
        Me.lblReportComponentSelectedFilename.Text = "lblReportComponentSelectFilename"
        '
        'fraComponents
        '
        Me.fraComponents.BackColor = System.Drawing.SystemColors.Control
        Me.fraComponents.Controls.Add(Me.cmbReportComponents)
        Me.fraComponents.Controls.Add(Me.filReportComponentList)
        Me.fraComponents.Controls.Add(Me.lstReportComponents)
        Me.fraComponents.Controls.Add(Me.Label4)
        Me.fraComponents.Controls.Add(Me.lblReportComponentPath)
        Me.fraComponents.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraComponents.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraComponents.Location = New System.Drawing.Point(3, 56)
        Me.fraComponents.Name = "fraComponents"
        Me.fraComponents.Padding = New System.Windows.Forms.Padding(0)
        Me.fraComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraComponents.Size = New System.Drawing.Size(285, 296)
        Me.fraComponents.TabIndex = 3
        Me.fraComponents.TabStop = False
        Me.fraComponents.Text = "fraComponents"
        '
        'cmbReportComponents
        '
        Me.cmbReportComponents.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbReportComponents.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbReportComponents.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReportComponents.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbReportComponents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReportComponents.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbReportComponents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbReportComponents.Location = New System.Drawing.Point(73, 44)
        Me.cmbReportComponents.Name = "cmbReportComponents"
        Me.cmbReportComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbReportComponents.Size = New System.Drawing.Size(208, 22)
        Me.cmbReportComponents.TabIndex = 8
        '
        'filReportComponentList
        '
        Me.filReportComponentList.BackColor = System.Drawing.SystemColors.Window
        Me.filReportComponentList.Cursor = System.Windows.Forms.Cursors.Default
        Me.filReportComponentList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filReportComponentList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.filReportComponentList.FormattingEnabled = True
        Me.filReportComponentList.Location = New System.Drawing.Point(65, 118)
        Me.filReportComponentList.Name = "filReportComponentList"
        Me.filReportComponentList.Pattern = "*.*"
        Me.filReportComponentList.Size = New System.Drawing.Size(119, 32)
        Me.filReportComponentList.TabIndex = 22
        Me.filReportComponentList.Visible = False
        '
        'lstReportComponents
        '
        Me.lstReportComponents.BackColor = System.Drawing.SystemColors.Window
        Me.lstReportComponents.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstReportComponents.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReportComponents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstReportComponents.ItemHeight = 14
        Me.lstReportComponents.Location = New System.Drawing.Point(5, 67)
        Me.lstReportComponents.Name = "lstReportComponents"
        Me.lstReportComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstReportComponents.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstReportComponents.Size = New System.Drawing.Size(275, 186)
        Me.lstReportComponents.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(5, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(70, 21)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "&Select"
        '
        'lblReportComponentPath
        '
        Me.lblReportComponentPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportComponentPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportComponentPath.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportComponentPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportComponentPath.Location = New System.Drawing.Point(5, 271)
        Me.lblReportComponentPath.Name = "lblReportComponentPath"
        Me.lblReportComponentPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportComponentPath.Size = New System.Drawing.Size(155, 21)
        Me.lblReportComponentPath.TabIndex = 10
        Me.lblReportComponentPath.Text = "lblMacroDirectory"
        '
        'cmdMoveRight
        '
        Me.cmdMoveRight.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveRight.Location = New System.Drawing.Point(293, 163)
        Me.cmdMoveRight.Name = "cmdMoveRight"
        Me.cmdMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveRight.Size = New System.Drawing.Size(41, 25)
        Me.cmdMoveRight.TabIndex = 12
        Me.cmdMoveRight.Text = "-->"
        Me.cmdMoveRight.UseVisualStyleBackColor = False
        '
        'cmdMoveLeft
        '
        Me.cmdMoveLeft.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveLeft.Location = New System.Drawing.Point(291, 226)
        Me.cmdMoveLeft.Name = "cmdMoveLeft"
        Me.cmdMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveLeft.Size = New System.Drawing.Size(41, 25)
        Me.cmdMoveLeft.TabIndex = 13
        Me.cmdMoveLeft.Text = "<--"
        Me.cmdMoveLeft.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(510, 354)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(113, 25)
        Me.cmdExit.TabIndex = 21
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'lblReportFilename
        '
        Me.lblReportFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportFilename.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportFilename.Location = New System.Drawing.Point(16, 29)
        Me.lblReportFilename.Name = "lblReportFilename"
        Me.lblReportFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportFilename.Size = New System.Drawing.Size(471, 15)
        Me.lblReportFilename.TabIndex = 2
        Me.lblReportFilename.Text = "lblReportFilename"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(119, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Report name"
        '
        'frmQuickAnalysisReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(625, 384)
        Me.Controls.Add(Me.txtReportName)
        Me.Controls.Add(Me.fraReport)
        Me.Controls.Add(Me.fraComponents)
        Me.Controls.Add(Me.cmdMoveRight)
        Me.Controls.Add(Me.cmdMoveLeft)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.lblReportFilename)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmQuickAnalysisReports"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quick analysis report"
        Me.fraReport.ResumeLayout(False)
        Me.fraComponents.ResumeLayout(False)
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
