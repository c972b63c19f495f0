Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataFilesConvert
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
	Public WithEvents txtIdentifierLength As System.Windows.Forms.TextBox
	Public WithEvents txtSecretWord As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents fraHash As System.Windows.Forms.GroupBox
	Public WithEvents lblNote1 As System.Windows.Forms.Label
	Public WithEvents lblNote2 As System.Windows.Forms.Label
	Public WithEvents fraUpdate As System.Windows.Forms.GroupBox
	Public WithEvents cmdConvertDataFile As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents _cmdBrowseFiles_1 As System.Windows.Forms.Button
	Public WithEvents _cmdBrowseFiles_0 As System.Windows.Forms.Button
	Public WithEvents _txtFileNameAndPath_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtFileNameAndPath_0 As System.Windows.Forms.TextBox
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public WithEvents lblHash1 As System.Windows.Forms.Label
	Public WithEvents lblHash2 As System.Windows.Forms.Label
	Public WithEvents lblUpdate2 As System.Windows.Forms.Label
	Public WithEvents lblUpdate1 As System.Windows.Forms.Label
	Public WithEvents lblFile2 As System.Windows.Forms.Label
	Public WithEvents lblFile1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents lblRecordCount As System.Windows.Forms.Label
	Public WithEvents cmdBrowseFiles As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents txtFileNameAndPath As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
 Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDataFilesConvert))
 Me.components = New System.ComponentModel.Container()
 Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
 Me.fraHash = New System.Windows.Forms.GroupBox
 Me.txtIdentifierLength = New System.Windows.Forms.TextBox
 Me.txtSecretWord = New System.Windows.Forms.TextBox
 Me.Label4 = New System.Windows.Forms.Label
 Me.Label3 = New System.Windows.Forms.Label
 Me.Label2 = New System.Windows.Forms.Label
 Me.Label1 = New System.Windows.Forms.Label
 Me.Label8 = New System.Windows.Forms.Label
 Me.Label7 = New System.Windows.Forms.Label
 Me.fraUpdate = New System.Windows.Forms.GroupBox
 Me.lblNote1 = New System.Windows.Forms.Label
 Me.lblNote2 = New System.Windows.Forms.Label
 Me.cmdConvertDataFile = New System.Windows.Forms.Button
 Me.cmdCancel = New System.Windows.Forms.Button
 Me.Frame1 = New System.Windows.Forms.GroupBox
 Me._cmdBrowseFiles_1 = New System.Windows.Forms.Button
 Me._cmdBrowseFiles_0 = New System.Windows.Forms.Button
 Me._txtFileNameAndPath_1 = New System.Windows.Forms.TextBox
 Me._txtFileNameAndPath_0 = New System.Windows.Forms.TextBox
 Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog
 Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog
 Me.lblHash1 = New System.Windows.Forms.Label
 Me.lblHash2 = New System.Windows.Forms.Label
 Me.lblUpdate2 = New System.Windows.Forms.Label
 Me.lblUpdate1 = New System.Windows.Forms.Label
 Me.lblFile2 = New System.Windows.Forms.Label
 Me.lblFile1 = New System.Windows.Forms.Label
 Me.lblRecordCount = New System.Windows.Forms.Label
 Me.cmdBrowseFiles = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
 Me.txtFileNameAndPath = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
 Me.fraHash.SuspendLayout()
 Me.fraUpdate.SuspendLayout()
 Me.Frame1.SuspendLayout()
 Me.SuspendLayout()
 Me.ToolTip1.Active = True
 CType(Me.cmdBrowseFiles, System.ComponentModel.ISupportInitialize).BeginInit()
 CType(Me.txtFileNameAndPath, System.ComponentModel.ISupportInitialize).BeginInit()
 Me.Text = "Convert data files"
 Me.ClientSize = New System.Drawing.Size(575, 342)
 Me.Location = New System.Drawing.Point(23, 204)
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
 Me.Name = "frmDataFilesConvert"
 Me.fraHash.Size = New System.Drawing.Size(561, 126)
 Me.fraHash.Location = New System.Drawing.Point(63, 177)
 Me.fraHash.TabIndex = 13
 Me.fraHash.Visible = False
 Me.fraHash.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.fraHash.BackColor = System.Drawing.SystemColors.Control
 Me.fraHash.Enabled = True
 Me.fraHash.ForeColor = System.Drawing.SystemColors.ControlText
 Me.fraHash.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.fraHash.Padding = New System.Windows.Forms.Padding(0)
 Me.fraHash.Name = "fraHash"
 Me.txtIdentifierLength.AutoSize = False
 Me.txtIdentifierLength.Size = New System.Drawing.Size(40, 19)
 Me.txtIdentifierLength.Location = New System.Drawing.Point(142, 33)
 Me.txtIdentifierLength.TabIndex = 24
 Me.txtIdentifierLength.Text = "txtIdentifierLength"
 Me.txtIdentifierLength.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.txtIdentifierLength.AcceptsReturn = True
 Me.txtIdentifierLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
 Me.txtIdentifierLength.BackColor = System.Drawing.SystemColors.Window
 Me.txtIdentifierLength.CausesValidation = True
 Me.txtIdentifierLength.Enabled = True
 Me.txtIdentifierLength.ForeColor = System.Drawing.SystemColors.WindowText
 Me.txtIdentifierLength.HideSelection = True
 Me.txtIdentifierLength.ReadOnly = False
 Me.txtIdentifierLength.MaxLength = 0
 Me.txtIdentifierLength.Cursor = System.Windows.Forms.Cursors.IBeam
 Me.txtIdentifierLength.MultiLine = False
 Me.txtIdentifierLength.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.txtIdentifierLength.ScrollBars = System.Windows.Forms.ScrollBars.None
 Me.txtIdentifierLength.TabStop = True
 Me.txtIdentifierLength.Visible = True
 Me.txtIdentifierLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
 Me.txtIdentifierLength.Name = "txtIdentifierLength"
 Me.txtSecretWord.AutoSize = False
 Me.txtSecretWord.Size = New System.Drawing.Size(114, 19)
 Me.txtSecretWord.Location = New System.Drawing.Point(142, 54)
 Me.txtSecretWord.TabIndex = 22
 Me.txtSecretWord.Text = "txtSecretWord"
 Me.txtSecretWord.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.txtSecretWord.AcceptsReturn = True
 Me.txtSecretWord.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
 Me.txtSecretWord.BackColor = System.Drawing.SystemColors.Window
 Me.txtSecretWord.CausesValidation = True
 Me.txtSecretWord.Enabled = True
 Me.txtSecretWord.ForeColor = System.Drawing.SystemColors.WindowText
 Me.txtSecretWord.HideSelection = True
 Me.txtSecretWord.ReadOnly = False
 Me.txtSecretWord.MaxLength = 0
 Me.txtSecretWord.Cursor = System.Windows.Forms.Cursors.IBeam
 Me.txtSecretWord.MultiLine = False
 Me.txtSecretWord.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.txtSecretWord.ScrollBars = System.Windows.Forms.ScrollBars.None
 Me.txtSecretWord.TabStop = True
 Me.txtSecretWord.Visible = True
 Me.txtSecretWord.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
 Me.txtSecretWord.Name = "txtSecretWord"
 Me.Label4.Text = "Optional"
 Me.Label4.Size = New System.Drawing.Size(135, 16)
 Me.Label4.Location = New System.Drawing.Point(265, 56)
 Me.Label4.TabIndex = 25
 Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.Label4.BackColor = System.Drawing.SystemColors.Control
 Me.Label4.Enabled = True
 Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
 Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
 Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.Label4.UseMnemonic = True
 Me.Label4.Visible = True
 Me.Label4.AutoSize = False
 Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.Label4.Name = "Label4"
 Me.Label3.Text = "Secret word"
 Me.Label3.Size = New System.Drawing.Size(106, 22)
 Me.Label3.Location = New System.Drawing.Point(42, 55)
 Me.Label3.TabIndex = 23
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
 Me.Label2.Text = "Length"
 Me.Label2.Size = New System.Drawing.Size(106, 16)
 Me.Label2.Location = New System.Drawing.Point(42, 36)
 Me.Label2.TabIndex = 21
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
 Me.Label1.Text = "This routine will replace the original patient and specimen numbers by a new conf" & _
"idential patient identifier."
 Me.Label1.Size = New System.Drawing.Size(537, 33)
 Me.Label1.Location = New System.Drawing.Point(16, 16)
 Me.Label1.TabIndex = 20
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
 Me.Label8.Text = "The new file will include only the month and year of birth."
 Me.Label8.Size = New System.Drawing.Size(537, 25)
 Me.Label8.Location = New System.Drawing.Point(16, 99)
 Me.Label8.TabIndex = 18
 Me.Label8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.Label8.BackColor = System.Drawing.SystemColors.Control
 Me.Label8.Enabled = True
 Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
 Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
 Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.Label8.UseMnemonic = True
 Me.Label8.Visible = True
 Me.Label8.AutoSize = False
 Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.Label8.Name = "Label8"
 Me.Label7.Text = "The new file will not include patient names."
 Me.Label7.Size = New System.Drawing.Size(537, 25)
 Me.Label7.Location = New System.Drawing.Point(16, 81)
 Me.Label7.TabIndex = 17
 Me.Label7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.Label7.BackColor = System.Drawing.SystemColors.Control
 Me.Label7.Enabled = True
 Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
 Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
 Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.Label7.UseMnemonic = True
 Me.Label7.Visible = True
 Me.Label7.AutoSize = False
 Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.Label7.Name = "Label7"
 Me.fraUpdate.Size = New System.Drawing.Size(561, 113)
 Me.fraUpdate.Location = New System.Drawing.Point(8, 200)
 Me.fraUpdate.TabIndex = 12
 Me.fraUpdate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.fraUpdate.BackColor = System.Drawing.SystemColors.Control
 Me.fraUpdate.Enabled = True
 Me.fraUpdate.ForeColor = System.Drawing.SystemColors.ControlText
 Me.fraUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.fraUpdate.Visible = True
 Me.fraUpdate.Padding = New System.Windows.Forms.Padding(0)
 Me.fraUpdate.Name = "fraUpdate"
 Me.lblNote1.Text = "Warning:  In CALNEVIO for DOS, results from disk diffusion, MIC, and ETest were save" & _
"d in separate data files.  In CALNEVIO, all results are saved in one file."
 Me.lblNote1.Size = New System.Drawing.Size(545, 41)
 Me.lblNote1.Location = New System.Drawing.Point(8, 16)
 Me.lblNote1.TabIndex = 15
 Me.lblNote1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblNote1.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblNote1.BackColor = System.Drawing.SystemColors.Control
 Me.lblNote1.Enabled = True
 Me.lblNote1.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblNote1.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblNote1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblNote1.UseMnemonic = True
 Me.lblNote1.Visible = True
 Me.lblNote1.AutoSize = False
 Me.lblNote1.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblNote1.Name = "lblNote1"
 Me.lblNote2.Text = "However, this conversion routine does not permit the combination of the separate D" & _
"OS files into one file, so please convert the files separately, giving a distinct" & _
" name to each new file."
 Me.lblNote2.Size = New System.Drawing.Size(545, 41)
 Me.lblNote2.Location = New System.Drawing.Point(8, 64)
 Me.lblNote2.TabIndex = 14
 Me.lblNote2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblNote2.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblNote2.BackColor = System.Drawing.SystemColors.Control
 Me.lblNote2.Enabled = True
 Me.lblNote2.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblNote2.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblNote2.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblNote2.UseMnemonic = True
 Me.lblNote2.Visible = True
 Me.lblNote2.AutoSize = False
 Me.lblNote2.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblNote2.Name = "lblNote2"
 Me.cmdConvertDataFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
 Me.cmdConvertDataFile.Text = "Con&vert"
 Me.cmdConvertDataFile.Enabled = False
 Me.cmdConvertDataFile.Size = New System.Drawing.Size(105, 25)
 Me.cmdConvertDataFile.Location = New System.Drawing.Point(345, 160)
 Me.cmdConvertDataFile.TabIndex = 8
 Me.cmdConvertDataFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.cmdConvertDataFile.BackColor = System.Drawing.SystemColors.Control
 Me.cmdConvertDataFile.CausesValidation = True
 Me.cmdConvertDataFile.ForeColor = System.Drawing.SystemColors.ControlText
 Me.cmdConvertDataFile.Cursor = System.Windows.Forms.Cursors.Default
 Me.cmdConvertDataFile.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.cmdConvertDataFile.TabStop = True
 Me.cmdConvertDataFile.Name = "cmdConvertDataFile"
 Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
 Me.cmdCancel.Text = "&Cancel"
 Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
 Me.cmdCancel.Location = New System.Drawing.Point(456, 160)
 Me.cmdCancel.TabIndex = 9
 Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
 Me.cmdCancel.CausesValidation = True
 Me.cmdCancel.Enabled = True
 Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
 Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
 Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.cmdCancel.TabStop = True
 Me.cmdCancel.Name = "cmdCancel"
 Me.Frame1.Size = New System.Drawing.Size(561, 145)
 Me.Frame1.Location = New System.Drawing.Point(8, 0)
 Me.Frame1.TabIndex = 0
 Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.Frame1.BackColor = System.Drawing.SystemColors.Control
 Me.Frame1.Enabled = True
 Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
 Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.Frame1.Visible = True
 Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
 Me.Frame1.Name = "Frame1"
 Me._cmdBrowseFiles_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
 Me._cmdBrowseFiles_1.Text = "B&rowse"
 Me._cmdBrowseFiles_1.Size = New System.Drawing.Size(105, 25)
 Me._cmdBrowseFiles_1.Location = New System.Drawing.Point(448, 112)
 Me._cmdBrowseFiles_1.TabIndex = 7
 Me._cmdBrowseFiles_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me._cmdBrowseFiles_1.BackColor = System.Drawing.SystemColors.Control
 Me._cmdBrowseFiles_1.CausesValidation = True
 Me._cmdBrowseFiles_1.Enabled = True
 Me._cmdBrowseFiles_1.ForeColor = System.Drawing.SystemColors.ControlText
 Me._cmdBrowseFiles_1.Cursor = System.Windows.Forms.Cursors.Default
 Me._cmdBrowseFiles_1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me._cmdBrowseFiles_1.TabStop = True
 Me._cmdBrowseFiles_1.Name = "_cmdBrowseFiles_1"
 Me._cmdBrowseFiles_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
 Me._cmdBrowseFiles_0.Text = "&Browse"
 Me._cmdBrowseFiles_0.Size = New System.Drawing.Size(105, 25)
 Me._cmdBrowseFiles_0.Location = New System.Drawing.Point(448, 80)
 Me._cmdBrowseFiles_0.TabIndex = 4
 Me._cmdBrowseFiles_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me._cmdBrowseFiles_0.BackColor = System.Drawing.SystemColors.Control
 Me._cmdBrowseFiles_0.CausesValidation = True
 Me._cmdBrowseFiles_0.Enabled = True
 Me._cmdBrowseFiles_0.ForeColor = System.Drawing.SystemColors.ControlText
 Me._cmdBrowseFiles_0.Cursor = System.Windows.Forms.Cursors.Default
 Me._cmdBrowseFiles_0.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me._cmdBrowseFiles_0.TabStop = True
 Me._cmdBrowseFiles_0.Name = "_cmdBrowseFiles_0"
 Me._txtFileNameAndPath_1.AutoSize = False
 Me._txtFileNameAndPath_1.Size = New System.Drawing.Size(289, 19)
 Me._txtFileNameAndPath_1.Location = New System.Drawing.Point(136, 112)
 Me._txtFileNameAndPath_1.TabIndex = 6
 Me._txtFileNameAndPath_1.Text = "txtFileNameAndPath(1)"
 Me._txtFileNameAndPath_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me._txtFileNameAndPath_1.AcceptsReturn = True
 Me._txtFileNameAndPath_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
 Me._txtFileNameAndPath_1.BackColor = System.Drawing.SystemColors.Window
 Me._txtFileNameAndPath_1.CausesValidation = True
 Me._txtFileNameAndPath_1.Enabled = True
 Me._txtFileNameAndPath_1.ForeColor = System.Drawing.SystemColors.WindowText
 Me._txtFileNameAndPath_1.HideSelection = True
 Me._txtFileNameAndPath_1.ReadOnly = False
 Me._txtFileNameAndPath_1.MaxLength = 0
 Me._txtFileNameAndPath_1.Cursor = System.Windows.Forms.Cursors.IBeam
 Me._txtFileNameAndPath_1.MultiLine = False
 Me._txtFileNameAndPath_1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me._txtFileNameAndPath_1.ScrollBars = System.Windows.Forms.ScrollBars.None
 Me._txtFileNameAndPath_1.TabStop = True
 Me._txtFileNameAndPath_1.Visible = True
 Me._txtFileNameAndPath_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
 Me._txtFileNameAndPath_1.Name = "_txtFileNameAndPath_1"
 Me._txtFileNameAndPath_0.AutoSize = False
 Me._txtFileNameAndPath_0.Size = New System.Drawing.Size(289, 19)
 Me._txtFileNameAndPath_0.Location = New System.Drawing.Point(136, 80)
 Me._txtFileNameAndPath_0.TabIndex = 3
 Me._txtFileNameAndPath_0.Text = "txtFileNameAndPath(0)"
 Me._txtFileNameAndPath_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me._txtFileNameAndPath_0.AcceptsReturn = True
 Me._txtFileNameAndPath_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
 Me._txtFileNameAndPath_0.BackColor = System.Drawing.SystemColors.Window
 Me._txtFileNameAndPath_0.CausesValidation = True
 Me._txtFileNameAndPath_0.Enabled = True
 Me._txtFileNameAndPath_0.ForeColor = System.Drawing.SystemColors.WindowText
 Me._txtFileNameAndPath_0.HideSelection = True
 Me._txtFileNameAndPath_0.ReadOnly = False
 Me._txtFileNameAndPath_0.MaxLength = 0
 Me._txtFileNameAndPath_0.Cursor = System.Windows.Forms.Cursors.IBeam
 Me._txtFileNameAndPath_0.MultiLine = False
 Me._txtFileNameAndPath_0.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me._txtFileNameAndPath_0.ScrollBars = System.Windows.Forms.ScrollBars.None
 Me._txtFileNameAndPath_0.TabStop = True
 Me._txtFileNameAndPath_0.Visible = True
 Me._txtFileNameAndPath_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
 Me._txtFileNameAndPath_0.Name = "_txtFileNameAndPath_0"
 Me.lblHash1.Text = "The purpose of this routine is to create copies of your data files which maintain p" & _
"atient confidentiality."
 Me.lblHash1.Size = New System.Drawing.Size(545, 25)
 Me.lblHash1.Location = New System.Drawing.Point(112, 32)
 Me.lblHash1.TabIndex = 19
 Me.lblHash1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblHash1.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblHash1.BackColor = System.Drawing.SystemColors.Control
 Me.lblHash1.Enabled = True
 Me.lblHash1.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblHash1.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblHash1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblHash1.UseMnemonic = True
 Me.lblHash1.Visible = True
 Me.lblHash1.AutoSize = False
 Me.lblHash1.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblHash1.Name = "lblHash1"
 Me.lblHash2.Text = "Enter the name of the CALNEVIO data file and a name for the new data file."
 Me.lblHash2.Size = New System.Drawing.Size(545, 25)
 Me.lblHash2.Location = New System.Drawing.Point(104, 56)
 Me.lblHash2.TabIndex = 16
 Me.lblHash2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblHash2.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblHash2.BackColor = System.Drawing.SystemColors.Control
 Me.lblHash2.Enabled = True
 Me.lblHash2.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblHash2.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblHash2.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblHash2.UseMnemonic = True
 Me.lblHash2.Visible = True
 Me.lblHash2.AutoSize = False
 Me.lblHash2.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblHash2.Name = "lblHash2"
 Me.lblUpdate2.Text = "The conversion will use the antibiotics defined for the current laboratory."
 Me.lblUpdate2.Size = New System.Drawing.Size(545, 25)
 Me.lblUpdate2.Location = New System.Drawing.Point(8, 48)
 Me.lblUpdate2.TabIndex = 11
 Me.lblUpdate2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblUpdate2.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblUpdate2.BackColor = System.Drawing.SystemColors.Control
 Me.lblUpdate2.Enabled = True
 Me.lblUpdate2.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblUpdate2.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblUpdate2.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblUpdate2.UseMnemonic = True
 Me.lblUpdate2.Visible = True
 Me.lblUpdate2.AutoSize = False
 Me.lblUpdate2.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblUpdate2.Name = "lblUpdate2"
 Me.lblUpdate1.Text = "Enter the name of the CALNEVIO for DOS data file and a name for the new CALNEVIO data" & _
" file."
 Me.lblUpdate1.Size = New System.Drawing.Size(545, 25)
 Me.lblUpdate1.Location = New System.Drawing.Point(8, 16)
 Me.lblUpdate1.TabIndex = 1
 Me.lblUpdate1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblUpdate1.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblUpdate1.BackColor = System.Drawing.SystemColors.Control
 Me.lblUpdate1.Enabled = True
 Me.lblUpdate1.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblUpdate1.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblUpdate1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblUpdate1.UseMnemonic = True
 Me.lblUpdate1.Visible = True
 Me.lblUpdate1.AutoSize = False
 Me.lblUpdate1.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblUpdate1.Name = "lblUpdate1"
 Me.lblFile2.Text = DataFileFormats.CALNEVIO
 Me.lblFile2.Size = New System.Drawing.Size(121, 25)
 Me.lblFile2.Location = New System.Drawing.Point(8, 112)
 Me.lblFile2.TabIndex = 5
 Me.lblFile2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblFile2.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblFile2.BackColor = System.Drawing.SystemColors.Control
 Me.lblFile2.Enabled = True
 Me.lblFile2.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblFile2.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblFile2.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblFile2.UseMnemonic = True
 Me.lblFile2.Visible = True
 Me.lblFile2.AutoSize = False
 Me.lblFile2.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblFile2.Name = "lblFile2"
 Me.lblFile1.Text = "CALNEVIO for DOS"
 Me.lblFile1.Size = New System.Drawing.Size(121, 25)
 Me.lblFile1.Location = New System.Drawing.Point(8, 80)
 Me.lblFile1.TabIndex = 2
 Me.lblFile1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblFile1.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblFile1.BackColor = System.Drawing.SystemColors.Control
 Me.lblFile1.Enabled = True
 Me.lblFile1.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblFile1.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblFile1.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblFile1.UseMnemonic = True
 Me.lblFile1.Visible = True
 Me.lblFile1.AutoSize = False
 Me.lblFile1.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblFile1.Name = "lblFile1"
 Me.lblRecordCount.Text = "lblRecordCount"
 Me.lblRecordCount.Size = New System.Drawing.Size(321, 17)
 Me.lblRecordCount.Location = New System.Drawing.Point(8, 160)
 Me.lblRecordCount.TabIndex = 10
 Me.lblRecordCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
 Me.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
 Me.lblRecordCount.BackColor = System.Drawing.SystemColors.Control
 Me.lblRecordCount.Enabled = True
 Me.lblRecordCount.ForeColor = System.Drawing.SystemColors.ControlText
 Me.lblRecordCount.Cursor = System.Windows.Forms.Cursors.Default
 Me.lblRecordCount.RightToLeft = System.Windows.Forms.RightToLeft.No
 Me.lblRecordCount.UseMnemonic = True
 Me.lblRecordCount.Visible = True
 Me.lblRecordCount.AutoSize = False
 Me.lblRecordCount.BorderStyle = System.Windows.Forms.BorderStyle.None
 Me.lblRecordCount.Name = "lblRecordCount"
 Me.Controls.Add(fraHash)
 Me.Controls.Add(fraUpdate)
 Me.Controls.Add(cmdConvertDataFile)
 Me.Controls.Add(cmdCancel)
 Me.Controls.Add(Frame1)
 Me.Controls.Add(lblRecordCount)
 Me.fraHash.Controls.Add(txtIdentifierLength)
 Me.fraHash.Controls.Add(txtSecretWord)
 Me.fraHash.Controls.Add(Label4)
 Me.fraHash.Controls.Add(Label3)
 Me.fraHash.Controls.Add(Label2)
 Me.fraHash.Controls.Add(Label1)
 Me.fraHash.Controls.Add(Label8)
 Me.fraHash.Controls.Add(Label7)
 Me.fraUpdate.Controls.Add(lblNote1)
 Me.fraUpdate.Controls.Add(lblNote2)
 Me.Frame1.Controls.Add(_cmdBrowseFiles_1)
 Me.Frame1.Controls.Add(_cmdBrowseFiles_0)
 Me.Frame1.Controls.Add(_txtFileNameAndPath_1)
 Me.Frame1.Controls.Add(_txtFileNameAndPath_0)
 Me.Frame1.Controls.Add(lblHash1)
 Me.Frame1.Controls.Add(lblHash2)
 Me.Frame1.Controls.Add(lblUpdate2)
 Me.Frame1.Controls.Add(lblUpdate1)
 Me.Frame1.Controls.Add(lblFile2)
 Me.Frame1.Controls.Add(lblFile1)
 Me.cmdBrowseFiles.SetIndex(_cmdBrowseFiles_1, CType(1, Short))
 Me.cmdBrowseFiles.SetIndex(_cmdBrowseFiles_0, CType(0, Short))
 Me.txtFileNameAndPath.SetIndex(_txtFileNameAndPath_1, CType(1, Short))
 Me.txtFileNameAndPath.SetIndex(_txtFileNameAndPath_0, CType(0, Short))
 CType(Me.txtFileNameAndPath, System.ComponentModel.ISupportInitialize).EndInit()
 CType(Me.cmdBrowseFiles, System.ComponentModel.ISupportInitialize).EndInit()
 Me.fraHash.ResumeLayout(False)
 Me.fraUpdate.ResumeLayout(False)
 Me.Frame1.ResumeLayout(False)
 Me.ResumeLayout(False)
 Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
