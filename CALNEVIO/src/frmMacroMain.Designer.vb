Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMacroMain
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
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents MacroListBox As System.Windows.Forms.ListBox
    Public WithEvents cmdExit As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdLoad As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents lblMacroFileName As System.Windows.Forms.Label
	Public WithEvents lblMacroDirectory As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.MacroListBox = New System.Windows.Forms.ListBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdLoad = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.lblMacroFileName = New System.Windows.Forms.Label
        Me.lblMacroDirectory = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = Me.Font
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(195, 253)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(113, 25)
        Me.cmdBrowse.TabIndex = 6
        Me.cmdBrowse.Text = "&Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'MacroListBox
        '
        Me.MacroListBox.BackColor = System.Drawing.SystemColors.Window
        Me.MacroListBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MacroListBox.Font = Me.Font
        Me.MacroListBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MacroListBox.Location = New System.Drawing.Point(9, 44)
        Me.MacroListBox.Name = "lstMacroList"
        Me.MacroListBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MacroListBox.Size = New System.Drawing.Size(298, 199)
        Me.MacroListBox.TabIndex = 0
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = Me.Font
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(314, 253)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(113, 25)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = Me.Font
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(314, 155)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(113, 25)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.Font = Me.Font
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(314, 45)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(113, 25)
        Me.cmdNew.TabIndex = 1
        Me.cmdNew.Text = "&New"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoad.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoad.Font = Me.Font
        Me.cmdLoad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoad.Location = New System.Drawing.Point(314, 82)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoad.Size = New System.Drawing.Size(113, 25)
        Me.cmdLoad.TabIndex = 2
        Me.cmdLoad.Text = "&Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Font = Me.Font
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(314, 118)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(113, 25)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "&Edit"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'lblMacroFileName
        '
        Me.lblMacroFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblMacroFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMacroFileName.Font = Me.Font
        Me.lblMacroFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMacroFileName.Location = New System.Drawing.Point(10, 23)
        Me.lblMacroFileName.Name = "lblMacroFileName"
        Me.lblMacroFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMacroFileName.Size = New System.Drawing.Size(391, 22)
        Me.lblMacroFileName.TabIndex = 9
        Me.lblMacroFileName.Text = "lblMacroFileName"
        '
        'lblMacroDirectory
        '
        Me.lblMacroDirectory.BackColor = System.Drawing.SystemColors.Control
        Me.lblMacroDirectory.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMacroDirectory.Font = Me.Font
        Me.lblMacroDirectory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMacroDirectory.Location = New System.Drawing.Point(10, 4)
        Me.lblMacroDirectory.Name = "lblMacroDirectory"
        Me.lblMacroDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMacroDirectory.Size = New System.Drawing.Size(386, 29)
        Me.lblMacroDirectory.TabIndex = 7
        Me.lblMacroDirectory.Text = "lblMacroDirectory"
        '
        'frmMacroMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(432, 282)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.MacroListBox)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.lblMacroFileName)
        Me.Controls.Add(Me.lblMacroDirectory)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = Me.Font
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmMacroMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Macro definitions"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
