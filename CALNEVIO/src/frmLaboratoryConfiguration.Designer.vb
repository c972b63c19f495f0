Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLaboratoryConfiguration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdExpertRules As System.Windows.Forms.Button
    Public WithEvents cmdConfigureLocations As System.Windows.Forms.Button
    Public WithEvents cmdConfigureModules As System.Windows.Forms.Button
    Public WithEvents cmdConfigureAntibiotics As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblInstructions As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents fraConfigOptions As System.Windows.Forms.GroupBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents _optLaboratoryType_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optLaboratoryType_1 As System.Windows.Forms.RadioButton
    Public WithEvents txtLaboratoryName As System.Windows.Forms.TextBox
    Public WithEvents txtLaboratoryCode As System.Windows.Forms.TextBox
    Public WithEvents cmbCountryName As System.Windows.Forms.ComboBox
    Public WithEvents lblCountryCode As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblConfigurationFile As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents fraConfiguration As System.Windows.Forms.GroupBox
    Public WithEvents optLaboratoryType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLaboratoryConfiguration))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraConfigOptions = New System.Windows.Forms.GroupBox()
        Me.cmdExpertRules = New System.Windows.Forms.Button()
        Me.cmdConfigureLocations = New System.Windows.Forms.Button()
        Me.cmdConfigureModules = New System.Windows.Forms.Button()
        Me.cmdConfigureAntibiotics = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraConfiguration = New System.Windows.Forms.GroupBox()
        Me._optLaboratoryType_0 = New System.Windows.Forms.RadioButton()
        Me._optLaboratoryType_1 = New System.Windows.Forms.RadioButton()
        Me.txtLaboratoryName = New System.Windows.Forms.TextBox()
        Me.txtLaboratoryCode = New System.Windows.Forms.TextBox()
        Me.cmbCountryName = New System.Windows.Forms.ComboBox()
        Me.lblCountryCode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblConfigurationFile = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optLaboratoryType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.fraConfigOptions.SuspendLayout()
        Me.fraConfiguration.SuspendLayout()
        CType(Me.optLaboratoryType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraConfigOptions
        '
        Me.fraConfigOptions.BackColor = System.Drawing.SystemColors.Control
        Me.fraConfigOptions.Controls.Add(Me.cmdExpertRules)
        Me.fraConfigOptions.Controls.Add(Me.cmdConfigureLocations)
        Me.fraConfigOptions.Controls.Add(Me.cmdConfigureModules)
        Me.fraConfigOptions.Controls.Add(Me.cmdConfigureAntibiotics)
        Me.fraConfigOptions.Controls.Add(Me.Label5)
        Me.fraConfigOptions.Controls.Add(Me.lblInstructions)
        Me.fraConfigOptions.Controls.Add(Me.Label9)
        Me.fraConfigOptions.Controls.Add(Me.Label7)
        Me.fraConfigOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraConfigOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraConfigOptions.Location = New System.Drawing.Point(8, 160)
        Me.fraConfigOptions.Name = "fraConfigOptions"
        Me.fraConfigOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.fraConfigOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraConfigOptions.Size = New System.Drawing.Size(553, 182)
        Me.fraConfigOptions.TabIndex = 9
        Me.fraConfigOptions.TabStop = False
        '
        'cmdExpertRules
        '
        Me.cmdExpertRules.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExpertRules.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpertRules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExpertRules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpertRules.Location = New System.Drawing.Point(8, 143)
        Me.cmdExpertRules.Name = "cmdExpertRules"
        Me.cmdExpertRules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpertRules.Size = New System.Drawing.Size(142, 25)
        Me.cmdExpertRules.TabIndex = 21
        Me.cmdExpertRules.Text = "&Alerts"
        Me.cmdExpertRules.UseVisualStyleBackColor = False
        '
        'cmdConfigureLocations
        '
        Me.cmdConfigureLocations.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfigureLocations.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfigureLocations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfigureLocations.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfigureLocations.Location = New System.Drawing.Point(8, 63)
        Me.cmdConfigureLocations.Name = "cmdConfigureLocations"
        Me.cmdConfigureLocations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfigureLocations.Size = New System.Drawing.Size(142, 25)
        Me.cmdConfigureLocations.TabIndex = 12
        Me.cmdConfigureLocations.Text = "&Locations"
        Me.cmdConfigureLocations.UseVisualStyleBackColor = False
        '
        'cmdConfigureModules
        '
        Me.cmdConfigureModules.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfigureModules.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfigureModules.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfigureModules.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfigureModules.Location = New System.Drawing.Point(8, 103)
        Me.cmdConfigureModules.Name = "cmdConfigureModules"
        Me.cmdConfigureModules.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfigureModules.Size = New System.Drawing.Size(142, 25)
        Me.cmdConfigureModules.TabIndex = 14
        Me.cmdConfigureModules.Text = "&Data fields"
        Me.cmdConfigureModules.UseVisualStyleBackColor = False
        '
        'cmdConfigureAntibiotics
        '
        Me.cmdConfigureAntibiotics.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfigureAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfigureAntibiotics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfigureAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfigureAntibiotics.Location = New System.Drawing.Point(8, 22)
        Me.cmdConfigureAntibiotics.Name = "cmdConfigureAntibiotics"
        Me.cmdConfigureAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfigureAntibiotics.Size = New System.Drawing.Size(143, 25)
        Me.cmdConfigureAntibiotics.TabIndex = 10
        Me.cmdConfigureAntibiotics.Text = "&Antibiotics"
        Me.cmdConfigureAntibiotics.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(156, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(391, 30)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Optional:  Define alert rules"
        '
        'lblInstructions
        '
        Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
        Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstructions.Location = New System.Drawing.Point(157, 107)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInstructions.Size = New System.Drawing.Size(391, 33)
        Me.lblInstructions.TabIndex = 15
        Me.lblInstructions.Text = "Optional:  Select the fields to include in your data files."
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(157, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(391, 33)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Required:  Enter the antibiotics tested in your laboratory."
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(157, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(391, 33)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Optional:  Enter your patient locations, departments, and institutions."
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(312, 352)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(121, 25)
        Me.cmdSave.TabIndex = 16
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(439, 351)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(121, 25)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'fraConfiguration
        '
        Me.fraConfiguration.BackColor = System.Drawing.SystemColors.Control
        Me.fraConfiguration.Controls.Add(Me._optLaboratoryType_0)
        Me.fraConfiguration.Controls.Add(Me._optLaboratoryType_1)
        Me.fraConfiguration.Controls.Add(Me.txtLaboratoryName)
        Me.fraConfiguration.Controls.Add(Me.txtLaboratoryCode)
        Me.fraConfiguration.Controls.Add(Me.cmbCountryName)
        Me.fraConfiguration.Controls.Add(Me.lblCountryCode)
        Me.fraConfiguration.Controls.Add(Me.Label4)
        Me.fraConfiguration.Controls.Add(Me.lblConfigurationFile)
        Me.fraConfiguration.Controls.Add(Me.Label1)
        Me.fraConfiguration.Controls.Add(Me.Label2)
        Me.fraConfiguration.Controls.Add(Me.Label3)
        Me.fraConfiguration.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraConfiguration.Location = New System.Drawing.Point(8, 0)
        Me.fraConfiguration.Name = "fraConfiguration"
        Me.fraConfiguration.Padding = New System.Windows.Forms.Padding(0)
        Me.fraConfiguration.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraConfiguration.Size = New System.Drawing.Size(553, 161)
        Me.fraConfiguration.TabIndex = 0
        Me.fraConfiguration.TabStop = False
        '
        '_optLaboratoryType_0
        '
        Me._optLaboratoryType_0.BackColor = System.Drawing.SystemColors.Control
        Me._optLaboratoryType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLaboratoryType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLaboratoryType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLaboratoryType.SetIndex(Me._optLaboratoryType_0, CType(0, Short))
        Me._optLaboratoryType_0.Location = New System.Drawing.Point(160, 120)
        Me._optLaboratoryType_0.Name = "_optLaboratoryType_0"
        Me._optLaboratoryType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLaboratoryType_0.Size = New System.Drawing.Size(385, 17)
        Me._optLaboratoryType_0.TabIndex = 19
        Me._optLaboratoryType_0.TabStop = True
        Me._optLaboratoryType_0.Text = "Human"
        Me._optLaboratoryType_0.UseVisualStyleBackColor = False
        '
        '_optLaboratoryType_1
        '
        Me._optLaboratoryType_1.BackColor = System.Drawing.SystemColors.Control
        Me._optLaboratoryType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLaboratoryType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLaboratoryType_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLaboratoryType.SetIndex(Me._optLaboratoryType_1, CType(1, Short))
        Me._optLaboratoryType_1.Location = New System.Drawing.Point(160, 136)
        Me._optLaboratoryType_1.Name = "_optLaboratoryType_1"
        Me._optLaboratoryType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLaboratoryType_1.Size = New System.Drawing.Size(385, 17)
        Me._optLaboratoryType_1.TabIndex = 20
        Me._optLaboratoryType_1.TabStop = True
        Me._optLaboratoryType_1.Text = "Human, Animal, Food, Environment"
        Me._optLaboratoryType_1.UseVisualStyleBackColor = False
        '
        'txtLaboratoryName
        '
        Me.txtLaboratoryName.AcceptsReturn = True
        Me.txtLaboratoryName.BackColor = System.Drawing.Color.White
        Me.txtLaboratoryName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLaboratoryName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLaboratoryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLaboratoryName.Location = New System.Drawing.Point(160, 47)
        Me.txtLaboratoryName.MaxLength = 80
        Me.txtLaboratoryName.Name = "txtLaboratoryName"
        Me.txtLaboratoryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLaboratoryName.Size = New System.Drawing.Size(384, 20)
        Me.txtLaboratoryName.TabIndex = 4
        '
        'txtLaboratoryCode
        '
        Me.txtLaboratoryCode.AcceptsReturn = True
        Me.txtLaboratoryCode.BackColor = System.Drawing.Color.White
        Me.txtLaboratoryCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLaboratoryCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLaboratoryCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLaboratoryCode.Location = New System.Drawing.Point(160, 80)
        Me.txtLaboratoryCode.MaxLength = 3
        Me.txtLaboratoryCode.Name = "txtLaboratoryCode"
        Me.txtLaboratoryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLaboratoryCode.Size = New System.Drawing.Size(33, 20)
        Me.txtLaboratoryCode.TabIndex = 6
        '
        'cmbCountryName
        '
        Me.cmbCountryName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbCountryName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbCountryName.BackColor = System.Drawing.Color.White
        Me.cmbCountryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCountryName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCountryName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCountryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCountryName.Location = New System.Drawing.Point(160, 16)
        Me.cmbCountryName.Name = "cmbCountryName"
        Me.cmbCountryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCountryName.Size = New System.Drawing.Size(338, 22)
        Me.cmbCountryName.Sorted = True
        Me.cmbCountryName.TabIndex = 2
        '
        'lblCountryCode
        '
        Me.lblCountryCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountryCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountryCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountryCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountryCode.Location = New System.Drawing.Point(504, 19)
        Me.lblCountryCode.Name = "lblCountryCode"
        Me.lblCountryCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountryCode.Size = New System.Drawing.Size(40, 17)
        Me.lblCountryCode.TabIndex = 18
        Me.lblCountryCode.Text = "WWW"
        Me.lblCountryCode.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(179, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Maximum 3 letters"
        '
        'lblConfigurationFile
        '
        Me.lblConfigurationFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblConfigurationFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConfigurationFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfigurationFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfigurationFile.Location = New System.Drawing.Point(199, 83)
        Me.lblConfigurationFile.Name = "lblConfigurationFile"
        Me.lblConfigurationFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConfigurationFile.Size = New System.Drawing.Size(201, 17)
        Me.lblConfigurationFile.TabIndex = 7
        Me.lblConfigurationFile.Text = "Configuration file"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(145, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Laboratory name"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(145, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Laboratory code"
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
        Me.Label3.Size = New System.Drawing.Size(145, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Country"
        '
        'frmLaboratoryConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(568, 383)
        Me.Controls.Add(Me.fraConfigOptions)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraConfiguration)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(82, 110)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLaboratoryConfiguration"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Laboratory configuration"
        Me.fraConfigOptions.ResumeLayout(False)
        Me.fraConfiguration.ResumeLayout(False)
        Me.fraConfiguration.PerformLayout()
        CType(Me.optLaboratoryType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
