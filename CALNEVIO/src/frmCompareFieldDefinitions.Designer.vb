Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCompareFieldDefinitions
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
	Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdModifyFieldList_0 As System.Windows.Forms.Button
	Public WithEvents _fraDataFields_0 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdModifyFieldList_1 As System.Windows.Forms.Button
	Public WithEvents _fraDataFields_1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdModifyFieldList_2 As System.Windows.Forms.Button
	Public WithEvents _fraDataFields_2 As System.Windows.Forms.GroupBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents lblRecordCount As System.Windows.Forms.Label
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdModifyFieldList As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents datGridList As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents fraDataFields As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._cmdAction_2 = New System.Windows.Forms.Button()
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me._fraDataFields_0 = New System.Windows.Forms.GroupBox()
		Me._cmdModifyFieldList_0 = New System.Windows.Forms.Button()
		Me._fraDataFields_1 = New System.Windows.Forms.GroupBox()
		Me._cmdModifyFieldList_1 = New System.Windows.Forms.Button()
		Me._fraDataFields_2 = New System.Windows.Forms.GroupBox()
		Me._cmdModifyFieldList_2 = New System.Windows.Forms.Button()
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.lblRecordCount = New System.Windows.Forms.Label()
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdModifyFieldList = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.datGridList = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.fraDataFields = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me._fraDataFields_0.SuspendLayout()
		Me._fraDataFields_1.SuspendLayout()
		Me._fraDataFields_2.SuspendLayout()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdModifyFieldList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.datGridList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraDataFields, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_cmdAction_2
		'
		Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
		Me._cmdAction_2.Location = New System.Drawing.Point(403, 64)
		Me._cmdAction_2.Name = "_cmdAction_2"
		Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_2.Size = New System.Drawing.Size(216, 25)
		Me._cmdAction_2.TabIndex = 17
		Me._cmdAction_2.Text = "&Print"
		Me._cmdAction_2.UseVisualStyleBackColor = False
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(403, 2)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(216, 25)
		Me._cmdAction_0.TabIndex = 2
		Me._cmdAction_0.Text = "Continue with data &entry"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(403, 33)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(216, 25)
		Me._cmdAction_1.TabIndex = 3
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'_fraDataFields_0
		'
		Me._fraDataFields_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraDataFields_0.Controls.Add(Me._cmdModifyFieldList_0)
		Me._fraDataFields_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraDataFields_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDataFields.SetIndex(Me._fraDataFields_0, CType(0, Short))
		Me._fraDataFields_0.Location = New System.Drawing.Point(8, 86)
		Me._fraDataFields_0.Name = "_fraDataFields_0"
		Me._fraDataFields_0.Padding = New System.Windows.Forms.Padding(0)
		Me._fraDataFields_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraDataFields_0.Size = New System.Drawing.Size(609, 117)
		Me._fraDataFields_0.TabIndex = 4
		Me._fraDataFields_0.TabStop = False
		'
		'_cmdModifyFieldList_0
		'
		Me._cmdModifyFieldList_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdModifyFieldList_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdModifyFieldList_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdModifyFieldList_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdModifyFieldList.SetIndex(Me._cmdModifyFieldList_0, CType(0, Short))
		Me._cmdModifyFieldList_0.Location = New System.Drawing.Point(11, 79)
		Me._cmdModifyFieldList_0.Name = "_cmdModifyFieldList_0"
		Me._cmdModifyFieldList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdModifyFieldList_0.Size = New System.Drawing.Size(238, 25)
		Me._cmdModifyFieldList_0.TabIndex = 6
		Me._cmdModifyFieldList_0.Text = "&Add fields to the data file"
		Me._cmdModifyFieldList_0.UseVisualStyleBackColor = False
		'
		'_fraDataFields_1
		'
		Me._fraDataFields_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraDataFields_1.Controls.Add(Me._cmdModifyFieldList_1)
		Me._fraDataFields_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraDataFields_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDataFields.SetIndex(Me._fraDataFields_1, CType(1, Short))
		Me._fraDataFields_1.Location = New System.Drawing.Point(9, 203)
		Me._fraDataFields_1.Name = "_fraDataFields_1"
		Me._fraDataFields_1.Padding = New System.Windows.Forms.Padding(0)
		Me._fraDataFields_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraDataFields_1.Size = New System.Drawing.Size(609, 115)
		Me._fraDataFields_1.TabIndex = 7
		Me._fraDataFields_1.TabStop = False
		'
		'_cmdModifyFieldList_1
		'
		Me._cmdModifyFieldList_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdModifyFieldList_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdModifyFieldList_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdModifyFieldList_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdModifyFieldList.SetIndex(Me._cmdModifyFieldList_1, CType(1, Short))
		Me._cmdModifyFieldList_1.Location = New System.Drawing.Point(10, 79)
		Me._cmdModifyFieldList_1.Name = "_cmdModifyFieldList_1"
		Me._cmdModifyFieldList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdModifyFieldList_1.Size = New System.Drawing.Size(237, 25)
		Me._cmdModifyFieldList_1.TabIndex = 9
		Me._cmdModifyFieldList_1.Text = "&Remove fields from the data file"
		Me._cmdModifyFieldList_1.UseVisualStyleBackColor = False
		'
		'_fraDataFields_2
		'
		Me._fraDataFields_2.BackColor = System.Drawing.SystemColors.Control
		Me._fraDataFields_2.Controls.Add(Me._cmdModifyFieldList_2)
		Me._fraDataFields_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraDataFields_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDataFields.SetIndex(Me._fraDataFields_2, CType(2, Short))
		Me._fraDataFields_2.Location = New System.Drawing.Point(8, 319)
		Me._fraDataFields_2.Name = "_fraDataFields_2"
		Me._fraDataFields_2.Padding = New System.Windows.Forms.Padding(0)
		Me._fraDataFields_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraDataFields_2.Size = New System.Drawing.Size(609, 114)
		Me._fraDataFields_2.TabIndex = 10
		Me._fraDataFields_2.TabStop = False
		'
		'_cmdModifyFieldList_2
		'
		Me._cmdModifyFieldList_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdModifyFieldList_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdModifyFieldList_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdModifyFieldList_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdModifyFieldList.SetIndex(Me._cmdModifyFieldList_2, CType(2, Short))
		Me._cmdModifyFieldList_2.Location = New System.Drawing.Point(10, 62)
		Me._cmdModifyFieldList_2.Name = "_cmdModifyFieldList_2"
		Me._cmdModifyFieldList_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdModifyFieldList_2.Size = New System.Drawing.Size(238, 25)
		Me._cmdModifyFieldList_2.TabIndex = 12
		Me._cmdModifyFieldList_2.Text = "&Modify the lengths in the data file"
		Me._cmdModifyFieldList_2.UseVisualStyleBackColor = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(9, 29)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(385, 26)
		Me.Label7.TabIndex = 1
		Me.Label7.Text = "Select 'Continue with data entry' when you want to continue."
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(10, 7)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(384, 19)
		Me.Label8.TabIndex = 0
		Me.Label8.Text = "Make any necessary changes."
		'
		'lblRecordCount
		'
		Me.lblRecordCount.BackColor = System.Drawing.SystemColors.Control
		Me.lblRecordCount.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRecordCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRecordCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblRecordCount.Location = New System.Drawing.Point(11, 435)
		Me.lblRecordCount.Name = "lblRecordCount"
		Me.lblRecordCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRecordCount.Size = New System.Drawing.Size(365, 13)
		Me.lblRecordCount.TabIndex = 13
		Me.lblRecordCount.Text = "Number of records"
		'
		'frmCompareFieldDefinitions
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me._cmdAction_1
		Me.ClientSize = New System.Drawing.Size(623, 452)
		Me.Controls.Add(Me._cmdAction_2)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me._fraDataFields_0)
		Me.Controls.Add(Me._fraDataFields_1)
		Me.Controls.Add(Me._fraDataFields_2)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.lblRecordCount)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(4, 45)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCompareFieldDefinitions"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Data file structure"
		Me._fraDataFields_0.ResumeLayout(False)
		Me._fraDataFields_1.ResumeLayout(False)
		Me._fraDataFields_2.ResumeLayout(False)
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdModifyFieldList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.datGridList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraDataFields, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
