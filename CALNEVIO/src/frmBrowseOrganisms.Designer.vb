Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmBrowseOrganisms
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
	Public WithEvents cmdClearList As System.Windows.Forms.Button
	Public WithEvents chkGroupOrganisms As System.Windows.Forms.CheckBox
	Public WithEvents lstAnalysisOrganisms As System.Windows.Forms.ListBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents chkOrganismGroups As System.Windows.Forms.CheckBox
	Public WithEvents txtOrganismCode As System.Windows.Forms.TextBox
	Public WithEvents lstOrganismList As System.Windows.Forms.ListBox
	Public WithEvents txtSearchValue As System.Windows.Forms.TextBox
	Public WithEvents chkExtendedList As System.Windows.Forms.CheckBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOrgMoveLeft As System.Windows.Forms.Button
	Public WithEvents cmdOrgMoveRight As System.Windows.Forms.Button
	Public WithEvents lblInstructions As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBrowseOrganisms))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.cmdClearList = New System.Windows.Forms.Button
		Me.chkGroupOrganisms = New System.Windows.Forms.CheckBox
		Me.lstAnalysisOrganisms = New System.Windows.Forms.ListBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.chkOrganismGroups = New System.Windows.Forms.CheckBox
		Me.txtOrganismCode = New System.Windows.Forms.TextBox
		Me.lstOrganismList = New System.Windows.Forms.ListBox
		Me.txtSearchValue = New System.Windows.Forms.TextBox
		Me.chkExtendedList = New System.Windows.Forms.CheckBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdOrgMoveLeft = New System.Windows.Forms.Button
		Me.cmdOrgMoveRight = New System.Windows.Forms.Button
		Me.lblInstructions = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Organisms"
		Me.ClientSize = New System.Drawing.Size(627, 375)
		Me.Location = New System.Drawing.Point(42, 118)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmBrowseOrganisms"
		Me.Frame2.Text = "&Analysis organism list"
		Me.Frame2.Size = New System.Drawing.Size(248, 284)
		Me.Frame2.Location = New System.Drawing.Point(375, 56)
		Me.Frame2.TabIndex = 9
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Enabled = True
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Visible = True
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.Name = "Frame2"
		Me.cmdClearList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClearList.Text = "Clear list"
		Me.cmdClearList.Size = New System.Drawing.Size(113, 25)
		Me.cmdClearList.Location = New System.Drawing.Point(129, 13)
		Me.cmdClearList.TabIndex = 16
		Me.cmdClearList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClearList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClearList.CausesValidation = True
		Me.cmdClearList.Enabled = True
		Me.cmdClearList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClearList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClearList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClearList.TabStop = True
		Me.cmdClearList.Name = "cmdClearList"
		Me.chkGroupOrganisms.Text = "Analyze as one organism"
		Me.chkGroupOrganisms.Size = New System.Drawing.Size(233, 23)
		Me.chkGroupOrganisms.Location = New System.Drawing.Point(8, 257)
		Me.chkGroupOrganisms.TabIndex = 14
		Me.chkGroupOrganisms.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkGroupOrganisms.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkGroupOrganisms.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkGroupOrganisms.BackColor = System.Drawing.SystemColors.Control
		Me.chkGroupOrganisms.CausesValidation = True
		Me.chkGroupOrganisms.Enabled = True
		Me.chkGroupOrganisms.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkGroupOrganisms.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkGroupOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkGroupOrganisms.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkGroupOrganisms.TabStop = True
		Me.chkGroupOrganisms.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkGroupOrganisms.Visible = True
		Me.chkGroupOrganisms.Name = "chkGroupOrganisms"
		Me.lstAnalysisOrganisms.Size = New System.Drawing.Size(233, 215)
		Me.lstAnalysisOrganisms.Location = New System.Drawing.Point(8, 43)
		Me.lstAnalysisOrganisms.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstAnalysisOrganisms.TabIndex = 6
		Me.lstAnalysisOrganisms.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstAnalysisOrganisms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisOrganisms.CausesValidation = True
		Me.lstAnalysisOrganisms.Enabled = True
		Me.lstAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisOrganisms.IntegralHeight = True
		Me.lstAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstAnalysisOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstAnalysisOrganisms.Sorted = False
		Me.lstAnalysisOrganisms.TabStop = True
		Me.lstAnalysisOrganisms.Visible = True
		Me.lstAnalysisOrganisms.MultiColumn = False
		Me.lstAnalysisOrganisms.Name = "lstAnalysisOrganisms"
		Me.Frame1.Text = "&CALNEVIO organism list"
		Me.Frame1.Size = New System.Drawing.Size(313, 313)
		Me.Frame1.Location = New System.Drawing.Point(8, 56)
		Me.Frame1.TabIndex = 8
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Enabled = True
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Visible = True
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.Name = "Frame1"
		Me.chkOrganismGroups.Text = "Organism &groups"
		Me.chkOrganismGroups.Size = New System.Drawing.Size(169, 26)
		Me.chkOrganismGroups.Location = New System.Drawing.Point(136, 35)
		Me.chkOrganismGroups.TabIndex = 12
		Me.chkOrganismGroups.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOrganismGroups.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkOrganismGroups.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkOrganismGroups.BackColor = System.Drawing.SystemColors.Control
		Me.chkOrganismGroups.CausesValidation = True
		Me.chkOrganismGroups.Enabled = True
		Me.chkOrganismGroups.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOrganismGroups.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkOrganismGroups.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkOrganismGroups.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkOrganismGroups.TabStop = True
		Me.chkOrganismGroups.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkOrganismGroups.Visible = True
		Me.chkOrganismGroups.Name = "chkOrganismGroups"
		Me.txtOrganismCode.AutoSize = False
		Me.txtOrganismCode.Size = New System.Drawing.Size(33, 19)
		Me.txtOrganismCode.Location = New System.Drawing.Point(48, 16)
		Me.txtOrganismCode.TabIndex = 0
		Me.txtOrganismCode.Text = "txtOrganismCode"
		Me.txtOrganismCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtOrganismCode.AcceptsReturn = True
		Me.txtOrganismCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtOrganismCode.BackColor = System.Drawing.SystemColors.Window
		Me.txtOrganismCode.CausesValidation = True
		Me.txtOrganismCode.Enabled = True
		Me.txtOrganismCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtOrganismCode.HideSelection = True
		Me.txtOrganismCode.ReadOnly = False
		Me.txtOrganismCode.MaxLength = 0
		Me.txtOrganismCode.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtOrganismCode.Multiline = False
		Me.txtOrganismCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtOrganismCode.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtOrganismCode.TabStop = True
		Me.txtOrganismCode.Visible = True
		Me.txtOrganismCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtOrganismCode.Name = "txtOrganismCode"
		Me.lstOrganismList.Size = New System.Drawing.Size(297, 215)
		Me.lstOrganismList.Location = New System.Drawing.Point(8, 64)
		Me.lstOrganismList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstOrganismList.TabIndex = 3
		Me.lstOrganismList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstOrganismList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstOrganismList.BackColor = System.Drawing.SystemColors.Window
		Me.lstOrganismList.CausesValidation = True
		Me.lstOrganismList.Enabled = True
		Me.lstOrganismList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstOrganismList.IntegralHeight = True
		Me.lstOrganismList.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstOrganismList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstOrganismList.Sorted = False
		Me.lstOrganismList.TabStop = True
		Me.lstOrganismList.Visible = True
		Me.lstOrganismList.MultiColumn = False
		Me.lstOrganismList.Name = "lstOrganismList"
		Me.txtSearchValue.AutoSize = False
		Me.txtSearchValue.Size = New System.Drawing.Size(241, 19)
		Me.txtSearchValue.Location = New System.Drawing.Point(64, 286)
		Me.txtSearchValue.TabIndex = 1
		Me.txtSearchValue.Text = "txtSearchValue"
		Me.txtSearchValue.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSearchValue.AcceptsReturn = True
		Me.txtSearchValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtSearchValue.BackColor = System.Drawing.SystemColors.Window
		Me.txtSearchValue.CausesValidation = True
		Me.txtSearchValue.Enabled = True
		Me.txtSearchValue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSearchValue.HideSelection = True
		Me.txtSearchValue.ReadOnly = False
		Me.txtSearchValue.MaxLength = 0
		Me.txtSearchValue.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSearchValue.Multiline = False
		Me.txtSearchValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSearchValue.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtSearchValue.TabStop = True
		Me.txtSearchValue.Visible = True
		Me.txtSearchValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtSearchValue.Name = "txtSearchValue"
		Me.chkExtendedList.Text = "&Extended list"
		Me.chkExtendedList.Size = New System.Drawing.Size(121, 25)
		Me.chkExtendedList.Location = New System.Drawing.Point(8, 35)
		Me.chkExtendedList.TabIndex = 2
		Me.chkExtendedList.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkExtendedList.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkExtendedList.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkExtendedList.BackColor = System.Drawing.SystemColors.Control
		Me.chkExtendedList.CausesValidation = True
		Me.chkExtendedList.Enabled = True
		Me.chkExtendedList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExtendedList.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkExtendedList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkExtendedList.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkExtendedList.TabStop = True
		Me.chkExtendedList.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkExtendedList.Visible = True
		Me.chkExtendedList.Name = "chkExtendedList"
		Me.Label2.Text = "&Search"
		Me.Label2.Size = New System.Drawing.Size(49, 17)
		Me.Label2.Location = New System.Drawing.Point(8, 287)
		Me.Label2.TabIndex = 11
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
		Me.Label1.Text = "Code"
		Me.Label1.Size = New System.Drawing.Size(33, 17)
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.TabIndex = 10
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = False
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClose.Text = "&OK"
		Me.cmdClose.Size = New System.Drawing.Size(113, 25)
		Me.cmdClose.Location = New System.Drawing.Point(510, 346)
		Me.cmdClose.TabIndex = 7
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.CausesValidation = True
		Me.cmdClose.Enabled = True
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.TabStop = True
		Me.cmdClose.Name = "cmdClose"
		Me.cmdOrgMoveLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOrgMoveLeft.Text = "<--"
		Me.cmdOrgMoveLeft.Size = New System.Drawing.Size(41, 25)
		Me.cmdOrgMoveLeft.Location = New System.Drawing.Point(328, 184)
		Me.cmdOrgMoveLeft.TabIndex = 5
		Me.cmdOrgMoveLeft.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOrgMoveLeft.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOrgMoveLeft.CausesValidation = True
		Me.cmdOrgMoveLeft.Enabled = True
		Me.cmdOrgMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOrgMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOrgMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOrgMoveLeft.TabStop = True
		Me.cmdOrgMoveLeft.Name = "cmdOrgMoveLeft"
		Me.cmdOrgMoveRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOrgMoveRight.Text = "-->"
		Me.cmdOrgMoveRight.Size = New System.Drawing.Size(41, 25)
		Me.cmdOrgMoveRight.Location = New System.Drawing.Point(328, 128)
		Me.cmdOrgMoveRight.TabIndex = 4
		Me.cmdOrgMoveRight.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOrgMoveRight.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOrgMoveRight.CausesValidation = True
		Me.cmdOrgMoveRight.Enabled = True
		Me.cmdOrgMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOrgMoveRight.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOrgMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOrgMoveRight.TabStop = True
		Me.cmdOrgMoveRight.Name = "cmdOrgMoveRight"
		Me.lblInstructions.Text = "Make your selections by double-clicking or by typing the codes and pressing <Ente" & _
	"r> after each one."
		Me.lblInstructions.Size = New System.Drawing.Size(609, 32)
		Me.lblInstructions.Location = New System.Drawing.Point(17, 27)
		Me.lblInstructions.TabIndex = 15
		Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstructions.Enabled = True
		Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstructions.UseMnemonic = True
		Me.lblInstructions.Visible = True
		Me.lblInstructions.AutoSize = False
		Me.lblInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblInstructions.Name = "lblInstructions"
		Me.Label3.Text = "Select the organisms that you would like to include in the analysis."
		Me.Label3.Size = New System.Drawing.Size(608, 17)
		Me.Label3.Location = New System.Drawing.Point(16, 8)
		Me.Label3.TabIndex = 13
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = False
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.Controls.Add(Frame2)
		Me.Controls.Add(Frame1)
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(cmdOrgMoveLeft)
		Me.Controls.Add(cmdOrgMoveRight)
		Me.Controls.Add(lblInstructions)
		Me.Controls.Add(Label3)
		Me.Frame2.Controls.Add(cmdClearList)
		Me.Frame2.Controls.Add(chkGroupOrganisms)
		Me.Frame2.Controls.Add(lstAnalysisOrganisms)
		Me.Frame1.Controls.Add(chkOrganismGroups)
		Me.Frame1.Controls.Add(txtOrganismCode)
		Me.Frame1.Controls.Add(lstOrganismList)
		Me.Frame1.Controls.Add(txtSearchValue)
		Me.Frame1.Controls.Add(chkExtendedList)
		Me.Frame1.Controls.Add(Label2)
		Me.Frame1.Controls.Add(Label1)
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
