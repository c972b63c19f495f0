Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbxBreakpointsSpecies
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents _cmdAction_4 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_3 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
    Public WithEvents fraSpeciesBreakpoints As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_4 = New System.Windows.Forms.Button()
        Me._cmdAction_3 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me._cmdAction_2 = New System.Windows.Forms.Button()
        Me.fraSpeciesBreakpoints = New System.Windows.Forms.GroupBox()
        Me.DisplayGrid = New CALNEVIO.DoubleBufferedDataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.fraSpeciesBreakpoints.SuspendLayout()
        CType(Me.DisplayGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '_cmdAction_4
        '
        Me._cmdAction_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_4, CType(4, Short))
        Me._cmdAction_4.Location = New System.Drawing.Point(623, 556)
        Me._cmdAction_4.Name = "_cmdAction_4"
        Me._cmdAction_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_4.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_4.TabIndex = 9
        Me._cmdAction_4.Text = "Copy"
        Me._cmdAction_4.UseVisualStyleBackColor = False
        Me._cmdAction_4.Visible = False
        '
        '_cmdAction_3
        '
        Me._cmdAction_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_3, CType(3, Short))
        Me._cmdAction_3.Location = New System.Drawing.Point(1068, 556)
        Me._cmdAction_3.Name = "_cmdAction_3"
        Me._cmdAction_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_3.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_3.TabIndex = 8
        Me._cmdAction_3.Text = "&Cancel"
        Me._cmdAction_3.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(735, 556)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_0.TabIndex = 5
        Me._cmdAction_0.Text = "&Add"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(846, 555)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_1.TabIndex = 6
        Me._cmdAction_1.Text = "&Delete"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        '_cmdAction_2
        '
        Me._cmdAction_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
        Me._cmdAction_2.Location = New System.Drawing.Point(957, 556)
        Me._cmdAction_2.Name = "_cmdAction_2"
        Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_2.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_2.TabIndex = 7
        Me._cmdAction_2.Text = "&OK"
        Me._cmdAction_2.UseVisualStyleBackColor = False
        '
        'fraSpeciesBreakpoints
        '
        Me.fraSpeciesBreakpoints.BackColor = System.Drawing.SystemColors.Control
        Me.fraSpeciesBreakpoints.Controls.Add(Me.DisplayGrid)
        Me.fraSpeciesBreakpoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSpeciesBreakpoints.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSpeciesBreakpoints.Location = New System.Drawing.Point(3, 59)
        Me.fraSpeciesBreakpoints.Name = "fraSpeciesBreakpoints"
        Me.fraSpeciesBreakpoints.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSpeciesBreakpoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSpeciesBreakpoints.Size = New System.Drawing.Size(1163, 490)
        Me.fraSpeciesBreakpoints.TabIndex = 4
        Me.fraSpeciesBreakpoints.TabStop = False
        '
        'DisplayGrid
        '
        Me.DisplayGrid.AllowUserToResizeRows = False
        Me.DisplayGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisplayGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DisplayGrid.Location = New System.Drawing.Point(6, 16)
        Me.DisplayGrid.Name = "DataGridView1"
        Me.DisplayGrid.RowTemplate.Height = 24
        Me.DisplayGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DisplayGrid.Size = New System.Drawing.Size(1154, 471)
        Me.DisplayGrid.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(618, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Make any necessary changes."
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(6, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(613, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "To add additional species or antibiotics, select 'Add'."
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(618, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Compare the breakpoints defined by CALNEVIO to the breakpoints used in your laborat" & _
    "ory."
        '
        'cmdAction
        '
        '
        'frmAbxBreakpointsSpecies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1178, 588)
        Me.Controls.Add(Me._cmdAction_4)
        Me.Controls.Add(Me._cmdAction_3)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me._cmdAction_2)
        Me.Controls.Add(Me.fraSpeciesBreakpoints)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(9, 50)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1194, 627)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1194, 627)
        Me.Name = "frmAbxBreakpointsSpecies"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Species-Specific Breakpoints"
        Me.fraSpeciesBreakpoints.ResumeLayout(False)
        CType(Me.DisplayGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DisplayGrid As CALNEVIO.DoubleBufferedDataGridView
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
