Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmbAntibioticPanels = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(components)
        Me._picDataEntryCommands_0 = New System.Windows.Forms.Panel()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdView = New System.Windows.Forms.Button()
        Me.cmdSaveIsolate = New System.Windows.Forms.Button()
        Me._cmdPrintIsolates_0 = New System.Windows.Forms.Button()
        Me.cmdCaliper = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdBacTrackSummary = New System.Windows.Forms.Button()
        Me._picDataEntryCommands_1 = New System.Windows.Forms.Panel()
        Me.cmdContinue = New System.Windows.Forms.Button()
        Me.cmdDeleteIsolate = New System.Windows.Forms.Button()
        Me._cmdEditIsolate_0 = New System.Windows.Forms.Button()
        Me._cmdPrintIsolates_1 = New System.Windows.Forms.Button()
        Me._cmdEditIsolate_1 = New System.Windows.Forms.Button()
        Me._cmdFindReplace_1 = New System.Windows.Forms.Button()
        Me._cmdFindReplace_0 = New System.Windows.Forms.Button()
        Me.fraValidEntries = New System.Windows.Forms.GroupBox()
        Me.dgvSearch = New CALNEVIO.DoubleBufferedDataGridView()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.ListLengthBox = New System.Windows.Forms.ComboBox()
        Me.txtSearchValue = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lstAlerts = New System.Windows.Forms.ListBox()
        Me.lstValueList = New System.Windows.Forms.ListBox()
        Me.lblAlerts = New System.Windows.Forms.Label()
        Me.picDataEntry = New System.Windows.Forms.Panel()
        Me.OriginPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdOriginType = New System.Windows.Forms.ComboBox()
        Me.fraSelectiveAntibioticReporting = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._fraDataEntry_0 = New System.Windows.Forms.GroupBox()
        Me._picAntibioticResults_2 = New System.Windows.Forms.Panel()
        Me._picAntibioticResults_1 = New System.Windows.Forms.Panel()
        Me._optTestMethod_2 = New System.Windows.Forms.RadioButton()
        Me._optTestMethod_1 = New System.Windows.Forms.RadioButton()
        Me._optTestMethod_0 = New System.Windows.Forms.RadioButton()
        Me._picAntibioticResults_0 = New System.Windows.Forms.Panel()
        Me._txtAntibioticInterpretation_0 = New System.Windows.Forms.TextBox()
        Me._txtAntibiotics_0 = New System.Windows.Forms.TextBox()
        Me._lblAntibiotics_0 = New System.Windows.Forms.Label()
        Me._txtDataEntry_0 = New System.Windows.Forms.TextBox()
        Me.lblAntibioticPanels = New System.Windows.Forms.Label()
        Me._lblDataEntryDescription_0 = New System.Windows.Forms.Label()
        Me._lblDataEntry_0 = New System.Windows.Forms.Label()
        Me.cmdEditIsolate = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
        Me.cmdFindReplace = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
        Me.cmdPrintIsolates = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
        Me.Frames = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(components)
        Me.lblAntibiotics = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
        Me.FieldNames = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
        Me.CodeDescriptions = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
        Me.optTestMethod = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(components)
        Me.picAntibioticResults = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(components)
        Me.picDataEntryCommands = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(components)
        Me.txtAntibioticInterpretation = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
        Me.txtAntibiotics = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
        Me.FieldValues = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
        Me.IsolateDisplayGrid = New CALNEVIO.DoubleBufferedDataGridView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._picDataEntryCommands_0.SuspendLayout()
        Me._picDataEntryCommands_1.SuspendLayout()
        Me.fraValidEntries.SuspendLayout()
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearch.SuspendLayout()
        Me.picDataEntry.SuspendLayout()
        Me.OriginPanel.SuspendLayout()
        Me.fraSelectiveAntibioticReporting.SuspendLayout()
        Me._fraDataEntry_0.SuspendLayout()
        Me._picAntibioticResults_0.SuspendLayout()
        CType(Me.cmdEditIsolate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdFindReplace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPrintIsolates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frames, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblAntibiotics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldNames, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodeDescriptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optTestMethod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAntibioticResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDataEntryCommands, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAntibioticInterpretation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAntibiotics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldValues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IsolateDisplayGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbAntibioticPanels
        '
        Me.cmbAntibioticPanels.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbAntibioticPanels.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbAntibioticPanels.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAntibioticPanels.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAntibioticPanels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAntibioticPanels.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAntibioticPanels.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAntibioticPanels.Location = New System.Drawing.Point(190, 96)
        Me.cmbAntibioticPanels.Name = "cmbAntibioticPanels"
        Me.cmbAntibioticPanels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAntibioticPanels.Size = New System.Drawing.Size(217, 22)
        Me.cmbAntibioticPanels.TabIndex = 20
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 250
        '
        '_picDataEntryCommands_0
        '
        Me._picDataEntryCommands_0.BackColor = System.Drawing.SystemColors.Control
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdExit)
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdView)
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdSaveIsolate)
        Me._picDataEntryCommands_0.Controls.Add(Me._cmdPrintIsolates_0)
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdCaliper)
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdClear)
        Me._picDataEntryCommands_0.Controls.Add(Me.cmdBacTrackSummary)
        Me._picDataEntryCommands_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picDataEntryCommands_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picDataEntryCommands_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picDataEntryCommands.SetIndex(Me._picDataEntryCommands_0, CType(0, Short))
        Me._picDataEntryCommands_0.Location = New System.Drawing.Point(558, 2)
        Me._picDataEntryCommands_0.Name = "_picDataEntryCommands_0"
        Me._picDataEntryCommands_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picDataEntryCommands_0.Size = New System.Drawing.Size(248, 196)
        Me._picDataEntryCommands_0.TabIndex = 2
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(1, 133)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(165, 25)
        Me.cmdExit.TabIndex = 63
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'cmdView
        '
        Me.cmdView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdView.Location = New System.Drawing.Point(1, 38)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdView.Size = New System.Drawing.Size(165, 25)
        Me.cmdView.TabIndex = 60
        Me.cmdView.Text = "&View database"
        Me.cmdView.UseVisualStyleBackColor = False
        '
        'cmdSaveIsolate
        '
        Me.cmdSaveIsolate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveIsolate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveIsolate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveIsolate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveIsolate.Location = New System.Drawing.Point(1, 6)
        Me.cmdSaveIsolate.Name = "cmdSaveIsolate"
        Me.cmdSaveIsolate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveIsolate.Size = New System.Drawing.Size(165, 25)
        Me.cmdSaveIsolate.TabIndex = 59
        Me.cmdSaveIsolate.Text = "&Save isolate"
        Me.cmdSaveIsolate.UseVisualStyleBackColor = False
        '
        '_cmdPrintIsolates_0
        '
        Me._cmdPrintIsolates_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrintIsolates_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrintIsolates_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrintIsolates_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrintIsolates.SetIndex(Me._cmdPrintIsolates_0, CType(0, Short))
        Me._cmdPrintIsolates_0.Location = New System.Drawing.Point(1, 101)
        Me._cmdPrintIsolates_0.Name = "_cmdPrintIsolates_0"
        Me._cmdPrintIsolates_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrintIsolates_0.Size = New System.Drawing.Size(165, 25)
        Me._cmdPrintIsolates_0.TabIndex = 62
        Me._cmdPrintIsolates_0.Text = "&Print"
        Me._cmdPrintIsolates_0.UseVisualStyleBackColor = False
        '
        'cmdCaliper
        '
        Me.cmdCaliper.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCaliper.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCaliper.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCaliper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCaliper.Location = New System.Drawing.Point(1, 164)
        Me.cmdCaliper.Name = "cmdCaliper"
        Me.cmdCaliper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCaliper.Size = New System.Drawing.Size(80, 25)
        Me.cmdCaliper.TabIndex = 64
        Me.cmdCaliper.Text = "Ca&liper"
        Me.cmdCaliper.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(86, 164)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(80, 25)
        Me.cmdClear.TabIndex = 65
        Me.cmdClear.Text = "&Clear"
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'cmdBacTrackSummary
        '
        Me.cmdBacTrackSummary.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBacTrackSummary.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBacTrackSummary.Enabled = False
        Me.cmdBacTrackSummary.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBacTrackSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBacTrackSummary.Location = New System.Drawing.Point(1, 70)
        Me.cmdBacTrackSummary.Name = "cmdBacTrackSummary"
        Me.cmdBacTrackSummary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBacTrackSummary.Size = New System.Drawing.Size(165, 25)
        Me.cmdBacTrackSummary.TabIndex = 61
        Me.cmdBacTrackSummary.Text = "&BacTrack summary"
        Me.cmdBacTrackSummary.UseVisualStyleBackColor = False
        '
        '_picDataEntryCommands_1
        '
        Me._picDataEntryCommands_1.BackColor = System.Drawing.SystemColors.Control
        Me._picDataEntryCommands_1.Controls.Add(Me.cmdContinue)
        Me._picDataEntryCommands_1.Controls.Add(Me.cmdDeleteIsolate)
        Me._picDataEntryCommands_1.Controls.Add(Me._cmdEditIsolate_0)
        Me._picDataEntryCommands_1.Controls.Add(Me._cmdPrintIsolates_1)
        Me._picDataEntryCommands_1.Controls.Add(Me._cmdEditIsolate_1)
        Me._picDataEntryCommands_1.Controls.Add(Me._cmdFindReplace_1)
        Me._picDataEntryCommands_1.Controls.Add(Me._cmdFindReplace_0)
        Me._picDataEntryCommands_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picDataEntryCommands_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picDataEntryCommands_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picDataEntryCommands.SetIndex(Me._picDataEntryCommands_1, CType(1, Short))
        Me._picDataEntryCommands_1.Location = New System.Drawing.Point(8, 573)
        Me._picDataEntryCommands_1.Name = "_picDataEntryCommands_1"
        Me._picDataEntryCommands_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picDataEntryCommands_1.Size = New System.Drawing.Size(702, 29)
        Me._picDataEntryCommands_1.TabIndex = 5
        Me._picDataEntryCommands_1.TabStop = True
        Me._picDataEntryCommands_1.Visible = False
        '
        'cmdContinue
        '
        Me.cmdContinue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdContinue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdContinue.Location = New System.Drawing.Point(598, 0)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdContinue.Size = New System.Drawing.Size(100, 25)
        Me.cmdContinue.TabIndex = 47
        Me.cmdContinue.Text = "&Continue"
        Me.cmdContinue.UseVisualStyleBackColor = False
        '
        'cmdDeleteIsolate
        '
        Me.cmdDeleteIsolate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteIsolate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteIsolate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteIsolate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteIsolate.Location = New System.Drawing.Point(199, 0)
        Me.cmdDeleteIsolate.Name = "cmdDeleteIsolate"
        Me.cmdDeleteIsolate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteIsolate.Size = New System.Drawing.Size(100, 25)
        Me.cmdDeleteIsolate.TabIndex = 43
        Me.cmdDeleteIsolate.Text = "&Delete"
        Me.cmdDeleteIsolate.UseVisualStyleBackColor = False
        '
        '_cmdEditIsolate_0
        '
        Me._cmdEditIsolate_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdEditIsolate_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdEditIsolate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdEditIsolate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditIsolate.SetIndex(Me._cmdEditIsolate_0, CType(0, Short))
        Me._cmdEditIsolate_0.Location = New System.Drawing.Point(-1, 0)
        Me._cmdEditIsolate_0.Name = "_cmdEditIsolate_0"
        Me._cmdEditIsolate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdEditIsolate_0.Size = New System.Drawing.Size(100, 25)
        Me._cmdEditIsolate_0.TabIndex = 41
        Me._cmdEditIsolate_0.Text = "&Edit isolate"
        Me._cmdEditIsolate_0.UseVisualStyleBackColor = False
        '
        '_cmdPrintIsolates_1
        '
        Me._cmdPrintIsolates_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrintIsolates_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrintIsolates_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrintIsolates_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrintIsolates.SetIndex(Me._cmdPrintIsolates_1, CType(1, Short))
        Me._cmdPrintIsolates_1.Location = New System.Drawing.Point(499, 0)
        Me._cmdPrintIsolates_1.Name = "_cmdPrintIsolates_1"
        Me._cmdPrintIsolates_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrintIsolates_1.Size = New System.Drawing.Size(100, 25)
        Me._cmdPrintIsolates_1.TabIndex = 46
        Me._cmdPrintIsolates_1.Text = "&Print"
        Me._cmdPrintIsolates_1.UseVisualStyleBackColor = False
        '
        '_cmdEditIsolate_1
        '
        Me._cmdEditIsolate_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdEditIsolate_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdEditIsolate_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdEditIsolate_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditIsolate.SetIndex(Me._cmdEditIsolate_1, CType(1, Short))
        Me._cmdEditIsolate_1.Location = New System.Drawing.Point(99, 0)
        Me._cmdEditIsolate_1.Name = "_cmdEditIsolate_1"
        Me._cmdEditIsolate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdEditIsolate_1.Size = New System.Drawing.Size(100, 25)
        Me._cmdEditIsolate_1.TabIndex = 42
        Me._cmdEditIsolate_1.Text = "Edit &table"
        Me._cmdEditIsolate_1.UseVisualStyleBackColor = False
        '
        '_cmdFindReplace_1
        '
        Me._cmdFindReplace_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdFindReplace_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdFindReplace_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdFindReplace_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFindReplace.SetIndex(Me._cmdFindReplace_1, CType(1, Short))
        Me._cmdFindReplace_1.Location = New System.Drawing.Point(399, 0)
        Me._cmdFindReplace_1.Name = "_cmdFindReplace_1"
        Me._cmdFindReplace_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdFindReplace_1.Size = New System.Drawing.Size(100, 25)
        Me._cmdFindReplace_1.TabIndex = 45
        Me._cmdFindReplace_1.Text = "&Replace"
        Me._cmdFindReplace_1.UseVisualStyleBackColor = False
        '
        '_cmdFindReplace_0
        '
        Me._cmdFindReplace_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdFindReplace_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdFindReplace_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdFindReplace_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFindReplace.SetIndex(Me._cmdFindReplace_0, CType(0, Short))
        Me._cmdFindReplace_0.Location = New System.Drawing.Point(299, 0)
        Me._cmdFindReplace_0.Name = "_cmdFindReplace_0"
        Me._cmdFindReplace_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdFindReplace_0.Size = New System.Drawing.Size(100, 25)
        Me._cmdFindReplace_0.TabIndex = 44
        Me._cmdFindReplace_0.Text = "&Find"
        Me._cmdFindReplace_0.UseVisualStyleBackColor = False
        '
        'fraValidEntries
        '
        Me.fraValidEntries.BackColor = System.Drawing.SystemColors.Control
        Me.fraValidEntries.Controls.Add(Me.dgvSearch)
        Me.fraValidEntries.Controls.Add(Me.pnlSearch)
        Me.fraValidEntries.Controls.Add(Me.lstAlerts)
        Me.fraValidEntries.Controls.Add(Me.lstValueList)
        Me.fraValidEntries.Controls.Add(Me.lblAlerts)
        Me.fraValidEntries.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraValidEntries.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraValidEntries.Location = New System.Drawing.Point(557, 196)
        Me.fraValidEntries.Name = "fraValidEntries"
        Me.fraValidEntries.Padding = New System.Windows.Forms.Padding(0)
        Me.fraValidEntries.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraValidEntries.Size = New System.Drawing.Size(252, 361)
        Me.fraValidEntries.TabIndex = 3
        Me.fraValidEntries.TabStop = False
        '
        'dgvSearch
        '
        Me.dgvSearch.AllowUserToAddRows = False
        Me.dgvSearch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSearch.Location = New System.Drawing.Point(62, 317)
        Me.dgvSearch.MultiSelect = False
        Me.dgvSearch.Name = "dgvSearch"
        Me.dgvSearch.RowTemplate.Height = 24
        Me.dgvSearch.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSearch.Size = New System.Drawing.Size(65, 16)
        Me.dgvSearch.TabIndex = 29
        Me.dgvSearch.Visible = False
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.ListLengthBox)
        Me.pnlSearch.Controls.Add(Me.txtSearchValue)
        Me.pnlSearch.Controls.Add(Me.Label5)
        Me.pnlSearch.Location = New System.Drawing.Point(4, 10)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(250, 74)
        Me.pnlSearch.TabIndex = 29
        '
        'ListLengthBox
        '
        Me.ListLengthBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListLengthBox.FormattingEnabled = True
        Me.ListLengthBox.Location = New System.Drawing.Point(6, 48)
        Me.ListLengthBox.Name = "ListLengthBox"
        Me.ListLengthBox.Size = New System.Drawing.Size(121, 22)
        Me.ListLengthBox.TabIndex = 32
        '
        'txtSearchValue
        '
        Me.txtSearchValue.AcceptsReturn = True
        Me.txtSearchValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtSearchValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSearchValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearchValue.Location = New System.Drawing.Point(3, 22)
        Me.txtSearchValue.MaxLength = 0
        Me.txtSearchValue.Name = "txtSearchValue"
        Me.txtSearchValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSearchValue.Size = New System.Drawing.Size(242, 20)
        Me.txtSearchValue.TabIndex = 30
        Me.txtSearchValue.Text = "txtSearchValue"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(3, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(66, 15)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Search"
        '
        'lstAlerts
        '
        Me.lstAlerts.BackColor = System.Drawing.SystemColors.Window
        Me.lstAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAlerts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAlerts.ItemHeight = 14
        Me.lstAlerts.Location = New System.Drawing.Point(52, 139)
        Me.lstAlerts.Name = "lstAlerts"
        Me.lstAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAlerts.Size = New System.Drawing.Size(187, 144)
        Me.lstAlerts.TabIndex = 39
        Me.lstAlerts.Visible = False
        '
        'lstValueList
        '
        Me.lstValueList.BackColor = System.Drawing.SystemColors.Window
        Me.lstValueList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstValueList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstValueList.ItemHeight = 14
        Me.lstValueList.Location = New System.Drawing.Point(8, 90)
        Me.lstValueList.Name = "lstValueList"
        Me.lstValueList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstValueList.Size = New System.Drawing.Size(187, 200)
        Me.lstValueList.TabIndex = 4
        '
        'lblAlerts
        '
        Me.lblAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.lblAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlerts.Location = New System.Drawing.Point(196, 107)
        Me.lblAlerts.Name = "lblAlerts"
        Me.lblAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlerts.Size = New System.Drawing.Size(242, 15)
        Me.lblAlerts.TabIndex = 40
        Me.lblAlerts.Text = "Alerts"
        '
        'picDataEntry
        '
        Me.picDataEntry.AutoScroll = True
        Me.picDataEntry.BackColor = System.Drawing.SystemColors.Control
        Me.picDataEntry.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picDataEntry.Controls.Add(Me.OriginPanel)
        Me.picDataEntry.Controls.Add(Me.fraSelectiveAntibioticReporting)
        Me.picDataEntry.Controls.Add(Me._fraDataEntry_0)
        Me.picDataEntry.Cursor = System.Windows.Forms.Cursors.Default
        Me.picDataEntry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picDataEntry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picDataEntry.Location = New System.Drawing.Point(2, 1)
        Me.picDataEntry.Name = DataEntryContainerLabel
        Me.picDataEntry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picDataEntry.Size = New System.Drawing.Size(552, 566)
        Me.picDataEntry.TabIndex = 0
        '
        'OriginPanel
        '
        Me.OriginPanel.Controls.Add(Me.Label2)
        Me.OriginPanel.Controls.Add(Me.cmdOriginType)
        Me.OriginPanel.Location = New System.Drawing.Point(8, 9)
        Me.OriginPanel.Name = "OriginPanel"
        Me.OriginPanel.Size = New System.Drawing.Size(517, 39)
        Me.OriginPanel.TabIndex = 25
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Origin"
        '
        'cmdOriginType
        '
        Me.cmdOriginType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmdOriginType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmdOriginType.BackColor = System.Drawing.SystemColors.Window
        Me.cmdOriginType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOriginType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdOriginType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOriginType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmdOriginType.Location = New System.Drawing.Point(119, 5)
        Me.cmdOriginType.Name = "cmdOriginType"
        Me.cmdOriginType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOriginType.Size = New System.Drawing.Size(114, 22)
        Me.cmdOriginType.TabIndex = 0
        '
        'fraSelectiveAntibioticReporting
        '
        Me.fraSelectiveAntibioticReporting.BackColor = System.Drawing.SystemColors.Control
        Me.fraSelectiveAntibioticReporting.Controls.Add(Me.Label4)
        Me.fraSelectiveAntibioticReporting.Controls.Add(Me.Label3)
        Me.fraSelectiveAntibioticReporting.Controls.Add(Me.Label1)
        Me.fraSelectiveAntibioticReporting.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSelectiveAntibioticReporting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSelectiveAntibioticReporting.Location = New System.Drawing.Point(8, 496)
        Me.fraSelectiveAntibioticReporting.Name = "fraSelectiveAntibioticReporting"
        Me.fraSelectiveAntibioticReporting.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSelectiveAntibioticReporting.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSelectiveAntibioticReporting.Size = New System.Drawing.Size(273, 63)
        Me.fraSelectiveAntibioticReporting.TabIndex = 24
        Me.fraSelectiveAntibioticReporting.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(4, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(242, 15)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Clinical reports"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(14, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(253, 18)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "<F9>  Include all tested antibiotics"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(14, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(253, 18)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "<F8>  Include or exclude an antibiotic"
        '
        '_fraDataEntry_0
        '
        Me._fraDataEntry_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraDataEntry_0.Controls.Add(Me._picAntibioticResults_2)
        Me._fraDataEntry_0.Controls.Add(Me._picAntibioticResults_1)
        Me._fraDataEntry_0.Controls.Add(Me._optTestMethod_2)
        Me._fraDataEntry_0.Controls.Add(Me._optTestMethod_1)
        Me._fraDataEntry_0.Controls.Add(Me._optTestMethod_0)
        Me._fraDataEntry_0.Controls.Add(Me._picAntibioticResults_0)
        Me._fraDataEntry_0.Controls.Add(Me._txtDataEntry_0)
        Me._fraDataEntry_0.Controls.Add(Me.lblAntibioticPanels)
        Me._fraDataEntry_0.Controls.Add(Me._lblDataEntryDescription_0)
        Me._fraDataEntry_0.Controls.Add(Me._lblDataEntry_0)
        Me._fraDataEntry_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fraDataEntry_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frames.SetIndex(Me._fraDataEntry_0, CType(0, Short))
        Me._fraDataEntry_0.Location = New System.Drawing.Point(8, 54)
        Me._fraDataEntry_0.Name = "_fraDataEntry_0"
        Me._fraDataEntry_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fraDataEntry_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraDataEntry_0.Size = New System.Drawing.Size(517, 436)
        Me._fraDataEntry_0.TabIndex = 6
        Me._fraDataEntry_0.TabStop = False
        Me._fraDataEntry_0.Text = "fraDataEntry"
        '
        '_picAntibioticResults_2
        '
        Me._picAntibioticResults_2.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticResults_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticResults_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticResults_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticResults_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticResults.SetIndex(Me._picAntibioticResults_2, CType(2, Short))
        Me._picAntibioticResults_2.Location = New System.Drawing.Point(323, 104)
        Me._picAntibioticResults_2.Name = "_picAntibioticResults_2"
        Me._picAntibioticResults_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticResults_2.Size = New System.Drawing.Size(152, 33)
        Me._picAntibioticResults_2.TabIndex = 9
        '
        '_picAntibioticResults_1
        '
        Me._picAntibioticResults_1.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticResults_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticResults_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticResults_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticResults_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticResults.SetIndex(Me._picAntibioticResults_1, CType(1, Short))
        Me._picAntibioticResults_1.Location = New System.Drawing.Point(163, 104)
        Me._picAntibioticResults_1.Name = "_picAntibioticResults_1"
        Me._picAntibioticResults_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticResults_1.Size = New System.Drawing.Size(154, 33)
        Me._picAntibioticResults_1.TabIndex = 10
        '
        '_optTestMethod_2
        '
        Me._optTestMethod_2.BackColor = System.Drawing.SystemColors.Control
        Me._optTestMethod_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optTestMethod_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optTestMethod_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTestMethod.SetIndex(Me._optTestMethod_2, CType(2, Short))
        Me._optTestMethod_2.Location = New System.Drawing.Point(323, 80)
        Me._optTestMethod_2.Name = "_optTestMethod_2"
        Me._optTestMethod_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optTestMethod_2.Size = New System.Drawing.Size(62, 22)
        Me._optTestMethod_2.TabIndex = 17
        Me._optTestMethod_2.TabStop = True
        Me._optTestMethod_2.Text = "&Etest"
        Me._optTestMethod_2.UseVisualStyleBackColor = False
        '
        '_optTestMethod_1
        '
        Me._optTestMethod_1.BackColor = System.Drawing.SystemColors.Control
        Me._optTestMethod_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optTestMethod_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optTestMethod_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTestMethod.SetIndex(Me._optTestMethod_1, CType(1, Short))
        Me._optTestMethod_1.Location = New System.Drawing.Point(171, 79)
        Me._optTestMethod_1.Name = "_optTestMethod_1"
        Me._optTestMethod_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optTestMethod_1.Size = New System.Drawing.Size(62, 22)
        Me._optTestMethod_1.TabIndex = 16
        Me._optTestMethod_1.TabStop = True
        Me._optTestMethod_1.Text = "&MIC"
        Me._optTestMethod_1.UseVisualStyleBackColor = False
        '
        '_optTestMethod_0
        '
        Me._optTestMethod_0.BackColor = System.Drawing.SystemColors.Control
        Me._optTestMethod_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optTestMethod_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optTestMethod_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optTestMethod.SetIndex(Me._optTestMethod_0, CType(0, Short))
        Me._optTestMethod_0.Location = New System.Drawing.Point(14, 77)
        Me._optTestMethod_0.Name = "_optTestMethod_0"
        Me._optTestMethod_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optTestMethod_0.Size = New System.Drawing.Size(62, 22)
        Me._optTestMethod_0.TabIndex = 15
        Me._optTestMethod_0.TabStop = True
        Me._optTestMethod_0.Text = "&Disk"
        Me._optTestMethod_0.UseVisualStyleBackColor = False
        '
        '_picAntibioticResults_0
        '
        Me._picAntibioticResults_0.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticResults_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticResults_0.Controls.Add(Me._txtAntibioticInterpretation_0)
        Me._picAntibioticResults_0.Controls.Add(Me._txtAntibiotics_0)
        Me._picAntibioticResults_0.Controls.Add(Me._lblAntibiotics_0)
        Me._picAntibioticResults_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticResults_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticResults_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticResults.SetIndex(Me._picAntibioticResults_0, CType(0, Short))
        Me._picAntibioticResults_0.Location = New System.Drawing.Point(4, 103)
        Me._picAntibioticResults_0.Name = "_picAntibioticResults_0"
        Me._picAntibioticResults_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticResults_0.Size = New System.Drawing.Size(491, 34)
        Me._picAntibioticResults_0.TabIndex = 11
        '
        '_txtAntibioticInterpretation_0
        '
        Me._txtAntibioticInterpretation_0.AcceptsReturn = True
        Me._txtAntibioticInterpretation_0.BackColor = System.Drawing.SystemColors.Control
        Me._txtAntibioticInterpretation_0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._txtAntibioticInterpretation_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtAntibioticInterpretation_0.Enabled = False
        Me._txtAntibioticInterpretation_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtAntibioticInterpretation_0.ForeColor = System.Drawing.Color.Black
        Me.txtAntibioticInterpretation.SetIndex(Me._txtAntibioticInterpretation_0, CType(0, Short))
        Me._txtAntibioticInterpretation_0.Location = New System.Drawing.Point(113, 8)
        Me._txtAntibioticInterpretation_0.MaxLength = 3
        Me._txtAntibioticInterpretation_0.Name = "_txtAntibioticInterpretation_0"
        Me._txtAntibioticInterpretation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtAntibioticInterpretation_0.Size = New System.Drawing.Size(18, 13)
        Me._txtAntibioticInterpretation_0.TabIndex = 13
        Me._txtAntibioticInterpretation_0.Text = "Int"
        Me._txtAntibioticInterpretation_0.Visible = False
        '
        '_txtAntibiotics_0
        '
        Me._txtAntibiotics_0.AcceptsReturn = True
        Me._txtAntibiotics_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtAntibiotics_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtAntibiotics_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtAntibiotics_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAntibiotics.SetIndex(Me._txtAntibiotics_0, CType(0, Short))
        Me._txtAntibiotics_0.Location = New System.Drawing.Point(32, 5)
        Me._txtAntibiotics_0.MaxLength = 0
        Me._txtAntibiotics_0.Name = "_txtAntibiotics_0"
        Me._txtAntibiotics_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtAntibiotics_0.Size = New System.Drawing.Size(36, 20)
        Me._txtAntibiotics_0.TabIndex = 12
        Me._txtAntibiotics_0.Visible = False
        '
        '_lblAntibiotics_0
        '
        Me._lblAntibiotics_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblAntibiotics_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAntibiotics_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAntibiotics_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAntibiotics.SetIndex(Me._lblAntibiotics_0, CType(0, Short))
        Me._lblAntibiotics_0.Location = New System.Drawing.Point(0, 8)
        Me._lblAntibiotics_0.Name = "_lblAntibiotics_0"
        Me._lblAntibiotics_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAntibiotics_0.Size = New System.Drawing.Size(31, 17)
        Me._lblAntibiotics_0.TabIndex = 14
        Me._lblAntibiotics_0.Text = "Abx"
        Me._lblAntibiotics_0.Visible = False
        '
        '_txtDataEntry_0
        '
        Me._txtDataEntry_0.AcceptsReturn = True
        Me._txtDataEntry_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtDataEntry_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtDataEntry_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtDataEntry_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FieldValues.SetIndex(Me._txtDataEntry_0, CType(0, Short))
        Me._txtDataEntry_0.Location = New System.Drawing.Point(178, 17)
        Me._txtDataEntry_0.MaxLength = 0
        Me._txtDataEntry_0.Name = "_txtDataEntry_0"
        Me._txtDataEntry_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtDataEntry_0.Size = New System.Drawing.Size(89, 20)
        Me._txtDataEntry_0.TabIndex = 1
        Me._txtDataEntry_0.Text = "txtDataEntry"
        '
        'lblAntibioticPanels
        '
        Me.lblAntibioticPanels.BackColor = System.Drawing.SystemColors.Control
        Me.lblAntibioticPanels.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAntibioticPanels.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAntibioticPanels.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAntibioticPanels.Location = New System.Drawing.Point(8, 56)
        Me.lblAntibioticPanels.Name = "lblAntibioticPanels"
        Me.lblAntibioticPanels.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAntibioticPanels.Size = New System.Drawing.Size(110, 17)
        Me.lblAntibioticPanels.TabIndex = 22
        Me.lblAntibioticPanels.Text = "Antibiotic panel"
        '
        '_lblDataEntryDescription_0
        '
        Me._lblDataEntryDescription_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblDataEntryDescription_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataEntryDescription_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataEntryDescription_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CodeDescriptions.SetIndex(Me._lblDataEntryDescription_0, CType(0, Short))
        Me._lblDataEntryDescription_0.Location = New System.Drawing.Point(283, 17)
        Me._lblDataEntryDescription_0.Name = "_lblDataEntryDescription_0"
        Me._lblDataEntryDescription_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataEntryDescription_0.Size = New System.Drawing.Size(214, 17)
        Me._lblDataEntryDescription_0.TabIndex = 20
        Me._lblDataEntryDescription_0.Text = "lblDataEntryDescription"
        '
        '_lblDataEntry_0
        '
        Me._lblDataEntry_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblDataEntry_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDataEntry_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDataEntry_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldNames.SetIndex(Me._lblDataEntry_0, CType(0, Short))
        Me._lblDataEntry_0.Location = New System.Drawing.Point(7, 18)
        Me._lblDataEntry_0.Name = "_lblDataEntry_0"
        Me._lblDataEntry_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDataEntry_0.Size = New System.Drawing.Size(135, 16)
        Me._lblDataEntry_0.TabIndex = 8
        Me._lblDataEntry_0.Text = "lblDataEntry"
        '
        'IsolateDisplayGrid
        '
        Me.IsolateDisplayGrid.AllowUserToAddRows = False
        Me.IsolateDisplayGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.IsolateDisplayGrid.Location = New System.Drawing.Point(863, 184)
        Me.IsolateDisplayGrid.Name = "IsolateDisplayGrid"
        Me.IsolateDisplayGrid.RowTemplate.Height = 24
        Me.IsolateDisplayGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.IsolateDisplayGrid.Size = New System.Drawing.Size(201, 116)
        Me.IsolateDisplayGrid.TabIndex = 27
        Me.IsolateDisplayGrid.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(1086, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 14)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Label6"
        Me.Label6.Visible = False
        '
        'frmDataEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1149, 614)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.IsolateDisplayGrid)
        Me.Controls.Add(Me.cmbAntibioticPanels)
        Me.Controls.Add(Me._picDataEntryCommands_0)
        Me.Controls.Add(Me._picDataEntryCommands_1)
        Me.Controls.Add(Me.picDataEntry)
        Me.Controls.Add(Me.fraValidEntries)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(45, 39)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = MODULE_NAME
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Data entry"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me._picDataEntryCommands_0.ResumeLayout(False)
        Me._picDataEntryCommands_1.ResumeLayout(False)
        Me.fraValidEntries.ResumeLayout(False)
        CType(Me.dgvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.picDataEntry.ResumeLayout(False)
        Me.OriginPanel.ResumeLayout(False)
        Me.fraSelectiveAntibioticReporting.ResumeLayout(False)
        Me._fraDataEntry_0.ResumeLayout(False)
        Me._fraDataEntry_0.PerformLayout()
        Me._picAntibioticResults_0.ResumeLayout(False)
        Me._picAntibioticResults_0.PerformLayout()
        CType(Me.cmdEditIsolate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdFindReplace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPrintIsolates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frames, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblAntibiotics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldNames, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodeDescriptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optTestMethod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAntibioticResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDataEntryCommands, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAntibioticInterpretation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAntibiotics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldValues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IsolateDisplayGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
