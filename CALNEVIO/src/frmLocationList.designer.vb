Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLocationList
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
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
'NOTE: The following procedure is required by the Windows Form Designer
'It can be modified using the Windows Form Designer.
'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._cmdAction_2 = New System.Windows.Forms.Button()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdEditDepartmentInstitutionList = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me._cmdEditDepartmentInstitutionList_0 = New System.Windows.Forms.Button()
        Me._cmdEditDepartmentInstitutionList_1 = New System.Windows.Forms.Button()
        Me.datGridDropDown = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lstLocationDescriptors = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me._lstLocationDescriptors_0 = New System.Windows.Forms.ListBox()
        Me._lstLocationDescriptors_2 = New System.Windows.Forms.ListBox()
        Me._lstLocationDescriptors_1 = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdDeleteLocation = New System.Windows.Forms.Button()
        Me.FormFrame = New System.Windows.Forms.GroupBox()
        Me.LocationDataGrid = New CALNEVIO.DoubleBufferedDataGridView()
        Me.datGridListADO = New Microsoft.VisualBasic.Compatibility.VB6.ADODC()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdEditDepartmentInstitutionList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datGridDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstLocationDescriptors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FormFrame.SuspendLayout()
        CType(Me.LocationDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(239, 376)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(121, 25)
        Me._cmdAction_0.TabIndex = 11
        Me._cmdAction_0.Text = "Print"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        '_cmdAction_2
        '
        Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
        Me._cmdAction_2.Location = New System.Drawing.Point(497, 376)
        Me._cmdAction_2.Name = "_cmdAction_2"
        Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_2.Size = New System.Drawing.Size(121, 25)
        Me._cmdAction_2.TabIndex = 13
        Me._cmdAction_2.Text = "&Cancel"
        Me._cmdAction_2.UseVisualStyleBackColor = False
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(367, 376)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(121, 25)
        Me._cmdAction_1.TabIndex = 12
        Me._cmdAction_1.Text = "&OK"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        '_cmdEditDepartmentInstitutionList_0
        '
        Me._cmdEditDepartmentInstitutionList_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdEditDepartmentInstitutionList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdEditDepartmentInstitutionList_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdEditDepartmentInstitutionList_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditDepartmentInstitutionList.SetIndex(Me._cmdEditDepartmentInstitutionList_0, CType(0, Short))
        Me._cmdEditDepartmentInstitutionList_0.Location = New System.Drawing.Point(505, 14)
        Me._cmdEditDepartmentInstitutionList_0.Name = "_cmdEditDepartmentInstitutionList_0"
        Me._cmdEditDepartmentInstitutionList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdEditDepartmentInstitutionList_0.Size = New System.Drawing.Size(105, 25)
        Me._cmdEditDepartmentInstitutionList_0.TabIndex = 4
        Me._cmdEditDepartmentInstitutionList_0.Text = "&Edit"
        Me._cmdEditDepartmentInstitutionList_0.UseVisualStyleBackColor = False
        '
        '_cmdEditDepartmentInstitutionList_1
        '
        Me._cmdEditDepartmentInstitutionList_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdEditDepartmentInstitutionList_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdEditDepartmentInstitutionList_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdEditDepartmentInstitutionList_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditDepartmentInstitutionList.SetIndex(Me._cmdEditDepartmentInstitutionList_1, CType(1, Short))
        Me._cmdEditDepartmentInstitutionList_1.Location = New System.Drawing.Point(504, 132)
        Me._cmdEditDepartmentInstitutionList_1.Name = "_cmdEditDepartmentInstitutionList_1"
        Me._cmdEditDepartmentInstitutionList_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdEditDepartmentInstitutionList_1.Size = New System.Drawing.Size(105, 25)
        Me._cmdEditDepartmentInstitutionList_1.TabIndex = 7
        Me._cmdEditDepartmentInstitutionList_1.Text = "&Edit"
        Me._cmdEditDepartmentInstitutionList_1.UseVisualStyleBackColor = False
        '
        '_lstLocationDescriptors_0
        '
        Me._lstLocationDescriptors_0.BackColor = System.Drawing.SystemColors.Window
        Me._lstLocationDescriptors_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstLocationDescriptors_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstLocationDescriptors_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLocationDescriptors.SetIndex(Me._lstLocationDescriptors_0, CType(0, Short))
        Me._lstLocationDescriptors_0.ItemHeight = 16
        Me._lstLocationDescriptors_0.Location = New System.Drawing.Point(384, 40)
        Me._lstLocationDescriptors_0.Name = "_lstLocationDescriptors_0"
        Me._lstLocationDescriptors_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstLocationDescriptors_0.Size = New System.Drawing.Size(227, 68)
        Me._lstLocationDescriptors_0.TabIndex = 5
        '
        '_lstLocationDescriptors_2
        '
        Me._lstLocationDescriptors_2.BackColor = System.Drawing.SystemColors.Window
        Me._lstLocationDescriptors_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstLocationDescriptors_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstLocationDescriptors_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLocationDescriptors.SetIndex(Me._lstLocationDescriptors_2, CType(2, Short))
        Me._lstLocationDescriptors_2.ItemHeight = 16
        Me._lstLocationDescriptors_2.Location = New System.Drawing.Point(384, 276)
        Me._lstLocationDescriptors_2.Name = "_lstLocationDescriptors_2"
        Me._lstLocationDescriptors_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstLocationDescriptors_2.Size = New System.Drawing.Size(227, 68)
        Me._lstLocationDescriptors_2.TabIndex = 10
        '
        '_lstLocationDescriptors_1
        '
        Me._lstLocationDescriptors_1.BackColor = System.Drawing.SystemColors.Window
        Me._lstLocationDescriptors_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstLocationDescriptors_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstLocationDescriptors_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLocationDescriptors.SetIndex(Me._lstLocationDescriptors_1, CType(1, Short))
        Me._lstLocationDescriptors_1.ItemHeight = 16
        Me._lstLocationDescriptors_1.Location = New System.Drawing.Point(384, 158)
        Me._lstLocationDescriptors_1.Name = "_lstLocationDescriptors_1"
        Me._lstLocationDescriptors_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstLocationDescriptors_1.Size = New System.Drawing.Size(227, 68)
        Me._lstLocationDescriptors_1.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(422, 143)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(113, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "&Departments"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(423, 260)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "&Location type"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(422, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(113, 17)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "&Institutions"
        '
        'cmdDeleteLocation
        '
        Me.cmdDeleteLocation.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteLocation.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteLocation.Location = New System.Drawing.Point(320, 333)
        Me.cmdDeleteLocation.Name = "cmdDeleteLocation"
        Me.cmdDeleteLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteLocation.Size = New System.Drawing.Size(113, 25)
        Me.cmdDeleteLocation.TabIndex = 2
        Me.cmdDeleteLocation.Text = "De&lete"
        Me.cmdDeleteLocation.UseVisualStyleBackColor = False
        '
        'FormFrame
        '
        Me.FormFrame.BackColor = System.Drawing.SystemColors.Control
        Me.FormFrame.Controls.Add(Me.LocationDataGrid)
        Me.FormFrame.Controls.Add(Me._cmdEditDepartmentInstitutionList_0)
        Me.FormFrame.Controls.Add(Me._lstLocationDescriptors_0)
        Me.FormFrame.Controls.Add(Me._lstLocationDescriptors_2)
        Me.FormFrame.Controls.Add(Me._lstLocationDescriptors_1)
        Me.FormFrame.Controls.Add(Me._cmdEditDepartmentInstitutionList_1)
        Me.FormFrame.Controls.Add(Me.cmdDeleteLocation)
        Me.FormFrame.Controls.Add(Me.Label5)
        Me.FormFrame.Controls.Add(Me.Label2)
        Me.FormFrame.Controls.Add(Me.Label1)
        Me.FormFrame.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormFrame.Location = New System.Drawing.Point(2, 1)
        Me.FormFrame.Name = "Frame1"
        Me.FormFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.FormFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FormFrame.Size = New System.Drawing.Size(617, 368)
        Me.FormFrame.TabIndex = 1
        Me.FormFrame.TabStop = False
        '
        'LocationDataGrid
        '
        Me.LocationDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LocationDataGrid.Location = New System.Drawing.Point(10, 11)
        Me.LocationDataGrid.Name = "DataGridView1"
        Me.LocationDataGrid.RowTemplate.Height = 24
        Me.LocationDataGrid.Size = New System.Drawing.Size(330, 266)
        Me.LocationDataGrid.TabIndex = 17
        '
        'datGridListADO
        '
        Me.datGridListADO.BackColor = System.Drawing.SystemColors.Window
        Me.datGridListADO.CommandTimeout = 0
        Me.datGridListADO.CommandType = ADODB.CommandTypeEnum.adCmdUnknown
        Me.datGridListADO.ConnectionString = Nothing
        Me.datGridListADO.CursorType = ADODB.CursorTypeEnum.adOpenStatic
        Me.datGridListADO.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.datGridListADO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.datGridListADO.Location = New System.Drawing.Point(156, 64)
        Me.datGridListADO.LockType = ADODB.LockTypeEnum.adLockOptimistic
        Me.datGridListADO.Name = "datGridListADO"
        Me.datGridListADO.Size = New System.Drawing.Size(225, 25)
        Me.datGridListADO.TabIndex = 17
        Me.datGridListADO.Text = "datGridListADO"
        Me.datGridListADO.Visible = False
        '
        'frmLocationList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(627, 408)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me.FormFrame)
        Me.Controls.Add(Me._cmdAction_2)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(55, 70)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLocationList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Locations"
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdEditDepartmentInstitutionList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datGridDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstLocationDescriptors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FormFrame.ResumeLayout(False)
        CType(Me.LocationDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdEditDepartmentInstitutionList As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents datGridDropDown As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lstLocationDescriptors As Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents cmdDeleteLocation As System.Windows.Forms.Button
	Public WithEvents _cmdEditDepartmentInstitutionList_1 As System.Windows.Forms.Button
	Public WithEvents _lstLocationDescriptors_1 As System.Windows.Forms.ListBox
	Public WithEvents _lstLocationDescriptors_2 As System.Windows.Forms.ListBox
	Public WithEvents _lstLocationDescriptors_0 As System.Windows.Forms.ListBox
	Public WithEvents _cmdEditDepartmentInstitutionList_0 As System.Windows.Forms.Button
	Public WithEvents FormFrame As System.Windows.Forms.GroupBox
    Public WithEvents datGridListADO As Microsoft.VisualBasic.Compatibility.VB6.ADODC
    Friend WithEvents LocationDataGrid As System.Windows.Forms.DataGridView
#End Region
End Class
End Namespace
