Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDataFileEditStructure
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
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdMoveUpDown_1 As System.Windows.Forms.Button
	Public WithEvents _cmdMoveUpDown_0 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lblFileName As System.Windows.Forms.Label
	Public WithEvents lblRecordCount As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdMoveUpDown As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_2 = New System.Windows.Forms.Button()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New CALNEVIO.DoubleBufferedDataGridView()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdMoveUpDown_1 = New System.Windows.Forms.Button()
        Me._cmdMoveUpDown_0 = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblRecordCount = New System.Windows.Forms.Label()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdMoveUpDown = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Frame1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdMoveUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdAction_2
        '
        Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
        Me._cmdAction_2.Location = New System.Drawing.Point(406, 344)
        Me._cmdAction_2.Name = "_cmdAction_2"
        Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_2.Size = New System.Drawing.Size(170, 25)
        Me._cmdAction_2.TabIndex = 3
        Me._cmdAction_2.Text = "&Cancel"
        Me._cmdAction_2.UseVisualStyleBackColor = False
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(230, 344)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(170, 25)
        Me._cmdAction_1.TabIndex = 2
        Me._cmdAction_1.Text = "Save &as"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataGridView1)
        Me.Frame1.Controls.Add(Me._cmdAction_0)
        Me.Frame1.Controls.Add(Me._cmdMoveUpDown_1)
        Me.Frame1.Controls.Add(Me._cmdMoveUpDown_0)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(9, 27)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(570, 311)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(8, 19)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(550, 242)
        Me.DataGridView1.TabIndex = 8
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Enabled = False
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(379, 279)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(179, 25)
        Me._cmdAction_0.TabIndex = 7
        Me._cmdAction_0.Text = "Edit &table"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        '_cmdMoveUpDown_1
        '
        Me._cmdMoveUpDown_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveUpDown_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveUpDown_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveUpDown_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUpDown.SetIndex(Me._cmdMoveUpDown_1, CType(1, Short))
        Me._cmdMoveUpDown_1.Location = New System.Drawing.Point(194, 278)
        Me._cmdMoveUpDown_1.Name = "_cmdMoveUpDown_1"
        Me._cmdMoveUpDown_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveUpDown_1.Size = New System.Drawing.Size(179, 25)
        Me._cmdMoveUpDown_1.TabIndex = 6
        Me._cmdMoveUpDown_1.Text = "Move do&wn"
        Me._cmdMoveUpDown_1.UseVisualStyleBackColor = False
        '
        '_cmdMoveUpDown_0
        '
        Me._cmdMoveUpDown_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveUpDown_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveUpDown_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveUpDown_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUpDown.SetIndex(Me._cmdMoveUpDown_0, CType(0, Short))
        Me._cmdMoveUpDown_0.Location = New System.Drawing.Point(8, 277)
        Me._cmdMoveUpDown_0.Name = "_cmdMoveUpDown_0"
        Me._cmdMoveUpDown_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveUpDown_0.Size = New System.Drawing.Size(179, 25)
        Me._cmdMoveUpDown_0.TabIndex = 5
        Me._cmdMoveUpDown_0.Text = "Move &up"
        Me._cmdMoveUpDown_0.UseVisualStyleBackColor = False
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileName.Location = New System.Drawing.Point(13, 8)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileName.Size = New System.Drawing.Size(557, 19)
        Me.lblFileName.TabIndex = 8
        Me.lblFileName.Text = "Number of records"
        '
        'lblRecordCount
        '
        Me.lblRecordCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecordCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecordCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecordCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecordCount.Location = New System.Drawing.Point(9, 341)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecordCount.Size = New System.Drawing.Size(220, 29)
        Me.lblRecordCount.TabIndex = 4
        Me.lblRecordCount.Text = "Number of records"
        '
        'frmDataFileEditStructure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(585, 373)
        Me.Controls.Add(Me._cmdAction_2)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblRecordCount)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataFileEditStructure"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modify data file structure"
        Me.Frame1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdMoveUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
#End Region
End Class
End Namespace
