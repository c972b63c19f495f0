Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSortRecordset
    Inherits TorroTec.FormTemplate

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents cmbDataFieldList1 As System.Windows.Forms.ComboBox
    Public WithEvents _Frame1_1 As System.Windows.Forms.GroupBox
    Public WithEvents cmbDataFieldList2 As System.Windows.Forms.ComboBox
    Public WithEvents _Frame1_2 As System.Windows.Forms.GroupBox
    Public WithEvents cmbDataFieldList0 As System.Windows.Forms.ComboBox
    Public WithEvents _Frame1_0 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSortButton As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Frame1_1 = New System.Windows.Forms.GroupBox()
        Me.optDesc1 = New System.Windows.Forms.RadioButton()
        Me.optAsc1 = New System.Windows.Forms.RadioButton()
        Me.cmbDataFieldList1 = New System.Windows.Forms.ComboBox()
        Me._Frame1_2 = New System.Windows.Forms.GroupBox()
        Me.optDesc2 = New System.Windows.Forms.RadioButton()
        Me.optAsc2 = New System.Windows.Forms.RadioButton()
        Me.cmbDataFieldList2 = New System.Windows.Forms.ComboBox()
        Me._Frame1_0 = New System.Windows.Forms.GroupBox()
        Me.optDesc0 = New System.Windows.Forms.RadioButton()
        Me.optAsc0 = New System.Windows.Forms.RadioButton()
        Me.cmbDataFieldList0 = New System.Windows.Forms.ComboBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSortButton = New System.Windows.Forms.Button()
        Me._Frame1_1.SuspendLayout()
        Me._Frame1_2.SuspendLayout()
        Me._Frame1_0.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Frame1_1
        '
        Me._Frame1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_1.Controls.Add(Me.optDesc1)
        Me._Frame1_1.Controls.Add(Me.optAsc1)
        Me._Frame1_1.Controls.Add(Me.cmbDataFieldList1)
        Me._Frame1_1.Font = Me.Font
        Me._Frame1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_1.Location = New System.Drawing.Point(9, 60)
        Me._Frame1_1.Name = "_Frame1_1"
        Me._Frame1_1.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_1.Size = New System.Drawing.Size(397, 50)
        Me._Frame1_1.TabIndex = 10
        Me._Frame1_1.TabStop = False
        '
        'optDesc1
        '
        Me.optDesc1.AutoSize = True
        Me.optDesc1.Location = New System.Drawing.Point(261, 30)
        Me.optDesc1.Name = "optDesc1"
        Me.optDesc1.Size = New System.Drawing.Size(82, 17)
        Me.optDesc1.TabIndex = 15
        Me.optDesc1.TabStop = True
        Me.optDesc1.Text = "Descending"
        Me.optDesc1.UseVisualStyleBackColor = True
        '
        'optAsc1
        '
        Me.optAsc1.AutoSize = True
        Me.optAsc1.Location = New System.Drawing.Point(261, 15)
        Me.optAsc1.Name = "optAsc1"
        Me.optAsc1.Size = New System.Drawing.Size(75, 17)
        Me.optAsc1.TabIndex = 14
        Me.optAsc1.TabStop = True
        Me.optAsc1.Text = "Ascending"
        Me.optAsc1.UseVisualStyleBackColor = True
        '
        'cmbDataFieldList1
        '
        Me.cmbDataFieldList1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbDataFieldList1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDataFieldList1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFieldList1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFieldList1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFieldList1.Font = Me.Font
        Me.cmbDataFieldList1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFieldList1.Location = New System.Drawing.Point(6, 19)
        Me.cmbDataFieldList1.Name = "cmbDataFieldList1"
        Me.cmbDataFieldList1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFieldList1.Size = New System.Drawing.Size(249, 21)
        Me.cmbDataFieldList1.TabIndex = 11
        '
        '_Frame1_2
        '
        Me._Frame1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_2.Controls.Add(Me.optDesc2)
        Me._Frame1_2.Controls.Add(Me.optAsc2)
        Me._Frame1_2.Controls.Add(Me.cmbDataFieldList2)
        Me._Frame1_2.Font = Me.Font
        Me._Frame1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_2.Location = New System.Drawing.Point(9, 113)
        Me._Frame1_2.Name = "_Frame1_2"
        Me._Frame1_2.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_2.Size = New System.Drawing.Size(397, 50)
        Me._Frame1_2.TabIndex = 6
        Me._Frame1_2.TabStop = False
        '
        'optDesc2
        '
        Me.optDesc2.AutoSize = True
        Me.optDesc2.Location = New System.Drawing.Point(261, 30)
        Me.optDesc2.Name = "optDesc2"
        Me.optDesc2.Size = New System.Drawing.Size(82, 17)
        Me.optDesc2.TabIndex = 11
        Me.optDesc2.TabStop = True
        Me.optDesc2.Text = "Descending"
        Me.optDesc2.UseVisualStyleBackColor = True
        '
        'optAsc2
        '
        Me.optAsc2.AutoSize = True
        Me.optAsc2.Location = New System.Drawing.Point(261, 15)
        Me.optAsc2.Name = "optAsc2"
        Me.optAsc2.Size = New System.Drawing.Size(75, 17)
        Me.optAsc2.TabIndex = 10
        Me.optAsc2.TabStop = True
        Me.optAsc2.Text = "Ascending"
        Me.optAsc2.UseVisualStyleBackColor = True
        '
        'cmbDataFieldList2
        '
        Me.cmbDataFieldList2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbDataFieldList2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDataFieldList2.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFieldList2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFieldList2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFieldList2.Font = Me.Font
        Me.cmbDataFieldList2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFieldList2.Location = New System.Drawing.Point(6, 19)
        Me.cmbDataFieldList2.Name = "cmbDataFieldList2"
        Me.cmbDataFieldList2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFieldList2.Size = New System.Drawing.Size(249, 21)
        Me.cmbDataFieldList2.TabIndex = 9
        '
        '_Frame1_0
        '
        Me._Frame1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame1_0.Controls.Add(Me.optDesc0)
        Me._Frame1_0.Controls.Add(Me.optAsc0)
        Me._Frame1_0.Controls.Add(Me.cmbDataFieldList0)
        Me._Frame1_0.Font = Me.Font
        Me._Frame1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Frame1_0.Location = New System.Drawing.Point(9, 9)
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.Padding = New System.Windows.Forms.Padding(0)
        Me._Frame1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame1_0.Size = New System.Drawing.Size(397, 50)
        Me._Frame1_0.TabIndex = 2
        Me._Frame1_0.TabStop = False
        '
        'optDesc0
        '
        Me.optDesc0.AutoSize = True
        Me.optDesc0.Location = New System.Drawing.Point(261, 30)
        Me.optDesc0.Name = "optDesc0"
        Me.optDesc0.Size = New System.Drawing.Size(82, 17)
        Me.optDesc0.TabIndex = 7
        Me.optDesc0.TabStop = True
        Me.optDesc0.Text = "Descending"
        Me.optDesc0.UseVisualStyleBackColor = True
        '
        'optAsc0
        '
        Me.optAsc0.AutoSize = True
        Me.optAsc0.Location = New System.Drawing.Point(261, 15)
        Me.optAsc0.Name = "optAsc0"
        Me.optAsc0.Size = New System.Drawing.Size(75, 17)
        Me.optAsc0.TabIndex = 6
        Me.optAsc0.TabStop = True
        Me.optAsc0.Text = "Ascending"
        Me.optAsc0.UseVisualStyleBackColor = True
        '
        'cmbDataFieldList0
        '
        Me.cmbDataFieldList0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbDataFieldList0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDataFieldList0.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDataFieldList0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDataFieldList0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataFieldList0.Font = Me.Font
        Me.cmbDataFieldList0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDataFieldList0.Location = New System.Drawing.Point(6, 19)
        Me.cmbDataFieldList0.Name = "cmbDataFieldList0"
        Me.cmbDataFieldList0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDataFieldList0.Size = New System.Drawing.Size(249, 21)
        Me.cmbDataFieldList0.TabIndex = 3
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = Me.Font
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(276, 172)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(129, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSortButton
        '
        Me.cmdSortButton.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSortButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSortButton.Font = Me.Font
        Me.cmdSortButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSortButton.Location = New System.Drawing.Point(141, 173)
        Me.cmdSortButton.Name = "cmdSortButton"
        Me.cmdSortButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSortButton.Size = New System.Drawing.Size(129, 23)
        Me.cmdSortButton.TabIndex = 0
        Me.cmdSortButton.Text = "&Sort"
        Me.cmdSortButton.UseVisualStyleBackColor = True
        '
        'frmSortRecordset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(417, 206)
        Me.Controls.Add(Me._Frame1_1)
        Me.Controls.Add(Me._Frame1_2)
        Me.Controls.Add(Me._Frame1_0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSortButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = Me.Font
        Me.Location = New System.Drawing.Point(186, 224)
        Me.Name = "frmSortRecordset"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sort"
        Me._Frame1_1.ResumeLayout(False)
        Me._Frame1_1.PerformLayout()
        Me._Frame1_2.ResumeLayout(False)
        Me._Frame1_2.PerformLayout()
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optDesc1 As RadioButton
    Friend WithEvents optAsc1 As RadioButton
    Friend WithEvents optDesc2 As RadioButton
    Friend WithEvents optAsc2 As RadioButton
    Friend WithEvents optDesc0 As RadioButton
    Friend WithEvents optAsc0 As RadioButton
End Class
End Namespace
