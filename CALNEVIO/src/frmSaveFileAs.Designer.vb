Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmSaveFileAs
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
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmbFileFormats As System.Windows.Forms.ComboBox
    Public WithEvents txtFileName As System.Windows.Forms.TextBox
    Public WithEvents dirFileDirectory As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Public WithEvents filFileList As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Public WithEvents drvFileDrive As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
    Public WithEvents lblFileFormats As System.Windows.Forms.Label
    Public WithEvents lblDirectoryName As System.Windows.Forms.Label
    Public WithEvents lblDrives As System.Windows.Forms.Label
    Public WithEvents lblDirectories As System.Windows.Forms.Label
    Public WithEvents lblFileName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmbFileFormats = New System.Windows.Forms.ComboBox()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.dirFileDirectory = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox()
        Me.filFileList = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox()
        Me.drvFileDrive = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox()
        Me.lblFileFormats = New System.Windows.Forms.Label()
        Me.lblDirectoryName = New System.Windows.Forms.Label()
        Me.lblDrives = New System.Windows.Forms.Label()
        Me.lblDirectories = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(505, 80)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(97, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(505, 50)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(97, 25)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmbFileFormats
        '
        Me.cmbFileFormats.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbFileFormats.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbFileFormats.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFileFormats.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFileFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileFormats.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFileFormats.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFileFormats.Location = New System.Drawing.Point(8, 177)
        Me.cmbFileFormats.Name = "cmbFileFormats"
        Me.cmbFileFormats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFileFormats.Size = New System.Drawing.Size(228, 22)
        Me.cmbFileFormats.TabIndex = 6
        '
        'txtFileName
        '
        Me.txtFileName.AcceptsReturn = True
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFileName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileName.Location = New System.Drawing.Point(7, 25)
        Me.txtFileName.MaxLength = 0
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileName.Size = New System.Drawing.Size(228, 20)
        Me.txtFileName.TabIndex = 1
        Me.txtFileName.Text = "txtFileName"
        '
        'dirFileDirectory
        '
        Me.dirFileDirectory.BackColor = System.Drawing.SystemColors.Window
        Me.dirFileDirectory.Cursor = System.Windows.Forms.Cursors.Default
        Me.dirFileDirectory.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dirFileDirectory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.dirFileDirectory.FormattingEnabled = True
        Me.dirFileDirectory.IntegralHeight = False
        Me.dirFileDirectory.Location = New System.Drawing.Point(254, 48)
        Me.dirFileDirectory.Name = "dirFileDirectory"
        Me.dirFileDirectory.Size = New System.Drawing.Size(228, 96)
        Me.dirFileDirectory.TabIndex = 4
        '
        'filFileList
        '
        Me.filFileList.BackColor = System.Drawing.SystemColors.Window
        Me.filFileList.Cursor = System.Windows.Forms.Cursors.Default
        Me.filFileList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filFileList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.filFileList.FormattingEnabled = True
        Me.filFileList.Location = New System.Drawing.Point(8, 48)
        Me.filFileList.Name = "filFileList"
        Me.filFileList.Pattern = "*.*"
        Me.filFileList.Size = New System.Drawing.Size(228, 74)
        Me.filFileList.TabIndex = 2
        '
        'drvFileDrive
        '
        Me.drvFileDrive.BackColor = System.Drawing.SystemColors.Window
        Me.drvFileDrive.Cursor = System.Windows.Forms.Cursors.Default
        Me.drvFileDrive.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.drvFileDrive.ForeColor = System.Drawing.SystemColors.WindowText
        Me.drvFileDrive.FormattingEnabled = True
        Me.drvFileDrive.Location = New System.Drawing.Point(254, 176)
        Me.drvFileDrive.Name = "drvFileDrive"
        Me.drvFileDrive.Size = New System.Drawing.Size(228, 21)
        Me.drvFileDrive.TabIndex = 8
        '
        'lblFileFormats
        '
        Me.lblFileFormats.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileFormats.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileFormats.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileFormats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileFormats.Location = New System.Drawing.Point(8, 161)
        Me.lblFileFormats.Name = "lblFileFormats"
        Me.lblFileFormats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileFormats.Size = New System.Drawing.Size(185, 17)
        Me.lblFileFormats.TabIndex = 5
        Me.lblFileFormats.Text = "Save as &type:"
        '
        'lblDirectoryName
        '
        Me.lblDirectoryName.BackColor = System.Drawing.SystemColors.Control
        Me.lblDirectoryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDirectoryName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirectoryName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDirectoryName.Location = New System.Drawing.Point(254, 28)
        Me.lblDirectoryName.Name = "lblDirectoryName"
        Me.lblDirectoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDirectoryName.Size = New System.Drawing.Size(343, 17)
        Me.lblDirectoryName.TabIndex = 11
        '
        'lblDrives
        '
        Me.lblDrives.BackColor = System.Drawing.SystemColors.Control
        Me.lblDrives.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDrives.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDrives.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrives.Location = New System.Drawing.Point(254, 161)
        Me.lblDrives.Name = "lblDrives"
        Me.lblDrives.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDrives.Size = New System.Drawing.Size(129, 17)
        Me.lblDrives.TabIndex = 7
        Me.lblDrives.Text = "Dri&ves:"
        '
        'lblDirectories
        '
        Me.lblDirectories.BackColor = System.Drawing.SystemColors.Control
        Me.lblDirectories.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDirectories.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDirectories.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDirectories.Location = New System.Drawing.Point(254, 8)
        Me.lblDirectories.Name = "lblDirectories"
        Me.lblDirectories.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDirectories.Size = New System.Drawing.Size(229, 17)
        Me.lblDirectories.TabIndex = 3
        Me.lblDirectories.Text = "&Folders:"
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileName.Location = New System.Drawing.Point(8, 8)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileName.Size = New System.Drawing.Size(145, 17)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "File &name:"
        '
        'frmSaveFileAs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(611, 218)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmbFileFormats)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.dirFileDirectory)
        Me.Controls.Add(Me.filFileList)
        Me.Controls.Add(Me.drvFileDrive)
        Me.Controls.Add(Me.lblFileFormats)
        Me.Controls.Add(Me.lblDirectoryName)
        Me.Controls.Add(Me.lblDrives)
        Me.Controls.Add(Me.lblDirectories)
        Me.Controls.Add(Me.lblFileName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(167, 90)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveFileAs"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save As"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
