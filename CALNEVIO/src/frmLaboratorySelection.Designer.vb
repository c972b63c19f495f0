Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLaboratorySelection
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
    Public WithEvents cmdSelectLanguage As System.Windows.Forms.Button
    Public WithEvents cmdSelectFonts As System.Windows.Forms.Button
    Public WithEvents _Frame2_2 As System.Windows.Forms.Panel
    Public WithEvents _cmdLaboratoryAction_5 As System.Windows.Forms.Button
    Public WithEvents _cmdLaboratoryAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdLaboratoryAction_2 As System.Windows.Forms.Button
    Public WithEvents _cmdLaboratoryAction_4 As System.Windows.Forms.Button
    Public WithEvents _cmdLaboratoryAction_3 As System.Windows.Forms.Button
    Public WithEvents _Frame2_1 As System.Windows.Forms.Panel
    Public WithEvents _cmdLaboratoryAction_0 As System.Windows.Forms.Button
    Public WithEvents _Frame2_0 As System.Windows.Forms.Panel
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents filConfigFiles As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Public WithEvents lstConfigFiles As System.Windows.Forms.ListBox
    Public WithEvents lblConfigurationFilePath As System.Windows.Forms.Label
    Public WithEvents lblCountryCode As System.Windows.Forms.Label
    Public WithEvents lblLaboratoryCode As System.Windows.Forms.Label
    Public WithEvents lblLaboratoryName As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Frame2 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents cmdLaboratoryAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLaboratorySelection))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._Frame2_2 = New System.Windows.Forms.Panel
        Me.cmdSelectLanguage = New System.Windows.Forms.Button
        Me.cmdSelectFonts = New System.Windows.Forms.Button
        Me._Frame2_1 = New System.Windows.Forms.Panel
        Me._cmdLaboratoryAction_4 = New System.Windows.Forms.Button
        Me._cmdLaboratoryAction_5 = New System.Windows.Forms.Button
        Me._cmdLaboratoryAction_1 = New System.Windows.Forms.Button
        Me._cmdLaboratoryAction_2 = New System.Windows.Forms.Button
        Me._cmdLaboratoryAction_3 = New System.Windows.Forms.Button
        Me._Frame2_0 = New System.Windows.Forms.Panel
        Me._cmdLaboratoryAction_0 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.filConfigFiles = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.lstConfigFiles = New System.Windows.Forms.ListBox
        Me.lblConfigurationFilePath = New System.Windows.Forms.Label
        Me.lblCountryCode = New System.Windows.Forms.Label
        Me.lblLaboratoryCode = New System.Windows.Forms.Label
        Me.lblLaboratoryName = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Frame2 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.cmdLaboratoryAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me._Frame2_2.SuspendLayout()
        Me._Frame2_1.SuspendLayout()
        Me._Frame2_0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdLaboratoryAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_Frame2_2
        '
        Me._Frame2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Frame2_2.BackColor = System.Drawing.SystemColors.Control
        Me._Frame2_2.Controls.Add(Me.cmdSelectLanguage)
        Me._Frame2_2.Controls.Add(Me.cmdSelectFonts)
        Me._Frame2_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame2_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame2_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.SetIndex(Me._Frame2_2, CType(2, Short))
        Me._Frame2_2.Location = New System.Drawing.Point(575, 410)
        Me._Frame2_2.Name = "_Frame2_2"
        Me._Frame2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame2_2.Size = New System.Drawing.Size(217, 66)
        Me._Frame2_2.TabIndex = 9
        '
        'cmdSelectLanguage
        '
        Me.cmdSelectLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectLanguage.Enabled = False
        Me.cmdSelectLanguage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectLanguage.Location = New System.Drawing.Point(8, 1)
        Me.cmdSelectLanguage.Name = "cmdSelectLanguage"
        Me.cmdSelectLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectLanguage.Size = New System.Drawing.Size(201, 25)
        Me.cmdSelectLanguage.TabIndex = 16
        Me.cmdSelectLanguage.Text = "Select &language"
        Me.cmdSelectLanguage.UseVisualStyleBackColor = False
        '
        'cmdSelectFonts
        '
        Me.cmdSelectFonts.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectFonts.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectFonts.Enabled = False
        Me.cmdSelectFonts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectFonts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFonts.Location = New System.Drawing.Point(8, 34)
        Me.cmdSelectFonts.Name = "cmdSelectFonts"
        Me.cmdSelectFonts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectFonts.Size = New System.Drawing.Size(201, 25)
        Me.cmdSelectFonts.TabIndex = 15
        Me.cmdSelectFonts.Text = "Select &fonts"
        Me.cmdSelectFonts.UseVisualStyleBackColor = False
        '
        '_Frame2_1
        '
        Me._Frame2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Frame2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Frame2_1.Controls.Add(Me._cmdLaboratoryAction_4)
        Me._Frame2_1.Controls.Add(Me._cmdLaboratoryAction_5)
        Me._Frame2_1.Controls.Add(Me._cmdLaboratoryAction_1)
        Me._Frame2_1.Controls.Add(Me._cmdLaboratoryAction_2)
        Me._Frame2_1.Controls.Add(Me._cmdLaboratoryAction_3)
        Me._Frame2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.SetIndex(Me._Frame2_1, CType(1, Short))
        Me._Frame2_1.Location = New System.Drawing.Point(574, 65)
        Me._Frame2_1.Name = "_Frame2_1"
        Me._Frame2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame2_1.Size = New System.Drawing.Size(217, 216)
        Me._Frame2_1.TabIndex = 8
        '
        '_cmdLaboratoryAction_4
        '
        Me._cmdLaboratoryAction_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_4, CType(4, Short))
        Me._cmdLaboratoryAction_4.Location = New System.Drawing.Point(7, 173)
        Me._cmdLaboratoryAction_4.Name = "_cmdLaboratoryAction_4"
        Me._cmdLaboratoryAction_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_4.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_4.TabIndex = 11
        Me._cmdLaboratoryAction_4.Text = "&Delete laboratory"
        Me._cmdLaboratoryAction_4.UseVisualStyleBackColor = False
        '
        '_cmdLaboratoryAction_5
        '
        Me._cmdLaboratoryAction_5.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_5, CType(5, Short))
        Me._cmdLaboratoryAction_5.Location = New System.Drawing.Point(7, 184)
        Me._cmdLaboratoryAction_5.Name = "_cmdLaboratoryAction_5"
        Me._cmdLaboratoryAction_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_5.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_5.TabIndex = 17
        Me._cmdLaboratoryAction_5.Text = "&Update laboratory to EUCAST"
        Me._cmdLaboratoryAction_5.UseVisualStyleBackColor = False
        Me._cmdLaboratoryAction_5.Visible = False
        '
        '_cmdLaboratoryAction_1
        '
        Me._cmdLaboratoryAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_1, CType(1, Short))
        Me._cmdLaboratoryAction_1.Location = New System.Drawing.Point(7, 23)
        Me._cmdLaboratoryAction_1.Name = "_cmdLaboratoryAction_1"
        Me._cmdLaboratoryAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_1.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_1.TabIndex = 13
        Me._cmdLaboratoryAction_1.Text = "&Open laboratory"
        Me._cmdLaboratoryAction_1.UseVisualStyleBackColor = False
        '
        '_cmdLaboratoryAction_2
        '
        Me._cmdLaboratoryAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_2, CType(2, Short))
        Me._cmdLaboratoryAction_2.Location = New System.Drawing.Point(7, 73)
        Me._cmdLaboratoryAction_2.Name = "_cmdLaboratoryAction_2"
        Me._cmdLaboratoryAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_2.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_2.TabIndex = 12
        Me._cmdLaboratoryAction_2.Text = "&Modify laboratory"
        Me._cmdLaboratoryAction_2.UseVisualStyleBackColor = False
        '
        '_cmdLaboratoryAction_3
        '
        Me._cmdLaboratoryAction_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_3, CType(3, Short))
        Me._cmdLaboratoryAction_3.Location = New System.Drawing.Point(7, 123)
        Me._cmdLaboratoryAction_3.Name = "_cmdLaboratoryAction_3"
        Me._cmdLaboratoryAction_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_3.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_3.TabIndex = 10
        Me._cmdLaboratoryAction_3.Text = "Co&py laboratory"
        Me._cmdLaboratoryAction_3.UseVisualStyleBackColor = False
        '
        '_Frame2_0
        '
        Me._Frame2_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Frame2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Frame2_0.Controls.Add(Me._cmdLaboratoryAction_0)
        Me._Frame2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Frame2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Frame2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.SetIndex(Me._Frame2_0, CType(0, Short))
        Me._Frame2_0.Location = New System.Drawing.Point(575, 8)
        Me._Frame2_0.Name = "_Frame2_0"
        Me._Frame2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Frame2_0.Size = New System.Drawing.Size(217, 36)
        Me._Frame2_0.TabIndex = 7
        '
        '_cmdLaboratoryAction_0
        '
        Me._cmdLaboratoryAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdLaboratoryAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdLaboratoryAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdLaboratoryAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLaboratoryAction.SetIndex(Me._cmdLaboratoryAction_0, CType(0, Short))
        Me._cmdLaboratoryAction_0.Location = New System.Drawing.Point(8, 4)
        Me._cmdLaboratoryAction_0.Name = "_cmdLaboratoryAction_0"
        Me._cmdLaboratoryAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdLaboratoryAction_0.Size = New System.Drawing.Size(201, 25)
        Me._cmdLaboratoryAction_0.TabIndex = 14
        Me._cmdLaboratoryAction_0.Text = "&New laboratory"
        Me._cmdLaboratoryAction_0.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmdBrowse)
        Me.Frame1.Controls.Add(Me.filConfigFiles)
        Me.Frame1.Controls.Add(Me.lstConfigFiles)
        Me.Frame1.Controls.Add(Me.lblConfigurationFilePath)
        Me.Frame1.Controls.Add(Me.lblCountryCode)
        Me.Frame1.Controls.Add(Me.lblLaboratoryCode)
        Me.Frame1.Controls.Add(Me.lblLaboratoryName)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 5)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(554, 526)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(8, 492)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(113, 25)
        Me.cmdBrowse.TabIndex = 19
        Me.cmdBrowse.Text = "&Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'filConfigFiles
        '
        Me.filConfigFiles.BackColor = System.Drawing.SystemColors.Window
        Me.filConfigFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.filConfigFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filConfigFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.filConfigFiles.FormattingEnabled = True
        Me.filConfigFiles.Location = New System.Drawing.Point(187, 241)
        Me.filConfigFiles.Name = "filConfigFiles"
        Me.filConfigFiles.Pattern = "*.*"
        Me.filConfigFiles.Size = New System.Drawing.Size(169, 4)
        Me.filConfigFiles.TabIndex = 6
        Me.filConfigFiles.Visible = False
        '
        'lstConfigFiles
        '
        Me.lstConfigFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstConfigFiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstConfigFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstConfigFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstConfigFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstConfigFiles.ItemHeight = 14
        Me.lstConfigFiles.Location = New System.Drawing.Point(6, 47)
        Me.lstConfigFiles.Name = "lstConfigFiles"
        Me.lstConfigFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstConfigFiles.Size = New System.Drawing.Size(530, 440)
        Me.lstConfigFiles.TabIndex = 4
        '
        'lblConfigurationFilePath
        '
        Me.lblConfigurationFilePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblConfigurationFilePath.BackColor = System.Drawing.SystemColors.Control
        Me.lblConfigurationFilePath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConfigurationFilePath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfigurationFilePath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfigurationFilePath.Location = New System.Drawing.Point(129, 497)
        Me.lblConfigurationFilePath.Name = "lblConfigurationFilePath"
        Me.lblConfigurationFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConfigurationFilePath.Size = New System.Drawing.Size(400, 27)
        Me.lblConfigurationFilePath.TabIndex = 18
        Me.lblConfigurationFilePath.Text = "lblConfigurationFilePath"
        '
        'lblCountryCode
        '
        Me.lblCountryCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountryCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountryCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountryCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountryCode.Location = New System.Drawing.Point(10, 14)
        Me.lblCountryCode.Name = "lblCountryCode"
        Me.lblCountryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountryCode.Size = New System.Drawing.Size(74, 33)
        Me.lblCountryCode.TabIndex = 1
        Me.lblCountryCode.Text = "Country code"
        Me.lblCountryCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLaboratoryCode
        '
        Me.lblLaboratoryCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblLaboratoryCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLaboratoryCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLaboratoryCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLaboratoryCode.Location = New System.Drawing.Point(99, 14)
        Me.lblLaboratoryCode.Name = "lblLaboratoryCode"
        Me.lblLaboratoryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLaboratoryCode.Size = New System.Drawing.Size(94, 33)
        Me.lblLaboratoryCode.TabIndex = 2
        Me.lblLaboratoryCode.Text = "Laboratory code"
        Me.lblLaboratoryCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLaboratoryName
        '
        Me.lblLaboratoryName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLaboratoryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLaboratoryName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLaboratoryName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLaboratoryName.Location = New System.Drawing.Point(210, 14)
        Me.lblLaboratoryName.Name = "lblLaboratoryName"
        Me.lblLaboratoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLaboratoryName.Size = New System.Drawing.Size(175, 33)
        Me.lblLaboratoryName.TabIndex = 3
        Me.lblLaboratoryName.Text = "Laboratory name"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(582, 505)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(199, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'frmLaboratorySelection
        '
        Me.AcceptButton = Me._cmdLaboratoryAction_1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(803, 539)
        Me.Controls.Add(Me._Frame2_2)
        Me.Controls.Add(Me._Frame2_1)
        Me.Controls.Add(Me._Frame2_0)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(37, 59)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(819, 578)
        Me.Name = "frmLaboratorySelection"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Laboratory"
        Me._Frame2_2.ResumeLayout(False)
        Me._Frame2_1.ResumeLayout(False)
        Me._Frame2_0.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdLaboratoryAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
