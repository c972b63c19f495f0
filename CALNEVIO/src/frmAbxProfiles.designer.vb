Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbxProfiles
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
	Public WithEvents _cmdAction_2 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents lstProfileList As System.Windows.Forms.ListBox
	Public WithEvents picProfileAntibiotics As System.Windows.Forms.PictureBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_3 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_2 = New System.Windows.Forms.Button
        Me._cmdAction_1 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.ProfilesDataGrid = New CALNEVIO.DoubleBufferedDataGridView
        Me.lstProfileList = New System.Windows.Forms.ListBox
        Me.picProfileAntibiotics = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._cmdAction_3 = New System.Windows.Forms.Button
        Me._cmdAction_0 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.Frame1.SuspendLayout()
        CType(Me.ProfilesDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picProfileAntibiotics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdAction_2
        '
        Me._cmdAction_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_2, CType(2, Short))
        Me._cmdAction_2.Location = New System.Drawing.Point(349, 370)
        Me._cmdAction_2.Name = "_cmdAction_2"
        Me._cmdAction_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_2.Size = New System.Drawing.Size(113, 25)
        Me._cmdAction_2.TabIndex = 9
        Me._cmdAction_2.Text = "&Delete"
        Me._cmdAction_2.UseVisualStyleBackColor = False
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
        Me._cmdAction_1.Location = New System.Drawing.Point(229, 370)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(113, 25)
        Me._cmdAction_1.TabIndex = 8
        Me._cmdAction_1.Text = "&Add"
        Me._cmdAction_1.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ProfilesDataGrid)
        Me.Frame1.Controls.Add(Me.lstProfileList)
        Me.Frame1.Controls.Add(Me.picProfileAntibiotics)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(569, 328)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        '
        'ProfilesDataGrid
        '
        Me.ProfilesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProfilesDataGrid.Location = New System.Drawing.Point(38, 263)
        Me.ProfilesDataGrid.Name = "DataGridView1"
        Me.ProfilesDataGrid.RowTemplate.Height = 24
        Me.ProfilesDataGrid.Size = New System.Drawing.Size(70, 20)
        Me.ProfilesDataGrid.TabIndex = 6
        '
        'lstProfileList
        '
        Me.lstProfileList.BackColor = System.Drawing.SystemColors.Window
        Me.lstProfileList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstProfileList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProfileList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstProfileList.ItemHeight = 14
        Me.lstProfileList.Location = New System.Drawing.Point(8, 32)
        Me.lstProfileList.Name = "lstProfileList"
        Me.lstProfileList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstProfileList.Size = New System.Drawing.Size(153, 200)
        Me.lstProfileList.TabIndex = 3
        '
        'picProfileAntibiotics
        '
        Me.picProfileAntibiotics.BackColor = System.Drawing.SystemColors.Control
        Me.picProfileAntibiotics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picProfileAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
        Me.picProfileAntibiotics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picProfileAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picProfileAntibiotics.Location = New System.Drawing.Point(200, 32)
        Me.picProfileAntibiotics.Name = "picProfileAntibiotics"
        Me.picProfileAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picProfileAntibiotics.Size = New System.Drawing.Size(361, 291)
        Me.picProfileAntibiotics.TabIndex = 5
        Me.picProfileAntibiotics.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(187, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "&Organism groups"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(204, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(138, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Antibiotics"
        '
        '_cmdAction_3
        '
        Me._cmdAction_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_3, CType(3, Short))
        Me._cmdAction_3.Location = New System.Drawing.Point(469, 370)
        Me._cmdAction_3.Name = "_cmdAction_3"
        Me._cmdAction_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_3.Size = New System.Drawing.Size(105, 25)
        Me._cmdAction_3.TabIndex = 7
        Me._cmdAction_3.Text = "&OK"
        Me._cmdAction_3.UseVisualStyleBackColor = False
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(108, 370)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(113, 25)
        Me._cmdAction_0.TabIndex = 6
        Me._cmdAction_0.Text = "&Edit"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(559, 33)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "The analysis 'Resistance profiles' uses the below antibiotics to classify organis" & _
            "ms according to their resistance phenotype."
        '
        'frmAbxProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(583, 401)
        Me.Controls.Add(Me._cmdAction_2)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me._cmdAction_3)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(46, 96)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbxProfiles"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Antibiotic profiles (Optional)"
        Me.Frame1.ResumeLayout(False)
        CType(Me.ProfilesDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picProfileAntibiotics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents ProfilesDataGrid As DoubleBufferedDataGridView
End Class
End Namespace
