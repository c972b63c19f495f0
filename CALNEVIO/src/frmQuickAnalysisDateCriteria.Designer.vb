Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuickAnalysisDateCriteria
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
	Public WithEvents _optDateField_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optDateField_1 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtDaysPriorToToday As System.Windows.Forms.TextBox
	Public WithEvents _optDateCriteria_2 As System.Windows.Forms.RadioButton
	Public WithEvents txtStartDateCriterion As System.Windows.Forms.TextBox
	Public WithEvents txtEndDateCriterion As System.Windows.Forms.TextBox
	Public WithEvents _optDateCriteria_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optDateCriteria_0 As System.Windows.Forms.RadioButton
	Public WithEvents lblStartDate As System.Windows.Forms.Label
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents fraDateCriteria As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents optDateCriteria As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optDateField As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._optDateField_0 = New System.Windows.Forms.RadioButton
        Me._optDateField_1 = New System.Windows.Forms.RadioButton
        Me.fraDateCriteria = New System.Windows.Forms.GroupBox
        Me.txtDaysPriorToToday = New System.Windows.Forms.TextBox
        Me._optDateCriteria_2 = New System.Windows.Forms.RadioButton
        Me.txtStartDateCriterion = New System.Windows.Forms.TextBox
        Me.txtEndDateCriterion = New System.Windows.Forms.TextBox
        Me._optDateCriteria_1 = New System.Windows.Forms.RadioButton
        Me._optDateCriteria_0 = New System.Windows.Forms.RadioButton
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.optDateCriteria = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optDateField = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Frame1.SuspendLayout()
        Me.fraDateCriteria.SuspendLayout()
        CType(Me.optDateCriteria, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optDateField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me._optDateField_0)
        Me.Frame1.Controls.Add(Me._optDateField_1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(7, 245)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(336, 72)
        Me.Frame1.TabIndex = 14
        Me.Frame1.TabStop = False
        '
        '_optDateField_0
        '
        Me._optDateField_0.BackColor = System.Drawing.SystemColors.Control
        Me._optDateField_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDateField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDateField_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDateField.SetIndex(Me._optDateField_0, CType(0, Short))
        Me._optDateField_0.Location = New System.Drawing.Point(17, 17)
        Me._optDateField_0.Name = "_optDateField_0"
        Me._optDateField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDateField_0.Size = New System.Drawing.Size(201, 21)
        Me._optDateField_0.TabIndex = 15
        Me._optDateField_0.TabStop = True
        Me._optDateField_0.Text = "Specimen date"
        Me._optDateField_0.UseVisualStyleBackColor = False
        '
        '_optDateField_1
        '
        Me._optDateField_1.BackColor = System.Drawing.SystemColors.Control
        Me._optDateField_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDateField_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDateField_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDateField.SetIndex(Me._optDateField_1, CType(1, Short))
        Me._optDateField_1.Location = New System.Drawing.Point(17, 41)
        Me._optDateField_1.Name = "_optDateField_1"
        Me._optDateField_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDateField_1.Size = New System.Drawing.Size(201, 21)
        Me._optDateField_1.TabIndex = 16
        Me._optDateField_1.TabStop = True
        Me._optDateField_1.Text = "Date of data entry"
        Me._optDateField_1.UseVisualStyleBackColor = False
        '
        'fraDateCriteria
        '
        Me.fraDateCriteria.BackColor = System.Drawing.SystemColors.Control
        Me.fraDateCriteria.Controls.Add(Me.txtDaysPriorToToday)
        Me.fraDateCriteria.Controls.Add(Me._optDateCriteria_2)
        Me.fraDateCriteria.Controls.Add(Me.txtStartDateCriterion)
        Me.fraDateCriteria.Controls.Add(Me.txtEndDateCriterion)
        Me.fraDateCriteria.Controls.Add(Me._optDateCriteria_1)
        Me.fraDateCriteria.Controls.Add(Me._optDateCriteria_0)
        Me.fraDateCriteria.Controls.Add(Me.lblStartDate)
        Me.fraDateCriteria.Controls.Add(Me.lblEndDate)
        Me.fraDateCriteria.Controls.Add(Me.Label5)
        Me.fraDateCriteria.Controls.Add(Me.Label4)
        Me.fraDateCriteria.Controls.Add(Me.Label1)
        Me.fraDateCriteria.Controls.Add(Me.Label3)
        Me.fraDateCriteria.Controls.Add(Me.Label2)
        Me.fraDateCriteria.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDateCriteria.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDateCriteria.Location = New System.Drawing.Point(8, 4)
        Me.fraDateCriteria.Name = "fraDateCriteria"
        Me.fraDateCriteria.Padding = New System.Windows.Forms.Padding(0)
        Me.fraDateCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDateCriteria.Size = New System.Drawing.Size(336, 236)
        Me.fraDateCriteria.TabIndex = 0
        Me.fraDateCriteria.TabStop = False
        '
        'txtDaysPriorToToday
        '
        Me.txtDaysPriorToToday.AcceptsReturn = True
        Me.txtDaysPriorToToday.BackColor = System.Drawing.SystemColors.Window
        Me.txtDaysPriorToToday.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDaysPriorToToday.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDaysPriorToToday.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDaysPriorToToday.Location = New System.Drawing.Point(265, 155)
        Me.txtDaysPriorToToday.MaxLength = 0
        Me.txtDaysPriorToToday.Name = "txtDaysPriorToToday"
        Me.txtDaysPriorToToday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDaysPriorToToday.Size = New System.Drawing.Size(49, 23)
        Me.txtDaysPriorToToday.TabIndex = 9
        Me.txtDaysPriorToToday.Text = "txtDaysPriorToToday"
        '
        '_optDateCriteria_2
        '
        Me._optDateCriteria_2.BackColor = System.Drawing.SystemColors.Control
        Me._optDateCriteria_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDateCriteria_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDateCriteria_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDateCriteria.SetIndex(Me._optDateCriteria_2, CType(2, Short))
        Me._optDateCriteria_2.Location = New System.Drawing.Point(16, 135)
        Me._optDateCriteria_2.Name = "_optDateCriteria_2"
        Me._optDateCriteria_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDateCriteria_2.Size = New System.Drawing.Size(201, 21)
        Me._optDateCriteria_2.TabIndex = 7
        Me._optDateCriteria_2.TabStop = True
        Me._optDateCriteria_2.Text = "Recent dates"
        Me._optDateCriteria_2.UseVisualStyleBackColor = False
        '
        'txtStartDateCriterion
        '
        Me.txtStartDateCriterion.AcceptsReturn = True
        Me.txtStartDateCriterion.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartDateCriterion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartDateCriterion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartDateCriterion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartDateCriterion.Location = New System.Drawing.Point(195, 68)
        Me.txtStartDateCriterion.MaxLength = 0
        Me.txtStartDateCriterion.Name = "txtStartDateCriterion"
        Me.txtStartDateCriterion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStartDateCriterion.Size = New System.Drawing.Size(119, 23)
        Me.txtStartDateCriterion.TabIndex = 4
        Me.txtStartDateCriterion.Text = "txtStartDateCriterion"
        '
        'txtEndDateCriterion
        '
        Me.txtEndDateCriterion.AcceptsReturn = True
        Me.txtEndDateCriterion.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndDateCriterion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndDateCriterion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndDateCriterion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndDateCriterion.Location = New System.Drawing.Point(195, 91)
        Me.txtEndDateCriterion.MaxLength = 0
        Me.txtEndDateCriterion.Name = "txtEndDateCriterion"
        Me.txtEndDateCriterion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEndDateCriterion.Size = New System.Drawing.Size(119, 23)
        Me.txtEndDateCriterion.TabIndex = 6
        Me.txtEndDateCriterion.Text = "txtEndDateCriterion"
        '
        '_optDateCriteria_1
        '
        Me._optDateCriteria_1.BackColor = System.Drawing.SystemColors.Control
        Me._optDateCriteria_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDateCriteria_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDateCriteria_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDateCriteria.SetIndex(Me._optDateCriteria_1, CType(1, Short))
        Me._optDateCriteria_1.Location = New System.Drawing.Point(16, 50)
        Me._optDateCriteria_1.Name = "_optDateCriteria_1"
        Me._optDateCriteria_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDateCriteria_1.Size = New System.Drawing.Size(201, 21)
        Me._optDateCriteria_1.TabIndex = 2
        Me._optDateCriteria_1.TabStop = True
        Me._optDateCriteria_1.Text = "Date range"
        Me._optDateCriteria_1.UseVisualStyleBackColor = False
        '
        '_optDateCriteria_0
        '
        Me._optDateCriteria_0.BackColor = System.Drawing.SystemColors.Control
        Me._optDateCriteria_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDateCriteria_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDateCriteria_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDateCriteria.SetIndex(Me._optDateCriteria_0, CType(0, Short))
        Me._optDateCriteria_0.Location = New System.Drawing.Point(16, 18)
        Me._optDateCriteria_0.Name = "_optDateCriteria_0"
        Me._optDateCriteria_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDateCriteria_0.Size = New System.Drawing.Size(201, 21)
        Me._optDateCriteria_0.TabIndex = 1
        Me._optDateCriteria_0.TabStop = True
        Me._optDateCriteria_0.Text = "All results"
        Me._optDateCriteria_0.UseVisualStyleBackColor = False
        '
        'lblStartDate
        '
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDate.Location = New System.Drawing.Point(195, 182)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartDate.Size = New System.Drawing.Size(119, 17)
        Me.lblStartDate.TabIndex = 11
        Me.lblStartDate.Text = "blStartDate"
        '
        'lblEndDate
        '
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDate.Location = New System.Drawing.Point(195, 202)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndDate.Size = New System.Drawing.Size(119, 17)
        Me.lblEndDate.TabIndex = 13
        Me.lblEndDate.Text = "lblEndDate"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(42, 158)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(193, 22)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Number of days before today"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(42, 179)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(113, 17)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Start date"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(42, 200)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(113, 17)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "End date"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(42, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(113, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "End date"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(42, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Start date"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(355, 47)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(122, 25)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(355, 13)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(121, 25)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmQuickAnalysisDateCriteria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(487, 329)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.fraDateCriteria)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(41, 20)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQuickAnalysisDateCriteria"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Isolates"
        Me.Frame1.ResumeLayout(False)
        Me.fraDateCriteria.ResumeLayout(False)
        CType(Me.optDateCriteria, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optDateField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
