Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpertRuleDefine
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdExpertRuleAlerts As System.Windows.Forms.Button
	Public WithEvents lstAlerts As System.Windows.Forms.ListBox
	Public WithEvents cmdExpertRuleMessages As System.Windows.Forms.Button
	Public WithEvents lstMessages As System.Windows.Forms.ListBox
	Public WithEvents _fraItem_0 As System.Windows.Forms.GroupBox
	Public WithEvents cmbExpertRulePriority As System.Windows.Forms.ComboBox
	Public WithEvents txtDescription As System.Windows.Forms.TextBox
	Public WithEvents chkActiveRule As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents cmdIsolatesSelective As System.Windows.Forms.Button
	Public WithEvents lstIsolatesCriteria As System.Windows.Forms.ListBox
	Public WithEvents cmdAnalysisOrganisms As System.Windows.Forms.Button
	Public WithEvents lstAnalysisOrganisms As System.Windows.Forms.ListBox
	Public WithEvents _fraItem_1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me._fraItem_0 = New System.Windows.Forms.GroupBox()
        Me.cmdExpertRuleAlerts = New System.Windows.Forms.Button()
        Me.lstAlerts = New System.Windows.Forms.ListBox()
        Me.cmdExpertRuleMessages = New System.Windows.Forms.Button()
        Me.lstMessages = New System.Windows.Forms.ListBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.cmbExpertRulePriority = New System.Windows.Forms.ComboBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.chkActiveRule = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._fraItem_1 = New System.Windows.Forms.GroupBox()
        Me.cmdIsolatesSelective = New System.Windows.Forms.Button()
        Me.lstIsolatesCriteria = New System.Windows.Forms.ListBox()
        Me.cmdAnalysisOrganisms = New System.Windows.Forms.Button()
        Me.lstAnalysisOrganisms = New System.Windows.Forms.ListBox()
        Me._fraItem_0.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me._fraItem_1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = Me.Font
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(501, 344)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(108, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = Me.Font
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(386, 344)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(108, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        '_fraItem_0
        '
        Me._fraItem_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraItem_0.Controls.Add(Me.cmdExpertRuleAlerts)
        Me._fraItem_0.Controls.Add(Me.lstAlerts)
        Me._fraItem_0.Controls.Add(Me.cmdExpertRuleMessages)
        Me._fraItem_0.Controls.Add(Me.lstMessages)
        Me._fraItem_0.Font = Me.Font
        Me._fraItem_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraItem_0.Location = New System.Drawing.Point(6, 219)
        Me._fraItem_0.Name = "_fraItem_0"
        Me._fraItem_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fraItem_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraItem_0.Size = New System.Drawing.Size(607, 122)
        Me._fraItem_0.TabIndex = 9
        Me._fraItem_0.TabStop = False
        Me._fraItem_0.Text = "Define the alerts"
        '
        'cmdExpertRuleAlerts
        '
        Me.cmdExpertRuleAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExpertRuleAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpertRuleAlerts.Font = Me.Font
        Me.cmdExpertRuleAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpertRuleAlerts.Location = New System.Drawing.Point(11, 19)
        Me.cmdExpertRuleAlerts.Name = "cmdExpertRuleAlerts"
        Me.cmdExpertRuleAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpertRuleAlerts.Size = New System.Drawing.Size(123, 23)
        Me.cmdExpertRuleAlerts.TabIndex = 16
        Me.cmdExpertRuleAlerts.Text = "&Alerts"
        Me.cmdExpertRuleAlerts.UseVisualStyleBackColor = True
        '
        'lstAlerts
        '
        Me.lstAlerts.BackColor = System.Drawing.SystemColors.Window
        Me.lstAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAlerts.Font = Me.Font
        Me.lstAlerts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAlerts.Location = New System.Drawing.Point(11, 48)
        Me.lstAlerts.Name = "lstAlerts"
        Me.lstAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAlerts.Size = New System.Drawing.Size(289, 56)
        Me.lstAlerts.TabIndex = 14
        '
        'cmdExpertRuleMessages
        '
        Me.cmdExpertRuleMessages.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExpertRuleMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpertRuleMessages.Font = Me.Font
        Me.cmdExpertRuleMessages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpertRuleMessages.Location = New System.Drawing.Point(308, 19)
        Me.cmdExpertRuleMessages.Name = "cmdExpertRuleMessages"
        Me.cmdExpertRuleMessages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpertRuleMessages.Size = New System.Drawing.Size(123, 23)
        Me.cmdExpertRuleMessages.TabIndex = 13
        Me.cmdExpertRuleMessages.Text = "&Messages"
        Me.cmdExpertRuleMessages.UseVisualStyleBackColor = True
        '
        'lstMessages
        '
        Me.lstMessages.BackColor = System.Drawing.SystemColors.Window
        Me.lstMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstMessages.Font = Me.Font
        Me.lstMessages.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMessages.Location = New System.Drawing.Point(308, 48)
        Me.lstMessages.Name = "lstMessages"
        Me.lstMessages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstMessages.Size = New System.Drawing.Size(289, 56)
        Me.lstMessages.TabIndex = 12
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cmbExpertRulePriority)
        Me.Frame3.Controls.Add(Me.txtDescription)
        Me.Frame3.Controls.Add(Me.chkActiveRule)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Font = Me.Font
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(7, 6)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(604, 71)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        '
        'cmbExpertRulePriority
        '
        Me.cmbExpertRulePriority.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbExpertRulePriority.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbExpertRulePriority.BackColor = System.Drawing.SystemColors.Window
        Me.cmbExpertRulePriority.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbExpertRulePriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExpertRulePriority.Font = Me.Font
        Me.cmbExpertRulePriority.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbExpertRulePriority.Location = New System.Drawing.Point(313, 41)
        Me.cmbExpertRulePriority.Name = "cmbExpertRulePriority"
        Me.cmbExpertRulePriority.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbExpertRulePriority.Size = New System.Drawing.Size(155, 21)
        Me.cmbExpertRulePriority.TabIndex = 15
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
        Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDescription.Font = Me.Font
        Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDescription.Location = New System.Drawing.Point(77, 11)
        Me.txtDescription.MaxLength = 0
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDescription.Size = New System.Drawing.Size(518, 20)
        Me.txtDescription.TabIndex = 2
        Me.txtDescription.Text = "txtDescription"
        '
        'chkActiveRule
        '
        Me.chkActiveRule.BackColor = System.Drawing.SystemColors.Control
        Me.chkActiveRule.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkActiveRule.Font = Me.Font
        Me.chkActiveRule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkActiveRule.Location = New System.Drawing.Point(77, 43)
        Me.chkActiveRule.Name = "chkActiveRule"
        Me.chkActiveRule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkActiveRule.Size = New System.Drawing.Size(199, 16)
        Me.chkActiveRule.TabIndex = 3
        Me.chkActiveRule.Text = "Active rule"
        Me.chkActiveRule.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = Me.Font
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(10, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(116, 19)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Description"
        '
        '_fraItem_1
        '
        Me._fraItem_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraItem_1.Controls.Add(Me.cmdIsolatesSelective)
        Me._fraItem_1.Controls.Add(Me.lstIsolatesCriteria)
        Me._fraItem_1.Controls.Add(Me.cmdAnalysisOrganisms)
        Me._fraItem_1.Controls.Add(Me.lstAnalysisOrganisms)
        Me._fraItem_1.Font = Me.Font
        Me._fraItem_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraItem_1.Location = New System.Drawing.Point(6, 87)
        Me._fraItem_1.Name = "_fraItem_1"
        Me._fraItem_1.Padding = New System.Windows.Forms.Padding(0)
        Me._fraItem_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraItem_1.Size = New System.Drawing.Size(605, 122)
        Me._fraItem_1.TabIndex = 4
        Me._fraItem_1.TabStop = False
        Me._fraItem_1.Text = "Define the selection criteria"
        '
        'cmdIsolatesSelective
        '
        Me.cmdIsolatesSelective.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIsolatesSelective.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIsolatesSelective.Font = Me.Font
        Me.cmdIsolatesSelective.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIsolatesSelective.Location = New System.Drawing.Point(308, 19)
        Me.cmdIsolatesSelective.Name = "cmdIsolatesSelective"
        Me.cmdIsolatesSelective.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIsolatesSelective.Size = New System.Drawing.Size(124, 23)
        Me.cmdIsolatesSelective.TabIndex = 7
        Me.cmdIsolatesSelective.Text = "&Isolates"
        Me.cmdIsolatesSelective.UseVisualStyleBackColor = True
        '
        'lstIsolatesCriteria
        '
        Me.lstIsolatesCriteria.BackColor = System.Drawing.SystemColors.Window
        Me.lstIsolatesCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstIsolatesCriteria.Font = Me.Font
        Me.lstIsolatesCriteria.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstIsolatesCriteria.Location = New System.Drawing.Point(308, 48)
        Me.lstIsolatesCriteria.Name = "lstIsolatesCriteria"
        Me.lstIsolatesCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstIsolatesCriteria.Size = New System.Drawing.Size(289, 56)
        Me.lstIsolatesCriteria.TabIndex = 8
        '
        'cmdAnalysisOrganisms
        '
        Me.cmdAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAnalysisOrganisms.Font = Me.Font
        Me.cmdAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAnalysisOrganisms.Location = New System.Drawing.Point(11, 19)
        Me.cmdAnalysisOrganisms.Name = "cmdAnalysisOrganisms"
        Me.cmdAnalysisOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAnalysisOrganisms.Size = New System.Drawing.Size(124, 23)
        Me.cmdAnalysisOrganisms.TabIndex = 5
        Me.cmdAnalysisOrganisms.Text = "&Organisms"
        Me.cmdAnalysisOrganisms.UseVisualStyleBackColor = True
        '
        'lstAnalysisOrganisms
        '
        Me.lstAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Window
        Me.lstAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAnalysisOrganisms.Font = Me.Font
        Me.lstAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAnalysisOrganisms.Location = New System.Drawing.Point(11, 48)
        Me.lstAnalysisOrganisms.Name = "lstAnalysisOrganisms"
        Me.lstAnalysisOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAnalysisOrganisms.Size = New System.Drawing.Size(289, 56)
        Me.lstAnalysisOrganisms.TabIndex = 6
        '
        'frmExpertRuleDefine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(618, 372)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me._fraItem_0)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me._fraItem_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = Me.Font
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(48, 59)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExpertRuleDefine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User-defined alert"
        Me._fraItem_0.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me._fraItem_1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region 
End Class
End Namespace
