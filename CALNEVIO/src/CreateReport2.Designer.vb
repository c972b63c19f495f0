Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateReport2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.lblReportFilename = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.fraComponents = New System.Windows.Forms.GroupBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmbReportComponents = New System.Windows.Forms.ComboBox()
        Me.filReportComponentList = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox()
        Me.lstReportComponents = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblReportComponentPath = New System.Windows.Forms.Label()
        Me.cmdMoveRight = New System.Windows.Forms.Button()
        Me.cmdMoveLeft = New System.Windows.Forms.Button()
        Me.fraReport = New System.Windows.Forms.GroupBox()
        Me.cmdMoveUp = New System.Windows.Forms.Button()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.lstReportComponentsSelected = New System.Windows.Forms.ListBox()
        Me.lblReportComponentSelectedFilename = New System.Windows.Forms.Label()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.fraComponents.SuspendLayout()
        Me.fraReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtReportName
        '
        Me.txtReportName.AcceptsReturn = True
        Me.txtReportName.BackColor = System.Drawing.SystemColors.Window
        Me.txtReportName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReportName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReportName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportName.Location = New System.Drawing.Point(100, 4)
        Me.txtReportName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtReportName.MaxLength = 0
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReportName.Size = New System.Drawing.Size(207, 20)
        Me.txtReportName.TabIndex = 4
        Me.txtReportName.Text = "txtReportName"
        '
        'lblReportFilename
        '
        Me.lblReportFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportFilename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportFilename.Location = New System.Drawing.Point(12, 24)
        Me.lblReportFilename.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblReportFilename.Name = "lblReportFilename"
        Me.lblReportFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportFilename.Size = New System.Drawing.Size(353, 12)
        Me.lblReportFilename.TabIndex = 5
        Me.lblReportFilename.Text = "lblReportFilename"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 19)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Report name"
        '
        'fraComponents
        '
        Me.fraComponents.BackColor = System.Drawing.SystemColors.Control
        Me.fraComponents.Controls.Add(Me.cmdCopy)
        Me.fraComponents.Controls.Add(Me.cmdDelete)
        Me.fraComponents.Controls.Add(Me.cmdEdit)
        Me.fraComponents.Controls.Add(Me.cmbReportComponents)
        Me.fraComponents.Controls.Add(Me.filReportComponentList)
        Me.fraComponents.Controls.Add(Me.lstReportComponents)
        Me.fraComponents.Controls.Add(Me.Label4)
        Me.fraComponents.Controls.Add(Me.lblReportComponentPath)
        Me.fraComponents.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraComponents.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraComponents.Location = New System.Drawing.Point(11, 46)
        Me.fraComponents.Margin = New System.Windows.Forms.Padding(2)
        Me.fraComponents.Name = "fraComponents"
        Me.fraComponents.Padding = New System.Windows.Forms.Padding(0)
        Me.fraComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraComponents.Size = New System.Drawing.Size(244, 311)
        Me.fraComponents.TabIndex = 6
        Me.fraComponents.TabStop = False
        Me.fraComponents.Text = "fraComponents"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(11, 367)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(85, 28)
        Me.cmdBrowse.TabIndex = 26
        Me.cmdBrowse.Text = "&Browse"
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(173, 14)
        Me.cmdCopy.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(69, 25)
        Me.cmdCopy.TabIndex = 25
        Me.cmdCopy.Text = "&Copy"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(89, 14)
        Me.cmdDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(69, 25)
        Me.cmdDelete.TabIndex = 24
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(4, 14)
        Me.cmdEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(69, 25)
        Me.cmdEdit.TabIndex = 23
        Me.cmdEdit.Text = "&Edit"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cmbReportComponents
        '
        Me.cmbReportComponents.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbReportComponents.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbReportComponents.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReportComponents.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbReportComponents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReportComponents.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbReportComponents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbReportComponents.Location = New System.Drawing.Point(85, 55)
        Me.cmbReportComponents.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbReportComponents.Name = "cmbReportComponents"
        Me.cmbReportComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbReportComponents.Size = New System.Drawing.Size(157, 22)
        Me.cmbReportComponents.TabIndex = 8
        '
        'filReportComponentList
        '
        Me.filReportComponentList.BackColor = System.Drawing.SystemColors.Window
        Me.filReportComponentList.Cursor = System.Windows.Forms.Cursors.Default
        Me.filReportComponentList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filReportComponentList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.filReportComponentList.FormattingEnabled = True
        Me.filReportComponentList.Location = New System.Drawing.Point(49, 96)
        Me.filReportComponentList.Margin = New System.Windows.Forms.Padding(2)
        Me.filReportComponentList.Name = "filReportComponentList"
        Me.filReportComponentList.Pattern = "*.*"
        Me.filReportComponentList.Size = New System.Drawing.Size(90, 18)
        Me.filReportComponentList.TabIndex = 22
        Me.filReportComponentList.Visible = False
        '
        'lstReportComponents
        '
        Me.lstReportComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstReportComponents.BackColor = System.Drawing.SystemColors.Window
        Me.lstReportComponents.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstReportComponents.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReportComponents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstReportComponents.ItemHeight = 14
        Me.lstReportComponents.Location = New System.Drawing.Point(4, 82)
        Me.lstReportComponents.Margin = New System.Windows.Forms.Padding(2)
        Me.lstReportComponents.Name = "lstReportComponents"
        Me.lstReportComponents.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstReportComponents.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstReportComponents.Size = New System.Drawing.Size(238, 214)
        Me.lstReportComponents.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(29, 58)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(52, 17)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "&Select"
        '
        'lblReportComponentPath
        '
        Me.lblReportComponentPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportComponentPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportComponentPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportComponentPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportComponentPath.Location = New System.Drawing.Point(4, 220)
        Me.lblReportComponentPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblReportComponentPath.Name = "lblReportComponentPath"
        Me.lblReportComponentPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportComponentPath.Size = New System.Drawing.Size(116, 17)
        Me.lblReportComponentPath.TabIndex = 10
        Me.lblReportComponentPath.Text = "lblMacroDirectory"
        '
        'cmdMoveRight
        '
        Me.cmdMoveRight.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdMoveRight.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveRight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveRight.Location = New System.Drawing.Point(259, 176)
        Me.cmdMoveRight.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdMoveRight.Name = "cmdMoveRight"
        Me.cmdMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveRight.Size = New System.Drawing.Size(48, 28)
        Me.cmdMoveRight.TabIndex = 14
        Me.cmdMoveRight.Text = "-->"
        Me.cmdMoveRight.UseVisualStyleBackColor = False
        '
        'cmdMoveLeft
        '
        Me.cmdMoveLeft.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdMoveLeft.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveLeft.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveLeft.Location = New System.Drawing.Point(257, 262)
        Me.cmdMoveLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdMoveLeft.Name = "cmdMoveLeft"
        Me.cmdMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveLeft.Size = New System.Drawing.Size(52, 29)
        Me.cmdMoveLeft.TabIndex = 15
        Me.cmdMoveLeft.Text = "<--"
        Me.cmdMoveLeft.UseVisualStyleBackColor = False
        '
        'fraReport
        '
        Me.fraReport.BackColor = System.Drawing.SystemColors.Control
        Me.fraReport.Controls.Add(Me.cmdMoveUp)
        Me.fraReport.Controls.Add(Me.cmdMoveDown)
        Me.fraReport.Controls.Add(Me.lstReportComponentsSelected)
        Me.fraReport.Controls.Add(Me.lblReportComponentSelectedFilename)
        Me.fraReport.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraReport.Location = New System.Drawing.Point(313, 46)
        Me.fraReport.Margin = New System.Windows.Forms.Padding(2)
        Me.fraReport.Name = "fraReport"
        Me.fraReport.Padding = New System.Windows.Forms.Padding(0)
        Me.fraReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraReport.Size = New System.Drawing.Size(232, 317)
        Me.fraReport.TabIndex = 16
        Me.fraReport.TabStop = False
        Me.fraReport.Text = "fraReport"
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveUp.Location = New System.Drawing.Point(4, 13)
        Me.cmdMoveUp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveUp.Size = New System.Drawing.Size(69, 20)
        Me.cmdMoveUp.TabIndex = 15
        Me.cmdMoveUp.Text = "Move &up"
        Me.cmdMoveUp.UseVisualStyleBackColor = False
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveDown.Location = New System.Drawing.Point(75, 13)
        Me.cmdMoveDown.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveDown.Size = New System.Drawing.Size(69, 20)
        Me.cmdMoveDown.TabIndex = 16
        Me.cmdMoveDown.Text = "Move do&wn"
        Me.cmdMoveDown.UseVisualStyleBackColor = False
        '
        'lstReportComponentsSelected
        '
        Me.lstReportComponentsSelected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstReportComponentsSelected.BackColor = System.Drawing.SystemColors.Window
        Me.lstReportComponentsSelected.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstReportComponentsSelected.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstReportComponentsSelected.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstReportComponentsSelected.ItemHeight = 14
        Me.lstReportComponentsSelected.Location = New System.Drawing.Point(4, 49)
        Me.lstReportComponentsSelected.Margin = New System.Windows.Forms.Padding(2)
        Me.lstReportComponentsSelected.Name = "lstReportComponentsSelected"
        Me.lstReportComponentsSelected.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstReportComponentsSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstReportComponentsSelected.Size = New System.Drawing.Size(225, 256)
        Me.lstReportComponentsSelected.TabIndex = 17
        '
        'lblReportComponentSelectedFilename
        '
        Me.lblReportComponentSelectedFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportComponentSelectedFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportComponentSelectedFilename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportComponentSelectedFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportComponentSelectedFilename.Location = New System.Drawing.Point(4, 221)
        Me.lblReportComponentSelectedFilename.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblReportComponentSelectedFilename.Name = "lblReportComponentSelectedFilename"
        Me.lblReportComponentSelectedFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportComponentSelectedFilename.Size = New System.Drawing.Size(204, 18)
        Me.lblReportComponentSelectedFilename.TabIndex = 18
        Me.lblReportComponentSelectedFilename.Text = "lblReportComponentSelectFilename"
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(460, 367)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(85, 28)
        Me.cmdExit.TabIndex = 22
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(282, 367)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(85, 28)
        Me.cmdSave.TabIndex = 23
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveAs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveAs.Location = New System.Drawing.Point(371, 367)
        Me.cmdSaveAs.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveAs.Size = New System.Drawing.Size(85, 28)
        Me.cmdSaveAs.TabIndex = 24
        Me.cmdSaveAs.Text = "Save &as"
        Me.cmdSaveAs.UseVisualStyleBackColor = False
        '
        'QUICKRPT2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 406)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.fraReport)
        Me.Controls.Add(Me.cmdMoveRight)
        Me.Controls.Add(Me.cmdMoveLeft)
        Me.Controls.Add(Me.fraComponents)
        Me.Controls.Add(Me.txtReportName)
        Me.Controls.Add(Me.lblReportFilename)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximumSize = New System.Drawing.Size(572, 445)
        Me.MinimumSize = New System.Drawing.Size(572, 445)
        Me.Name = "QUICKRPT2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quick analysis report"
        Me.fraComponents.ResumeLayout(False)
        Me.fraReport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Public WithEvents txtReportName As System.Windows.Forms.TextBox
    Public WithEvents lblReportFilename As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents fraComponents As System.Windows.Forms.GroupBox
    Public WithEvents cmbReportComponents As System.Windows.Forms.ComboBox
    Public WithEvents filReportComponentList As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Public WithEvents lstReportComponents As System.Windows.Forms.ListBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblReportComponentPath As System.Windows.Forms.Label
    Public WithEvents cmdMoveRight As System.Windows.Forms.Button
    Public WithEvents cmdMoveLeft As System.Windows.Forms.Button
    Public WithEvents fraReport As System.Windows.Forms.GroupBox
    Public WithEvents cmdMoveUp As System.Windows.Forms.Button
    Public WithEvents cmdMoveDown As System.Windows.Forms.Button
    Public WithEvents lstReportComponentsSelected As System.Windows.Forms.ListBox
    Public WithEvents lblReportComponentSelectedFilename As System.Windows.Forms.Label
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdEdit As System.Windows.Forms.Button
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdSaveAs As System.Windows.Forms.Button
End Class
End Namespace
