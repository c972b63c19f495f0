Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmOnePerPatient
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
    Public WithEvents cmdBrowseAntibiotics As System.Windows.Forms.Button
    Public WithEvents _optPhenotypeAntibiotics_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optPhenotypeAntibiotics_1 As System.Windows.Forms.RadioButton
    Public WithEvents Frame5 As System.Windows.Forms.Panel
    Public WithEvents _optPhenotypeDifferences_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optPhenotypeDifferences_1 As System.Windows.Forms.RadioButton
    Public WithEvents Frame4 As System.Windows.Forms.Panel
    Public WithEvents chkPhenotypeDefinition As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents _optEpisodeInterval_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optEpisodeInterval_0 As System.Windows.Forms.RadioButton
    Public WithEvents chkEpisodeInterval As System.Windows.Forms.CheckBox
    Public WithEvents _txtEpisodeInterval_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtEpisodeInterval_0 As System.Windows.Forms.TextBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents _optOnePerPatient_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_6 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_3 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_4 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_5 As System.Windows.Forms.RadioButton
    Public WithEvents _optOnePerPatient_2 As System.Windows.Forms.RadioButton
    Public WithEvents lblOnePerPatientRIS As System.Windows.Forms.Label
    Public WithEvents fraAntibioticResults As System.Windows.Forms.GroupBox
    Public WithEvents _optAnalysisUnit_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optAnalysisUnit_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optAnalysisUnit_0 As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents optAnalysisUnit As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optEpisodeInterval As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optOnePerPatient As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optPhenotypeAntibiotics As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents optPhenotypeDifferences As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents txtEpisodeInterval As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOnePerPatient))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me._cmdAction_1 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Frame5 = New System.Windows.Forms.Panel
        Me.cmdBrowseAntibiotics = New System.Windows.Forms.Button
        Me._optPhenotypeAntibiotics_0 = New System.Windows.Forms.RadioButton
        Me._optPhenotypeAntibiotics_1 = New System.Windows.Forms.RadioButton
        Me.Frame4 = New System.Windows.Forms.Panel
        Me._optPhenotypeDifferences_0 = New System.Windows.Forms.RadioButton
        Me._optPhenotypeDifferences_1 = New System.Windows.Forms.RadioButton
        Me.chkPhenotypeDefinition = New System.Windows.Forms.CheckBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me._optEpisodeInterval_1 = New System.Windows.Forms.RadioButton
        Me._optEpisodeInterval_0 = New System.Windows.Forms.RadioButton
        Me.chkEpisodeInterval = New System.Windows.Forms.CheckBox
        Me._txtEpisodeInterval_1 = New System.Windows.Forms.TextBox
        Me._txtEpisodeInterval_0 = New System.Windows.Forms.TextBox
        Me.fraAntibioticResults = New System.Windows.Forms.GroupBox
        Me._optOnePerPatient_1 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_6 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_0 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_3 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_4 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_5 = New System.Windows.Forms.RadioButton
        Me._optOnePerPatient_2 = New System.Windows.Forms.RadioButton
        Me.lblOnePerPatientRIS = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._optAnalysisUnit_2 = New System.Windows.Forms.RadioButton
        Me._optAnalysisUnit_1 = New System.Windows.Forms.RadioButton
        Me._optAnalysisUnit_0 = New System.Windows.Forms.RadioButton
        Me._cmdAction_0 = New System.Windows.Forms.Button
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.optAnalysisUnit = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optEpisodeInterval = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optOnePerPatient = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optPhenotypeAntibiotics = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optPhenotypeDifferences = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.txtEpisodeInterval = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.Frame2.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.fraAntibioticResults.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optAnalysisUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optEpisodeInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optOnePerPatient, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optPhenotypeAntibiotics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optPhenotypeDifferences, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEpisodeInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "One isolate of species by patient"
        Me.ClientSize = New System.Drawing.Size(627, 392)
        Me.Location = New System.Drawing.Point(76, 118)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = MODULE_NAME
        Me._cmdAction_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.Size = New System.Drawing.Size(98, 25)
        Me._cmdAction_1.Location = New System.Drawing.Point(521, 52)
        Me._cmdAction_1.TabIndex = 26
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.CausesValidation = True
        Me._cmdAction_1.Enabled = True
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.TabStop = True
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me.Frame2.Size = New System.Drawing.Size(614, 104)
        Me.Frame2.Location = New System.Drawing.Point(7, 281)
        Me.Frame2.TabIndex = 11
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Enabled = True
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Visible = True
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Name = "Frame2"
        Me.Frame5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Frame5.Size = New System.Drawing.Size(465, 38)
        Me.Frame5.Location = New System.Drawing.Point(24, 59)
        Me.Frame5.TabIndex = 20
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Enabled = True
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Visible = True
        Me.Frame5.Name = "Frame5"
        Me.cmdBrowseAntibiotics.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdBrowseAntibiotics.Text = "&Browse"
        Me.cmdBrowseAntibiotics.Size = New System.Drawing.Size(122, 25)
        Me.cmdBrowseAntibiotics.Location = New System.Drawing.Point(194, 13)
        Me.cmdBrowseAntibiotics.TabIndex = 21
        Me.cmdBrowseAntibiotics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseAntibiotics.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseAntibiotics.CausesValidation = True
        Me.cmdBrowseAntibiotics.Enabled = True
        Me.cmdBrowseAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseAntibiotics.TabStop = True
        Me.cmdBrowseAntibiotics.Name = "cmdBrowseAntibiotics"
        Me._optPhenotypeAntibiotics_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeAntibiotics_0.Text = "Consider all antibiotics"
        Me._optPhenotypeAntibiotics_0.Size = New System.Drawing.Size(401, 17)
        Me._optPhenotypeAntibiotics_0.Location = New System.Drawing.Point(16, 5)
        Me._optPhenotypeAntibiotics_0.TabIndex = 23
        Me._optPhenotypeAntibiotics_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPhenotypeAntibiotics_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeAntibiotics_0.BackColor = System.Drawing.SystemColors.Control
        Me._optPhenotypeAntibiotics_0.CausesValidation = True
        Me._optPhenotypeAntibiotics_0.Enabled = True
        Me._optPhenotypeAntibiotics_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optPhenotypeAntibiotics_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPhenotypeAntibiotics_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPhenotypeAntibiotics_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optPhenotypeAntibiotics_0.TabStop = True
        Me._optPhenotypeAntibiotics_0.Checked = False
        Me._optPhenotypeAntibiotics_0.Visible = True
        Me._optPhenotypeAntibiotics_0.Name = "_optPhenotypeAntibiotics_0"
        Me._optPhenotypeAntibiotics_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeAntibiotics_1.Text = "Select antibiotics"
        Me._optPhenotypeAntibiotics_1.Size = New System.Drawing.Size(176, 17)
        Me._optPhenotypeAntibiotics_1.Location = New System.Drawing.Point(16, 22)
        Me._optPhenotypeAntibiotics_1.TabIndex = 22
        Me._optPhenotypeAntibiotics_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPhenotypeAntibiotics_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeAntibiotics_1.BackColor = System.Drawing.SystemColors.Control
        Me._optPhenotypeAntibiotics_1.CausesValidation = True
        Me._optPhenotypeAntibiotics_1.Enabled = True
        Me._optPhenotypeAntibiotics_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optPhenotypeAntibiotics_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPhenotypeAntibiotics_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPhenotypeAntibiotics_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optPhenotypeAntibiotics_1.TabStop = True
        Me._optPhenotypeAntibiotics_1.Checked = False
        Me._optPhenotypeAntibiotics_1.Visible = True
        Me._optPhenotypeAntibiotics_1.Name = "_optPhenotypeAntibiotics_1"
        Me.Frame4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Frame4.Size = New System.Drawing.Size(465, 33)
        Me.Frame4.Location = New System.Drawing.Point(24, 24)
        Me.Frame4.TabIndex = 19
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Enabled = True
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Visible = True
        Me.Frame4.Name = "Frame4"
        Me._optPhenotypeDifferences_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeDifferences_0.Text = "Consider only major differences in interpretation (R, S)"
        Me._optPhenotypeDifferences_0.Size = New System.Drawing.Size(447, 17)
        Me._optPhenotypeDifferences_0.Location = New System.Drawing.Point(16, 3)
        Me._optPhenotypeDifferences_0.TabIndex = 25
        Me._optPhenotypeDifferences_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPhenotypeDifferences_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeDifferences_0.BackColor = System.Drawing.SystemColors.Control
        Me._optPhenotypeDifferences_0.CausesValidation = True
        Me._optPhenotypeDifferences_0.Enabled = True
        Me._optPhenotypeDifferences_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optPhenotypeDifferences_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPhenotypeDifferences_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPhenotypeDifferences_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optPhenotypeDifferences_0.TabStop = True
        Me._optPhenotypeDifferences_0.Checked = False
        Me._optPhenotypeDifferences_0.Visible = True
        Me._optPhenotypeDifferences_0.Name = "_optPhenotypeDifferences_0"
        Me._optPhenotypeDifferences_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeDifferences_1.Text = "Consider both major and minor differences in interpretation (R, I, S)"
        Me._optPhenotypeDifferences_1.Size = New System.Drawing.Size(447, 17)
        Me._optPhenotypeDifferences_1.Location = New System.Drawing.Point(16, 19)
        Me._optPhenotypeDifferences_1.TabIndex = 24
        Me._optPhenotypeDifferences_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optPhenotypeDifferences_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optPhenotypeDifferences_1.BackColor = System.Drawing.SystemColors.Control
        Me._optPhenotypeDifferences_1.CausesValidation = True
        Me._optPhenotypeDifferences_1.Enabled = True
        Me._optPhenotypeDifferences_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optPhenotypeDifferences_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optPhenotypeDifferences_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optPhenotypeDifferences_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optPhenotypeDifferences_1.TabStop = True
        Me._optPhenotypeDifferences_1.Checked = False
        Me._optPhenotypeDifferences_1.Visible = True
        Me._optPhenotypeDifferences_1.Name = "_optPhenotypeDifferences_1"
        Me.chkPhenotypeDefinition.Text = "Consider resistance phenotype"
        Me.chkPhenotypeDefinition.Size = New System.Drawing.Size(481, 17)
        Me.chkPhenotypeDefinition.Location = New System.Drawing.Point(16, 10)
        Me.chkPhenotypeDefinition.TabIndex = 14
        Me.chkPhenotypeDefinition.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPhenotypeDefinition.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkPhenotypeDefinition.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkPhenotypeDefinition.BackColor = System.Drawing.SystemColors.Control
        Me.chkPhenotypeDefinition.CausesValidation = True
        Me.chkPhenotypeDefinition.Enabled = True
        Me.chkPhenotypeDefinition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPhenotypeDefinition.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPhenotypeDefinition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPhenotypeDefinition.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkPhenotypeDefinition.TabStop = True
        Me.chkPhenotypeDefinition.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkPhenotypeDefinition.Visible = True
        Me.chkPhenotypeDefinition.Name = "chkPhenotypeDefinition"
        Me.Frame3.Size = New System.Drawing.Size(614, 66)
        Me.Frame3.Location = New System.Drawing.Point(7, 216)
        Me.Frame3.TabIndex = 12
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Enabled = True
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Visible = True
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Name = "Frame3"
        Me._optEpisodeInterval_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optEpisodeInterval_1.Text = "Number of days since first isolation"
        Me._optEpisodeInterval_1.Size = New System.Drawing.Size(281, 17)
        Me._optEpisodeInterval_1.Location = New System.Drawing.Point(40, 44)
        Me._optEpisodeInterval_1.TabIndex = 18
        Me._optEpisodeInterval_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optEpisodeInterval_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optEpisodeInterval_1.BackColor = System.Drawing.SystemColors.Control
        Me._optEpisodeInterval_1.CausesValidation = True
        Me._optEpisodeInterval_1.Enabled = True
        Me._optEpisodeInterval_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optEpisodeInterval_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optEpisodeInterval_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optEpisodeInterval_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optEpisodeInterval_1.TabStop = True
        Me._optEpisodeInterval_1.Checked = False
        Me._optEpisodeInterval_1.Visible = True
        Me._optEpisodeInterval_1.Name = "_optEpisodeInterval_1"
        Me._optEpisodeInterval_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optEpisodeInterval_0.Text = "Number of days since previous isolation"
        Me._optEpisodeInterval_0.Size = New System.Drawing.Size(281, 17)
        Me._optEpisodeInterval_0.Location = New System.Drawing.Point(40, 28)
        Me._optEpisodeInterval_0.TabIndex = 17
        Me._optEpisodeInterval_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optEpisodeInterval_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optEpisodeInterval_0.BackColor = System.Drawing.SystemColors.Control
        Me._optEpisodeInterval_0.CausesValidation = True
        Me._optEpisodeInterval_0.Enabled = True
        Me._optEpisodeInterval_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optEpisodeInterval_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optEpisodeInterval_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optEpisodeInterval_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optEpisodeInterval_0.TabStop = True
        Me._optEpisodeInterval_0.Checked = False
        Me._optEpisodeInterval_0.Visible = True
        Me._optEpisodeInterval_0.Name = "_optEpisodeInterval_0"
        Me.chkEpisodeInterval.Text = "Consider time interval"
        Me.chkEpisodeInterval.Size = New System.Drawing.Size(312, 17)
        Me.chkEpisodeInterval.Location = New System.Drawing.Point(17, 10)
        Me.chkEpisodeInterval.TabIndex = 16
        Me.chkEpisodeInterval.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEpisodeInterval.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkEpisodeInterval.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkEpisodeInterval.BackColor = System.Drawing.SystemColors.Control
        Me.chkEpisodeInterval.CausesValidation = True
        Me.chkEpisodeInterval.Enabled = True
        Me.chkEpisodeInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEpisodeInterval.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEpisodeInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEpisodeInterval.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkEpisodeInterval.TabStop = True
        Me.chkEpisodeInterval.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkEpisodeInterval.Visible = True
        Me.chkEpisodeInterval.Name = "chkEpisodeInterval"
        Me._txtEpisodeInterval_1.AutoSize = False
        Me._txtEpisodeInterval_1.Size = New System.Drawing.Size(41, 19)
        Me._txtEpisodeInterval_1.Location = New System.Drawing.Point(362, 40)
        Me._txtEpisodeInterval_1.TabIndex = 15
        Me._txtEpisodeInterval_1.Text = "txtEpisodeInterval"
        Me._txtEpisodeInterval_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtEpisodeInterval_1.AcceptsReturn = True
        Me._txtEpisodeInterval_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me._txtEpisodeInterval_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtEpisodeInterval_1.CausesValidation = True
        Me._txtEpisodeInterval_1.Enabled = True
        Me._txtEpisodeInterval_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtEpisodeInterval_1.HideSelection = True
        Me._txtEpisodeInterval_1.ReadOnly = False
        Me._txtEpisodeInterval_1.MaxLength = 0
        Me._txtEpisodeInterval_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtEpisodeInterval_1.Multiline = False
        Me._txtEpisodeInterval_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtEpisodeInterval_1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._txtEpisodeInterval_1.TabStop = True
        Me._txtEpisodeInterval_1.Visible = True
        Me._txtEpisodeInterval_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._txtEpisodeInterval_1.Name = "_txtEpisodeInterval_1"
        Me._txtEpisodeInterval_0.AutoSize = False
        Me._txtEpisodeInterval_0.Size = New System.Drawing.Size(41, 19)
        Me._txtEpisodeInterval_0.Location = New System.Drawing.Point(362, 19)
        Me._txtEpisodeInterval_0.TabIndex = 13
        Me._txtEpisodeInterval_0.Text = "txtEpisodeInterval"
        Me._txtEpisodeInterval_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtEpisodeInterval_0.AcceptsReturn = True
        Me._txtEpisodeInterval_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me._txtEpisodeInterval_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtEpisodeInterval_0.CausesValidation = True
        Me._txtEpisodeInterval_0.Enabled = True
        Me._txtEpisodeInterval_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtEpisodeInterval_0.HideSelection = True
        Me._txtEpisodeInterval_0.ReadOnly = False
        Me._txtEpisodeInterval_0.MaxLength = 0
        Me._txtEpisodeInterval_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtEpisodeInterval_0.Multiline = False
        Me._txtEpisodeInterval_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtEpisodeInterval_0.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._txtEpisodeInterval_0.TabStop = True
        Me._txtEpisodeInterval_0.Visible = True
        Me._txtEpisodeInterval_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._txtEpisodeInterval_0.Name = "_txtEpisodeInterval_0"
        Me.fraAntibioticResults.Size = New System.Drawing.Size(614, 140)
        Me.fraAntibioticResults.Location = New System.Drawing.Point(7, 77)
        Me.fraAntibioticResults.TabIndex = 4
        Me.fraAntibioticResults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAntibioticResults.BackColor = System.Drawing.SystemColors.Control
        Me.fraAntibioticResults.Enabled = True
        Me.fraAntibioticResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAntibioticResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAntibioticResults.Visible = True
        Me.fraAntibioticResults.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAntibioticResults.Name = "fraAntibioticResults"
        Me._optOnePerPatient_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_1.Text = "First isolate with antibiotic results"
        Me._optOnePerPatient_1.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_1.Location = New System.Drawing.Point(16, 29)
        Me._optOnePerPatient_1.TabIndex = 28
        Me._optOnePerPatient_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_1.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_1.CausesValidation = True
        Me._optOnePerPatient_1.Enabled = True
        Me._optOnePerPatient_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_1.TabStop = True
        Me._optOnePerPatient_1.Checked = False
        Me._optOnePerPatient_1.Visible = True
        Me._optOnePerPatient_1.Name = "_optOnePerPatient_1"
        Me._optOnePerPatient_6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_6.Text = "First isolate only (phenotypes adjusted for missing and intermediate results)"
        Me._optOnePerPatient_6.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_6.Location = New System.Drawing.Point(379, 70)
        Me._optOnePerPatient_6.TabIndex = 27
        Me._optOnePerPatient_6.Visible = False
        Me._optOnePerPatient_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_6.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_6.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_6.CausesValidation = True
        Me._optOnePerPatient_6.Enabled = True
        Me._optOnePerPatient_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_6.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_6.TabStop = True
        Me._optOnePerPatient_6.Checked = False
        Me._optOnePerPatient_6.Name = "_optOnePerPatient_6"
        Me._optOnePerPatient_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_0.Text = "First isolate only"
        Me._optOnePerPatient_0.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_0.Location = New System.Drawing.Point(16, 12)
        Me._optOnePerPatient_0.TabIndex = 5
        Me._optOnePerPatient_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_0.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_0.CausesValidation = True
        Me._optOnePerPatient_0.Enabled = True
        Me._optOnePerPatient_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_0.TabStop = True
        Me._optOnePerPatient_0.Checked = False
        Me._optOnePerPatient_0.Visible = True
        Me._optOnePerPatient_0.Name = "_optOnePerPatient_0"
        Me._optOnePerPatient_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_3.Text = "Most resistant result for each antibiotic"
        Me._optOnePerPatient_3.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_3.Location = New System.Drawing.Point(16, 85)
        Me._optOnePerPatient_3.TabIndex = 7
        Me._optOnePerPatient_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_3.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_3.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_3.CausesValidation = True
        Me._optOnePerPatient_3.Enabled = True
        Me._optOnePerPatient_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_3.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_3.TabStop = True
        Me._optOnePerPatient_3.Checked = False
        Me._optOnePerPatient_3.Visible = True
        Me._optOnePerPatient_3.Name = "_optOnePerPatient_3"
        Me._optOnePerPatient_4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_4.Text = "Most susceptible result for each antibiotic"
        Me._optOnePerPatient_4.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_4.Location = New System.Drawing.Point(16, 101)
        Me._optOnePerPatient_4.TabIndex = 8
        Me._optOnePerPatient_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_4.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_4.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_4.CausesValidation = True
        Me._optOnePerPatient_4.Enabled = True
        Me._optOnePerPatient_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_4.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_4.TabStop = True
        Me._optOnePerPatient_4.Checked = False
        Me._optOnePerPatient_4.Visible = True
        Me._optOnePerPatient_4.Name = "_optOnePerPatient_4"
        Me._optOnePerPatient_5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_5.Text = "One result for each antibiotic interpretation"
        Me._optOnePerPatient_5.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_5.Location = New System.Drawing.Point(16, 118)
        Me._optOnePerPatient_5.TabIndex = 9
        Me._optOnePerPatient_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_5.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_5.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_5.CausesValidation = True
        Me._optOnePerPatient_5.Enabled = True
        Me._optOnePerPatient_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_5.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_5.TabStop = True
        Me._optOnePerPatient_5.Checked = False
        Me._optOnePerPatient_5.Visible = True
        Me._optOnePerPatient_5.Name = "_optOnePerPatient_5"
        Me._optOnePerPatient_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_2.Text = "Average resistance result for each antibiotic"
        Me._optOnePerPatient_2.Size = New System.Drawing.Size(473, 17)
        Me._optOnePerPatient_2.Location = New System.Drawing.Point(16, 68)
        Me._optOnePerPatient_2.TabIndex = 6
        Me._optOnePerPatient_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optOnePerPatient_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optOnePerPatient_2.BackColor = System.Drawing.SystemColors.Control
        Me._optOnePerPatient_2.CausesValidation = True
        Me._optOnePerPatient_2.Enabled = True
        Me._optOnePerPatient_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optOnePerPatient_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optOnePerPatient_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optOnePerPatient_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optOnePerPatient_2.TabStop = True
        Me._optOnePerPatient_2.Checked = False
        Me._optOnePerPatient_2.Visible = True
        Me._optOnePerPatient_2.Name = "_optOnePerPatient_2"
        Me.lblOnePerPatientRIS.Text = "The following options are only available for %RIS calculations."
        Me.lblOnePerPatientRIS.Size = New System.Drawing.Size(593, 23)
        Me.lblOnePerPatientRIS.Location = New System.Drawing.Point(14, 52)
        Me.lblOnePerPatientRIS.TabIndex = 29
        Me.lblOnePerPatientRIS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOnePerPatientRIS.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblOnePerPatientRIS.BackColor = System.Drawing.SystemColors.Control
        Me.lblOnePerPatientRIS.Enabled = True
        Me.lblOnePerPatientRIS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOnePerPatientRIS.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOnePerPatientRIS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOnePerPatientRIS.UseMnemonic = True
        Me.lblOnePerPatientRIS.Visible = True
        Me.lblOnePerPatientRIS.AutoSize = False
        Me.lblOnePerPatientRIS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblOnePerPatientRIS.Name = "lblOnePerPatientRIS"
        Me.Frame1.Text = "Include which results in the analysis of each species?"
        Me.Frame1.Size = New System.Drawing.Size(500, 77)
        Me.Frame1.Location = New System.Drawing.Point(7, 0)
        Me.Frame1.TabIndex = 0
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Enabled = True
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Visible = True
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Name = "Frame1"
        Me._optAnalysisUnit_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_2.Text = "By &time interval or resistance phenotype"
        Me._optAnalysisUnit_2.Size = New System.Drawing.Size(457, 17)
        Me._optAnalysisUnit_2.Location = New System.Drawing.Point(16, 49)
        Me._optAnalysisUnit_2.TabIndex = 3
        Me._optAnalysisUnit_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisUnit_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_2.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisUnit_2.CausesValidation = True
        Me._optAnalysisUnit_2.Enabled = True
        Me._optAnalysisUnit_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optAnalysisUnit_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisUnit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisUnit_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optAnalysisUnit_2.TabStop = True
        Me._optAnalysisUnit_2.Checked = False
        Me._optAnalysisUnit_2.Visible = True
        Me._optAnalysisUnit_2.Name = "_optAnalysisUnit_2"
        Me._optAnalysisUnit_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_1.Text = "By &patient"
        Me._optAnalysisUnit_1.Size = New System.Drawing.Size(457, 17)
        Me._optAnalysisUnit_1.Location = New System.Drawing.Point(16, 33)
        Me._optAnalysisUnit_1.TabIndex = 2
        Me._optAnalysisUnit_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisUnit_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisUnit_1.CausesValidation = True
        Me._optAnalysisUnit_1.Enabled = True
        Me._optAnalysisUnit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optAnalysisUnit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisUnit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisUnit_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optAnalysisUnit_1.TabStop = True
        Me._optAnalysisUnit_1.Checked = False
        Me._optAnalysisUnit_1.Visible = True
        Me._optAnalysisUnit_1.Name = "_optAnalysisUnit_1"
        Me._optAnalysisUnit_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_0.Text = "By &isolate"
        Me._optAnalysisUnit_0.Size = New System.Drawing.Size(457, 17)
        Me._optAnalysisUnit_0.Location = New System.Drawing.Point(16, 17)
        Me._optAnalysisUnit_0.TabIndex = 1
        Me._optAnalysisUnit_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisUnit_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optAnalysisUnit_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisUnit_0.CausesValidation = True
        Me._optAnalysisUnit_0.Enabled = True
        Me._optAnalysisUnit_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optAnalysisUnit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisUnit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisUnit_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optAnalysisUnit_0.TabStop = True
        Me._optAnalysisUnit_0.Checked = False
        Me._optAnalysisUnit_0.Visible = True
        Me._optAnalysisUnit_0.Name = "_optAnalysisUnit_0"
        Me._cmdAction_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.Size = New System.Drawing.Size(98, 25)
        Me._cmdAction_0.Location = New System.Drawing.Point(520, 16)
        Me._cmdAction_0.TabIndex = 10
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.CausesValidation = True
        Me._cmdAction_0.Enabled = True
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.TabStop = True
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me.Controls.Add(_cmdAction_1)
        Me.Controls.Add(Frame2)
        Me.Controls.Add(Frame3)
        Me.Controls.Add(fraAntibioticResults)
        Me.Controls.Add(Frame1)
        Me.Controls.Add(_cmdAction_0)
        Me.Frame2.Controls.Add(Frame5)
        Me.Frame2.Controls.Add(Frame4)
        Me.Frame2.Controls.Add(chkPhenotypeDefinition)
        Me.Frame5.Controls.Add(cmdBrowseAntibiotics)
        Me.Frame5.Controls.Add(_optPhenotypeAntibiotics_0)
        Me.Frame5.Controls.Add(_optPhenotypeAntibiotics_1)
        Me.Frame4.Controls.Add(_optPhenotypeDifferences_0)
        Me.Frame4.Controls.Add(_optPhenotypeDifferences_1)
        Me.Frame3.Controls.Add(_optEpisodeInterval_1)
        Me.Frame3.Controls.Add(_optEpisodeInterval_0)
        Me.Frame3.Controls.Add(chkEpisodeInterval)
        Me.Frame3.Controls.Add(_txtEpisodeInterval_1)
        Me.Frame3.Controls.Add(_txtEpisodeInterval_0)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_1)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_6)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_0)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_3)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_4)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_5)
        Me.fraAntibioticResults.Controls.Add(_optOnePerPatient_2)
        Me.fraAntibioticResults.Controls.Add(lblOnePerPatientRIS)
        Me.Frame1.Controls.Add(_optAnalysisUnit_2)
        Me.Frame1.Controls.Add(_optAnalysisUnit_1)
        Me.Frame1.Controls.Add(_optAnalysisUnit_0)
        Me.cmdAction.SetIndex(_cmdAction_1, CType(1, Short))
        Me.cmdAction.SetIndex(_cmdAction_0, CType(0, Short))
        Me.optAnalysisUnit.SetIndex(_optAnalysisUnit_2, CType(2, Short))
        Me.optAnalysisUnit.SetIndex(_optAnalysisUnit_1, CType(1, Short))
        Me.optAnalysisUnit.SetIndex(_optAnalysisUnit_0, CType(0, Short))
        Me.optEpisodeInterval.SetIndex(_optEpisodeInterval_1, CType(1, Short))
        Me.optEpisodeInterval.SetIndex(_optEpisodeInterval_0, CType(0, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_1, CType(1, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_6, CType(6, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_0, CType(0, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_3, CType(3, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_4, CType(4, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_5, CType(5, Short))
        Me.optOnePerPatient.SetIndex(_optOnePerPatient_2, CType(2, Short))
        Me.optPhenotypeAntibiotics.SetIndex(_optPhenotypeAntibiotics_0, CType(0, Short))
        Me.optPhenotypeAntibiotics.SetIndex(_optPhenotypeAntibiotics_1, CType(1, Short))
        Me.optPhenotypeDifferences.SetIndex(_optPhenotypeDifferences_0, CType(0, Short))
        Me.optPhenotypeDifferences.SetIndex(_optPhenotypeDifferences_1, CType(1, Short))
        Me.txtEpisodeInterval.SetIndex(_txtEpisodeInterval_1, CType(1, Short))
        Me.txtEpisodeInterval.SetIndex(_txtEpisodeInterval_0, CType(0, Short))
        CType(Me.txtEpisodeInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optPhenotypeDifferences, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optPhenotypeAntibiotics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optOnePerPatient, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optEpisodeInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optAnalysisUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.fraAntibioticResults.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
