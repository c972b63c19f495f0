Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataEntryReportFooter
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
	Public WithEvents chkIncludeReportFooter As System.Windows.Forms.CheckBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents _txtReportFooter_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtReportFooter_1 As System.Windows.Forms.TextBox
	Public WithEvents _cmbAlignment_1 As System.Windows.Forms.ComboBox
	Public WithEvents _cmdSelectFont_1 As System.Windows.Forms.Button
	Public WithEvents _cmbAlignment_0 As System.Windows.Forms.ComboBox
	Public WithEvents _cmdSelectFont_0 As System.Windows.Forms.Button
	Public WithEvents _Frame2_2 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents Frame2 As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	Public WithEvents cmbAlignment As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdSelectFont As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents txtReportFooter As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkIncludeReportFooter = New System.Windows.Forms.CheckBox()
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
		Me._Frame2_2 = New System.Windows.Forms.GroupBox()
		Me._txtReportFooter_0 = New System.Windows.Forms.TextBox()
		Me._txtReportFooter_1 = New System.Windows.Forms.TextBox()
		Me._cmbAlignment_1 = New System.Windows.Forms.ComboBox()
		Me._cmdSelectFont_1 = New System.Windows.Forms.Button()
		Me._cmbAlignment_0 = New System.Windows.Forms.ComboBox()
		Me._cmdSelectFont_0 = New System.Windows.Forms.Button()
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me.Frame2 = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me.cmbAlignment = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.cmdSelectFont = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.txtReportFooter = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
		Me._Frame2_2.SuspendLayout()
		CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmbAlignment, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtReportFooter, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.chkIncludeReportFooter.BackColor = System.Drawing.SystemColors.Control
		Me.chkIncludeReportFooter.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkIncludeReportFooter.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIncludeReportFooter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIncludeReportFooter.Location = New System.Drawing.Point(8, 2)
		Me.chkIncludeReportFooter.Name = "chkIncludeReportFooter"
		Me.chkIncludeReportFooter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkIncludeReportFooter.Size = New System.Drawing.Size(305, 21)
		Me.chkIncludeReportFooter.TabIndex = 0
		Me.chkIncludeReportFooter.Text = "Include footer"
		Me.chkIncludeReportFooter.UseVisualStyleBackColor = False
		Me._Frame2_2.BackColor = System.Drawing.SystemColors.Control
		Me._Frame2_2.Controls.Add(Me._txtReportFooter_0)
		Me._Frame2_2.Controls.Add(Me._txtReportFooter_1)
		Me._Frame2_2.Controls.Add(Me._cmbAlignment_1)
		Me._Frame2_2.Controls.Add(Me._cmdSelectFont_1)
		Me._Frame2_2.Controls.Add(Me._cmbAlignment_0)
		Me._Frame2_2.Controls.Add(Me._cmdSelectFont_0)
		Me._Frame2_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Frame2_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.SetIndex(Me._Frame2_2, CType(2, Short))
		Me._Frame2_2.Location = New System.Drawing.Point(2, 26)
		Me._Frame2_2.Name = "_Frame2_2"
		Me._Frame2_2.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame2_2.Size = New System.Drawing.Size(587, 79)
		Me._Frame2_2.TabIndex = 1
		Me._Frame2_2.TabStop = False
		Me._Frame2_2.Text = "Report footer"
		Me._txtReportFooter_0.AcceptsReturn = True
		Me._txtReportFooter_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtReportFooter_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtReportFooter_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtReportFooter_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtReportFooter.SetIndex(Me._txtReportFooter_0, CType(0, Short))
		Me._txtReportFooter_0.Location = New System.Drawing.Point(5, 17)
		Me._txtReportFooter_0.MaxLength = 0
		Me._txtReportFooter_0.Name = "_txtReportFooter_0"
		Me._txtReportFooter_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtReportFooter_0.Size = New System.Drawing.Size(370, 20)
		Me._txtReportFooter_0.TabIndex = 2
		Me._txtReportFooter_0.Text = "txtReportFooter"
		Me._txtReportFooter_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me._txtReportFooter_1.AcceptsReturn = True
		Me._txtReportFooter_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtReportFooter_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtReportFooter_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtReportFooter_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtReportFooter.SetIndex(Me._txtReportFooter_1, CType(1, Short))
		Me._txtReportFooter_1.Location = New System.Drawing.Point(5, 41)
		Me._txtReportFooter_1.MaxLength = 0
		Me._txtReportFooter_1.Name = "_txtReportFooter_1"
		Me._txtReportFooter_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtReportFooter_1.Size = New System.Drawing.Size(370, 20)
		Me._txtReportFooter_1.TabIndex = 3
		Me._txtReportFooter_1.Text = "txtReportFooter"
		Me._txtReportFooter_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me._cmbAlignment_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me._cmbAlignment_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me._cmbAlignment_1.BackColor = System.Drawing.SystemColors.Window
		Me._cmbAlignment_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmbAlignment_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._cmbAlignment_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmbAlignment_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbAlignment.SetIndex(Me._cmbAlignment_1, CType(1, Short))
		Me._cmbAlignment_1.Location = New System.Drawing.Point(485, 43)
		Me._cmbAlignment_1.Name = "_cmbAlignment_1"
		Me._cmbAlignment_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmbAlignment_1.Size = New System.Drawing.Size(97, 22)
		Me._cmbAlignment_1.TabIndex = 7
		Me._cmdSelectFont_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdSelectFont_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdSelectFont_1.Enabled = False
		Me._cmdSelectFont_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdSelectFont_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_1, CType(1, Short))
		Me._cmdSelectFont_1.Location = New System.Drawing.Point(378, 42)
		Me._cmdSelectFont_1.Name = "_cmdSelectFont_1"
		Me._cmdSelectFont_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdSelectFont_1.Size = New System.Drawing.Size(103, 25)
		Me._cmdSelectFont_1.TabIndex = 5
		Me._cmdSelectFont_1.Text = "Font"
		Me._cmdSelectFont_1.UseVisualStyleBackColor = False
		Me._cmbAlignment_0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me._cmbAlignment_0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me._cmbAlignment_0.BackColor = System.Drawing.SystemColors.Window
		Me._cmbAlignment_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmbAlignment_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me._cmbAlignment_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmbAlignment_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbAlignment.SetIndex(Me._cmbAlignment_0, CType(0, Short))
		Me._cmbAlignment_0.Location = New System.Drawing.Point(486, 19)
		Me._cmbAlignment_0.Name = "_cmbAlignment_0"
		Me._cmbAlignment_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmbAlignment_0.Size = New System.Drawing.Size(96, 22)
		Me._cmbAlignment_0.TabIndex = 6
		Me._cmdSelectFont_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdSelectFont_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdSelectFont_0.Enabled = False
		Me._cmdSelectFont_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdSelectFont_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelectFont.SetIndex(Me._cmdSelectFont_0, CType(0, Short))
		Me._cmdSelectFont_0.Location = New System.Drawing.Point(378, 18)
		Me._cmdSelectFont_0.Name = "_cmdSelectFont_0"
		Me._cmdSelectFont_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdSelectFont_0.Size = New System.Drawing.Size(103, 25)
		Me._cmdSelectFont_0.TabIndex = 4
		Me._cmdSelectFont_0.Text = "Font"
		Me._cmdSelectFont_0.UseVisualStyleBackColor = False
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(299, 111)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(142, 25)
		Me._cmdAction_0.TabIndex = 8
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(445, 111)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(142, 25)
		Me._cmdAction_1.TabIndex = 9
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(592, 149)
		Me.Controls.Add(Me.chkIncludeReportFooter)
		Me.Controls.Add(Me._Frame2_2)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDataEntryReportFooter"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Report footer"
		Me._Frame2_2.ResumeLayout(False)
		Me._Frame2_2.PerformLayout()
		CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmbAlignment, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdSelectFont, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtReportFooter, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
