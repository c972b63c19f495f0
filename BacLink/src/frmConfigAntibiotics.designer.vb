Namespace BacLink
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigAntibiotics
    Inherits TorroTec.FormTemplate
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents _txtTestMethodCodes_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtTestMethodCodes_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtTestMethodCodes_2 As System.Windows.Forms.TextBox
    Public WithEvents _Label16_1 As System.Windows.Forms.Label
    Public WithEvents _Label17_1 As System.Windows.Forms.Label
    Public WithEvents _Label18_1 As System.Windows.Forms.Label
    Public WithEvents fraTestMethodCodes As System.Windows.Forms.Panel
    Public WithEvents _chkUsedMethod_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkUsedMethod_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkUsedMethod_0 As System.Windows.Forms.CheckBox
    Public WithEvents _Label18_0 As System.Windows.Forms.Label
    Public WithEvents _Label17_0 As System.Windows.Forms.Label
    Public WithEvents _Label16_0 As System.Windows.Forms.Label
    Public WithEvents Frame6 As System.Windows.Forms.Panel
    Public WithEvents _optMultipleMethodLine_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optMultipleMethodLine_0 As System.Windows.Forms.RadioButton
    Public WithEvents lblMultipleMethodLine As System.Windows.Forms.Label
    Public WithEvents fraMultipleTestMethods As System.Windows.Forms.Panel
    Public WithEvents lblTestCodesLabel As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _fraFrame_3 As System.Windows.Forms.GroupBox
    Public WithEvents _optSingleRows_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optSingleRows_1 As System.Windows.Forms.RadioButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents _optAntibioticSequence_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optAntibioticSequence_0 As System.Windows.Forms.RadioButton
    Public WithEvents lblAntibioticSequence As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.Panel
    Public WithEvents _fraFrame_2 As System.Windows.Forms.GroupBox
    Public WithEvents cmbGuidelines As System.Windows.Forms.ComboBox
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _fraFrame_1 As System.Windows.Forms.GroupBox
    Public WithEvents _optAntibioticResults_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optAntibioticResults_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _fraFrame_0 As System.Windows.Forms.GroupBox
    Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._fraFrame_3 = New System.Windows.Forms.GroupBox()
        Me.fraTestMethodCodes = New System.Windows.Forms.Panel()
        Me.IgnoredTestMethodsTextBox = New System.Windows.Forms.TextBox()
        Me.IgnoredTestMethodsLabel = New System.Windows.Forms.Label()
        Me._txtTestMethodCodes_1 = New System.Windows.Forms.TextBox()
        Me._txtTestMethodCodes_0 = New System.Windows.Forms.TextBox()
        Me._txtTestMethodCodes_2 = New System.Windows.Forms.TextBox()
        Me._Label16_1 = New System.Windows.Forms.Label()
        Me._Label17_1 = New System.Windows.Forms.Label()
        Me._Label18_1 = New System.Windows.Forms.Label()
        Me.Frame6 = New System.Windows.Forms.Panel()
        Me._chkUsedMethod_2 = New System.Windows.Forms.CheckBox()
        Me._chkUsedMethod_1 = New System.Windows.Forms.CheckBox()
        Me._chkUsedMethod_0 = New System.Windows.Forms.CheckBox()
        Me._Label18_0 = New System.Windows.Forms.Label()
        Me._Label17_0 = New System.Windows.Forms.Label()
        Me._Label16_0 = New System.Windows.Forms.Label()
        Me.fraMultipleTestMethods = New System.Windows.Forms.Panel()
        Me._optMultipleMethodLine_1 = New System.Windows.Forms.RadioButton()
        Me._optMultipleMethodLine_0 = New System.Windows.Forms.RadioButton()
        Me.lblMultipleMethodLine = New System.Windows.Forms.Label()
        Me.lblTestCodesLabel = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._fraFrame_2 = New System.Windows.Forms.GroupBox()
        Me.Frame2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me._optSingleRows_0 = New System.Windows.Forms.RadioButton()
        Me._optSingleRows_1 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._optAntibioticSequence_0 = New System.Windows.Forms.RadioButton()
        Me._optAntibioticSequence_1 = New System.Windows.Forms.RadioButton()
        Me.lblAntibioticSequence = New System.Windows.Forms.Label()
        Me._fraFrame_1 = New System.Windows.Forms.GroupBox()
        Me.cmbGuidelines = New System.Windows.Forms.ComboBox()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me._fraFrame_0 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._optAntibioticResults_0 = New System.Windows.Forms.RadioButton()
        Me._optAntibioticResults_1 = New System.Windows.Forms.RadioButton()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me.lblFileFormat = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._cmdAction_1 = New System.Windows.Forms.Button()
        Me._cmdAction_0 = New System.Windows.Forms.Button()
        Me._fraFrame_3.SuspendLayout()
        Me.fraTestMethodCodes.SuspendLayout()
        Me.Frame6.SuspendLayout()
        Me.fraMultipleTestMethods.SuspendLayout()
        Me._fraFrame_2.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._fraFrame_1.SuspendLayout()
        Me._fraFrame_0.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_fraFrame_3
        '
        Me._fraFrame_3.BackColor = System.Drawing.SystemColors.Control
        Me._fraFrame_3.Controls.Add(Me.fraTestMethodCodes)
        Me._fraFrame_3.Controls.Add(Me.Frame6)
        Me._fraFrame_3.Controls.Add(Me.fraMultipleTestMethods)
        Me._fraFrame_3.Controls.Add(Me.lblTestCodesLabel)
        Me._fraFrame_3.Controls.Add(Me._Label1_0)
        Me._fraFrame_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraFrame_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraFrame_3.Location = New System.Drawing.Point(10, 275)
        Me._fraFrame_3.Name = "_fraFrame_3"
        Me._fraFrame_3.Padding = New System.Windows.Forms.Padding(0)
        Me._fraFrame_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraFrame_3.Size = New System.Drawing.Size(762, 255)
        Me._fraFrame_3.TabIndex = 9
        Me._fraFrame_3.TabStop = False
        '
        'fraTestMethodCodes
        '
        Me.fraTestMethodCodes.BackColor = System.Drawing.SystemColors.Control
        Me.fraTestMethodCodes.Controls.Add(Me.IgnoredTestMethodsTextBox)
        Me.fraTestMethodCodes.Controls.Add(Me.IgnoredTestMethodsLabel)
        Me.fraTestMethodCodes.Controls.Add(Me._txtTestMethodCodes_1)
        Me.fraTestMethodCodes.Controls.Add(Me._txtTestMethodCodes_0)
        Me.fraTestMethodCodes.Controls.Add(Me._txtTestMethodCodes_2)
        Me.fraTestMethodCodes.Controls.Add(Me._Label16_1)
        Me.fraTestMethodCodes.Controls.Add(Me._Label17_1)
        Me.fraTestMethodCodes.Controls.Add(Me._Label18_1)
        Me.fraTestMethodCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraTestMethodCodes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTestMethodCodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTestMethodCodes.Location = New System.Drawing.Point(393, 150)
        Me.fraTestMethodCodes.Name = "fraTestMethodCodes"
        Me.fraTestMethodCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTestMethodCodes.Size = New System.Drawing.Size(359, 96)
        Me.fraTestMethodCodes.TabIndex = 32
        '
        'IgnoredTestMethodsTextBox
        '
        Me.IgnoredTestMethodsTextBox.AcceptsReturn = True
        Me.IgnoredTestMethodsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.IgnoredTestMethodsTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IgnoredTestMethodsTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IgnoredTestMethodsTextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IgnoredTestMethodsTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IgnoredTestMethodsTextBox.Location = New System.Drawing.Point(176, 71)
        Me.IgnoredTestMethodsTextBox.MaxLength = 0
        Me.IgnoredTestMethodsTextBox.Name = "IgnoredTestMethodsTextBox"
        Me.IgnoredTestMethodsTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IgnoredTestMethodsTextBox.Size = New System.Drawing.Size(180, 20)
        Me.IgnoredTestMethodsTextBox.TabIndex = 39
        '
        'IgnoredTestMethodsLabel
        '
        Me.IgnoredTestMethodsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IgnoredTestMethodsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IgnoredTestMethodsLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IgnoredTestMethodsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IgnoredTestMethodsLabel.Location = New System.Drawing.Point(3, 71)
        Me.IgnoredTestMethodsLabel.Name = "IgnoredTestMethodsLabel"
        Me.IgnoredTestMethodsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IgnoredTestMethodsLabel.Size = New System.Drawing.Size(80, 20)
        Me.IgnoredTestMethodsLabel.TabIndex = 40
        Me.IgnoredTestMethodsLabel.Text = "Ignored"
        '
        '_txtTestMethodCodes_1
        '
        Me._txtTestMethodCodes_1.AcceptsReturn = True
        Me._txtTestMethodCodes_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtTestMethodCodes_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTestMethodCodes_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtTestMethodCodes_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtTestMethodCodes_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtTestMethodCodes_1.Location = New System.Drawing.Point(176, 25)
        Me._txtTestMethodCodes_1.MaxLength = 0
        Me._txtTestMethodCodes_1.Name = "_txtTestMethodCodes_1"
        Me._txtTestMethodCodes_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTestMethodCodes_1.Size = New System.Drawing.Size(180, 20)
        Me._txtTestMethodCodes_1.TabIndex = 35
        Me._txtTestMethodCodes_1.Visible = False
        '
        '_txtTestMethodCodes_0
        '
        Me._txtTestMethodCodes_0.AcceptsReturn = True
        Me._txtTestMethodCodes_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtTestMethodCodes_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTestMethodCodes_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtTestMethodCodes_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtTestMethodCodes_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtTestMethodCodes_0.Location = New System.Drawing.Point(176, 3)
        Me._txtTestMethodCodes_0.MaxLength = 0
        Me._txtTestMethodCodes_0.Name = "_txtTestMethodCodes_0"
        Me._txtTestMethodCodes_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTestMethodCodes_0.Size = New System.Drawing.Size(180, 20)
        Me._txtTestMethodCodes_0.TabIndex = 34
        Me._txtTestMethodCodes_0.Visible = False
        '
        '_txtTestMethodCodes_2
        '
        Me._txtTestMethodCodes_2.AcceptsReturn = True
        Me._txtTestMethodCodes_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtTestMethodCodes_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._txtTestMethodCodes_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtTestMethodCodes_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtTestMethodCodes_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtTestMethodCodes_2.Location = New System.Drawing.Point(176, 48)
        Me._txtTestMethodCodes_2.MaxLength = 0
        Me._txtTestMethodCodes_2.Name = "_txtTestMethodCodes_2"
        Me._txtTestMethodCodes_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtTestMethodCodes_2.Size = New System.Drawing.Size(180, 20)
        Me._txtTestMethodCodes_2.TabIndex = 33
        Me._txtTestMethodCodes_2.Visible = False
        '
        '_Label16_1
        '
        Me._Label16_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label16_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label16_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label16_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label16_1.Location = New System.Drawing.Point(3, 5)
        Me._Label16_1.Name = "_Label16_1"
        Me._Label16_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label16_1.Size = New System.Drawing.Size(150, 20)
        Me._Label16_1.TabIndex = 38
        Me._Label16_1.Text = "Disk diffusion"
        '
        '_Label17_1
        '
        Me._Label17_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label17_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label17_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label17_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label17_1.Location = New System.Drawing.Point(3, 25)
        Me._Label17_1.Name = "_Label17_1"
        Me._Label17_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label17_1.Size = New System.Drawing.Size(50, 20)
        Me._Label17_1.TabIndex = 37
        Me._Label17_1.Text = "MIC"
        '
        '_Label18_1
        '
        Me._Label18_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label18_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label18_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label18_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label18_1.Location = New System.Drawing.Point(3, 48)
        Me._Label18_1.Name = "_Label18_1"
        Me._Label18_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label18_1.Size = New System.Drawing.Size(80, 20)
        Me._Label18_1.TabIndex = 36
        Me._Label18_1.Text = "Etest"
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.SystemColors.Control
        Me.Frame6.Controls.Add(Me._chkUsedMethod_2)
        Me.Frame6.Controls.Add(Me._chkUsedMethod_1)
        Me.Frame6.Controls.Add(Me._chkUsedMethod_0)
        Me.Frame6.Controls.Add(Me._Label18_0)
        Me.Frame6.Controls.Add(Me._Label17_0)
        Me.Frame6.Controls.Add(Me._Label16_0)
        Me.Frame6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame6.Location = New System.Drawing.Point(418, 10)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(212, 62)
        Me.Frame6.TabIndex = 22
        '
        '_chkUsedMethod_2
        '
        Me._chkUsedMethod_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkUsedMethod_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUsedMethod_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkUsedMethod_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkUsedMethod_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkUsedMethod_2.Location = New System.Drawing.Point(150, 40)
        Me._chkUsedMethod_2.Name = "_chkUsedMethod_2"
        Me._chkUsedMethod_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUsedMethod_2.Size = New System.Drawing.Size(59, 20)
        Me._chkUsedMethod_2.TabIndex = 25
        Me._chkUsedMethod_2.UseVisualStyleBackColor = True
        '
        '_chkUsedMethod_1
        '
        Me._chkUsedMethod_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkUsedMethod_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUsedMethod_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkUsedMethod_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkUsedMethod_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkUsedMethod_1.Location = New System.Drawing.Point(150, 20)
        Me._chkUsedMethod_1.Name = "_chkUsedMethod_1"
        Me._chkUsedMethod_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUsedMethod_1.Size = New System.Drawing.Size(59, 20)
        Me._chkUsedMethod_1.TabIndex = 24
        Me._chkUsedMethod_1.UseVisualStyleBackColor = True
        '
        '_chkUsedMethod_0
        '
        Me._chkUsedMethod_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkUsedMethod_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkUsedMethod_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._chkUsedMethod_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkUsedMethod_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._chkUsedMethod_0.Location = New System.Drawing.Point(150, 0)
        Me._chkUsedMethod_0.Name = "_chkUsedMethod_0"
        Me._chkUsedMethod_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkUsedMethod_0.Size = New System.Drawing.Size(59, 20)
        Me._chkUsedMethod_0.TabIndex = 23
        Me._chkUsedMethod_0.UseVisualStyleBackColor = True
        '
        '_Label18_0
        '
        Me._Label18_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label18_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label18_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label18_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label18_0.Location = New System.Drawing.Point(0, 40)
        Me._Label18_0.Name = "_Label18_0"
        Me._Label18_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label18_0.Size = New System.Drawing.Size(80, 20)
        Me._Label18_0.TabIndex = 28
        Me._Label18_0.Text = "Etest"
        '
        '_Label17_0
        '
        Me._Label17_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label17_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label17_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label17_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label17_0.Location = New System.Drawing.Point(0, 20)
        Me._Label17_0.Name = "_Label17_0"
        Me._Label17_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label17_0.Size = New System.Drawing.Size(50, 20)
        Me._Label17_0.TabIndex = 27
        Me._Label17_0.Text = "MIC"
        '
        '_Label16_0
        '
        Me._Label16_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label16_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label16_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label16_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label16_0.Location = New System.Drawing.Point(0, 0)
        Me._Label16_0.Name = "_Label16_0"
        Me._Label16_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label16_0.Size = New System.Drawing.Size(150, 20)
        Me._Label16_0.TabIndex = 26
        Me._Label16_0.Text = "Disk diffusion"
        '
        'fraMultipleTestMethods
        '
        Me.fraMultipleTestMethods.BackColor = System.Drawing.SystemColors.Control
        Me.fraMultipleTestMethods.Controls.Add(Me._optMultipleMethodLine_1)
        Me.fraMultipleTestMethods.Controls.Add(Me._optMultipleMethodLine_0)
        Me.fraMultipleTestMethods.Controls.Add(Me.lblMultipleMethodLine)
        Me.fraMultipleTestMethods.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraMultipleTestMethods.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMultipleTestMethods.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMultipleTestMethods.Location = New System.Drawing.Point(10, 73)
        Me.fraMultipleTestMethods.Name = "fraMultipleTestMethods"
        Me.fraMultipleTestMethods.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMultipleTestMethods.Size = New System.Drawing.Size(710, 72)
        Me.fraMultipleTestMethods.TabIndex = 12
        '
        '_optMultipleMethodLine_1
        '
        Me._optMultipleMethodLine_1.BackColor = System.Drawing.SystemColors.Control
        Me._optMultipleMethodLine_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optMultipleMethodLine_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optMultipleMethodLine_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optMultipleMethodLine_1.Location = New System.Drawing.Point(50, 50)
        Me._optMultipleMethodLine_1.Name = "_optMultipleMethodLine_1"
        Me._optMultipleMethodLine_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optMultipleMethodLine_1.Size = New System.Drawing.Size(550, 20)
        Me._optMultipleMethodLine_1.TabIndex = 15
        Me._optMultipleMethodLine_1.Text = "More than one method   (Fixed test method sequence)"
        Me._optMultipleMethodLine_1.UseVisualStyleBackColor = True
        '
        '_optMultipleMethodLine_0
        '
        Me._optMultipleMethodLine_0.BackColor = System.Drawing.SystemColors.Control
        Me._optMultipleMethodLine_0.Checked = True
        Me._optMultipleMethodLine_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optMultipleMethodLine_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optMultipleMethodLine_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optMultipleMethodLine_0.Location = New System.Drawing.Point(50, 30)
        Me._optMultipleMethodLine_0.Name = "_optMultipleMethodLine_0"
        Me._optMultipleMethodLine_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optMultipleMethodLine_0.Size = New System.Drawing.Size(550, 20)
        Me._optMultipleMethodLine_0.TabIndex = 14
        Me._optMultipleMethodLine_0.TabStop = True
        Me._optMultipleMethodLine_0.Text = "One method"
        Me._optMultipleMethodLine_0.UseVisualStyleBackColor = True
        '
        'lblMultipleMethodLine
        '
        Me.lblMultipleMethodLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblMultipleMethodLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMultipleMethodLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMultipleMethodLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMultipleMethodLine.Location = New System.Drawing.Point(4, 10)
        Me.lblMultipleMethodLine.Name = "lblMultipleMethodLine"
        Me.lblMultipleMethodLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMultipleMethodLine.Size = New System.Drawing.Size(620, 20)
        Me.lblMultipleMethodLine.TabIndex = 13
        Me.lblMultipleMethodLine.Text = "How many different test methods appear in one row of data?"
        '
        'lblTestCodesLabel
        '
        Me.lblTestCodesLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTestCodesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTestCodesLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestCodesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTestCodesLabel.Location = New System.Drawing.Point(10, 160)
        Me.lblTestCodesLabel.Name = "lblTestCodesLabel"
        Me.lblTestCodesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTestCodesLabel.Size = New System.Drawing.Size(392, 32)
        Me.lblTestCodesLabel.TabIndex = 11
        Me.lblTestCodesLabel.Text = "What codes are used for each test method?"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(10, 19)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(392, 42)
        Me._Label1_0.TabIndex = 10
        Me._Label1_0.Text = "The data file includes what test methods?"
        '
        '_fraFrame_2
        '
        Me._fraFrame_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraFrame_2.Controls.Add(Me.Frame2)
        Me._fraFrame_2.Controls.Add(Me.Frame4)
        Me._fraFrame_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraFrame_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraFrame_2.Location = New System.Drawing.Point(10, 154)
        Me._fraFrame_2.Name = "_fraFrame_2"
        Me._fraFrame_2.Padding = New System.Windows.Forms.Padding(0)
        Me._fraFrame_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraFrame_2.Size = New System.Drawing.Size(762, 122)
        Me._fraFrame_2.TabIndex = 0
        Me._fraFrame_2.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Panel3)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(10, 10)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(742, 51)
        Me.Frame2.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me._optSingleRows_0)
        Me.Panel3.Controls.Add(Me._optSingleRows_1)
        Me.Panel3.Location = New System.Drawing.Point(406, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(333, 47)
        Me.Panel3.TabIndex = 5
        '
        '_optSingleRows_0
        '
        Me._optSingleRows_0.BackColor = System.Drawing.SystemColors.Control
        Me._optSingleRows_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSingleRows_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optSingleRows_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optSingleRows_0.Location = New System.Drawing.Point(14, 5)
        Me._optSingleRows_0.Name = "_optSingleRows_0"
        Me._optSingleRows_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSingleRows_0.Size = New System.Drawing.Size(299, 20)
        Me._optSingleRows_0.TabIndex = 3
        Me._optSingleRows_0.TabStop = True
        Me._optSingleRows_0.Text = "One row"
        Me._optSingleRows_0.UseVisualStyleBackColor = True
        '
        '_optSingleRows_1
        '
        Me._optSingleRows_1.BackColor = System.Drawing.SystemColors.Control
        Me._optSingleRows_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optSingleRows_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optSingleRows_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optSingleRows_1.Location = New System.Drawing.Point(14, 25)
        Me._optSingleRows_1.Name = "_optSingleRows_1"
        Me._optSingleRows_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optSingleRows_1.Size = New System.Drawing.Size(312, 20)
        Me._optSingleRows_1.TabIndex = 4
        Me._optSingleRows_1.Text = "More than one row"
        Me._optSingleRows_1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(2, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(404, 37)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "The antibiotics of one isolate require how many rows of data?"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.Panel2)
        Me.Frame4.Controls.Add(Me.lblAntibioticSequence)
        Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(10, 66)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(742, 46)
        Me.Frame4.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._optAntibioticSequence_0)
        Me.Panel2.Controls.Add(Me._optAntibioticSequence_1)
        Me.Panel2.Location = New System.Drawing.Point(409, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(330, 40)
        Me.Panel2.TabIndex = 8
        '
        '_optAntibioticSequence_0
        '
        Me._optAntibioticSequence_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAntibioticSequence_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAntibioticSequence_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAntibioticSequence_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optAntibioticSequence_0.Location = New System.Drawing.Point(11, 1)
        Me._optAntibioticSequence_0.Name = "_optAntibioticSequence_0"
        Me._optAntibioticSequence_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAntibioticSequence_0.Size = New System.Drawing.Size(304, 20)
        Me._optAntibioticSequence_0.TabIndex = 7
        Me._optAntibioticSequence_0.TabStop = True
        Me._optAntibioticSequence_0.Text = "Fixed antibiotic sequence"
        Me._optAntibioticSequence_0.UseVisualStyleBackColor = True
        '
        '_optAntibioticSequence_1
        '
        Me._optAntibioticSequence_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAntibioticSequence_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAntibioticSequence_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAntibioticSequence_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optAntibioticSequence_1.Location = New System.Drawing.Point(11, 20)
        Me._optAntibioticSequence_1.Name = "_optAntibioticSequence_1"
        Me._optAntibioticSequence_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAntibioticSequence_1.Size = New System.Drawing.Size(299, 20)
        Me._optAntibioticSequence_1.TabIndex = 8
        Me._optAntibioticSequence_1.Text = "Variable antibiotic sequence"
        Me._optAntibioticSequence_1.UseVisualStyleBackColor = True
        '
        'lblAntibioticSequence
        '
        Me.lblAntibioticSequence.BackColor = System.Drawing.SystemColors.Control
        Me.lblAntibioticSequence.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAntibioticSequence.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAntibioticSequence.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAntibioticSequence.Location = New System.Drawing.Point(2, 1)
        Me.lblAntibioticSequence.Name = "lblAntibioticSequence"
        Me.lblAntibioticSequence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAntibioticSequence.Size = New System.Drawing.Size(402, 36)
        Me.lblAntibioticSequence.TabIndex = 6
        Me.lblAntibioticSequence.Text = "In what sequence do the antibiotics appear?"
        '
        '_fraFrame_1
        '
        Me._fraFrame_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraFrame_1.Controls.Add(Me.cmbGuidelines)
        Me._fraFrame_1.Controls.Add(Me._Label2_0)
        Me._fraFrame_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraFrame_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraFrame_1.Location = New System.Drawing.Point(10, 93)
        Me._fraFrame_1.Name = "_fraFrame_1"
        Me._fraFrame_1.Padding = New System.Windows.Forms.Padding(0)
        Me._fraFrame_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraFrame_1.Size = New System.Drawing.Size(602, 62)
        Me._fraFrame_1.TabIndex = 29
        Me._fraFrame_1.TabStop = False
        '
        'cmbGuidelines
        '
        Me.cmbGuidelines.BackColor = System.Drawing.SystemColors.Window
        Me.cmbGuidelines.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbGuidelines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGuidelines.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbGuidelines.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbGuidelines.Location = New System.Drawing.Point(300, 20)
        Me.cmbGuidelines.Name = "cmbGuidelines"
        Me.cmbGuidelines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbGuidelines.Size = New System.Drawing.Size(282, 22)
        Me.cmbGuidelines.TabIndex = 30
        '
        '_Label2_0
        '
        Me._Label2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Location = New System.Drawing.Point(10, 20)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(272, 22)
        Me._Label2_0.TabIndex = 31
        Me._Label2_0.Text = "Guidelines"
        '
        '_fraFrame_0
        '
        Me._fraFrame_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraFrame_0.Controls.Add(Me.Panel1)
        Me._fraFrame_0.Controls.Add(Me._Label2_1)
        Me._fraFrame_0.Controls.Add(Me.lblFileFormat)
        Me._fraFrame_0.Controls.Add(Me._Label1_1)
        Me._fraFrame_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraFrame_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraFrame_0.Location = New System.Drawing.Point(10, 2)
        Me._fraFrame_0.Name = "_fraFrame_0"
        Me._fraFrame_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fraFrame_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraFrame_0.Size = New System.Drawing.Size(602, 92)
        Me._fraFrame_0.TabIndex = 18
        Me._fraFrame_0.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._optAntibioticResults_0)
        Me.Panel1.Controls.Add(Me._optAntibioticResults_1)
        Me.Panel1.Location = New System.Drawing.Point(335, 47)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(225, 37)
        Me.Panel1.TabIndex = 41
        '
        '_optAntibioticResults_0
        '
        Me._optAntibioticResults_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAntibioticResults_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAntibioticResults_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAntibioticResults_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optAntibioticResults_0.Location = New System.Drawing.Point(36, 3)
        Me._optAntibioticResults_0.Name = "_optAntibioticResults_0"
        Me._optAntibioticResults_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAntibioticResults_0.Size = New System.Drawing.Size(63, 20)
        Me._optAntibioticResults_0.TabIndex = 20
        Me._optAntibioticResults_0.Text = "&Yes"
        Me._optAntibioticResults_0.UseVisualStyleBackColor = True
        '
        '_optAntibioticResults_1
        '
        Me._optAntibioticResults_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAntibioticResults_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAntibioticResults_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAntibioticResults_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._optAntibioticResults_1.Location = New System.Drawing.Point(156, 3)
        Me._optAntibioticResults_1.Name = "_optAntibioticResults_1"
        Me._optAntibioticResults_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAntibioticResults_1.Size = New System.Drawing.Size(56, 20)
        Me._optAntibioticResults_1.TabIndex = 19
        Me._optAntibioticResults_1.TabStop = True
        Me._optAntibioticResults_1.Text = "&No"
        Me._optAntibioticResults_1.UseVisualStyleBackColor = True
        '
        '_Label2_1
        '
        Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(20, 20)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(162, 22)
        Me._Label2_1.TabIndex = 40
        Me._Label2_1.Text = "File format"
        '
        'lblFileFormat
        '
        Me.lblFileFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileFormat.Location = New System.Drawing.Point(370, 20)
        Me.lblFileFormat.Name = "lblFileFormat"
        Me.lblFileFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileFormat.Size = New System.Drawing.Size(222, 22)
        Me.lblFileFormat.TabIndex = 39
        Me.lblFileFormat.Text = "lblFileFormat"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Label1_1.Location = New System.Drawing.Point(20, 50)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(340, 30)
        Me._Label1_1.TabIndex = 21
        Me._Label1_1.Text = "Does your file include antibiotics results?"
        '
        '_cmdAction_1
        '
        Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_1.Location = New System.Drawing.Point(630, 70)
        Me._cmdAction_1.Name = "_cmdAction_1"
        Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_1.Size = New System.Drawing.Size(142, 32)
        Me._cmdAction_1.TabIndex = 17
        Me._cmdAction_1.Text = "&Cancel"
        Me._cmdAction_1.UseVisualStyleBackColor = True
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdAction_0.Location = New System.Drawing.Point(630, 20)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(142, 32)
        Me._cmdAction_0.TabIndex = 16
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.UseVisualStyleBackColor = True
        '
        'frmConfigAntibiotics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(779, 539)
        Me.Controls.Add(Me._fraFrame_3)
        Me.Controls.Add(Me._fraFrame_2)
        Me.Controls.Add(Me._fraFrame_1)
        Me.Controls.Add(Me._fraFrame_0)
        Me.Controls.Add(Me._cmdAction_1)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigAntibiotics"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure antibiotics"
        Me._fraFrame_3.ResumeLayout(False)
        Me.fraTestMethodCodes.ResumeLayout(False)
        Me.fraTestMethodCodes.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me.fraMultipleTestMethods.ResumeLayout(False)
        Me._fraFrame_2.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._fraFrame_1.ResumeLayout(False)
        Me._fraFrame_0.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lblFileFormat As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents IgnoredTestMethodsTextBox As System.Windows.Forms.TextBox
    Public WithEvents IgnoredTestMethodsLabel As System.Windows.Forms.Label
End Class
End Namespace
