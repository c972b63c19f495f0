Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLanguageSelection
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler cmbLanguages.SelectedIndexChanged, AddressOf cmbLanguages_SelectedIndexChanged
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
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents _cmbLanguages_5 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbLanguages_4 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbLanguages_3 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbLanguages_0 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbLanguages_1 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbLanguages_2 As System.Windows.Forms.ComboBox
    Public WithEvents _cmdTranslate_5 As System.Windows.Forms.Button
    Public WithEvents _cmdTranslate_4 As System.Windows.Forms.Button
    Public WithEvents _cmdTranslate_3 As System.Windows.Forms.Button
    Public WithEvents _cmdTranslate_2 As System.Windows.Forms.Button
    Public WithEvents _cmdTranslate_1 As System.Windows.Forms.Button
    Public WithEvents _cmdTranslate_0 As System.Windows.Forms.Button
    Public WithEvents _lblLanguages_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _lblLanguages_4 As System.Windows.Forms.Label
    Public WithEvents _lblLanguages_1 As System.Windows.Forms.Label
    Public WithEvents _lblLanguages_3 As System.Windows.Forms.Label
    Public WithEvents _lblLanguages_2 As System.Windows.Forms.Label
    Public WithEvents _lblLanguages_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmbLanguages As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
    Public WithEvents cmdTranslate As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents lblLanguages As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me._cmbLanguages_5 = New System.Windows.Forms.ComboBox()
        Me._cmbLanguages_4 = New System.Windows.Forms.ComboBox()
        Me._cmbLanguages_3 = New System.Windows.Forms.ComboBox()
        Me._cmbLanguages_0 = New System.Windows.Forms.ComboBox()
        Me._cmbLanguages_1 = New System.Windows.Forms.ComboBox()
        Me._cmbLanguages_2 = New System.Windows.Forms.ComboBox()
        Me._cmdTranslate_5 = New System.Windows.Forms.Button()
        Me._cmdTranslate_4 = New System.Windows.Forms.Button()
        Me._cmdTranslate_3 = New System.Windows.Forms.Button()
        Me._cmdTranslate_2 = New System.Windows.Forms.Button()
        Me._cmdTranslate_1 = New System.Windows.Forms.Button()
        Me._cmdTranslate_0 = New System.Windows.Forms.Button()
        Me._lblLanguages_5 = New System.Windows.Forms.Label()
        Me._Label1_5 = New System.Windows.Forms.Label()
        Me._Label1_4 = New System.Windows.Forms.Label()
        Me._lblLanguages_4 = New System.Windows.Forms.Label()
        Me._lblLanguages_1 = New System.Windows.Forms.Label()
        Me._lblLanguages_3 = New System.Windows.Forms.Label()
        Me._lblLanguages_2 = New System.Windows.Forms.Label()
        Me._lblLanguages_0 = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmbLanguages = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cmdTranslate = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lblLanguages = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Frame1.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbLanguages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdTranslate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblLanguages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(504, 225)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(392, 225)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(105, 25)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me._cmbLanguages_5)
        Me.Frame1.Controls.Add(Me._cmbLanguages_4)
        Me.Frame1.Controls.Add(Me._cmbLanguages_3)
        Me.Frame1.Controls.Add(Me._cmbLanguages_0)
        Me.Frame1.Controls.Add(Me._cmbLanguages_1)
        Me.Frame1.Controls.Add(Me._cmbLanguages_2)
        Me.Frame1.Controls.Add(Me._cmdTranslate_5)
        Me.Frame1.Controls.Add(Me._cmdTranslate_4)
        Me.Frame1.Controls.Add(Me._cmdTranslate_3)
        Me.Frame1.Controls.Add(Me._cmdTranslate_2)
        Me.Frame1.Controls.Add(Me._cmdTranslate_1)
        Me.Frame1.Controls.Add(Me._cmdTranslate_0)
        Me.Frame1.Controls.Add(Me._lblLanguages_5)
        Me.Frame1.Controls.Add(Me._Label1_5)
        Me.Frame1.Controls.Add(Me._Label1_4)
        Me.Frame1.Controls.Add(Me._lblLanguages_4)
        Me.Frame1.Controls.Add(Me._lblLanguages_1)
        Me.Frame1.Controls.Add(Me._lblLanguages_3)
        Me.Frame1.Controls.Add(Me._lblLanguages_2)
        Me.Frame1.Controls.Add(Me._lblLanguages_0)
        Me.Frame1.Controls.Add(Me._Label1_2)
        Me.Frame1.Controls.Add(Me._Label1_1)
        Me.Frame1.Controls.Add(Me._Label1_0)
        Me.Frame1.Controls.Add(Me._Label1_3)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(609, 221)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        '_cmbLanguages_5
        '
        Me._cmbLanguages_5.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_5.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_5.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_5, CType(5, Short))
        Me._cmbLanguages_5.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_5.Location = New System.Drawing.Point(180, 186)
        Me._cmbLanguages_5.Name = "_cmbLanguages_5"
        Me._cmbLanguages_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_5.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_5.TabIndex = 12
        '
        '_cmbLanguages_4
        '
        Me._cmbLanguages_4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_4.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_4, CType(4, Short))
        Me._cmbLanguages_4.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_4.Location = New System.Drawing.Point(180, 152)
        Me._cmbLanguages_4.Name = "_cmbLanguages_4"
        Me._cmbLanguages_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_4.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_4.TabIndex = 11
        '
        '_cmbLanguages_3
        '
        Me._cmbLanguages_3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_3.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_3, CType(3, Short))
        Me._cmbLanguages_3.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_3.Location = New System.Drawing.Point(180, 115)
        Me._cmbLanguages_3.Name = "_cmbLanguages_3"
        Me._cmbLanguages_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_3.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_3.TabIndex = 10
        '
        '_cmbLanguages_0
        '
        Me._cmbLanguages_0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_0, CType(0, Short))
        Me._cmbLanguages_0.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_0.Location = New System.Drawing.Point(180, 15)
        Me._cmbLanguages_0.Name = "_cmbLanguages_0"
        Me._cmbLanguages_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_0.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_0.TabIndex = 7
        '
        '_cmbLanguages_1
        '
        Me._cmbLanguages_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_1, CType(1, Short))
        Me._cmbLanguages_1.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_1.Location = New System.Drawing.Point(180, 48)
        Me._cmbLanguages_1.Name = "_cmbLanguages_1"
        Me._cmbLanguages_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_1.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_1.TabIndex = 8
        '
        '_cmbLanguages_2
        '
        Me._cmbLanguages_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbLanguages_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbLanguages_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbLanguages_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbLanguages_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLanguages_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbLanguages_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguages.SetIndex(Me._cmbLanguages_2, CType(2, Short))
        Me._cmbLanguages_2.Items.AddRange(New Object() {"English", "Arabic", "Chinese", "French", "German", "Hebrew", "Japanese", "Russian", "Spanish"})
        Me._cmbLanguages_2.Location = New System.Drawing.Point(180, 82)
        Me._cmbLanguages_2.Name = "_cmbLanguages_2"
        Me._cmbLanguages_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbLanguages_2.Size = New System.Drawing.Size(161, 22)
        Me._cmbLanguages_2.TabIndex = 9
        '
        '_cmdTranslate_5
        '
        Me._cmdTranslate_5.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_5, CType(5, Short))
        Me._cmdTranslate_5.Location = New System.Drawing.Point(472, 189)
        Me._cmdTranslate_5.Name = "_cmdTranslate_5"
        Me._cmdTranslate_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_5.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_5.TabIndex = 24
        Me._cmdTranslate_5.Text = "&Translate"
        Me._cmdTranslate_5.UseVisualStyleBackColor = False
        '
        '_cmdTranslate_4
        '
        Me._cmdTranslate_4.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_4, CType(4, Short))
        Me._cmdTranslate_4.Location = New System.Drawing.Point(472, 152)
        Me._cmdTranslate_4.Name = "_cmdTranslate_4"
        Me._cmdTranslate_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_4.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_4.TabIndex = 23
        Me._cmdTranslate_4.Text = "&Translate"
        Me._cmdTranslate_4.UseVisualStyleBackColor = False
        '
        '_cmdTranslate_3
        '
        Me._cmdTranslate_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_3, CType(3, Short))
        Me._cmdTranslate_3.Location = New System.Drawing.Point(472, 116)
        Me._cmdTranslate_3.Name = "_cmdTranslate_3"
        Me._cmdTranslate_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_3.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_3.TabIndex = 22
        Me._cmdTranslate_3.Text = "&Translate"
        Me._cmdTranslate_3.UseVisualStyleBackColor = False
        '
        '_cmdTranslate_2
        '
        Me._cmdTranslate_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_2, CType(2, Short))
        Me._cmdTranslate_2.Location = New System.Drawing.Point(472, 83)
        Me._cmdTranslate_2.Name = "_cmdTranslate_2"
        Me._cmdTranslate_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_2.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_2.TabIndex = 21
        Me._cmdTranslate_2.Text = "&Translate"
        Me._cmdTranslate_2.UseVisualStyleBackColor = False
        '
        '_cmdTranslate_1
        '
        Me._cmdTranslate_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_1, CType(1, Short))
        Me._cmdTranslate_1.Location = New System.Drawing.Point(472, 50)
        Me._cmdTranslate_1.Name = "_cmdTranslate_1"
        Me._cmdTranslate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_1.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_1.TabIndex = 20
        Me._cmdTranslate_1.Text = "&Translate"
        Me._cmdTranslate_1.UseVisualStyleBackColor = False
        '
        '_cmdTranslate_0
        '
        Me._cmdTranslate_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdTranslate_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdTranslate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdTranslate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTranslate.SetIndex(Me._cmdTranslate_0, CType(0, Short))
        Me._cmdTranslate_0.Location = New System.Drawing.Point(472, 16)
        Me._cmdTranslate_0.Name = "_cmdTranslate_0"
        Me._cmdTranslate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdTranslate_0.Size = New System.Drawing.Size(121, 25)
        Me._cmdTranslate_0.TabIndex = 19
        Me._cmdTranslate_0.Text = "&Translate"
        Me._cmdTranslate_0.UseVisualStyleBackColor = False
        '
        '_lblLanguages_5
        '
        Me._lblLanguages_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_5, CType(5, Short))
        Me._lblLanguages_5.Location = New System.Drawing.Point(352, 193)
        Me._lblLanguages_5.Name = "_lblLanguages_5"
        Me._lblLanguages_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_5.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_5.TabIndex = 18
        Me._lblLanguages_5.Text = "lblLanguages"
        '
        '_Label1_5
        '
        Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(16, 189)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(169, 17)
        Me._Label1_5.TabIndex = 6
        Me._Label1_5.Text = "&Organisms"
        '
        '_Label1_4
        '
        Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
        Me._Label1_4.Location = New System.Drawing.Point(16, 155)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(169, 17)
        Me._Label1_4.TabIndex = 5
        Me._Label1_4.Text = "Co&untries"
        '
        '_lblLanguages_4
        '
        Me._lblLanguages_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_4, CType(4, Short))
        Me._lblLanguages_4.Location = New System.Drawing.Point(352, 156)
        Me._lblLanguages_4.Name = "_lblLanguages_4"
        Me._lblLanguages_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_4.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_4.TabIndex = 17
        Me._lblLanguages_4.Text = "lblLanguages"
        '
        '_lblLanguages_1
        '
        Me._lblLanguages_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_1, CType(1, Short))
        Me._lblLanguages_1.Location = New System.Drawing.Point(352, 56)
        Me._lblLanguages_1.Name = "_lblLanguages_1"
        Me._lblLanguages_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_1.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_1.TabIndex = 14
        Me._lblLanguages_1.Text = "lblLanguages"
        '
        '_lblLanguages_3
        '
        Me._lblLanguages_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_3, CType(3, Short))
        Me._lblLanguages_3.Location = New System.Drawing.Point(352, 120)
        Me._lblLanguages_3.Name = "_lblLanguages_3"
        Me._lblLanguages_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_3.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_3.TabIndex = 16
        Me._lblLanguages_3.Text = "lblLanguages"
        '
        '_lblLanguages_2
        '
        Me._lblLanguages_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_2, CType(2, Short))
        Me._lblLanguages_2.Location = New System.Drawing.Point(352, 88)
        Me._lblLanguages_2.Name = "_lblLanguages_2"
        Me._lblLanguages_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_2.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_2.TabIndex = 15
        Me._lblLanguages_2.Text = "lblLanguages"
        '
        '_lblLanguages_0
        '
        Me._lblLanguages_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblLanguages_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblLanguages_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblLanguages_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguages.SetIndex(Me._lblLanguages_0, CType(0, Short))
        Me._lblLanguages_0.Location = New System.Drawing.Point(352, 24)
        Me._lblLanguages_0.Name = "_lblLanguages_0"
        Me._lblLanguages_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblLanguages_0.Size = New System.Drawing.Size(121, 17)
        Me._lblLanguages_0.TabIndex = 13
        Me._lblLanguages_0.Text = "lblLanguages"
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_2, CType(2, Short))
        Me._Label1_2.Location = New System.Drawing.Point(16, 91)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(169, 17)
        Me._Label1_2.TabIndex = 3
        Me._Label1_2.Text = "&Antibiotics"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(16, 57)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(169, 17)
        Me._Label1_1.TabIndex = 2
        Me._Label1_1.Text = "&Specimen types"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(16, 24)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(169, 17)
        Me._Label1_0.TabIndex = 1
        Me._Label1_0.Text = "&Messages"
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
        Me._Label1_3.Location = New System.Drawing.Point(16, 124)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(169, 17)
        Me._Label1_3.TabIndex = 4
        Me._Label1_3.Text = "&Field descriptions"
        '
        'frmLanguageSelection
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(616, 255)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(11, 30)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLanguageSelection"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select language"
        Me.Frame1.ResumeLayout(False)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbLanguages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdTranslate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblLanguages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
