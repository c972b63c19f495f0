Namespace CALNEVIO
Partial Friend Class frmOutputBox
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Each of the five common dialogs is only created in InitializeComponent and gets no settings
    ''' here.
    ''' </summary>
    Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
    Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
    Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
    Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
    Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' InitializeComponent assigns this constant as the form's Name.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmOutputBox"
    ''' <summary>
    ''' Holds the File and Edit menus, and its layout is suspended until every item is set up.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Index 0 in the mnuSave control array (Ctrl+S), and _mnuSave_1 is index 1, so a shared
    ''' handler tells table from graph by index.
    ''' </summary>
    Public WithEvents _mnuSave_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuSave_1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Starts hidden.
    ''' </summary>
    Public WithEvents mnuGraphOptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mnuPrint_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuPrint_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPrinterSetup As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSelectLanguage As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSelectFonts As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuContinue As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuStopAnalysis As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Index 0 of mnuCopy (Ctrl+T); _mnuCopy_1 is index 1 (Ctrl+G).
    ''' </summary>
    Public WithEvents _mnuCopy_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuCopy_1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Index 1 of lstGraphSelection (index 0 is the next field), placed on the form itself and
    ''' hidden at start.
    ''' </summary>
    Public WithEvents _lstGraphSelection_1 As System.Windows.Forms.ListBox
    Public WithEvents _lstGraphSelection_0 As System.Windows.Forms.ListBox
    Public WithEvents cmdContinue As System.Windows.Forms.Button
    ''' <summary>
    ''' Its caption reads "Save table" at cmdPrint index 0, and _cmdPrint_1 reads "Save graph" at
    ''' index 1.
    ''' </summary>
    Public WithEvents _cmdPrint_0 As System.Windows.Forms.Button
    Public WithEvents _cmdPrint_1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuSave_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuSave_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuPrint_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuPrint_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrinterSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSelectLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectFonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuContinue = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStopAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuCopy_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuCopy_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._lstGraphSelection_1 = New System.Windows.Forms.ListBox()
        Me._lstGraphSelection_0 = New System.Windows.Forms.ListBox()
        Me.fraToolBar = New System.Windows.Forms.GroupBox()
        Me.cmdContinue = New System.Windows.Forms.Button()
        Me._cmdPrint_0 = New System.Windows.Forms.Button()
        Me._cmdPrint_1 = New System.Windows.Forms.Button()
        Me.chkShowHiddenColumns = New System.Windows.Forms.CheckBox()
        Me._cmdCopy_1 = New System.Windows.Forms.Button()
        Me.lstSelectionCriteria = New System.Windows.Forms.ListBox()
        Me.lstProfileAbxLegend = New System.Windows.Forms.ListBox()
        Me._cmdCopy_0 = New System.Windows.Forms.Button()
        Me.lblOrganismName = New System.Windows.Forms.Label()
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCopy = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdPrint = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.datOutputBox = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblRowsColumns = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lstGraphSelection = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me.mnuCopy = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuPrint = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuSave = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.dataGrid = New CALNEVIO.DoubleBufferedDataGridView()
        Me.graphicalOutput = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.MainMenu1.SuspendLayout()
        Me.fraToolBar.SuspendLayout()
        CType(Me.cmdCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datOutputBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRowsColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstGraphSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.graphicalOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(704, 24)
        Me.MainMenu1.TabIndex = 18
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuSave_0, Me._mnuSave_1, Me.mnuGraphOptions, Me.mnuSep1, Me._mnuPrint_0, Me._mnuPrint_1, Me.mnuPrinterSetup, Me.mnuSep2, Me.mnuSelectLanguage, Me.mnuSelectFonts, Me.mnuSep3, Me.mnuContinue, Me.mnuStopAnalysis})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        '_mnuSave_0
        '
        Me.mnuSave.SetIndex(Me._mnuSave_0, CType(0, Short))
        Me._mnuSave_0.Name = "_mnuSave_0"
        Me._mnuSave_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._mnuSave_0.Size = New System.Drawing.Size(169, 22)
        Me._mnuSave_0.Text = "&Save table"
        '
        '_mnuSave_1
        '
        Me.mnuSave.SetIndex(Me._mnuSave_1, CType(1, Short))
        Me._mnuSave_1.Name = "_mnuSave_1"
        Me._mnuSave_1.Size = New System.Drawing.Size(169, 22)
        Me._mnuSave_1.Text = "&Save graph"
        '
        'mnuGraphOptions
        '
        Me.mnuGraphOptions.Name = "mnuGraphOptions"
        Me.mnuGraphOptions.Size = New System.Drawing.Size(169, 22)
        Me.mnuGraphOptions.Text = "Graph &options"
        Me.mnuGraphOptions.Visible = False
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(166, 6)
        '
        '_mnuPrint_0
        '
        Me.mnuPrint.SetIndex(Me._mnuPrint_0, CType(0, Short))
        Me._mnuPrint_0.Name = "_mnuPrint_0"
        Me._mnuPrint_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me._mnuPrint_0.Size = New System.Drawing.Size(169, 22)
        Me._mnuPrint_0.Text = "&Print table"
        '
        '_mnuPrint_1
        '
        Me.mnuPrint.SetIndex(Me._mnuPrint_1, CType(1, Short))
        Me._mnuPrint_1.Name = "_mnuPrint_1"
        Me._mnuPrint_1.Size = New System.Drawing.Size(169, 22)
        Me._mnuPrint_1.Text = "Print graph"
        '
        'mnuPrinterSetup
        '
        Me.mnuPrinterSetup.Name = "mnuPrinterSetup"
        Me.mnuPrinterSetup.Size = New System.Drawing.Size(169, 22)
        Me.mnuPrinterSetup.Text = "Printer set&up"
        Me.mnuPrinterSetup.Visible = False
        '
        'mnuSep2
        '
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuSep2.Size = New System.Drawing.Size(166, 6)
        '
        'mnuSelectLanguage
        '
        Me.mnuSelectLanguage.Name = "mnuSelectLanguage"
        Me.mnuSelectLanguage.Size = New System.Drawing.Size(169, 22)
        Me.mnuSelectLanguage.Text = "Select &language"
        '
        'mnuSelectFonts
        '
        Me.mnuSelectFonts.Name = "mnuSelectFonts"
        Me.mnuSelectFonts.Size = New System.Drawing.Size(169, 22)
        Me.mnuSelectFonts.Text = "Select &fonts"
        '
        'mnuSep3
        '
        Me.mnuSep3.Name = "mnuSep3"
        Me.mnuSep3.Size = New System.Drawing.Size(166, 6)
        '
        'mnuContinue
        '
        Me.mnuContinue.Name = "mnuContinue"
        Me.mnuContinue.Size = New System.Drawing.Size(169, 22)
        Me.mnuContinue.Text = "&Continue"
        '
        'mnuStopAnalysis
        '
        Me.mnuStopAnalysis.Name = "mnuStopAnalysis"
        Me.mnuStopAnalysis.Size = New System.Drawing.Size(169, 22)
        Me.mnuStopAnalysis.Text = "&Stop analysis"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuCopy_0, Me._mnuCopy_1})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.mnuEdit.Text = "&Edit"
        '
        '_mnuCopy_0
        '
        Me.mnuCopy.SetIndex(Me._mnuCopy_0, CType(0, Short))
        Me._mnuCopy_0.Name = "_mnuCopy_0"
        Me._mnuCopy_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me._mnuCopy_0.Size = New System.Drawing.Size(178, 22)
        Me._mnuCopy_0.Text = "Copy table"
        '
        '_mnuCopy_1
        '
        Me.mnuCopy.SetIndex(Me._mnuCopy_1, CType(1, Short))
        Me._mnuCopy_1.Name = "_mnuCopy_1"
        Me._mnuCopy_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me._mnuCopy_1.Size = New System.Drawing.Size(178, 22)
        Me._mnuCopy_1.Text = "Copy graph"
        '
        '_lstGraphSelection_1
        '
        Me._lstGraphSelection_1.BackColor = System.Drawing.SystemColors.Window
        Me._lstGraphSelection_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstGraphSelection_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstGraphSelection_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstGraphSelection.SetIndex(Me._lstGraphSelection_1, CType(1, Short))
        Me._lstGraphSelection_1.ItemHeight = 14
        Me._lstGraphSelection_1.Location = New System.Drawing.Point(416, 377)
        Me._lstGraphSelection_1.Name = "_lstGraphSelection_1"
        Me._lstGraphSelection_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstGraphSelection_1.Size = New System.Drawing.Size(249, 46)
        Me._lstGraphSelection_1.TabIndex = 14
        Me._lstGraphSelection_1.Visible = False
        '
        '_lstGraphSelection_0
        '
        Me._lstGraphSelection_0.BackColor = System.Drawing.SystemColors.Window
        Me._lstGraphSelection_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstGraphSelection_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstGraphSelection_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstGraphSelection.SetIndex(Me._lstGraphSelection_0, CType(0, Short))
        Me._lstGraphSelection_0.ItemHeight = 14
        Me._lstGraphSelection_0.Location = New System.Drawing.Point(413, 273)
        Me._lstGraphSelection_0.Name = "_lstGraphSelection_0"
        Me._lstGraphSelection_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstGraphSelection_0.Size = New System.Drawing.Size(249, 46)
        Me._lstGraphSelection_0.TabIndex = 12
        Me._lstGraphSelection_0.Visible = False
        '
        'fraToolBar
        '
        Me.fraToolBar.BackColor = System.Drawing.SystemColors.Control
        Me.fraToolBar.Controls.Add(Me.cmdContinue)
        Me.fraToolBar.Controls.Add(Me._cmdPrint_0)
        Me.fraToolBar.Controls.Add(Me._cmdPrint_1)
        Me.fraToolBar.Controls.Add(Me.chkShowHiddenColumns)
        Me.fraToolBar.Controls.Add(Me._cmdCopy_1)
        Me.fraToolBar.Controls.Add(Me.lstSelectionCriteria)
        Me.fraToolBar.Controls.Add(Me.lstProfileAbxLegend)
        Me.fraToolBar.Controls.Add(Me._cmdCopy_0)
        Me.fraToolBar.Controls.Add(Me.lblOrganismName)
        Me.fraToolBar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraToolBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraToolBar.Location = New System.Drawing.Point(0, 28)
        Me.fraToolBar.Name = "fraToolBar"
        Me.fraToolBar.Padding = New System.Windows.Forms.Padding(0)
        Me.fraToolBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraToolBar.Size = New System.Drawing.Size(687, 123)
        Me.fraToolBar.TabIndex = 2
        Me.fraToolBar.TabStop = False
        '
        'cmdContinue
        '
        Me.cmdContinue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdContinue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdContinue.Location = New System.Drawing.Point(420, 6)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdContinue.Size = New System.Drawing.Size(89, 28)
        Me.cmdContinue.TabIndex = 8
        Me.cmdContinue.Text = "&Continue"
        Me.cmdContinue.UseVisualStyleBackColor = False
        '
        '_cmdPrint_0
        '
        Me._cmdPrint_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrint_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrint_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrint_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.SetIndex(Me._cmdPrint_0, CType(0, Short))
        Me._cmdPrint_0.Location = New System.Drawing.Point(207, 6)
        Me._cmdPrint_0.Name = "_cmdPrint_0"
        Me._cmdPrint_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrint_0.Size = New System.Drawing.Size(105, 28)
        Me._cmdPrint_0.TabIndex = 6
        Me._cmdPrint_0.Text = "Save &table"
        Me._cmdPrint_0.UseVisualStyleBackColor = False
        '
        '_cmdPrint_1
        '
        Me._cmdPrint_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdPrint_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdPrint_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdPrint_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.SetIndex(Me._cmdPrint_1, CType(1, Short))
        Me._cmdPrint_1.Location = New System.Drawing.Point(313, 6)
        Me._cmdPrint_1.Name = "_cmdPrint_1"
        Me._cmdPrint_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdPrint_1.Size = New System.Drawing.Size(105, 28)
        Me._cmdPrint_1.TabIndex = 7
        Me._cmdPrint_1.Text = "Save &graph"
        Me._cmdPrint_1.UseVisualStyleBackColor = False
        '
        'chkShowHiddenColumns
        '
        Me.chkShowHiddenColumns.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowHiddenColumns.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowHiddenColumns.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowHiddenColumns.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowHiddenColumns.Location = New System.Drawing.Point(511, 24)
        Me.chkShowHiddenColumns.Name = "chkShowHiddenColumns"
        Me.chkShowHiddenColumns.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowHiddenColumns.Size = New System.Drawing.Size(273, 20)
        Me.chkShowHiddenColumns.TabIndex = 9
        Me.chkShowHiddenColumns.Text = "Show hidden columns"
        Me.chkShowHiddenColumns.UseVisualStyleBackColor = False
        '
        '_cmdCopy_1
        '
        Me._cmdCopy_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCopy_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCopy_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCopy_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.SetIndex(Me._cmdCopy_1, CType(1, Short))
        Me._cmdCopy_1.Location = New System.Drawing.Point(104, 6)
        Me._cmdCopy_1.Name = "_cmdCopy_1"
        Me._cmdCopy_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCopy_1.Size = New System.Drawing.Size(105, 28)
        Me._cmdCopy_1.TabIndex = 4
        Me._cmdCopy_1.Text = "Copy graph"
        Me._cmdCopy_1.UseVisualStyleBackColor = False
        '
        'lstSelectionCriteria
        '
        Me.lstSelectionCriteria.BackColor = System.Drawing.SystemColors.Window
        Me.lstSelectionCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSelectionCriteria.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSelectionCriteria.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSelectionCriteria.ItemHeight = 14
        Me.lstSelectionCriteria.Location = New System.Drawing.Point(0, 32)
        Me.lstSelectionCriteria.Name = "lstSelectionCriteria"
        Me.lstSelectionCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSelectionCriteria.Size = New System.Drawing.Size(321, 60)
        Me.lstSelectionCriteria.TabIndex = 10
        Me.lstSelectionCriteria.Visible = False
        '
        'lstProfileAbxLegend
        '
        Me.lstProfileAbxLegend.BackColor = System.Drawing.SystemColors.Window
        Me.lstProfileAbxLegend.ColumnWidth = 63
        Me.lstProfileAbxLegend.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstProfileAbxLegend.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstProfileAbxLegend.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstProfileAbxLegend.ItemHeight = 14
        Me.lstProfileAbxLegend.Location = New System.Drawing.Point(320, 36)
        Me.lstProfileAbxLegend.MultiColumn = True
        Me.lstProfileAbxLegend.Name = "lstProfileAbxLegend"
        Me.lstProfileAbxLegend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstProfileAbxLegend.Size = New System.Drawing.Size(167, 60)
        Me.lstProfileAbxLegend.TabIndex = 11
        Me.lstProfileAbxLegend.Visible = False
        '
        '_cmdCopy_0
        '
        Me._cmdCopy_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdCopy_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdCopy_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdCopy_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.SetIndex(Me._cmdCopy_0, CType(0, Short))
        Me._cmdCopy_0.Location = New System.Drawing.Point(0, 6)
        Me._cmdCopy_0.Name = "_cmdCopy_0"
        Me._cmdCopy_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdCopy_0.Size = New System.Drawing.Size(105, 28)
        Me._cmdCopy_0.TabIndex = 3
        Me._cmdCopy_0.Text = "Copy table"
        Me._cmdCopy_0.UseVisualStyleBackColor = False
        '
        'lblOrganismName
        '
        Me.lblOrganismName.BackColor = System.Drawing.SystemColors.Control
        Me.lblOrganismName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrganismName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrganismName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrganismName.Location = New System.Drawing.Point(510, 8)
        Me.lblOrganismName.Name = "lblOrganismName"
        Me.lblOrganismName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOrganismName.Size = New System.Drawing.Size(182, 26)
        Me.lblOrganismName.TabIndex = 8
        Me.lblOrganismName.Text = "lblOrganismName"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(214, 154)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(207, 25)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Label1"
        '
        'dataGrid
        '
        Me.dataGrid.AllowUserToAddRows = False
        Me.dataGrid.AllowUserToDeleteRows = False
        Me.dataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGrid.Location = New System.Drawing.Point(14, 160)
        Me.dataGrid.Name = "dataGrid"
        Me.dataGrid.RowTemplate.Height = 24
        Me.dataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGrid.Size = New System.Drawing.Size(195, 119)
        Me.dataGrid.TabIndex = 22
        Me.dataGrid.Visible = False
        '
        'graphicalOutput
        '
        ChartArea1.Name = "ChartArea1"
        Me.graphicalOutput.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.graphicalOutput.Legends.Add(Legend1)
        Me.graphicalOutput.Location = New System.Drawing.Point(12, 285)
        Me.graphicalOutput.Name = "graphicalOutput"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.graphicalOutput.Series.Add(Series1)
        Me.graphicalOutput.Size = New System.Drawing.Size(300, 169)
        Me.graphicalOutput.TabIndex = 23
        Me.graphicalOutput.Text = "Chart1"
        '
        'frmOutputBox
        '
        Me.Icon = My.Forms.MDICalnevio.Icon
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(704, 466)
        Me.ControlBox = True
        Me.Controls.Add(Me.graphicalOutput)
        Me.Controls.Add(Me.dataGrid)
        Me.Controls.Add(Me._lstGraphSelection_1)
        Me.Controls.Add(Me._lstGraphSelection_0)
        Me.Controls.Add(Me.fraToolBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(-25, 57)
        Me.Name = MODULE_NAME
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Analysis Results"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.fraToolBar.ResumeLayout(False)
        CType(Me.cmdCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datOutputBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRowsColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstGraphSelection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.graphicalOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Series1 is tied to ChartArea1 and Legend1 by their name strings, so renaming either one
    ''' means updating the series too.
    ''' </summary>
    Friend WithEvents graphicalOutput As System.Windows.Forms.DataVisualization.Charting.Chart
#End Region 
End Class
End Namespace
