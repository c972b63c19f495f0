Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPrintRecords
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
    Public WithEvents cmdModifyClinicalReportFormat As System.Windows.Forms.Button
    Public WithEvents cmdSelectIsolates As System.Windows.Forms.Button
    Public WithEvents cmbDataField As System.Windows.Forms.ComboBox
	Public WithEvents _optIsolateSelection_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optIsolateSelection_1 As System.Windows.Forms.RadioButton
	Public WithEvents lblFieldValues As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdPrint_1 As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents _cmdPrint_0 As System.Windows.Forms.Button
    Public WithEvents chkSelectiveAntibioticReporting As System.Windows.Forms.CheckBox
	Public WithEvents _optPrintOptions_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optPrintOptions_1 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents cmdPrint As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents optIsolateSelection As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optPrintOptions As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdModifyClinicalReportFormat = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cmdSelectIsolates = New System.Windows.Forms.Button
        Me.cmbDataField = New System.Windows.Forms.ComboBox
        Me._optIsolateSelection_0 = New System.Windows.Forms.RadioButton
        Me._optIsolateSelection_1 = New System.Windows.Forms.RadioButton
        Me.lblFieldValues = New System.Windows.Forms.Label
        Me._cmdPrint_1 = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me._cmdPrint_0 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.chkSelectiveAntibioticReporting = New System.Windows.Forms.CheckBox
        Me._optPrintOptions_0 = New System.Windows.Forms.RadioButton
        Me._optPrintOptions_1 = New System.Windows.Forms.RadioButton
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog
        Me.cmdPrint = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.optIsolateSelection = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optPrintOptions = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.cmdPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optIsolateSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optPrintOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdModifyClinicalReportFormat
        '
        Me.cmdModifyClinicalReportFormat.BackColor = System.Drawing.SystemColors.Control
        Me.cmdModifyClinicalReportFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdModifyClinicalReportFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdModifyClinicalReportFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdModifyClinicalReportFormat.Location = New System.Drawing.Point(376, 79)
        Me.cmdModifyClinicalReportFormat.Name = "cmdModifyClinicalReportFormat"
        Me.cmdModifyClinicalReportFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdModifyClinicalReportFormat.Size = New System.Drawing.Size(200, 25)
        Me.cmdModifyClinicalReportFormat.TabIndex = 12
        Me.cmdModifyClinicalReportFormat.Text = "Modify clinical report"
        Me.cmdModifyClinicalReportFormat.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdSelectIsolates)
        Me.Frame2.Controls.Add(Me.cmbDataField)
        Me.Frame2.Controls.Add(Me._optIsolateSelection_0)
        Me.Frame2.Controls.Add(Me._optIsolateSelection_1)
        Me.Frame2.Controls.Add(Me.lblFieldValues)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(6, 93)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(361, 117)
        Me.Frame2.TabIndex = 6
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "&Isolates"
        '
        'cmdSelectIsolates
        '
        Me.cmdSelectIsolates.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectIsolates.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectIsolates.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectIsolates.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectIsolates.Location = New System.Drawing.Point(231, 62)
        Me.cmdSelectIsolates.Name = "cmdSelectIsolates"
        Me.cmdSelectIsolates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectIsolates.Size = New System.Drawing.Size(120, 25)
        Me.cmdSelectIsolates.TabIndex = 10
        Me.cmdSelectIsolates.Text = "&Select"
        Me.cmdSelectIsolates.UseVisualStyleBackColor = False
        '
        'cmbDataField
        '
        Me.cmbDataField.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbDataField.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDataField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataField.Location = New System.Drawing.Point(38, 65)
        Me.cmbDataField.Name = "cmbDataField"
        Me.cmbDataField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataField.Size = New System.Drawing.Size(185, 22)
        Me.cmbDataField.TabIndex = 9
        '
        '_optIsolateSelection_0
        '
        Me._optIsolateSelection_0.BackColor = System.Drawing.SystemColors.Control
        Me._optIsolateSelection_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optIsolateSelection_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optIsolateSelection_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optIsolateSelection.SetIndex(Me._optIsolateSelection_0, CType(0, Short))
        Me._optIsolateSelection_0.Location = New System.Drawing.Point(19, 20)
        Me._optIsolateSelection_0.Name = "_optIsolateSelection_0"
        Me._optIsolateSelection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optIsolateSelection_0.Size = New System.Drawing.Size(289, 17)
        Me._optIsolateSelection_0.TabIndex = 8
        Me._optIsolateSelection_0.TabStop = True
        Me._optIsolateSelection_0.Text = "C&urrent isolate only"
        Me._optIsolateSelection_0.UseVisualStyleBackColor = False
        '
        '_optIsolateSelection_1
        '
        Me._optIsolateSelection_1.BackColor = System.Drawing.SystemColors.Control
        Me._optIsolateSelection_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optIsolateSelection_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optIsolateSelection_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optIsolateSelection.SetIndex(Me._optIsolateSelection_1, CType(1, Short))
        Me._optIsolateSelection_1.Location = New System.Drawing.Point(19, 43)
        Me._optIsolateSelection_1.Name = "_optIsolateSelection_1"
        Me._optIsolateSelection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optIsolateSelection_1.Size = New System.Drawing.Size(289, 17)
        Me._optIsolateSelection_1.TabIndex = 7
        Me._optIsolateSelection_1.TabStop = True
        Me._optIsolateSelection_1.Text = "Select isolates"
        Me._optIsolateSelection_1.UseVisualStyleBackColor = False
        '
        'lblFieldValues
        '
        Me.lblFieldValues.BackColor = System.Drawing.SystemColors.Control
        Me.lblFieldValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFieldValues.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldValues.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFieldValues.Location = New System.Drawing.Point(39, 92)
        Me.lblFieldValues.Name = "lblFieldValues"
        Me.lblFieldValues.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFieldValues.Size = New System.Drawing.Size(311, 17)
        Me.lblFieldValues.TabIndex = 11
        Me.lblFieldValues.Text = "lblFieldValues"
        '
        '_cmdPrint_1
        '
        Me._cmdPrint_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrint_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrint_1.Enabled = False
        Me._cmdPrint_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrint_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.SetIndex(Me._cmdPrint_1, CType(1, Short))
        Me._cmdPrint_1.Location = New System.Drawing.Point(377, 48)
        Me._cmdPrint_1.Name = "_cmdPrint_1"
        Me._cmdPrint_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrint_1.Size = New System.Drawing.Size(200, 25)
        Me._cmdPrint_1.TabIndex = 4
        Me._cmdPrint_1.Text = "Printer set&up"
        Me._cmdPrint_1.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(376, 112)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(200, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        '_cmdPrint_0
        '
        Me._cmdPrint_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrint_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrint_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrint_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.SetIndex(Me._cmdPrint_0, CType(0, Short))
        Me._cmdPrint_0.Location = New System.Drawing.Point(378, 16)
        Me._cmdPrint_0.Name = "_cmdPrint_0"
        Me._cmdPrint_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrint_0.Size = New System.Drawing.Size(200, 25)
        Me._cmdPrint_0.TabIndex = 2
        Me._cmdPrint_0.Text = "&Print"
        Me._cmdPrint_0.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkSelectiveAntibioticReporting)
        Me.Frame1.Controls.Add(Me._optPrintOptions_0)
        Me.Frame1.Controls.Add(Me._optPrintOptions_1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(7, 7)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(361, 82)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Select the print format"
        '
        'chkSelectiveAntibioticReporting
        '
        Me.chkSelectiveAntibioticReporting.BackColor = System.Drawing.SystemColors.Control
        Me.chkSelectiveAntibioticReporting.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSelectiveAntibioticReporting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectiveAntibioticReporting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSelectiveAntibioticReporting.Location = New System.Drawing.Point(37, 34)
        Me.chkSelectiveAntibioticReporting.Name = "chkSelectiveAntibioticReporting"
        Me.chkSelectiveAntibioticReporting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSelectiveAntibioticReporting.Size = New System.Drawing.Size(321, 21)
        Me.chkSelectiveAntibioticReporting.TabIndex = 13
        Me.chkSelectiveAntibioticReporting.Text = "Conditional antibiotic reporting"
        Me.chkSelectiveAntibioticReporting.UseVisualStyleBackColor = False
        '
        '_optPrintOptions_0
        '
        Me._optPrintOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._optPrintOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPrintOptions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPrintOptions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintOptions.SetIndex(Me._optPrintOptions_0, CType(0, Short))
        Me._optPrintOptions_0.Location = New System.Drawing.Point(19, 18)
        Me._optPrintOptions_0.Name = "_optPrintOptions_0"
        Me._optPrintOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPrintOptions_0.Size = New System.Drawing.Size(289, 17)
        Me._optPrintOptions_0.TabIndex = 5
        Me._optPrintOptions_0.TabStop = True
        Me._optPrintOptions_0.Text = "Clinical report"
        Me._optPrintOptions_0.UseVisualStyleBackColor = False
        '
        '_optPrintOptions_1
        '
        Me._optPrintOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._optPrintOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPrintOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPrintOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPrintOptions.SetIndex(Me._optPrintOptions_1, CType(1, Short))
        Me._optPrintOptions_1.Location = New System.Drawing.Point(18, 58)
        Me._optPrintOptions_1.Name = "_optPrintOptions_1"
        Me._optPrintOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPrintOptions_1.Size = New System.Drawing.Size(289, 17)
        Me._optPrintOptions_1.TabIndex = 1
        Me._optPrintOptions_1.TabStop = True
        Me._optPrintOptions_1.Text = "Isolate &listing"
        Me._optPrintOptions_1.UseVisualStyleBackColor = False
        '
        'frmPrintRecords
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(586, 222)
        Me.Controls.Add(Me.cmdModifyClinicalReportFormat)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me._cmdPrint_1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me._cmdPrint_0)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(272, 153)
        Me.Name = "frmPrintRecords"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print results"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.cmdPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optIsolateSelection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optPrintOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
