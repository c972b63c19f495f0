Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbxSelectiveRuleList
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
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_5 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_3 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_4 As System.Windows.Forms.Button
    Public WithEvents fraExpertRules As System.Windows.Forms.GroupBox
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdAction_5 = New System.Windows.Forms.Button()
        Me._cmdAction_3 = New System.Windows.Forms.Button()
        Me._cmdAction_2 = New System.Windows.Forms.Button()
        Me._cmdAction_4 = New System.Windows.Forms.Button()
        Me.fraExpertRules = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New CALNEVIO.DoubleBufferedDataGridView()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraExpertRules.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(526, 7)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_1.TabIndex = 7
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(430, 7)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_0.TabIndex = 6
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        '_cmdAction_5
        '
        Me._cmdAction_5.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_5, CType(5, Short))
        Me._cmdAction_5.Location = New System.Drawing.Point(301, 7)
        Me._cmdAction_5.Name = "_cmdAction_5"
        Me._cmdAction_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_5.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_5.TabIndex = 5
        Me._cmdAction_5.Text = "&Copy"
        Me._cmdAction_5.UseVisualStyleBackColor = False
        '
        '_cmdAction_3
        '
        Me._cmdAction_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_3, CType(3, Short))
        Me._cmdAction_3.Location = New System.Drawing.Point(107, 7)
        Me._cmdAction_3.Name = "_cmdAction_3"
        Me._cmdAction_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_3.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_3.TabIndex = 4
        Me._cmdAction_3.Text = "&Edit"
        Me._cmdAction_3.UseVisualStyleBackColor = False
        '
        '_cmdAction_2
        '
        Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
        Me._cmdAction_2.Location = New System.Drawing.Point(9, 7)
        Me._cmdAction_2.Name = "_cmdAction_2"
        Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_2.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_2.TabIndex = 1
        Me._cmdAction_2.Text = "&New"
        Me._cmdAction_2.UseVisualStyleBackColor = False
        '
        '_cmdAction_4
        '
        Me._cmdAction_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_4, CType(4, Short))
        Me._cmdAction_4.Location = New System.Drawing.Point(204, 7)
        Me._cmdAction_4.Name = "_cmdAction_4"
        Me._cmdAction_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_4.Size = New System.Drawing.Size(92, 25)
        Me._cmdAction_4.TabIndex = 2
        Me._cmdAction_4.Text = "&Delete"
        Me._cmdAction_4.UseVisualStyleBackColor = False
        '
        'fraExpertRules
        '
        Me.fraExpertRules.BackColor = System.Drawing.SystemColors.Control
        Me.fraExpertRules.Controls.Add(Me.DataGridView1)
        Me.fraExpertRules.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraExpertRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraExpertRules.Location = New System.Drawing.Point(5, 37)
        Me.fraExpertRules.Name = "fraExpertRules"
        Me.fraExpertRules.Padding = New System.Windows.Forms.Padding(0)
        Me.fraExpertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExpertRules.Size = New System.Drawing.Size(613, 365)
        Me.fraExpertRules.TabIndex = 0
        Me.fraExpertRules.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(18, 19)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(592, 329)
        Me.DataGridView1.TabIndex = 4
        '
        'frmAbxSelectiveRuleList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdAction_1
        Me.ClientSize = New System.Drawing.Size(627, 409)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me._cmdAction_5)
        Me.Controls.Add(Me._cmdAction_3)
        Me.Controls.Add(Me._cmdAction_2)
        Me.Controls.Add(Me._cmdAction_4)
        Me.Controls.Add(Me.fraExpertRules)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(13, 40)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbxSelectiveRuleList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Additional rules"
        Me.fraExpertRules.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As DataGridView
#End Region
End Class
End Namespace
