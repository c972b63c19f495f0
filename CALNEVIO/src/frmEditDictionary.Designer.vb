Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditDictionary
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
	Public WithEvents _cmdGridAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdGridAction_1 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdGridAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdGridAction_0 = New System.Windows.Forms.Button()
        Me._cmdGridAction_1 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New TorroTec.DoubleBufferedDataGridView()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdGridAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Frame1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdGridAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdGridAction_0
        '
        Me._cmdGridAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdGridAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdGridAction_0.Enabled = False
        Me._cmdGridAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdGridAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGridAction.SetIndex(Me._cmdGridAction_0, CType(0, Short))
        Me._cmdGridAction_0.Location = New System.Drawing.Point(129, 7)
        Me._cmdGridAction_0.Name = "_cmdGridAction_0"
        Me._cmdGridAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdGridAction_0.Size = New System.Drawing.Size(105, 25)
        Me._cmdGridAction_0.TabIndex = 4
        Me._cmdGridAction_0.Text = "&Insert"
        Me._cmdGridAction_0.UseVisualStyleBackColor = False
        '
        '_cmdGridAction_1
        '
        Me._cmdGridAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdGridAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdGridAction_1.Enabled = False
        Me._cmdGridAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdGridAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGridAction.SetIndex(Me._cmdGridAction_1, CType(1, Short))
        Me._cmdGridAction_1.Location = New System.Drawing.Point(14, 7)
        Me._cmdGridAction_1.Name = "_cmdGridAction_1"
        Me._cmdGridAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdGridAction_1.Size = New System.Drawing.Size(105, 25)
        Me._cmdGridAction_1.TabIndex = 5
        Me._cmdGridAction_1.Text = "&Delete"
        Me._cmdGridAction_1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataGridView1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 34)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(609, 353)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(8, 16)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(595, 322)
        Me.DataGridView1.TabIndex = 1
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(351, 7)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_1.TabIndex = 2
        Me._cmdAction_1.Text = "E&xit"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(244, 7)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_0.TabIndex = 1
        Me._cmdAction_0.Text = "&Save"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        'frmEditDictionary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(623, 394)
        Me.Controls.Add(Me._cmdGridAction_0)
        Me.Controls.Add(Me._cmdGridAction_1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditDictionary"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Code dictionary"
        Me.Frame1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdGridAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
#End Region
End Class
End Namespace
