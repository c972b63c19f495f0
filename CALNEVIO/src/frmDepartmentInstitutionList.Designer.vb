Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDepartmentInstitutionList
#Region "Windows Form Designer generated code "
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
	Public WithEvents cmdDeleteDepartment As System.Windows.Forms.Button
	Public WithEvents lblInstructions As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.PrimaryDataGrid = New CALNEVIO.DoubleBufferedDataGridView
		Me.cmdDeleteDepartment = New System.Windows.Forms.Button
		Me.lblInstructions = New System.Windows.Forms.Label
		CType(Me.PrimaryDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(453, 88)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(97, 25)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(453, 41)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(97, 25)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		Me.PrimaryDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.PrimaryDataGrid.Location = New System.Drawing.Point(10, 30)
		Me.PrimaryDataGrid.Name = "DataGridView1"
		Me.PrimaryDataGrid.RowTemplate.Height = 24
		Me.PrimaryDataGrid.Size = New System.Drawing.Size(353, 213)
		Me.PrimaryDataGrid.TabIndex = 10
		Me.cmdDeleteDepartment.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteDepartment.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDeleteDepartment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeleteDepartment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteDepartment.Location = New System.Drawing.Point(279, 237)
		Me.cmdDeleteDepartment.Name = "cmdDeleteDepartment"
		Me.cmdDeleteDepartment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDeleteDepartment.Size = New System.Drawing.Size(106, 25)
		Me.cmdDeleteDepartment.TabIndex = 5
		Me.cmdDeleteDepartment.Text = "&Delete"
		Me.cmdDeleteDepartment.UseVisualStyleBackColor = False
		Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.Location = New System.Drawing.Point(16, 8)
		Me.lblInstructions.Name = "lblInstructions"
		Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstructions.Size = New System.Drawing.Size(562, 25)
		Me.lblInstructions.TabIndex = 1
		Me.lblInstructions.Text = "Indicate the names and codes of the departments in your institution."
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = MainModule.DefaultFormSize
		Me.Controls.Add(Me.PrimaryDataGrid)
		Me.Controls.Add(Me.cmdDeleteDepartment)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.lblInstructions)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(340, 211)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = MODULE_NAME
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Departments"
		CType(Me.PrimaryDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
		With Me.PrimaryDataGrid
			.Height = Me.ClientRectangle.Height - Me.cmdDeleteDepartment.Height - 40
			.Width = Me.ClientRectangle.Width - 20
		End With
		Me.cmdDeleteDepartment.Top = Me.PrimaryDataGrid.Bottom + 5
		Me.cmdDeleteDepartment.Left = Me.PrimaryDataGrid.Left
		Me.cmdOK.Top = Me.cmdDeleteDepartment.Top
		Me.cmdOK.Left = Me.PrimaryDataGrid.Right - Me.cmdOK.Width - Me.cmdCancel.Width - 5
		Me.cmdCancel.Top = Me.cmdDeleteDepartment.Top
		Me.cmdCancel.Left = Me.cmdOK.Right + 5
		Me.ResumeLayout(False)
	End Sub
	Friend WithEvents PrimaryDataGrid As CALNEVIO.DoubleBufferedDataGridView
#End Region 
End Class
End Namespace
