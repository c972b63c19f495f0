Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAbxList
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintBreakpointsButton = New System.Windows.Forms.Button()
        Me.LocalAbxListFrame = New System.Windows.Forms.GroupBox()
        Me.EditAntibioticButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.lstLocalAbxList = New System.Windows.Forms.ListBox()
        Me.NumberOfAntibioticsLabel = New System.Windows.Forms.Label()
        Me.AbxNameLabel = New System.Windows.Forms.Label()
        Me.AbxCodeLabel = New System.Windows.Forms.Label()
        Me.lblLocalAntibiotic = New System.Windows.Forms.Label()
        Me.AbxSourceListFrame = New System.Windows.Forms.GroupBox()
        Me.SearchableDataGridView = New TorroTec.DoubleBufferedDataGridView()
        Me.cmbAbxGuidelinesText = New System.Windows.Forms.ComboBox()
        Me.DiskOptionRadioButton = New System.Windows.Forms.RadioButton()
        Me.MicOptionRadioButton = New System.Windows.Forms.RadioButton()
        Me.EtestOptionRadioButton = New System.Windows.Forms.RadioButton()
        Me.AntibioticSearchTextBox = New System.Windows.Forms.TextBox()
        Me.AntibioticSearchLabel = New System.Windows.Forms.Label()
        Me.GuidelinesLabel = New System.Windows.Forms.Label()
        Me.TestMethodLabel = New System.Windows.Forms.Label()
        Me.lstCalnevioAbxListEnglish = New System.Windows.Forms.ListBox()
        Me.lstCalnevioAbxList = New System.Windows.Forms.ListBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.BreakpointsButton = New System.Windows.Forms.Button()
        Me.cmdMoveLeft = New System.Windows.Forms.Button()
        Me.cmdMoveRight = New System.Windows.Forms.Button()
        Me.PanelsButton = New System.Windows.Forms.Button()
        Me.ProfilesButton = New System.Windows.Forms.Button()
        Me.IncidateTheGuidelinesLabel = New System.Windows.Forms.Label()
        Me.NumberThreeAbbreviationLabel = New System.Windows.Forms.Label()
        Me.NumberTwoAbbreviationLabel = New System.Windows.Forms.Label()
        Me.NumberOneAbbreviationLabel = New System.Windows.Forms.Label()
        Me.DefineAbxPanelsForDataEntryLabel = New System.Windows.Forms.Label()
        Me.PrintAndReivewTheAbxLabel = New System.Windows.Forms.Label()
        Me.ChooseTheAbxLabel = New System.Windows.Forms.Label()
        Me.ExpertRulesButton = New System.Windows.Forms.Button()
        Me.LocalAbxListFrame.SuspendLayout()
        Me.AbxSourceListFrame.SuspendLayout()
        CType(Me.SearchableDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintBreakpointsButton
        '
        Me.PrintBreakpointsButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.PrintBreakpointsButton.BackColor = System.Drawing.SystemColors.Control
        Me.PrintBreakpointsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintBreakpointsButton.Font = Me.Font
        Me.PrintBreakpointsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrintBreakpointsButton.Location = New System.Drawing.Point(612, 362)
        Me.PrintBreakpointsButton.Name = "PrintBreakpointsButton"
        Me.PrintBreakpointsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintBreakpointsButton.Size = New System.Drawing.Size(117, 23)
        Me.PrintBreakpointsButton.TabIndex = 26
        Me.PrintBreakpointsButton.Text = "&Print"
        Me.PrintBreakpointsButton.UseVisualStyleBackColor = True
        '
        'LocalAbxListFrame
        '
        Me.LocalAbxListFrame.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.LocalAbxListFrame.BackColor = System.Drawing.SystemColors.Control
        Me.LocalAbxListFrame.Controls.Add(Me.EditAntibioticButton)
        Me.LocalAbxListFrame.Controls.Add(Me.MoveUpButton)
        Me.LocalAbxListFrame.Controls.Add(Me.MoveDownButton)
        Me.LocalAbxListFrame.Controls.Add(Me.lstLocalAbxList)
        Me.LocalAbxListFrame.Controls.Add(Me.NumberOfAntibioticsLabel)
        Me.LocalAbxListFrame.Controls.Add(Me.AbxNameLabel)
        Me.LocalAbxListFrame.Controls.Add(Me.AbxCodeLabel)
        Me.LocalAbxListFrame.Controls.Add(Me.lblLocalAntibiotic)
        Me.LocalAbxListFrame.Font = Me.Font
        Me.LocalAbxListFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LocalAbxListFrame.Location = New System.Drawing.Point(482, 89)
        Me.LocalAbxListFrame.Name = "LocalAbxListFrame"
        Me.LocalAbxListFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.LocalAbxListFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LocalAbxListFrame.Size = New System.Drawing.Size(366, 267)
        Me.LocalAbxListFrame.TabIndex = 15
        Me.LocalAbxListFrame.TabStop = False
        Me.LocalAbxListFrame.Text = "Local antibiotic list"
        '
        'EditAntibioticButton
        '
        Me.EditAntibioticButton.BackColor = System.Drawing.SystemColors.Control
        Me.EditAntibioticButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.EditAntibioticButton.Enabled = False
        Me.EditAntibioticButton.Font = Me.Font
        Me.EditAntibioticButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditAntibioticButton.Location = New System.Drawing.Point(199, 20)
        Me.EditAntibioticButton.Name = "EditAntibioticButton"
        Me.EditAntibioticButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EditAntibioticButton.Size = New System.Drawing.Size(94, 23)
        Me.EditAntibioticButton.TabIndex = 18
        Me.EditAntibioticButton.Text = "E&dit"
        Me.EditAntibioticButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.BackColor = System.Drawing.SystemColors.Control
        Me.MoveUpButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MoveUpButton.Font = Me.Font
        Me.MoveUpButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MoveUpButton.Location = New System.Drawing.Point(7, 20)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MoveUpButton.Size = New System.Drawing.Size(94, 23)
        Me.MoveUpButton.TabIndex = 16
        Me.MoveUpButton.Text = "Move &up"
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'MoveDownButton
        '
        Me.MoveDownButton.BackColor = System.Drawing.SystemColors.Control
        Me.MoveDownButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MoveDownButton.Font = Me.Font
        Me.MoveDownButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MoveDownButton.Location = New System.Drawing.Point(103, 20)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MoveDownButton.Size = New System.Drawing.Size(94, 23)
        Me.MoveDownButton.TabIndex = 17
        Me.MoveDownButton.Text = "Move do&wn"
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'lstLocalAbxList
        '
        Me.lstLocalAbxList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lstLocalAbxList.BackColor = System.Drawing.SystemColors.Window
        Me.lstLocalAbxList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLocalAbxList.Font = Me.Font
        Me.lstLocalAbxList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLocalAbxList.Location = New System.Drawing.Point(7, 71)
        Me.lstLocalAbxList.Name = "lstLocalAbxList"
        Me.lstLocalAbxList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLocalAbxList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstLocalAbxList.Size = New System.Drawing.Size(355, 147)
        Me.lstLocalAbxList.TabIndex = 21
        '
        'NumberOfAntibioticsLabel
        '
        Me.NumberOfAntibioticsLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NumberOfAntibioticsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.NumberOfAntibioticsLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumberOfAntibioticsLabel.Font = Me.Font
        Me.NumberOfAntibioticsLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumberOfAntibioticsLabel.Location = New System.Drawing.Point(8, 230)
        Me.NumberOfAntibioticsLabel.Name = "NumberOfAntibioticsLabel"
        Me.NumberOfAntibioticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumberOfAntibioticsLabel.Size = New System.Drawing.Size(355, 14)
        Me.NumberOfAntibioticsLabel.TabIndex = 30
        Me.NumberOfAntibioticsLabel.Text = "Number of antibiotics"
        '
        'AbxNameLabel
        '
        Me.AbxNameLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AbxNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AbxNameLabel.Font = Me.Font
        Me.AbxNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AbxNameLabel.Location = New System.Drawing.Point(104, 52)
        Me.AbxNameLabel.Name = "AbxNameLabel"
        Me.AbxNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AbxNameLabel.Size = New System.Drawing.Size(153, 16)
        Me.AbxNameLabel.TabIndex = 20
        Me.AbxNameLabel.Text = "Antibiotic name"
        '
        'AbxCodeLabel
        '
        Me.AbxCodeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AbxCodeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AbxCodeLabel.Font = Me.Font
        Me.AbxCodeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AbxCodeLabel.Location = New System.Drawing.Point(16, 52)
        Me.AbxCodeLabel.Name = "AbxCodeLabel"
        Me.AbxCodeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AbxCodeLabel.Size = New System.Drawing.Size(65, 16)
        Me.AbxCodeLabel.TabIndex = 19
        Me.AbxCodeLabel.Text = "Code"
        '
        'lblLocalAntibiotic
        '
        Me.lblLocalAntibiotic.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblLocalAntibiotic.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocalAntibiotic.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocalAntibiotic.Font = Me.Font
        Me.lblLocalAntibiotic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocalAntibiotic.Location = New System.Drawing.Point(8, 247)
        Me.lblLocalAntibiotic.Name = "lblLocalAntibiotic"
        Me.lblLocalAntibiotic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocalAntibiotic.Size = New System.Drawing.Size(355, 17)
        Me.lblLocalAntibiotic.TabIndex = 22
        Me.lblLocalAntibiotic.Text = "lblLocalAntibiotic"
        '
        'AbxSourceListFrame
        '
        Me.AbxSourceListFrame.BackColor = System.Drawing.SystemColors.Control
        Me.AbxSourceListFrame.Controls.Add(Me.SearchableDataGridView)
        Me.AbxSourceListFrame.Controls.Add(Me.cmbAbxGuidelinesText)
        Me.AbxSourceListFrame.Controls.Add(Me.DiskOptionRadioButton)
        Me.AbxSourceListFrame.Controls.Add(Me.MicOptionRadioButton)
        Me.AbxSourceListFrame.Controls.Add(Me.EtestOptionRadioButton)
        Me.AbxSourceListFrame.Controls.Add(Me.AntibioticSearchTextBox)
        Me.AbxSourceListFrame.Controls.Add(Me.AntibioticSearchLabel)
        Me.AbxSourceListFrame.Controls.Add(Me.GuidelinesLabel)
        Me.AbxSourceListFrame.Controls.Add(Me.TestMethodLabel)
        Me.AbxSourceListFrame.Font = Me.Font
        Me.AbxSourceListFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AbxSourceListFrame.Location = New System.Drawing.Point(9, 89)
        Me.AbxSourceListFrame.Name = "AbxSourceListFrame"
        Me.AbxSourceListFrame.Padding = New System.Windows.Forms.Padding(0)
        Me.AbxSourceListFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AbxSourceListFrame.Size = New System.Drawing.Size(420, 267)
        Me.AbxSourceListFrame.TabIndex = 6
        Me.AbxSourceListFrame.TabStop = False
        Me.AbxSourceListFrame.Text = "CALNEVIO antibiotic list"
        '
        'SearchableDataGridView
        '
        Me.SearchableDataGridView.AllowUserToAddRows = False
        Me.SearchableDataGridView.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.SearchableDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SearchableDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.SearchableDataGridView.Location = New System.Drawing.Point(3, 67)
        Me.SearchableDataGridView.MultiSelect = False
        Me.SearchableDataGridView.Name = "SearchableDataGridView"
        Me.SearchableDataGridView.RowTemplate.Height = 24
        Me.SearchableDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SearchableDataGridView.Size = New System.Drawing.Size(414, 167)
        Me.SearchableDataGridView.TabIndex = 34
        Me.SearchableDataGridView.Visible = False
        '
        'cmbAbxGuidelinesText
        '
        Me.cmbAbxGuidelinesText.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cmbAbxGuidelinesText.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbAbxGuidelinesText.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbAbxGuidelinesText.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAbxGuidelinesText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAbxGuidelinesText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAbxGuidelinesText.Font = Me.Font
        Me.cmbAbxGuidelinesText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAbxGuidelinesText.Location = New System.Drawing.Point(105, 20)
        Me.cmbAbxGuidelinesText.Name = "cmbAbxGuidelinesText"
        Me.cmbAbxGuidelinesText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAbxGuidelinesText.Size = New System.Drawing.Size(312, 21)
        Me.cmbAbxGuidelinesText.TabIndex = 29
        '
        'DiskOptionRadioButton
        '
        Me.DiskOptionRadioButton.BackColor = System.Drawing.SystemColors.Control
        Me.DiskOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DiskOptionRadioButton.Font = Me.Font
        Me.DiskOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DiskOptionRadioButton.Location = New System.Drawing.Point(105, 45)
        Me.DiskOptionRadioButton.Name = "DiskOptionRadioButton"
        Me.DiskOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DiskOptionRadioButton.Size = New System.Drawing.Size(56, 16)
        Me.DiskOptionRadioButton.TabIndex = 31
        Me.DiskOptionRadioButton.TabStop = True
        Me.DiskOptionRadioButton.Text = "&Disk"
        Me.DiskOptionRadioButton.UseVisualStyleBackColor = True
        '
        'MicOptionRadioButton
        '
        Me.MicOptionRadioButton.BackColor = System.Drawing.SystemColors.Control
        Me.MicOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.MicOptionRadioButton.Font = Me.Font
        Me.MicOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MicOptionRadioButton.Location = New System.Drawing.Point(202, 45)
        Me.MicOptionRadioButton.Name = "MicOptionRadioButton"
        Me.MicOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MicOptionRadioButton.Size = New System.Drawing.Size(55, 16)
        Me.MicOptionRadioButton.TabIndex = 32
        Me.MicOptionRadioButton.TabStop = True
        Me.MicOptionRadioButton.Text = "&MIC"
        Me.MicOptionRadioButton.UseVisualStyleBackColor = True
        '
        'EtestOptionRadioButton
        '
        Me.EtestOptionRadioButton.BackColor = System.Drawing.SystemColors.Control
        Me.EtestOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.EtestOptionRadioButton.Font = Me.Font
        Me.EtestOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EtestOptionRadioButton.Location = New System.Drawing.Point(299, 45)
        Me.EtestOptionRadioButton.Name = "EtestOptionRadioButton"
        Me.EtestOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EtestOptionRadioButton.Size = New System.Drawing.Size(69, 16)
        Me.EtestOptionRadioButton.TabIndex = 33
        Me.EtestOptionRadioButton.TabStop = True
        Me.EtestOptionRadioButton.Text = "&Etest"
        Me.EtestOptionRadioButton.UseVisualStyleBackColor = True
        '
        'AntibioticSearchTextBox
        '
        Me.AntibioticSearchTextBox.AcceptsReturn = True
        Me.AntibioticSearchTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.AntibioticSearchTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AntibioticSearchTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AntibioticSearchTextBox.Font = Me.Font
        Me.AntibioticSearchTextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AntibioticSearchTextBox.Location = New System.Drawing.Point(92, 244)
        Me.AntibioticSearchTextBox.MaxLength = 0
        Me.AntibioticSearchTextBox.Name = "AntibioticSearchTextBox"
        Me.AntibioticSearchTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AntibioticSearchTextBox.Size = New System.Drawing.Size(325, 20)
        Me.AntibioticSearchTextBox.TabIndex = 12
        '
        'AntibioticSearchLabel
        '
        Me.AntibioticSearchLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.AntibioticSearchLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AntibioticSearchLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AntibioticSearchLabel.Font = Me.Font
        Me.AntibioticSearchLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AntibioticSearchLabel.Location = New System.Drawing.Point(3, 247)
        Me.AntibioticSearchLabel.Name = "AntibioticSearchLabel"
        Me.AntibioticSearchLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AntibioticSearchLabel.Size = New System.Drawing.Size(83, 16)
        Me.AntibioticSearchLabel.TabIndex = 11
        Me.AntibioticSearchLabel.Text = "&Search"
        '
        'GuidelinesLabel
        '
        Me.GuidelinesLabel.BackColor = System.Drawing.SystemColors.Control
        Me.GuidelinesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.GuidelinesLabel.Font = Me.Font
        Me.GuidelinesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GuidelinesLabel.Location = New System.Drawing.Point(8, 20)
        Me.GuidelinesLabel.Name = "GuidelinesLabel"
        Me.GuidelinesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GuidelinesLabel.Size = New System.Drawing.Size(97, 16)
        Me.GuidelinesLabel.TabIndex = 7
        Me.GuidelinesLabel.Text = "&Guidelines"
        '
        'TestMethodLabel
        '
        Me.TestMethodLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TestMethodLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TestMethodLabel.Font = Me.Font
        Me.TestMethodLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TestMethodLabel.Location = New System.Drawing.Point(8, 45)
        Me.TestMethodLabel.Name = "TestMethodLabel"
        Me.TestMethodLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TestMethodLabel.Size = New System.Drawing.Size(86, 16)
        Me.TestMethodLabel.TabIndex = 8
        Me.TestMethodLabel.Text = "&Test method"
        '
        'lstCalnevioAbxListEnglish
        '
        Me.lstCalnevioAbxListEnglish.BackColor = System.Drawing.SystemColors.Window
        Me.lstCalnevioAbxListEnglish.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCalnevioAbxListEnglish.Font = Me.Font
        Me.lstCalnevioAbxListEnglish.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCalnevioAbxListEnglish.Location = New System.Drawing.Point(590, 12)
        Me.lstCalnevioAbxListEnglish.Name = "lstCalnevioAbxListEnglish"
        Me.lstCalnevioAbxListEnglish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCalnevioAbxListEnglish.Size = New System.Drawing.Size(133, 17)
        Me.lstCalnevioAbxListEnglish.TabIndex = 10
        Me.lstCalnevioAbxListEnglish.Visible = False
        '
        'lstCalnevioAbxList
        '
        Me.lstCalnevioAbxList.BackColor = System.Drawing.SystemColors.Window
        Me.lstCalnevioAbxList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCalnevioAbxList.Font = Me.Font
        Me.lstCalnevioAbxList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCalnevioAbxList.Location = New System.Drawing.Point(590, 35)
        Me.lstCalnevioAbxList.Name = "lstCalnevioAbxList"
        Me.lstCalnevioAbxList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCalnevioAbxList.Size = New System.Drawing.Size(97, 17)
        Me.lstCalnevioAbxList.Sorted = True
        Me.lstCalnevioAbxList.TabIndex = 9
        Me.lstCalnevioAbxList.Visible = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OkButton.BackColor = System.Drawing.SystemColors.Control
        Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkButton.Font = Me.Font
        Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkButton.Location = New System.Drawing.Point(735, 362)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkButton.Size = New System.Drawing.Size(113, 23)
        Me.OkButton.TabIndex = 27
        Me.OkButton.Text = "&OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'BreakpointsButton
        '
        Me.BreakpointsButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BreakpointsButton.BackColor = System.Drawing.SystemColors.Control
        Me.BreakpointsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.BreakpointsButton.Font = Me.Font
        Me.BreakpointsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BreakpointsButton.Location = New System.Drawing.Point(12, 362)
        Me.BreakpointsButton.Name = "BreakpointsButton"
        Me.BreakpointsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BreakpointsButton.Size = New System.Drawing.Size(131, 23)
        Me.BreakpointsButton.TabIndex = 23
        Me.BreakpointsButton.Text = "&Breakpoints"
        Me.BreakpointsButton.UseVisualStyleBackColor = True
        '
        'cmdMoveLeft
        '
        Me.cmdMoveLeft.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdMoveLeft.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveLeft.Font = Me.Font
        Me.cmdMoveLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveLeft.Location = New System.Drawing.Point(435, 244)
        Me.cmdMoveLeft.Name = "cmdMoveLeft"
        Me.cmdMoveLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveLeft.Size = New System.Drawing.Size(41, 23)
        Me.cmdMoveLeft.TabIndex = 14
        Me.cmdMoveLeft.Text = "<--"
        Me.cmdMoveLeft.UseVisualStyleBackColor = True
        '
        'cmdMoveRight
        '
        Me.cmdMoveRight.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdMoveRight.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMoveRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMoveRight.Font = Me.Font
        Me.cmdMoveRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveRight.Location = New System.Drawing.Point(435, 177)
        Me.cmdMoveRight.Name = "cmdMoveRight"
        Me.cmdMoveRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMoveRight.Size = New System.Drawing.Size(41, 23)
        Me.cmdMoveRight.TabIndex = 13
        Me.cmdMoveRight.Text = "-->"
        Me.cmdMoveRight.UseVisualStyleBackColor = True
        '
        'PanelsButton
        '
        Me.PanelsButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.PanelsButton.BackColor = System.Drawing.SystemColors.Control
        Me.PanelsButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelsButton.Font = Me.Font
        Me.PanelsButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelsButton.Location = New System.Drawing.Point(343, 362)
        Me.PanelsButton.Name = "PanelsButton"
        Me.PanelsButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelsButton.Size = New System.Drawing.Size(117, 23)
        Me.PanelsButton.TabIndex = 24
        Me.PanelsButton.Text = "&Panels"
        Me.PanelsButton.UseVisualStyleBackColor = True
        '
        'ProfilesButton
        '
        Me.ProfilesButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.ProfilesButton.BackColor = System.Drawing.SystemColors.Control
        Me.ProfilesButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProfilesButton.Font = Me.Font
        Me.ProfilesButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProfilesButton.Location = New System.Drawing.Point(466, 362)
        Me.ProfilesButton.Name = "ProfilesButton"
        Me.ProfilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProfilesButton.Size = New System.Drawing.Size(117, 23)
        Me.ProfilesButton.TabIndex = 25
        Me.ProfilesButton.Text = "Pro&files"
        Me.ProfilesButton.UseVisualStyleBackColor = True
        '
        'IncidateTheGuidelinesLabel
        '
        Me.IncidateTheGuidelinesLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IncidateTheGuidelinesLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IncidateTheGuidelinesLabel.Font = Me.Font
        Me.IncidateTheGuidelinesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IncidateTheGuidelinesLabel.Location = New System.Drawing.Point(32, 17)
        Me.IncidateTheGuidelinesLabel.Name = "IncidateTheGuidelinesLabel"
        Me.IncidateTheGuidelinesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IncidateTheGuidelinesLabel.Size = New System.Drawing.Size(691, 16)
        Me.IncidateTheGuidelinesLabel.TabIndex = 28
        Me.IncidateTheGuidelinesLabel.Text = "Indicate the guidelines, the test method, and the antibiotic name."
        '
        'NumberThreeAbbreviationLabel
        '
        Me.NumberThreeAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.NumberThreeAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumberThreeAbbreviationLabel.Font = Me.Font
        Me.NumberThreeAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumberThreeAbbreviationLabel.Location = New System.Drawing.Point(8, 58)
        Me.NumberThreeAbbreviationLabel.Name = "NumberThreeAbbreviationLabel"
        Me.NumberThreeAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumberThreeAbbreviationLabel.Size = New System.Drawing.Size(17, 16)
        Me.NumberThreeAbbreviationLabel.TabIndex = 4
        Me.NumberThreeAbbreviationLabel.Text = "3."
        '
        'NumberTwoAbbreviationLabel
        '
        Me.NumberTwoAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.NumberTwoAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumberTwoAbbreviationLabel.Font = Me.Font
        Me.NumberTwoAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumberTwoAbbreviationLabel.Location = New System.Drawing.Point(8, 36)
        Me.NumberTwoAbbreviationLabel.Name = "NumberTwoAbbreviationLabel"
        Me.NumberTwoAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumberTwoAbbreviationLabel.Size = New System.Drawing.Size(17, 16)
        Me.NumberTwoAbbreviationLabel.TabIndex = 2
        Me.NumberTwoAbbreviationLabel.Text = "2."
        '
        'NumberOneAbbreviationLabel
        '
        Me.NumberOneAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.NumberOneAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumberOneAbbreviationLabel.Font = Me.Font
        Me.NumberOneAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumberOneAbbreviationLabel.Location = New System.Drawing.Point(9, 5)
        Me.NumberOneAbbreviationLabel.Name = "NumberOneAbbreviationLabel"
        Me.NumberOneAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumberOneAbbreviationLabel.Size = New System.Drawing.Size(17, 16)
        Me.NumberOneAbbreviationLabel.TabIndex = 0
        Me.NumberOneAbbreviationLabel.Text = "1."
        '
        'DefineAbxPanelsForDataEntryLabel
        '
        Me.DefineAbxPanelsForDataEntryLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DefineAbxPanelsForDataEntryLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DefineAbxPanelsForDataEntryLabel.Font = Me.Font
        Me.DefineAbxPanelsForDataEntryLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DefineAbxPanelsForDataEntryLabel.Location = New System.Drawing.Point(32, 58)
        Me.DefineAbxPanelsForDataEntryLabel.Name = "DefineAbxPanelsForDataEntryLabel"
        Me.DefineAbxPanelsForDataEntryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DefineAbxPanelsForDataEntryLabel.Size = New System.Drawing.Size(691, 23)
        Me.DefineAbxPanelsForDataEntryLabel.TabIndex = 5
        Me.DefineAbxPanelsForDataEntryLabel.Text = "Define antibiotic panels (for data entry) and antibiotic profiles (for data analysis)."
        '
        'PrintAndReivewTheAbxLabel
        '
        Me.PrintAndReivewTheAbxLabel.BackColor = System.Drawing.SystemColors.Control
        Me.PrintAndReivewTheAbxLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintAndReivewTheAbxLabel.Font = Me.Font
        Me.PrintAndReivewTheAbxLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrintAndReivewTheAbxLabel.Location = New System.Drawing.Point(32, 36)
        Me.PrintAndReivewTheAbxLabel.Name = "PrintAndReivewTheAbxLabel"
        Me.PrintAndReivewTheAbxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintAndReivewTheAbxLabel.Size = New System.Drawing.Size(691, 23)
        Me.PrintAndReivewTheAbxLabel.TabIndex = 3
        Me.PrintAndReivewTheAbxLabel.Text = "Print and review the antibiotic breakpoints."
        '
        'ChooseTheAbxLabel
        '
        Me.ChooseTheAbxLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ChooseTheAbxLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChooseTheAbxLabel.Font = Me.Font
        Me.ChooseTheAbxLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChooseTheAbxLabel.Location = New System.Drawing.Point(32, 3)
        Me.ChooseTheAbxLabel.Name = "ChooseTheAbxLabel"
        Me.ChooseTheAbxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChooseTheAbxLabel.Size = New System.Drawing.Size(691, 14)
        Me.ChooseTheAbxLabel.TabIndex = 1
        Me.ChooseTheAbxLabel.Text = "Choose the antibiotics which you test in your laboratory."
        '
        'ExpertRulesButton
        '
        Me.ExpertRulesButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.ExpertRulesButton.Location = New System.Drawing.Point(149, 362)
        Me.ExpertRulesButton.Name = "ExpertRulesButton"
        Me.ExpertRulesButton.Size = New System.Drawing.Size(188, 23)
        Me.ExpertRulesButton.TabIndex = 29
        Me.ExpertRulesButton.Text = "Expert rules"
        Me.ExpertRulesButton.UseVisualStyleBackColor = True
        '
        'frmAbxList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(860, 392)
        Me.Controls.Add(Me.ExpertRulesButton)
        Me.Controls.Add(Me.PrintBreakpointsButton)
        Me.Controls.Add(Me.lstCalnevioAbxListEnglish)
        Me.Controls.Add(Me.lstCalnevioAbxList)
        Me.Controls.Add(Me.LocalAbxListFrame)
        Me.Controls.Add(Me.AbxSourceListFrame)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.BreakpointsButton)
        Me.Controls.Add(Me.cmdMoveLeft)
        Me.Controls.Add(Me.cmdMoveRight)
        Me.Controls.Add(Me.PanelsButton)
        Me.Controls.Add(Me.ProfilesButton)
        Me.Controls.Add(Me.IncidateTheGuidelinesLabel)
        Me.Controls.Add(Me.NumberThreeAbbreviationLabel)
        Me.Controls.Add(Me.NumberTwoAbbreviationLabel)
        Me.Controls.Add(Me.NumberOneAbbreviationLabel)
        Me.Controls.Add(Me.DefineAbxPanelsForDataEntryLabel)
        Me.Controls.Add(Me.PrintAndReivewTheAbxLabel)
        Me.Controls.Add(Me.ChooseTheAbxLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = Me.Font
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(21, 34)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbxList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Antibiotic configuration"
        Me.LocalAbxListFrame.ResumeLayout(False)
        Me.AbxSourceListFrame.ResumeLayout(False)
        Me.AbxSourceListFrame.PerformLayout()
        CType(Me.SearchableDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents PrintBreakpointsButton As System.Windows.Forms.Button
    Public WithEvents EditAntibioticButton As System.Windows.Forms.Button
    Public WithEvents MoveUpButton As System.Windows.Forms.Button
    Public WithEvents MoveDownButton As System.Windows.Forms.Button
    Public WithEvents lstLocalAbxList As System.Windows.Forms.ListBox
    Public WithEvents NumberOfAntibioticsLabel As System.Windows.Forms.Label
    Public WithEvents AbxNameLabel As System.Windows.Forms.Label
    Public WithEvents AbxCodeLabel As System.Windows.Forms.Label
    Public WithEvents lblLocalAntibiotic As System.Windows.Forms.Label
    Public WithEvents LocalAbxListFrame As System.Windows.Forms.GroupBox
    Public WithEvents lstCalnevioAbxListEnglish As System.Windows.Forms.ListBox
    Public WithEvents cmbAbxGuidelinesText As System.Windows.Forms.ComboBox
    Public WithEvents lstCalnevioAbxList As System.Windows.Forms.ListBox
    Public WithEvents DiskOptionRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents MicOptionRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents EtestOptionRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents AntibioticSearchTextBox As System.Windows.Forms.TextBox
    Public WithEvents AntibioticSearchLabel As System.Windows.Forms.Label
    Public WithEvents GuidelinesLabel As System.Windows.Forms.Label
    Public WithEvents TestMethodLabel As System.Windows.Forms.Label
    Public WithEvents AbxSourceListFrame As System.Windows.Forms.GroupBox
    Public WithEvents OkButton As System.Windows.Forms.Button
    Public WithEvents BreakpointsButton As System.Windows.Forms.Button
    Public WithEvents cmdMoveLeft As System.Windows.Forms.Button
    Public WithEvents cmdMoveRight As System.Windows.Forms.Button
    Public WithEvents PanelsButton As System.Windows.Forms.Button
    Public WithEvents ProfilesButton As System.Windows.Forms.Button
    Public WithEvents IncidateTheGuidelinesLabel As System.Windows.Forms.Label
    Public WithEvents NumberThreeAbbreviationLabel As System.Windows.Forms.Label
    Public WithEvents NumberTwoAbbreviationLabel As System.Windows.Forms.Label
    Public WithEvents NumberOneAbbreviationLabel As System.Windows.Forms.Label
    Public WithEvents DefineAbxPanelsForDataEntryLabel As System.Windows.Forms.Label
    Public WithEvents PrintAndReivewTheAbxLabel As System.Windows.Forms.Label
    Public WithEvents ChooseTheAbxLabel As System.Windows.Forms.Label
    Friend WithEvents SearchableDataGridView As TorroTec.DoubleBufferedDataGridView
    Friend WithEvents ExpertRulesButton As System.Windows.Forms.Button
End Class
End Namespace
