Namespace BacLink
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmConfigNewDataFile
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
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents cmdOptions As System.Windows.Forms.Button
	Public WithEvents cboDataConfidentiality As System.Windows.Forms.ComboBox
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents _txtDataFileInformation_2 As System.Windows.Forms.TextBox
	Public WithEvents OutputFileNameTemplateTextBox As System.Windows.Forms.TextBox
	Public WithEvents cmbOutputFileFormat As System.Windows.Forms.ComboBox
	Public WithEvents OutputFileTableNameTextBox As System.Windows.Forms.TextBox
	Public WithEvents _lblFilenamePrompt_2 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_1 As System.Windows.Forms.Label
	Public WithEvents _lblFilenamePrompt_0 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents _Label4_1 As System.Windows.Forms.Label
	Public WithEvents fraFrame As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me.fraFrame = New System.Windows.Forms.GroupBox()
		Me.cmdOptions = New System.Windows.Forms.Button()
		Me.cboDataConfidentiality = New System.Windows.Forms.ComboBox()
		Me.cmdBrowse = New System.Windows.Forms.Button()
		Me._txtDataFileInformation_2 = New System.Windows.Forms.TextBox()
		Me.OutputFileNameTemplateTextBox = New System.Windows.Forms.TextBox()
		Me.cmbOutputFileFormat = New System.Windows.Forms.ComboBox()
		Me.OutputFileTableNameTextBox = New System.Windows.Forms.TextBox()
		Me._lblFilenamePrompt_2 = New System.Windows.Forms.Label()
		Me._lblFilenamePrompt_1 = New System.Windows.Forms.Label()
		Me._lblFilenamePrompt_0 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me._Label4_1 = New System.Windows.Forms.Label()
		Me.fraFrame.SuspendLayout()
		Me.SuspendLayout()
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdAction_0.Location = New System.Drawing.Point(383, 197)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(152, 32)
		Me._cmdAction_0.TabIndex = 14
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = True
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdAction_1.Location = New System.Drawing.Point(542, 197)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(152, 32)
		Me._cmdAction_1.TabIndex = 13
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = True
		'
		'fraFrame
		'
		Me.fraFrame.BackColor = System.Drawing.SystemColors.Control
		Me.fraFrame.Controls.Add(Me.cmdOptions)
		Me.fraFrame.Controls.Add(Me.cboDataConfidentiality)
		Me.fraFrame.Controls.Add(Me.cmdBrowse)
		Me.fraFrame.Controls.Add(Me._txtDataFileInformation_2)
		Me.fraFrame.Controls.Add(Me.OutputFileNameTemplateTextBox)
		Me.fraFrame.Controls.Add(Me.cmbOutputFileFormat)
		Me.fraFrame.Controls.Add(Me.OutputFileTableNameTextBox)
		Me.fraFrame.Controls.Add(Me._lblFilenamePrompt_2)
		Me.fraFrame.Controls.Add(Me._lblFilenamePrompt_1)
		Me.fraFrame.Controls.Add(Me._lblFilenamePrompt_0)
		Me.fraFrame.Controls.Add(Me.Label2)
		Me.fraFrame.Controls.Add(Me._Label4_1)
		Me.fraFrame.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraFrame.Location = New System.Drawing.Point(10, 10)
		Me.fraFrame.Name = "fraFrame"
		Me.fraFrame.Padding = New System.Windows.Forms.Padding(0)
		Me.fraFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraFrame.Size = New System.Drawing.Size(682, 180)
		Me.fraFrame.TabIndex = 0
		Me.fraFrame.TabStop = False
		'
		'cmdOptions
		'
		Me.cmdOptions.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOptions.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOptions.Enabled = False
		Me.cmdOptions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOptions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOptions.Location = New System.Drawing.Point(507, 138)
		Me.cmdOptions.Name = "cmdOptions"
		Me.cmdOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOptions.Size = New System.Drawing.Size(162, 32)
		Me.cmdOptions.TabIndex = 11
		Me.cmdOptions.Text = "&Options"
		Me.cmdOptions.UseVisualStyleBackColor = True
		'
		'cboDataConfidentiality
		'
		Me.cboDataConfidentiality.BackColor = System.Drawing.SystemColors.InactiveBorder
		Me.cboDataConfidentiality.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDataConfidentiality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDataConfidentiality.Enabled = False
		Me.cboDataConfidentiality.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboDataConfidentiality.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDataConfidentiality.Location = New System.Drawing.Point(170, 139)
		Me.cboDataConfidentiality.Name = "cboDataConfidentiality"
		Me.cboDataConfidentiality.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDataConfidentiality.Size = New System.Drawing.Size(320, 22)
		Me.cboDataConfidentiality.TabIndex = 10
		'
		'cmdBrowse
		'
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(507, 19)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(162, 32)
		Me.cmdBrowse.TabIndex = 3
		Me.cmdBrowse.Text = "&Browse"
		Me.cmdBrowse.UseVisualStyleBackColor = True
		'
		'_txtDataFileInformation_2
		'
		Me._txtDataFileInformation_2.AcceptsReturn = True
		Me._txtDataFileInformation_2.BackColor = System.Drawing.Color.White
		Me._txtDataFileInformation_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtDataFileInformation_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDataFileInformation_2.ForeColor = System.Drawing.Color.Black
		Me._txtDataFileInformation_2.Location = New System.Drawing.Point(170, 20)
		Me._txtDataFileInformation_2.MaxLength = 0
		Me._txtDataFileInformation_2.Name = "_txtDataFileInformation_2"
		Me._txtDataFileInformation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDataFileInformation_2.Size = New System.Drawing.Size(320, 20)
		Me._txtDataFileInformation_2.TabIndex = 2
		Me._txtDataFileInformation_2.Text = "txtDataFileInformation"
		'
		'OutputFileNameTemplateTextBox
		'
		Me.OutputFileNameTemplateTextBox.AcceptsReturn = True
		Me.OutputFileNameTemplateTextBox.BackColor = System.Drawing.Color.White
		Me.OutputFileNameTemplateTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.OutputFileNameTemplateTextBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutputFileNameTemplateTextBox.ForeColor = System.Drawing.Color.Black
		Me.OutputFileNameTemplateTextBox.Location = New System.Drawing.Point(170, 49)
		Me.OutputFileNameTemplateTextBox.MaxLength = 0
		Me.OutputFileNameTemplateTextBox.Name = "_txtDataFileInformation_0"
		Me.OutputFileNameTemplateTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutputFileNameTemplateTextBox.Size = New System.Drawing.Size(320, 20)
		Me.OutputFileNameTemplateTextBox.TabIndex = 5
		Me.OutputFileNameTemplateTextBox.Text = "txtDataFileInformation"
		'
		'cmbOutputFileFormat
		'
		Me.cmbOutputFileFormat.BackColor = System.Drawing.SystemColors.Window
		Me.cmbOutputFileFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbOutputFileFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbOutputFileFormat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbOutputFileFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbOutputFileFormat.Location = New System.Drawing.Point(170, 107)
		Me.cmbOutputFileFormat.Name = "cmbOutputFileFormat"
		Me.cmbOutputFileFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbOutputFileFormat.Size = New System.Drawing.Size(320, 22)
		Me.cmbOutputFileFormat.TabIndex = 9
		'
		'OutputFileTableNameTextBox
		'
		Me.OutputFileTableNameTextBox.AcceptsReturn = True
		Me.OutputFileTableNameTextBox.BackColor = System.Drawing.SystemColors.Window
		Me.OutputFileTableNameTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.OutputFileTableNameTextBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutputFileTableNameTextBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.OutputFileTableNameTextBox.Location = New System.Drawing.Point(170, 78)
		Me.OutputFileTableNameTextBox.MaxLength = 0
		Me.OutputFileTableNameTextBox.Name = "_txtDataFileInformation_1"
		Me.OutputFileTableNameTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutputFileTableNameTextBox.Size = New System.Drawing.Size(320, 20)
		Me.OutputFileTableNameTextBox.TabIndex = 7
		Me.OutputFileTableNameTextBox.Text = "txtDataFileInformation"
		'
		'_lblFilenamePrompt_2
		'
		Me._lblFilenamePrompt_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_2.Enabled = False
		Me._lblFilenamePrompt_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblFilenamePrompt_2.Location = New System.Drawing.Point(20, 139)
		Me._lblFilenamePrompt_2.Name = "_lblFilenamePrompt_2"
		Me._lblFilenamePrompt_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_2.Size = New System.Drawing.Size(140, 25)
		Me._lblFilenamePrompt_2.TabIndex = 12
		Me._lblFilenamePrompt_2.Text = "Data confidentiality"
		'
		'_lblFilenamePrompt_1
		'
		Me._lblFilenamePrompt_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblFilenamePrompt_1.Location = New System.Drawing.Point(20, 20)
		Me._lblFilenamePrompt_1.Name = "_lblFilenamePrompt_1"
		Me._lblFilenamePrompt_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_1.Size = New System.Drawing.Size(140, 20)
		Me._lblFilenamePrompt_1.TabIndex = 1
		Me._lblFilenamePrompt_1.Text = "File location"
		'
		'_lblFilenamePrompt_0
		'
		Me._lblFilenamePrompt_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblFilenamePrompt_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblFilenamePrompt_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblFilenamePrompt_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblFilenamePrompt_0.Location = New System.Drawing.Point(20, 50)
		Me._lblFilenamePrompt_0.Name = "_lblFilenamePrompt_0"
		Me._lblFilenamePrompt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblFilenamePrompt_0.Size = New System.Drawing.Size(140, 20)
		Me._lblFilenamePrompt_0.TabIndex = 4
		Me._lblFilenamePrompt_0.Text = "File name"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(20, 110)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(140, 20)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "File format"
		'
		'_Label4_1
		'
		Me._Label4_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label4_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label4_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label4_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label4_1.Location = New System.Drawing.Point(20, 80)
		Me._Label4_1.Name = "_Label4_1"
		Me._Label4_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label4_1.Size = New System.Drawing.Size(150, 20)
		Me._Label4_1.TabIndex = 6
		Me._Label4_1.Text = "Table name"
		'
		'frmConfigNewDataFile
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(699, 232)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me.fraFrame)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(5, 29)
		Me.Name = "frmConfigNewDataFile"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "New data file"
		Me.fraFrame.ResumeLayout(False)
		Me.fraFrame.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Column1 As System.Windows.Forms.ColumnHeader
#End Region
End Class
End Namespace
