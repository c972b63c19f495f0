Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntrinsicResistanceRuleDisplay
    Inherits TorroTec.FormTemplate

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RuleDataGrid = New TorroTec.DoubleBufferedDataGridView()
        Me.OK_Button = New System.Windows.Forms.Button()
        CType(Me.RuleDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RuleDataGrid
        '
        Me.RuleDataGrid.AllowUserToAddRows = False
        Me.RuleDataGrid.AllowUserToDeleteRows = False
        Me.RuleDataGrid.AllowUserToResizeRows = False
        Me.RuleDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RuleDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.RuleDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RuleDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.RuleDataGrid.Location = New System.Drawing.Point(12, 12)
        Me.RuleDataGrid.Name = "RuleDataGrid"
        Me.RuleDataGrid.ReadOnly = True
        Me.RuleDataGrid.Size = New System.Drawing.Size(785, 283)
        Me.RuleDataGrid.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK_Button.Location = New System.Drawing.Point(677, 301)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(120, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "&OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'IntrinsicResistanceRuleDisplay
        '
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(809, 336)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.RuleDataGrid)
        Me.Name = "IntrinsicResistanceRuleDisplay"
        Me.Text = "Intrinsic interpretation rules"
        CType(Me.RuleDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RuleDataGrid As TorroTec.DoubleBufferedDataGridView
    Friend WithEvents OK_Button As Button
End Class
End Namespace
