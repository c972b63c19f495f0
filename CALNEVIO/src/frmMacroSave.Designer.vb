Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMacroSave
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
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
    Public WithEvents txtMacroName As System.Windows.Forms.TextBox
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _chkSaveSelections_6 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_0 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_5 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_4 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_3 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkSaveSelections_1 As System.Windows.Forms.CheckBox
    Public WithEvents lblSaveInstructions As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents chkSaveSelections As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMacroSave))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me.txtMacroName = New System.Windows.Forms.TextBox()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me._chkSaveSelections_6 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_0 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_5 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_4 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_3 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_2 = New System.Windows.Forms.CheckBox()
        Me._chkSaveSelections_1 = New System.Windows.Forms.CheckBox()
        Me.lblSaveInstructions = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkSaveSelections = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(components)
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        CType(Me.chkSaveSelections, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Text = "Save macro"
        Me.ClientSize = New System.Drawing.Size(409, 268)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmMacroSave"
        Me.txtMacroName.AutoSize = False
        Me.txtMacroName.Size = New System.Drawing.Size(289, 19)
        Me.txtMacroName.Location = New System.Drawing.Point(9, 24)
        Me.txtMacroName.TabIndex = 1
        Me.txtMacroName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMacroName.AcceptsReturn = True
        Me.txtMacroName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtMacroName.BackColor = System.Drawing.SystemColors.Window
        Me.txtMacroName.CausesValidation = True
        Me.txtMacroName.Enabled = True
        Me.txtMacroName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMacroName.HideSelection = True
        Me.txtMacroName.ReadOnly = False
        Me.txtMacroName.MaxLength = 0
        Me.txtMacroName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMacroName.MultiLine = False
        Me.txtMacroName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMacroName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtMacroName.TabStop = True
        Me.txtMacroName.Visible = True
        Me.txtMacroName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtMacroName.Name = "txtMacroName"
        Me._cmdAction_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_1.Location = New System.Drawing.Point(304, 88)
        Me._cmdAction_1.TabIndex = 10
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.CausesValidation = True
        Me._cmdAction_1.Enabled = True
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.TabStop = True
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_0.Text = "&Save"
        Me._cmdAction_0.Size = New System.Drawing.Size(97, 25)
        Me._cmdAction_0.Location = New System.Drawing.Point(304, 56)
        Me._cmdAction_0.TabIndex = 9
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.CausesValidation = True
        Me._cmdAction_0.Enabled = True
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.TabStop = True
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me.Frame1.Size = New System.Drawing.Size(289, 212)
        Me.Frame1.Location = New System.Drawing.Point(8, 48)
        Me.Frame1.TabIndex = 2
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me._chkSaveSelections_6.Text = "Isolate alerts"
        Me._chkSaveSelections_6.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_6.Location = New System.Drawing.Point(20, 183)
        Me._chkSaveSelections_6.TabIndex = 12
        Me._chkSaveSelections_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_6.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_6.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_6.CausesValidation = True
        Me._chkSaveSelections_6.Enabled = True
        Me._chkSaveSelections_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_6.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_6.TabStop = True
        Me._chkSaveSelections_6.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_6.Visible = True
        Me._chkSaveSelections_6.Name = "_chkSaveSelections_6"
        Me._chkSaveSelections_0.Text = "Laboratory"
        Me._chkSaveSelections_0.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_0.Location = New System.Drawing.Point(20, 40)
        Me._chkSaveSelections_0.TabIndex = 11
        Me._chkSaveSelections_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_0.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_0.CausesValidation = True
        Me._chkSaveSelections_0.Enabled = True
        Me._chkSaveSelections_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_0.TabStop = True
        Me._chkSaveSelections_0.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_0.Visible = True
        Me._chkSaveSelections_0.Name = "_chkSaveSelections_0"
        Me._chkSaveSelections_5.Text = "Ou&tput"
        Me._chkSaveSelections_5.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_5.Location = New System.Drawing.Point(20, 159)
        Me._chkSaveSelections_5.TabIndex = 8
        Me._chkSaveSelections_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_5.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_5.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_5.CausesValidation = True
        Me._chkSaveSelections_5.Enabled = True
        Me._chkSaveSelections_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_5.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_5.TabStop = True
        Me._chkSaveSelections_5.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_5.Visible = True
        Me._chkSaveSelections_5.Name = "_chkSaveSelections_5"
        Me._chkSaveSelections_4.Text = "&Data files"
        Me._chkSaveSelections_4.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_4.Location = New System.Drawing.Point(20, 136)
        Me._chkSaveSelections_4.TabIndex = 7
        Me._chkSaveSelections_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_4.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_4.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_4.CausesValidation = True
        Me._chkSaveSelections_4.Enabled = True
        Me._chkSaveSelections_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_4.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_4.TabStop = True
        Me._chkSaveSelections_4.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_4.Visible = True
        Me._chkSaveSelections_4.Name = "_chkSaveSelections_4"
        Me._chkSaveSelections_3.Text = "&Isolates"
        Me._chkSaveSelections_3.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_3.Location = New System.Drawing.Point(20, 112)
        Me._chkSaveSelections_3.TabIndex = 6
        Me._chkSaveSelections_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_3.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_3.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_3.CausesValidation = True
        Me._chkSaveSelections_3.Enabled = True
        Me._chkSaveSelections_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_3.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_3.TabStop = True
        Me._chkSaveSelections_3.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_3.Visible = True
        Me._chkSaveSelections_3.Name = "_chkSaveSelections_3"
        Me._chkSaveSelections_2.Text = "&Organisms"
        Me._chkSaveSelections_2.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_2.Location = New System.Drawing.Point(20, 88)
        Me._chkSaveSelections_2.TabIndex = 5
        Me._chkSaveSelections_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_2.CausesValidation = True
        Me._chkSaveSelections_2.Enabled = True
        Me._chkSaveSelections_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_2.TabStop = True
        Me._chkSaveSelections_2.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_2.Visible = True
        Me._chkSaveSelections_2.Name = "_chkSaveSelections_2"
        Me._chkSaveSelections_1.Text = "&Analysis type and options"
        Me._chkSaveSelections_1.Size = New System.Drawing.Size(251, 21)
        Me._chkSaveSelections_1.Location = New System.Drawing.Point(20, 64)
        Me._chkSaveSelections_1.TabIndex = 4
        Me._chkSaveSelections_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkSaveSelections_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._chkSaveSelections_1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me._chkSaveSelections_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkSaveSelections_1.CausesValidation = True
        Me._chkSaveSelections_1.Enabled = True
        Me._chkSaveSelections_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSaveSelections_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSaveSelections_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSaveSelections_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._chkSaveSelections_1.TabStop = True
        Me._chkSaveSelections_1.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me._chkSaveSelections_1.Visible = True
        Me._chkSaveSelections_1.Name = "_chkSaveSelections_1"
        Me.lblSaveInstructions.Text = "What information do you want to save?"
        Me.lblSaveInstructions.Size = New System.Drawing.Size(265, 33)
        Me.lblSaveInstructions.Location = New System.Drawing.Point(8, 16)
        Me.lblSaveInstructions.TabIndex = 3
        Me.lblSaveInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveInstructions.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSaveInstructions.BackColor = System.Drawing.SystemColors.Control
        Me.lblSaveInstructions.Enabled = True
        Me.lblSaveInstructions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSaveInstructions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSaveInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSaveInstructions.UseMnemonic = True
        Me.lblSaveInstructions.Visible = True
        Me.lblSaveInstructions.AutoSize = False
        Me.lblSaveInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSaveInstructions.Name = "lblSaveInstructions"
        Me.Label2.Text = "&Macro name"
        Me.Label2.Size = New System.Drawing.Size(158, 17)
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.TabIndex = 0
        Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Enabled = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.UseMnemonic = True
        Me.Label2.Visible = True
        Me.Label2.AutoSize = False
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Name = "Label2"
        Me.Controls.Add(txtMacroName)
        Me.Controls.Add(_cmdAction_1)
        Me.Controls.Add(_cmdAction_0)
        Me.Controls.Add(Frame1)
        Me.Controls.Add(Label2)
        Me.Frame1.Controls.Add(_chkSaveSelections_6)
        Me.Frame1.Controls.Add(_chkSaveSelections_0)
        Me.Frame1.Controls.Add(_chkSaveSelections_5)
        Me.Frame1.Controls.Add(_chkSaveSelections_4)
        Me.Frame1.Controls.Add(_chkSaveSelections_3)
        Me.Frame1.Controls.Add(_chkSaveSelections_2)
        Me.Frame1.Controls.Add(_chkSaveSelections_1)
        Me.Frame1.Controls.Add(lblSaveInstructions)
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_6, CType(6, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_0, CType(0, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_5, CType(5, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_4, CType(4, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_3, CType(3, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_2, CType(2, Short))
        Me.chkSaveSelections.SetIndex(_chkSaveSelections_1, CType(1, Short))
        Me.cmdAction.SetIndex(_cmdAction_1, CType(1, Short))
        Me.cmdAction.SetIndex(_cmdAction_0, CType(0, Short))
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSaveSelections, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
