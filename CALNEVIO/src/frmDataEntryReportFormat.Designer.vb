Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDataEntryReportFormat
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
	Public WithEvents IvTranslator1 As Object
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _cmdEditSectionFormat_0 As System.Windows.Forms.Button
	Public WithEvents _cmdEditSectionFormat_1 As System.Windows.Forms.Button
	Public WithEvents _cmdEditSectionFormat_2 As System.Windows.Forms.Button
	Public WithEvents cmbNumReportsPerPage As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _Frame1_2 As System.Windows.Forms.GroupBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents Frame1 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdEditSectionFormat As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._Frame1_2 = New System.Windows.Forms.GroupBox
		Me._cmdEditSectionFormat_0 = New System.Windows.Forms.Button
		Me._cmdEditSectionFormat_1 = New System.Windows.Forms.Button
		Me._cmdEditSectionFormat_2 = New System.Windows.Forms.Button
		Me.cmbNumReportsPerPage = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog
		Me._cmdAction_2 = New System.Windows.Forms.Button
		Me._cmdAction_0 = New System.Windows.Forms.Button
		Me._cmdAction_1 = New System.Windows.Forms.Button
		Me.Frame1 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdEditSectionFormat = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me._Frame1_2.SuspendLayout()
		CType(Me.Frame1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdEditSectionFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_Frame1_2
		'
		Me._Frame1_2.BackColor = System.Drawing.SystemColors.Control
		Me._Frame1_2.Controls.Add(Me._cmdEditSectionFormat_0)
		Me._Frame1_2.Controls.Add(Me._cmdEditSectionFormat_1)
		Me._Frame1_2.Controls.Add(Me._cmdEditSectionFormat_2)
		Me._Frame1_2.Controls.Add(Me.cmbNumReportsPerPage)
		Me._Frame1_2.Controls.Add(Me.Label1)
		Me._Frame1_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Frame1_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.SetIndex(Me._Frame1_2, CType(2, Short))
		Me._Frame1_2.Location = New System.Drawing.Point(11, 3)
		Me._Frame1_2.Name = "_Frame1_2"
		Me._Frame1_2.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame1_2.Size = New System.Drawing.Size(262, 185)
		Me._Frame1_2.TabIndex = 0
		Me._Frame1_2.TabStop = False
		'
		'_cmdEditSectionFormat_0
		'
		Me._cmdEditSectionFormat_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEditSectionFormat_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEditSectionFormat_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdEditSectionFormat_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditSectionFormat.SetIndex(Me._cmdEditSectionFormat_0, CType(0, Short))
		Me._cmdEditSectionFormat_0.Location = New System.Drawing.Point(16, 24)
		Me._cmdEditSectionFormat_0.Name = "_cmdEditSectionFormat_0"
		Me._cmdEditSectionFormat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEditSectionFormat_0.Size = New System.Drawing.Size(231, 25)
		Me._cmdEditSectionFormat_0.TabIndex = 1
		Me._cmdEditSectionFormat_0.Text = "Report header"
		Me._cmdEditSectionFormat_0.UseVisualStyleBackColor = False
		'
		'_cmdEditSectionFormat_1
		'
		Me._cmdEditSectionFormat_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEditSectionFormat_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEditSectionFormat_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdEditSectionFormat_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditSectionFormat.SetIndex(Me._cmdEditSectionFormat_1, CType(1, Short))
		Me._cmdEditSectionFormat_1.Location = New System.Drawing.Point(16, 64)
		Me._cmdEditSectionFormat_1.Name = "_cmdEditSectionFormat_1"
		Me._cmdEditSectionFormat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEditSectionFormat_1.Size = New System.Drawing.Size(231, 25)
		Me._cmdEditSectionFormat_1.TabIndex = 2
		Me._cmdEditSectionFormat_1.Text = "Data fields"
		Me._cmdEditSectionFormat_1.UseVisualStyleBackColor = False
		'
		'_cmdEditSectionFormat_2
		'
		Me._cmdEditSectionFormat_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEditSectionFormat_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEditSectionFormat_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdEditSectionFormat_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditSectionFormat.SetIndex(Me._cmdEditSectionFormat_2, CType(2, Short))
		Me._cmdEditSectionFormat_2.Location = New System.Drawing.Point(16, 104)
		Me._cmdEditSectionFormat_2.Name = "_cmdEditSectionFormat_2"
		Me._cmdEditSectionFormat_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEditSectionFormat_2.Size = New System.Drawing.Size(231, 25)
		Me._cmdEditSectionFormat_2.TabIndex = 3
		Me._cmdEditSectionFormat_2.Text = "Report footer"
		Me._cmdEditSectionFormat_2.UseVisualStyleBackColor = False
		'
		'cmbNumReportsPerPage
		'
		Me.cmbNumReportsPerPage.BackColor = System.Drawing.SystemColors.Window
		Me.cmbNumReportsPerPage.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbNumReportsPerPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbNumReportsPerPage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbNumReportsPerPage.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbNumReportsPerPage.Location = New System.Drawing.Point(185, 143)
		Me.cmbNumReportsPerPage.Name = "cmbNumReportsPerPage"
		Me.cmbNumReportsPerPage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbNumReportsPerPage.Size = New System.Drawing.Size(61, 22)
		Me.cmbNumReportsPerPage.TabIndex = 5
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 144)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(169, 33)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Number of reports per page"
		'
		'_cmdAction_2
		'
		Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_2.Enabled = False
		Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
		Me._cmdAction_2.Location = New System.Drawing.Point(280, 96)
		Me._cmdAction_2.Name = "_cmdAction_2"
		Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_2.Size = New System.Drawing.Size(142, 25)
		Me._cmdAction_2.TabIndex = 8
		Me._cmdAction_2.Text = "&Print example"
		Me._cmdAction_2.UseVisualStyleBackColor = False
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(280, 9)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(142, 25)
		Me._cmdAction_0.TabIndex = 6
		Me._cmdAction_0.Text = "&Save"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(280, 40)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(142, 25)
		Me._cmdAction_1.TabIndex = 7
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'frmDataEntryReportFormat
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(432, 199)
		Me.Controls.Add(Me._Frame1_2)
		Me.Controls.Add(Me._cmdAction_2)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 30)
		Me.Name = "frmDataEntryReportFormat"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Modify clinical report"
		Me._Frame1_2.ResumeLayout(False)
		CType(Me.Frame1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdEditSectionFormat, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
