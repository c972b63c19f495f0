Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbxSelectiveMain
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
	Public WithEvents cmbAntibioticPanel As System.Windows.Forms.ComboBox
	Public WithEvents cmdSelectiveReporting As System.Windows.Forms.Button
	Public WithEvents chkAdditionalRules As System.Windows.Forms.CheckBox
	Public WithEvents cmbNumberOfResistances As System.Windows.Forms.ComboBox
	Public WithEvents chkPrintIfResistant As System.Windows.Forms.CheckBox
	Public WithEvents chkPrintIfFirstLinesResistant As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents fraSelectiveReporting As System.Windows.Forms.GroupBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents lblNoAntibiotics As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Friend WithEvents DataGridView1 As DoubleBufferedDataGridView
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cmbAntibioticPanel = New System.Windows.Forms.ComboBox
    Me.fraSelectiveReporting = New System.Windows.Forms.GroupBox
    Me.cmdSelectiveReporting = New System.Windows.Forms.Button
    Me.chkAdditionalRules = New System.Windows.Forms.CheckBox
    Me.cmbNumberOfResistances = New System.Windows.Forms.ComboBox
    Me.chkPrintIfResistant = New System.Windows.Forms.CheckBox
    Me.chkPrintIfFirstLinesResistant = New System.Windows.Forms.CheckBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Frame1 = New System.Windows.Forms.GroupBox
    Me.DataGridView1 = New CALNEVIO.DoubleBufferedDataGridView
    Me._cmdAction_1 = New System.Windows.Forms.Button
    Me._cmdAction_0 = New System.Windows.Forms.Button
    Me.lblNoAntibiotics = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
    Me.fraSelectiveReporting.SuspendLayout()
    Me.Frame1.SuspendLayout()
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'cmbAntibioticPanel
    '
    Me.cmbAntibioticPanel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cmbAntibioticPanel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cmbAntibioticPanel.BackColor = System.Drawing.SystemColors.Window
    Me.cmbAntibioticPanel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbAntibioticPanel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbAntibioticPanel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbAntibioticPanel.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbAntibioticPanel.Location = New System.Drawing.Point(154, 7)
    Me.cmbAntibioticPanel.Name = "cmbAntibioticPanel"
    Me.cmbAntibioticPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbAntibioticPanel.Size = New System.Drawing.Size(266, 22)
    Me.cmbAntibioticPanel.TabIndex = 1
    '
    'fraSelectiveReporting
    '
    Me.fraSelectiveReporting.BackColor = System.Drawing.SystemColors.Control
    Me.fraSelectiveReporting.Controls.Add(Me.cmdSelectiveReporting)
    Me.fraSelectiveReporting.Controls.Add(Me.chkAdditionalRules)
    Me.fraSelectiveReporting.Controls.Add(Me.cmbNumberOfResistances)
    Me.fraSelectiveReporting.Controls.Add(Me.chkPrintIfResistant)
    Me.fraSelectiveReporting.Controls.Add(Me.chkPrintIfFirstLinesResistant)
    Me.fraSelectiveReporting.Controls.Add(Me.Label1)
    Me.fraSelectiveReporting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraSelectiveReporting.ForeColor = System.Drawing.SystemColors.ControlText
    Me.fraSelectiveReporting.Location = New System.Drawing.Point(7, 246)
    Me.fraSelectiveReporting.Name = "fraSelectiveReporting"
    Me.fraSelectiveReporting.Padding = New System.Windows.Forms.Padding(0)
    Me.fraSelectiveReporting.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.fraSelectiveReporting.Size = New System.Drawing.Size(639, 132)
    Me.fraSelectiveReporting.TabIndex = 5
    Me.fraSelectiveReporting.TabStop = False
    Me.fraSelectiveReporting.Text = "Second-line antibiotics"
    '
    'cmdSelectiveReporting
    '
    Me.cmdSelectiveReporting.BackColor = System.Drawing.SystemColors.Control
    Me.cmdSelectiveReporting.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdSelectiveReporting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSelectiveReporting.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdSelectiveReporting.Location = New System.Drawing.Point(36, 99)
    Me.cmdSelectiveReporting.Name = "cmdSelectiveReporting"
    Me.cmdSelectiveReporting.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdSelectiveReporting.Size = New System.Drawing.Size(155, 25)
    Me.cmdSelectiveReporting.TabIndex = 13
    Me.cmdSelectiveReporting.Text = "&Additional rules"
    Me.cmdSelectiveReporting.UseVisualStyleBackColor = False
    '
    'chkAdditionalRules
    '
    Me.chkAdditionalRules.BackColor = System.Drawing.SystemColors.Control
    Me.chkAdditionalRules.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkAdditionalRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAdditionalRules.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkAdditionalRules.Location = New System.Drawing.Point(14, 101)
    Me.chkAdditionalRules.Name = "chkAdditionalRules"
    Me.chkAdditionalRules.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkAdditionalRules.Size = New System.Drawing.Size(19, 19)
    Me.chkAdditionalRules.TabIndex = 12
    Me.chkAdditionalRules.UseVisualStyleBackColor = False
    '
    'cmbNumberOfResistances
    '
    Me.cmbNumberOfResistances.BackColor = System.Drawing.SystemColors.Window
    Me.cmbNumberOfResistances.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbNumberOfResistances.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbNumberOfResistances.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbNumberOfResistances.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbNumberOfResistances.Location = New System.Drawing.Point(392, 71)
    Me.cmbNumberOfResistances.Name = "cmbNumberOfResistances"
    Me.cmbNumberOfResistances.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbNumberOfResistances.Size = New System.Drawing.Size(73, 22)
    Me.cmbNumberOfResistances.TabIndex = 8
    '
    'chkPrintIfResistant
    '
    Me.chkPrintIfResistant.BackColor = System.Drawing.SystemColors.Control
    Me.chkPrintIfResistant.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkPrintIfResistant.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkPrintIfResistant.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkPrintIfResistant.Location = New System.Drawing.Point(14, 20)
    Me.chkPrintIfResistant.Name = "chkPrintIfResistant"
    Me.chkPrintIfResistant.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkPrintIfResistant.Size = New System.Drawing.Size(595, 19)
    Me.chkPrintIfResistant.TabIndex = 6
    Me.chkPrintIfResistant.Text = "Print all second-line antibiotics with a result of Resistant or Intermediate."
    Me.chkPrintIfResistant.UseVisualStyleBackColor = False
    '
    'chkPrintIfFirstLinesResistant
    '
    Me.chkPrintIfFirstLinesResistant.BackColor = System.Drawing.SystemColors.Control
    Me.chkPrintIfFirstLinesResistant.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkPrintIfFirstLinesResistant.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkPrintIfFirstLinesResistant.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkPrintIfFirstLinesResistant.Location = New System.Drawing.Point(14, 43)
    Me.chkPrintIfFirstLinesResistant.Name = "chkPrintIfFirstLinesResistant"
    Me.chkPrintIfFirstLinesResistant.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkPrintIfFirstLinesResistant.Size = New System.Drawing.Size(619, 31)
    Me.chkPrintIfFirstLinesResistant.TabIndex = 7
    Me.chkPrintIfFirstLinesResistant.Text = "Print all second-line antibiotics if the isolate is resistant to multiple first-l" & _
    "ine antibiotics."
    Me.chkPrintIfFirstLinesResistant.UseVisualStyleBackColor = False
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(39, 73)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(325, 16)
    Me.Label1.TabIndex = 11
    Me.Label1.Text = "Resistant or intermediate to how many antibiotics?"
    '
    'Frame1
    '
    Me.Frame1.BackColor = System.Drawing.SystemColors.Control
    Me.Frame1.Controls.Add(Me.DataGridView1)
    Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Frame1.Location = New System.Drawing.Point(7, 28)
    Me.Frame1.Name = "Frame1"
    Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
    Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Frame1.Size = New System.Drawing.Size(639, 216)
    Me.Frame1.TabIndex = 2
    Me.Frame1.TabStop = False
    '
    'DataGridView1
    '
    Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DataGridView1.Location = New System.Drawing.Point(12, 15)
    Me.DataGridView1.Name = "DataGridView1"
    Me.DataGridView1.RowTemplate.Height = 24
    Me.DataGridView1.Size = New System.Drawing.Size(535, 182)
    Me.DataGridView1.TabIndex = 1
    '
    '_cmdAction_1
    '
    Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
    Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
    Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
    Me._cmdAction_1.Location = New System.Drawing.Point(528, 381)
    Me._cmdAction_1.Name = "_cmdAction_1"
    Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._cmdAction_1.Size = New System.Drawing.Size(116, 25)
    Me._cmdAction_1.TabIndex = 10
    Me._cmdAction_1.Text = "&Cancel"
    Me._cmdAction_1.UseVisualStyleBackColor = False
    '
    '_cmdAction_0
    '
    Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
    Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
    Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
    Me._cmdAction_0.Location = New System.Drawing.Point(402, 382)
    Me._cmdAction_0.Name = "_cmdAction_0"
    Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me._cmdAction_0.Size = New System.Drawing.Size(116, 25)
    Me._cmdAction_0.TabIndex = 9
    Me._cmdAction_0.Text = "&OK"
    Me._cmdAction_0.UseVisualStyleBackColor = False
    '
    'lblNoAntibiotics
    '
    Me.lblNoAntibiotics.BackColor = System.Drawing.SystemColors.Control
    Me.lblNoAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblNoAntibiotics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNoAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNoAntibiotics.Location = New System.Drawing.Point(12, 389)
    Me.lblNoAntibiotics.Name = "lblNoAntibiotics"
    Me.lblNoAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblNoAntibiotics.Size = New System.Drawing.Size(379, 23)
    Me.lblNoAntibiotics.TabIndex = 4
    Me.lblNoAntibiotics.Text = "No antibiotics have been defined for this panel"
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label2.Location = New System.Drawing.Point(11, 9)
    Me.Label2.Name = "Label2"
    Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label2.Size = New System.Drawing.Size(141, 21)
    Me.Label2.TabIndex = 0
    Me.Label2.Text = "Antibiotic panel"
    '
    'frmAbxSelectiveMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(653, 416)
    Me.Controls.Add(Me.cmbAntibioticPanel)
    Me.Controls.Add(Me.fraSelectiveReporting)
    Me.Controls.Add(Me.Frame1)
    Me.Controls.Add(Me._cmdAction_1)
    Me.Controls.Add(Me._cmdAction_0)
    Me.Controls.Add(Me.lblNoAntibiotics)
    Me.Controls.Add(Me.Label2)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Location = New System.Drawing.Point(4, 30)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAbxSelectiveMain"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Conditional antibiotic reporting"
    Me.fraSelectiveReporting.ResumeLayout(False)
    Me.Frame1.ResumeLayout(False)
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
#End Region 
End Class
End Namespace
