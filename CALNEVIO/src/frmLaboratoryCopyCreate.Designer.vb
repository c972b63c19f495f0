Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLaboratoryCopyCreate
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
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _Label6_0 As System.Windows.Forms.Label
    Public WithEvents _Label6_1 As System.Windows.Forms.Label
    Public WithEvents _Label6_2 As System.Windows.Forms.Label
    Public WithEvents lblCountryName As System.Windows.Forms.Label
    Public WithEvents lblLaboratoryName As System.Windows.Forms.Label
    Public WithEvents lblLaboratoryCode As System.Windows.Forms.Label
    Public WithEvents fraLaboratoryInfo As System.Windows.Forms.GroupBox
    Public WithEvents cmbCountryName As System.Windows.Forms.ComboBox
    Public WithEvents txtLaboratoryCode As System.Windows.Forms.TextBox
    Public WithEvents txtLaboratoryName As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblCountryCode As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblConfigurationFile As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents fraConfiguration As System.Windows.Forms.GroupBox
    Public WithEvents Label6 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLaboratoryCopyCreate))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._cmdAction_1 = New System.Windows.Forms.Button
		Me._cmdAction_0 = New System.Windows.Forms.Button
		Me.fraLaboratoryInfo = New System.Windows.Forms.GroupBox
		Me._Label6_0 = New System.Windows.Forms.Label
		Me._Label6_1 = New System.Windows.Forms.Label
		Me._Label6_2 = New System.Windows.Forms.Label
		Me.lblCountryName = New System.Windows.Forms.Label
		Me.lblLaboratoryName = New System.Windows.Forms.Label
		Me.lblLaboratoryCode = New System.Windows.Forms.Label
		Me.fraConfiguration = New System.Windows.Forms.GroupBox
		Me.cmbCountryName = New System.Windows.Forms.ComboBox
		Me.txtLaboratoryCode = New System.Windows.Forms.TextBox
		Me.txtLaboratoryName = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.lblCountryCode = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblConfigurationFile = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label6 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.fraLaboratoryInfo.SuspendLayout()
		Me.fraConfiguration.SuspendLayout()
		CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(368, 248)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(129, 25)
		Me._cmdAction_1.TabIndex = 18
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(224, 248)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(129, 25)
		Me._cmdAction_0.TabIndex = 17
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		Me.fraLaboratoryInfo.BackColor = System.Drawing.SystemColors.Control
		Me.fraLaboratoryInfo.Controls.Add(Me._Label6_0)
		Me.fraLaboratoryInfo.Controls.Add(Me._Label6_1)
		Me.fraLaboratoryInfo.Controls.Add(Me._Label6_2)
		Me.fraLaboratoryInfo.Controls.Add(Me.lblCountryName)
		Me.fraLaboratoryInfo.Controls.Add(Me.lblLaboratoryName)
		Me.fraLaboratoryInfo.Controls.Add(Me.lblLaboratoryCode)
		Me.fraLaboratoryInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLaboratoryInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLaboratoryInfo.Location = New System.Drawing.Point(8, 0)
		Me.fraLaboratoryInfo.Name = "fraLaboratoryInfo"
		Me.fraLaboratoryInfo.Padding = New System.Windows.Forms.Padding(0)
		Me.fraLaboratoryInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraLaboratoryInfo.Size = New System.Drawing.Size(489, 81)
		Me.fraLaboratoryInfo.TabIndex = 0
		Me.fraLaboratoryInfo.TabStop = False
		Me._Label6_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label6_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label6_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label6_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.SetIndex(Me._Label6_0, CType(0, Short))
		Me._Label6_0.Location = New System.Drawing.Point(10, 16)
		Me._Label6_0.Name = "_Label6_0"
		Me._Label6_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label6_0.Size = New System.Drawing.Size(153, 17)
		Me._Label6_0.TabIndex = 1
		Me._Label6_0.Text = "Country"
		Me._Label6_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label6_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label6_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label6_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.SetIndex(Me._Label6_1, CType(1, Short))
		Me._Label6_1.Location = New System.Drawing.Point(10, 35)
		Me._Label6_1.Name = "_Label6_1"
		Me._Label6_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label6_1.Size = New System.Drawing.Size(153, 17)
		Me._Label6_1.TabIndex = 3
		Me._Label6_1.Text = "Laboratory name"
		Me._Label6_2.BackColor = System.Drawing.SystemColors.Control
		Me._Label6_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label6_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label6_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.SetIndex(Me._Label6_2, CType(2, Short))
		Me._Label6_2.Location = New System.Drawing.Point(10, 56)
		Me._Label6_2.Name = "_Label6_2"
		Me._Label6_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label6_2.Size = New System.Drawing.Size(153, 17)
		Me._Label6_2.TabIndex = 5
		Me._Label6_2.Text = "Laboratory code"
		Me.lblCountryName.BackColor = System.Drawing.SystemColors.Control
		Me.lblCountryName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCountryName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCountryName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCountryName.Location = New System.Drawing.Point(168, 15)
		Me.lblCountryName.Name = "lblCountryName"
		Me.lblCountryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCountryName.Size = New System.Drawing.Size(313, 17)
		Me.lblCountryName.TabIndex = 2
		Me.lblCountryName.Text = "lblCountryName"
		Me.lblLaboratoryName.BackColor = System.Drawing.SystemColors.Control
		Me.lblLaboratoryName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLaboratoryName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLaboratoryName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLaboratoryName.Location = New System.Drawing.Point(168, 36)
		Me.lblLaboratoryName.Name = "lblLaboratoryName"
		Me.lblLaboratoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLaboratoryName.Size = New System.Drawing.Size(313, 17)
		Me.lblLaboratoryName.TabIndex = 4
		Me.lblLaboratoryName.Text = "lblLaboratoryName"
		Me.lblLaboratoryCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblLaboratoryCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLaboratoryCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLaboratoryCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLaboratoryCode.Location = New System.Drawing.Point(168, 56)
		Me.lblLaboratoryCode.Name = "lblLaboratoryCode"
		Me.lblLaboratoryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLaboratoryCode.Size = New System.Drawing.Size(313, 17)
		Me.lblLaboratoryCode.TabIndex = 6
		Me.lblLaboratoryCode.Text = "lblLaboratoryCode"
		Me.fraConfiguration.BackColor = System.Drawing.SystemColors.Control
		Me.fraConfiguration.Controls.Add(Me.cmbCountryName)
		Me.fraConfiguration.Controls.Add(Me.txtLaboratoryCode)
		Me.fraConfiguration.Controls.Add(Me.txtLaboratoryName)
		Me.fraConfiguration.Controls.Add(Me.Label5)
		Me.fraConfiguration.Controls.Add(Me.lblCountryCode)
		Me.fraConfiguration.Controls.Add(Me.Label3)
		Me.fraConfiguration.Controls.Add(Me.Label2)
		Me.fraConfiguration.Controls.Add(Me.Label1)
		Me.fraConfiguration.Controls.Add(Me.lblConfigurationFile)
		Me.fraConfiguration.Controls.Add(Me.Label4)
		Me.fraConfiguration.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConfiguration.Location = New System.Drawing.Point(8, 88)
		Me.fraConfiguration.Name = "fraConfiguration"
		Me.fraConfiguration.Padding = New System.Windows.Forms.Padding(0)
		Me.fraConfiguration.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConfiguration.Size = New System.Drawing.Size(489, 153)
		Me.fraConfiguration.TabIndex = 7
		Me.fraConfiguration.TabStop = False
		Me.cmbCountryName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbCountryName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbCountryName.BackColor = System.Drawing.Color.White
		Me.cmbCountryName.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbCountryName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCountryName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbCountryName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbCountryName.Location = New System.Drawing.Point(160, 48)
		Me.cmbCountryName.Name = "cmbCountryName"
		Me.cmbCountryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbCountryName.Size = New System.Drawing.Size(209, 22)
		Me.cmbCountryName.Sorted = True
		Me.cmbCountryName.TabIndex = 9
		Me.txtLaboratoryCode.AcceptsReturn = True
		Me.txtLaboratoryCode.BackColor = System.Drawing.Color.White
		Me.txtLaboratoryCode.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLaboratoryCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLaboratoryCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLaboratoryCode.Location = New System.Drawing.Point(160, 112)
		Me.txtLaboratoryCode.MaxLength = 3
		Me.txtLaboratoryCode.Name = "txtLaboratoryCode"
		Me.txtLaboratoryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLaboratoryCode.Size = New System.Drawing.Size(33, 20)
		Me.txtLaboratoryCode.TabIndex = 15
		Me.txtLaboratoryName.AcceptsReturn = True
		Me.txtLaboratoryName.BackColor = System.Drawing.Color.White
		Me.txtLaboratoryName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLaboratoryName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLaboratoryName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLaboratoryName.Location = New System.Drawing.Point(160, 79)
		Me.txtLaboratoryName.MaxLength = 50
		Me.txtLaboratoryName.Name = "txtLaboratoryName"
		Me.txtLaboratoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLaboratoryName.Size = New System.Drawing.Size(293, 20)
		Me.txtLaboratoryName.TabIndex = 12
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(8, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(473, 25)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "Enter the name, code, and country of the new laboratory."
		Me.lblCountryCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCountryCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCountryCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCountryCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCountryCode.Location = New System.Drawing.Point(377, 52)
		Me.lblCountryCode.Name = "lblCountryCode"
		Me.lblCountryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCountryCode.Size = New System.Drawing.Size(97, 17)
		Me.lblCountryCode.TabIndex = 10
		Me.lblCountryCode.Text = "lblCountryCode"
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(8, 48)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(145, 17)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Country"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 112)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(145, 17)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Laboratory code"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 80)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(145, 17)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "Laboratory name"
		Me.lblConfigurationFile.BackColor = System.Drawing.SystemColors.Control
		Me.lblConfigurationFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConfigurationFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConfigurationFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConfigurationFile.Location = New System.Drawing.Point(208, 112)
		Me.lblConfigurationFile.Name = "lblConfigurationFile"
		Me.lblConfigurationFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConfigurationFile.Size = New System.Drawing.Size(201, 17)
		Me.lblConfigurationFile.TabIndex = 16
		Me.lblConfigurationFile.Text = "Configuration file"
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 128)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(179, 17)
		Me.Label4.TabIndex = 14
		Me.Label4.Text = "Maximum 3 letters"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(508, 285)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Controls.Add(Me.fraLaboratoryInfo)
		Me.Controls.Add(Me.fraConfiguration)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmLaboratoryCopyCreate"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Copy laboratory"
		Me.fraLaboratoryInfo.ResumeLayout(False)
		Me.fraConfiguration.ResumeLayout(False)
		Me.fraConfiguration.PerformLayout()
		CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
