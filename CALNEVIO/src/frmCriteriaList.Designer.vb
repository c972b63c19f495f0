Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCriteriaList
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
	Public WithEvents chkExcludeScreening As System.Windows.Forms.CheckBox
	Public WithEvents _optAndOr_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optAndOr_1 As System.Windows.Forms.RadioButton
	Public WithEvents chkExcludeQC As System.Windows.Forms.CheckBox
	Public WithEvents lstSelectionCriteria As System.Windows.Forms.ListBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClearAll As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdClearItem As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents optAndOr As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.chkExcludeScreening = New System.Windows.Forms.CheckBox
		Me._optAndOr_0 = New System.Windows.Forms.RadioButton
		Me._optAndOr_1 = New System.Windows.Forms.RadioButton
		Me.chkExcludeQC = New System.Windows.Forms.CheckBox
		Me.lstSelectionCriteria = New System.Windows.Forms.ListBox
		Me.cmdClearAll = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdEdit = New System.Windows.Forms.Button
		Me.cmdClearItem = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.optAndOr = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.Frame1.SuspendLayout()
		CType(Me.optAndOr, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.chkExcludeScreening)
		Me.Frame1.Controls.Add(Me._optAndOr_0)
		Me.Frame1.Controls.Add(Me._optAndOr_1)
		Me.Frame1.Controls.Add(Me.chkExcludeQC)
		Me.Frame1.Controls.Add(Me.lstSelectionCriteria)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 34)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(616, 333)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.chkExcludeScreening.BackColor = System.Drawing.SystemColors.Control
		Me.chkExcludeScreening.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkExcludeScreening.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkExcludeScreening.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExcludeScreening.Location = New System.Drawing.Point(8, 268)
		Me.chkExcludeScreening.Name = "chkExcludeScreening"
		Me.chkExcludeScreening.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkExcludeScreening.Size = New System.Drawing.Size(581, 19)
		Me.chkExcludeScreening.TabIndex = 10
		Me.chkExcludeScreening.Text = "Exclude screening isolates"
		Me.chkExcludeScreening.UseVisualStyleBackColor = False
		Me._optAndOr_0.BackColor = System.Drawing.SystemColors.Control
		Me._optAndOr_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optAndOr_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAndOr_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAndOr.SetIndex(Me._optAndOr_0, CType(0, Short))
		Me._optAndOr_0.Location = New System.Drawing.Point(8, 291)
		Me._optAndOr_0.Name = "_optAndOr_0"
		Me._optAndOr_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAndOr_0.Size = New System.Drawing.Size(505, 17)
		Me._optAndOr_0.TabIndex = 8
		Me._optAndOr_0.TabStop = True
		Me._optAndOr_0.Text = "Include isolates that satisfy all of the selection criteria."
		Me._optAndOr_0.UseVisualStyleBackColor = False
		Me._optAndOr_1.BackColor = System.Drawing.SystemColors.Control
		Me._optAndOr_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optAndOr_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAndOr_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAndOr.SetIndex(Me._optAndOr_1, CType(1, Short))
		Me._optAndOr_1.Location = New System.Drawing.Point(8, 311)
		Me._optAndOr_1.Name = "_optAndOr_1"
		Me._optAndOr_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAndOr_1.Size = New System.Drawing.Size(505, 18)
		Me._optAndOr_1.TabIndex = 7
		Me._optAndOr_1.TabStop = True
		Me._optAndOr_1.Text = "Include isolates that satisfy at least one of the selection criteria."
		Me._optAndOr_1.UseVisualStyleBackColor = False
		Me.chkExcludeQC.BackColor = System.Drawing.SystemColors.Control
		Me.chkExcludeQC.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkExcludeQC.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkExcludeQC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExcludeQC.Location = New System.Drawing.Point(8, 243)
		Me.chkExcludeQC.Name = "chkExcludeQC"
		Me.chkExcludeQC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkExcludeQC.Size = New System.Drawing.Size(581, 19)
		Me.chkExcludeQC.TabIndex = 6
		Me.chkExcludeQC.Text = "Exclude specimen type"
		Me.chkExcludeQC.UseVisualStyleBackColor = False
		Me.lstSelectionCriteria.BackColor = System.Drawing.SystemColors.Window
		Me.lstSelectionCriteria.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSelectionCriteria.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstSelectionCriteria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstSelectionCriteria.ItemHeight = 16
		Me.lstSelectionCriteria.Location = New System.Drawing.Point(8, 16)
		Me.lstSelectionCriteria.Name = "lstSelectionCriteria"
		Me.lstSelectionCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSelectionCriteria.Size = New System.Drawing.Size(596, 212)
		Me.lstSelectionCriteria.TabIndex = 1
		Me.cmdClearAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClearAll.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClearAll.Location = New System.Drawing.Point(346, 374)
		Me.cmdClearAll.Name = "cmdClearAll"
		Me.cmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClearAll.Size = New System.Drawing.Size(178, 25)
		Me.cmdClearAll.TabIndex = 4
		Me.cmdClearAll.Text = "Clear &all criteria"
		Me.cmdClearAll.UseVisualStyleBackColor = False
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(526, 374)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(97, 25)
		Me.cmdClose.TabIndex = 5
		Me.cmdClose.Text = "&OK"
		Me.cmdClose.UseVisualStyleBackColor = False
		Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEdit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEdit.Location = New System.Drawing.Point(8, 374)
		Me.cmdEdit.Name = "cmdEdit"
		Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEdit.Size = New System.Drawing.Size(160, 25)
		Me.cmdEdit.TabIndex = 2
		Me.cmdEdit.Text = "&Define criteria"
		Me.cmdEdit.UseVisualStyleBackColor = False
		Me.cmdClearItem.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClearItem.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClearItem.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClearItem.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClearItem.Location = New System.Drawing.Point(169, 374)
		Me.cmdClearItem.Name = "cmdClearItem"
		Me.cmdClearItem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClearItem.Size = New System.Drawing.Size(175, 25)
		Me.cmdClearItem.TabIndex = 3
		Me.cmdClearItem.Text = "Clear this criterion"
		Me.cmdClearItem.UseVisualStyleBackColor = False
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 14)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(593, 21)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "To define selection criteria, choose a data field and click on 'Define criteria'."
		Me.AcceptButton = Me.cmdEdit
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(627, 408)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdClearAll)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdEdit)
		Me.Controls.Add(Me.cmdClearItem)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(39, 58)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmCriteriaList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Isolates"
		Me.Frame1.ResumeLayout(False)
		CType(Me.optAndOr, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
