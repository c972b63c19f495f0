Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataFilesCombine
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

	<System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents cmdStopAnalysis As System.Windows.Forms.Button
    Public WithEvents picMessages As System.Windows.Forms.PictureBox
    Public WithEvents txtTESSyDataSource As System.Windows.Forms.TextBox
    Public WithEvents chkEncryptPatientInformation As System.Windows.Forms.CheckBox
    Public WithEvents cmbCombineFileFormat As System.Windows.Forms.ComboBox
    Public WithEvents browseFiles1 As System.Windows.Forms.Button
    Public WithEvents OutputFile1TextBox As System.Windows.Forms.TextBox
    Public WithEvents lblTESSyDataSource As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents NewDataFileLabel As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents lstInputFiles As System.Windows.Forms.ListBox
    Public WithEvents cmdSelectFiles As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdMergeDataFiles As System.Windows.Forms.Button
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents lblDataFileName As System.Windows.Forms.Label
    Public WithEvents lblRecordCount As System.Windows.Forms.Label
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataFilesCombine))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
        Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
        Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
        Me.cmdStopAnalysis = New System.Windows.Forms.Button()
        Me.picMessages = New System.Windows.Forms.PictureBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.CALSAZA_Panel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CALSAZA_Year = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CALSAZA_Month = New System.Windows.Forms.ComboBox()
        Me.GlassOptionsPanel = New System.Windows.Forms.Panel()
        Me.RISPanel = New System.Windows.Forms.Panel()
        Me.RISFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.RIS_Urine = New System.Windows.Forms.CheckBox()
        Me.RIS_Stool = New System.Windows.Forms.CheckBox()
        Me.RIS_Genital = New System.Windows.Forms.CheckBox()
        Me.BrowseRISFile = New System.Windows.Forms.Button()
        Me.RIS_Blood = New System.Windows.Forms.CheckBox()
        Me.SamplesPanel = New System.Windows.Forms.Panel()
        Me.BrowseSamplesFile = New System.Windows.Forms.Button()
        Me.SampleStool = New System.Windows.Forms.CheckBox()
        Me.SamplesFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.SampleBlood = New System.Windows.Forms.CheckBox()
        Me.SampleUrine = New System.Windows.Forms.CheckBox()
        Me.SampleGenital = New System.Windows.Forms.CheckBox()
        Me.EnableSampleStatisticsCheckbox = New System.Windows.Forms.CheckBox()
        Me.EnableRISCheckbox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DataYear = New System.Windows.Forms.ComboBox()
        Me.txtTESSyDataSource = New System.Windows.Forms.TextBox()
        Me.chkEncryptPatientInformation = New System.Windows.Forms.CheckBox()
        Me.cmbCombineFileFormat = New System.Windows.Forms.ComboBox()
        Me.browseFiles1 = New System.Windows.Forms.Button()
        Me.OutputFile1TextBox = New System.Windows.Forms.TextBox()
        Me.lblTESSyDataSource = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NewDataFileLabel = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.lstInputFiles = New System.Windows.Forms.ListBox()
        Me.cmdSelectFiles = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdMergeDataFiles = New System.Windows.Forms.Button()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me._Label1_0 = New System.Windows.Forms.Label()
        Me.lblDataFileName = New System.Windows.Forms.Label()
        Me.lblRecordCount = New System.Windows.Forms.Label()
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.GLASSDataSet = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.picMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.CALSAZA_Panel.SuspendLayout()
        Me.GlassOptionsPanel.SuspendLayout()
        Me.RISPanel.SuspendLayout()
        Me.SamplesPanel.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdStopAnalysis
        '
        Me.cmdStopAnalysis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStopAnalysis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStopAnalysis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStopAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStopAnalysis.Location = New System.Drawing.Point(439, 16)
        Me.cmdStopAnalysis.Name = "cmdStopAnalysis"
        Me.cmdStopAnalysis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStopAnalysis.Size = New System.Drawing.Size(113, 25)
        Me.cmdStopAnalysis.TabIndex = 18
        Me.cmdStopAnalysis.Text = "&Cancel"
        Me.cmdStopAnalysis.UseVisualStyleBackColor = False
        Me.cmdStopAnalysis.Visible = False
        '
        'picMessages
        '
        Me.picMessages.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picMessages.BackColor = System.Drawing.SystemColors.ControlLight
        Me.picMessages.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMessages.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMessages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMessages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picMessages.Location = New System.Drawing.Point(133, 426)
        Me.picMessages.Name = "picMessages"
        Me.picMessages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMessages.Size = New System.Drawing.Size(193, 49)
        Me.picMessages.TabIndex = 19
        Me.picMessages.TabStop = False
        Me.picMessages.Visible = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.CALSAZA_Panel)
        Me.Frame2.Controls.Add(Me.GlassOptionsPanel)
        Me.Frame2.Controls.Add(Me.txtTESSyDataSource)
        Me.Frame2.Controls.Add(Me.chkEncryptPatientInformation)
        Me.Frame2.Controls.Add(Me.cmbCombineFileFormat)
        Me.Frame2.Controls.Add(Me.browseFiles1)
        Me.Frame2.Controls.Add(Me.OutputFile1TextBox)
        Me.Frame2.Controls.Add(Me.lblTESSyDataSource)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.NewDataFileLabel)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(272, 52)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(703, 354)
        Me.Frame2.TabIndex = 5
        Me.Frame2.TabStop = False
        '
        'CALSAZA_Panel
        '
        Me.CALSAZA_Panel.Controls.Add(Me.Label7)
        Me.CALSAZA_Panel.Controls.Add(Me.CALSAZA_Year)
        Me.CALSAZA_Panel.Controls.Add(Me.Label6)
        Me.CALSAZA_Panel.Controls.Add(Me.CALSAZA_Month)
        Me.CALSAZA_Panel.Location = New System.Drawing.Point(384, 16)
        Me.CALSAZA_Panel.Name = "CALSAZA_Panel"
        Me.CALSAZA_Panel.Size = New System.Drawing.Size(313, 65)
        Me.CALSAZA_Panel.TabIndex = 17
        Me.CALSAZA_Panel.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(49, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 14)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Year"
        '
        'CALSAZA_Year
        '
        Me.CALSAZA_Year.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CALSAZA_Year.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CALSAZA_Year.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CALSAZA_Year.FormattingEnabled = True
        Me.CALSAZA_Year.Location = New System.Drawing.Point(124, 31)
        Me.CALSAZA_Year.Name = "CALSAZA_Year"
        Me.CALSAZA_Year.Size = New System.Drawing.Size(176, 22)
        Me.CALSAZA_Year.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(49, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 14)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Month"
        '
        'CALSAZA_Month
        '
        Me.CALSAZA_Month.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CALSAZA_Month.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CALSAZA_Month.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CALSAZA_Month.FormattingEnabled = True
        Me.CALSAZA_Month.Location = New System.Drawing.Point(124, 3)
        Me.CALSAZA_Month.Name = "CALSAZA_Month"
        Me.CALSAZA_Month.Size = New System.Drawing.Size(176, 22)
        Me.CALSAZA_Month.TabIndex = 0
        '
        'GlassOptionsPanel
        '
        Me.GlassOptionsPanel.Controls.Add(Me.Label3)
        Me.GlassOptionsPanel.Controls.Add(Me.GLASSDataSet)
        Me.GlassOptionsPanel.Controls.Add(Me.RISPanel)
        Me.GlassOptionsPanel.Controls.Add(Me.SamplesPanel)
        Me.GlassOptionsPanel.Controls.Add(Me.EnableSampleStatisticsCheckbox)
        Me.GlassOptionsPanel.Controls.Add(Me.EnableRISCheckbox)
        Me.GlassOptionsPanel.Controls.Add(Me.Label5)
        Me.GlassOptionsPanel.Controls.Add(Me.DataYear)
        Me.GlassOptionsPanel.Location = New System.Drawing.Point(3, 50)
        Me.GlassOptionsPanel.Name = "GlassOptionsPanel"
        Me.GlassOptionsPanel.Size = New System.Drawing.Size(697, 287)
        Me.GlassOptionsPanel.TabIndex = 17
        Me.GlassOptionsPanel.Visible = False
        '
        'RISPanel
        '
        Me.RISPanel.Controls.Add(Me.RISFileNameTextBox)
        Me.RISPanel.Controls.Add(Me.RIS_Urine)
        Me.RISPanel.Controls.Add(Me.RIS_Stool)
        Me.RISPanel.Controls.Add(Me.RIS_Genital)
        Me.RISPanel.Controls.Add(Me.BrowseRISFile)
        Me.RISPanel.Controls.Add(Me.RIS_Blood)
        Me.RISPanel.Location = New System.Drawing.Point(0, 89)
        Me.RISPanel.Name = "RISPanel"
        Me.RISPanel.Size = New System.Drawing.Size(694, 62)
        Me.RISPanel.TabIndex = 22
        '
        'RISFileNameTextBox
        '
        Me.RISFileNameTextBox.Location = New System.Drawing.Point(5, 5)
        Me.RISFileNameTextBox.Name = "RISFileNameTextBox"
        Me.RISFileNameTextBox.Size = New System.Drawing.Size(567, 20)
        Me.RISFileNameTextBox.TabIndex = 15
        '
        'RIS_Urine
        '
        Me.RIS_Urine.AutoSize = True
        Me.RIS_Urine.Checked = True
        Me.RIS_Urine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RIS_Urine.Location = New System.Drawing.Point(187, 34)
        Me.RIS_Urine.Name = "RIS_Urine"
        Me.RIS_Urine.Size = New System.Drawing.Size(51, 18)
        Me.RIS_Urine.TabIndex = 1
        Me.RIS_Urine.Text = "Urine"
        Me.RIS_Urine.UseVisualStyleBackColor = True
        '
        'RIS_Stool
        '
        Me.RIS_Stool.AutoSize = True
        Me.RIS_Stool.Checked = True
        Me.RIS_Stool.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RIS_Stool.Location = New System.Drawing.Point(391, 34)
        Me.RIS_Stool.Name = "RIS_Stool"
        Me.RIS_Stool.Size = New System.Drawing.Size(50, 18)
        Me.RIS_Stool.TabIndex = 2
        Me.RIS_Stool.Text = "Stool"
        Me.RIS_Stool.UseVisualStyleBackColor = True
        '
        'RIS_Genital
        '
        Me.RIS_Genital.AutoSize = True
        Me.RIS_Genital.Checked = True
        Me.RIS_Genital.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RIS_Genital.Location = New System.Drawing.Point(578, 34)
        Me.RIS_Genital.Name = "RIS_Genital"
        Me.RIS_Genital.Size = New System.Drawing.Size(59, 18)
        Me.RIS_Genital.TabIndex = 3
        Me.RIS_Genital.Text = "Genital"
        Me.RIS_Genital.UseVisualStyleBackColor = True
        '
        'BrowseRISFile
        '
        Me.BrowseRISFile.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseRISFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowseRISFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseRISFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BrowseRISFile.Location = New System.Drawing.Point(578, 3)
        Me.BrowseRISFile.Name = "BrowseRISFile"
        Me.BrowseRISFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BrowseRISFile.Size = New System.Drawing.Size(113, 25)
        Me.BrowseRISFile.TabIndex = 16
        Me.BrowseRISFile.Text = "&Browse"
        Me.BrowseRISFile.UseVisualStyleBackColor = False
        '
        'RIS_Blood
        '
        Me.RIS_Blood.AutoSize = True
        Me.RIS_Blood.Checked = True
        Me.RIS_Blood.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RIS_Blood.Location = New System.Drawing.Point(5, 34)
        Me.RIS_Blood.Name = "RIS_Blood"
        Me.RIS_Blood.Size = New System.Drawing.Size(53, 18)
        Me.RIS_Blood.TabIndex = 0
        Me.RIS_Blood.Text = "Blood"
        Me.RIS_Blood.UseVisualStyleBackColor = True
        '
        'SamplesPanel
        '
        Me.SamplesPanel.Controls.Add(Me.BrowseSamplesFile)
        Me.SamplesPanel.Controls.Add(Me.SampleStool)
        Me.SamplesPanel.Controls.Add(Me.SamplesFileNameTextBox)
        Me.SamplesPanel.Controls.Add(Me.SampleBlood)
        Me.SamplesPanel.Controls.Add(Me.SampleUrine)
        Me.SamplesPanel.Controls.Add(Me.SampleGenital)
        Me.SamplesPanel.Location = New System.Drawing.Point(0, 215)
        Me.SamplesPanel.Name = "SamplesPanel"
        Me.SamplesPanel.Size = New System.Drawing.Size(694, 58)
        Me.SamplesPanel.TabIndex = 21
        '
        'BrowseSamplesFile
        '
        Me.BrowseSamplesFile.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseSamplesFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowseSamplesFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseSamplesFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BrowseSamplesFile.Location = New System.Drawing.Point(578, 1)
        Me.BrowseSamplesFile.Name = "BrowseSamplesFile"
        Me.BrowseSamplesFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BrowseSamplesFile.Size = New System.Drawing.Size(113, 25)
        Me.BrowseSamplesFile.TabIndex = 20
        Me.BrowseSamplesFile.Text = "&Browse"
        Me.BrowseSamplesFile.UseVisualStyleBackColor = False
        '
        'SampleStool
        '
        Me.SampleStool.AutoSize = True
        Me.SampleStool.Checked = True
        Me.SampleStool.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SampleStool.Location = New System.Drawing.Point(391, 29)
        Me.SampleStool.Name = "SampleStool"
        Me.SampleStool.Size = New System.Drawing.Size(50, 18)
        Me.SampleStool.TabIndex = 10
        Me.SampleStool.Text = "Stool"
        Me.SampleStool.UseVisualStyleBackColor = True
        '
        'SamplesFileNameTextBox
        '
        Me.SamplesFileNameTextBox.Location = New System.Drawing.Point(5, 3)
        Me.SamplesFileNameTextBox.Name = "SamplesFileNameTextBox"
        Me.SamplesFileNameTextBox.Size = New System.Drawing.Size(567, 20)
        Me.SamplesFileNameTextBox.TabIndex = 19
        '
        'SampleBlood
        '
        Me.SampleBlood.AutoSize = True
        Me.SampleBlood.Checked = True
        Me.SampleBlood.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SampleBlood.Location = New System.Drawing.Point(5, 29)
        Me.SampleBlood.Name = "SampleBlood"
        Me.SampleBlood.Size = New System.Drawing.Size(53, 18)
        Me.SampleBlood.TabIndex = 8
        Me.SampleBlood.Text = "Blood"
        Me.SampleBlood.UseVisualStyleBackColor = True
        '
        'SampleUrine
        '
        Me.SampleUrine.AutoSize = True
        Me.SampleUrine.Checked = True
        Me.SampleUrine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SampleUrine.Location = New System.Drawing.Point(187, 29)
        Me.SampleUrine.Name = "SampleUrine"
        Me.SampleUrine.Size = New System.Drawing.Size(51, 18)
        Me.SampleUrine.TabIndex = 9
        Me.SampleUrine.Text = "Urine"
        Me.SampleUrine.UseVisualStyleBackColor = True
        '
        'SampleGenital
        '
        Me.SampleGenital.AutoSize = True
        Me.SampleGenital.Checked = True
        Me.SampleGenital.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SampleGenital.Location = New System.Drawing.Point(578, 29)
        Me.SampleGenital.Name = "SampleGenital"
        Me.SampleGenital.Size = New System.Drawing.Size(59, 18)
        Me.SampleGenital.TabIndex = 9
        Me.SampleGenital.Text = "Genital"
        Me.SampleGenital.UseVisualStyleBackColor = True
        '
        'EnableSampleStatisticsCheckbox
        '
        Me.EnableSampleStatisticsCheckbox.AutoSize = True
        Me.EnableSampleStatisticsCheckbox.Checked = True
        Me.EnableSampleStatisticsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnableSampleStatisticsCheckbox.Location = New System.Drawing.Point(7, 191)
        Me.EnableSampleStatisticsCheckbox.Name = "EnableSampleStatisticsCheckbox"
        Me.EnableSampleStatisticsCheckbox.Size = New System.Drawing.Size(107, 18)
        Me.EnableSampleStatisticsCheckbox.TabIndex = 18
        Me.EnableSampleStatisticsCheckbox.Text = "Sample statistics"
        Me.EnableSampleStatisticsCheckbox.UseVisualStyleBackColor = True
        '
        'EnableRISCheckbox
        '
        Me.EnableRISCheckbox.AutoSize = True
        Me.EnableRISCheckbox.Checked = True
        Me.EnableRISCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnableRISCheckbox.Location = New System.Drawing.Point(7, 65)
        Me.EnableRISCheckbox.Name = "EnableRISCheckbox"
        Me.EnableRISCheckbox.Size = New System.Drawing.Size(88, 18)
        Me.EnableRISCheckbox.TabIndex = 17
        Me.EnableRISCheckbox.Text = "RIS statistics"
        Me.EnableRISCheckbox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 14)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Data year:"
        '
        'DataYear
        '
        Me.DataYear.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DataYear.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DataYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DataYear.FormattingEnabled = True
        Me.DataYear.Location = New System.Drawing.Point(126, 5)
        Me.DataYear.Name = "DataYear"
        Me.DataYear.Size = New System.Drawing.Size(151, 22)
        Me.DataYear.TabIndex = 4
        '
        'txtTESSyDataSource
        '
        Me.txtTESSyDataSource.AcceptsReturn = True
        Me.txtTESSyDataSource.BackColor = System.Drawing.SystemColors.Window
        Me.txtTESSyDataSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTESSyDataSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTESSyDataSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTESSyDataSource.Location = New System.Drawing.Point(129, 161)
        Me.txtTESSyDataSource.MaxLength = 0
        Me.txtTESSyDataSource.Name = "txtTESSyDataSource"
        Me.txtTESSyDataSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTESSyDataSource.Size = New System.Drawing.Size(153, 20)
        Me.txtTESSyDataSource.TabIndex = 12
        Me.txtTESSyDataSource.Text = "txtDBaseFile"
        Me.txtTESSyDataSource.Visible = False
        '
        'chkEncryptPatientInformation
        '
        Me.chkEncryptPatientInformation.BackColor = System.Drawing.SystemColors.Control
        Me.chkEncryptPatientInformation.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEncryptPatientInformation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncryptPatientInformation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEncryptPatientInformation.Location = New System.Drawing.Point(10, 207)
        Me.chkEncryptPatientInformation.Name = "chkEncryptPatientInformation"
        Me.chkEncryptPatientInformation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEncryptPatientInformation.Size = New System.Drawing.Size(273, 17)
        Me.chkEncryptPatientInformation.TabIndex = 13
        Me.chkEncryptPatientInformation.Text = "&Encrypt patient information"
        Me.chkEncryptPatientInformation.UseVisualStyleBackColor = False
        '
        'cmbCombineFileFormat
        '
        Me.cmbCombineFileFormat.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbCombineFileFormat.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbCombineFileFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCombineFileFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCombineFileFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCombineFileFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCombineFileFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCombineFileFormat.Location = New System.Drawing.Point(129, 16)
        Me.cmbCombineFileFormat.Name = "cmbCombineFileFormat"
        Me.cmbCombineFileFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCombineFileFormat.Size = New System.Drawing.Size(152, 22)
        Me.cmbCombineFileFormat.TabIndex = 10
        '
        'browseFiles1
        '
        Me.browseFiles1.BackColor = System.Drawing.SystemColors.Control
        Me.browseFiles1.Cursor = System.Windows.Forms.Cursors.Default
        Me.browseFiles1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.browseFiles1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.browseFiles1.Location = New System.Drawing.Point(532, 81)
        Me.browseFiles1.Name = "browseFiles1"
        Me.browseFiles1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.browseFiles1.Size = New System.Drawing.Size(113, 25)
        Me.browseFiles1.TabIndex = 8
        Me.browseFiles1.Text = "&Browse"
        Me.browseFiles1.UseVisualStyleBackColor = False
        '
        'OutputFile1TextBox
        '
        Me.OutputFile1TextBox.AcceptsReturn = True
        Me.OutputFile1TextBox.BackColor = System.Drawing.SystemColors.Window
        Me.OutputFile1TextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OutputFile1TextBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputFile1TextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OutputFile1TextBox.Location = New System.Drawing.Point(8, 83)
        Me.OutputFile1TextBox.MaxLength = 0
        Me.OutputFile1TextBox.Name = "OutputFile1TextBox"
        Me.OutputFile1TextBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputFile1TextBox.Size = New System.Drawing.Size(518, 20)
        Me.OutputFile1TextBox.TabIndex = 7
        Me.OutputFile1TextBox.Text = "txtOutputFile"
        '
        'lblTESSyDataSource
        '
        Me.lblTESSyDataSource.BackColor = System.Drawing.SystemColors.Control
        Me.lblTESSyDataSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTESSyDataSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTESSyDataSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTESSyDataSource.Location = New System.Drawing.Point(7, 165)
        Me.lblTESSyDataSource.Name = "lblTESSyDataSource"
        Me.lblTESSyDataSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTESSyDataSource.Size = New System.Drawing.Size(103, 17)
        Me.lblTESSyDataSource.TabIndex = 11
        Me.lblTESSyDataSource.Text = "TESSy DataSource"
        Me.lblTESSyDataSource.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(7, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(121, 22)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Save as &type:"
        '
        'NewDataFileLabel
        '
        Me.NewDataFileLabel.BackColor = System.Drawing.SystemColors.Control
        Me.NewDataFileLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.NewDataFileLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NewDataFileLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NewDataFileLabel.Location = New System.Drawing.Point(12, 58)
        Me.NewDataFileLabel.Name = "NewDataFileLabel"
        Me.NewDataFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NewDataFileLabel.Size = New System.Drawing.Size(153, 17)
        Me.NewDataFileLabel.TabIndex = 6
        Me.NewDataFileLabel.Text = "&New data file"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.lstInputFiles)
        Me.Frame1.Controls.Add(Me.cmdSelectFiles)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 52)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(257, 354)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        '
        'lstInputFiles
        '
        Me.lstInputFiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstInputFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInputFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInputFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInputFiles.ItemHeight = 14
        Me.lstInputFiles.Location = New System.Drawing.Point(8, 48)
        Me.lstInputFiles.Name = "lstInputFiles"
        Me.lstInputFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInputFiles.Size = New System.Drawing.Size(241, 298)
        Me.lstInputFiles.TabIndex = 4
        '
        'cmdSelectFiles
        '
        Me.cmdSelectFiles.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectFiles.Location = New System.Drawing.Point(8, 16)
        Me.cmdSelectFiles.Name = "cmdSelectFiles"
        Me.cmdSelectFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectFiles.Size = New System.Drawing.Size(113, 25)
        Me.cmdSelectFiles.TabIndex = 3
        Me.cmdSelectFiles.Text = "&Data files"
        Me.cmdSelectFiles.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(863, 446)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(113, 25)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "E&xit"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdMergeDataFiles
        '
        Me.cmdMergeDataFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdMergeDataFiles.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMergeDataFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMergeDataFiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMergeDataFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMergeDataFiles.Location = New System.Drawing.Point(743, 446)
        Me.cmdMergeDataFiles.Name = "cmdMergeDataFiles"
        Me.cmdMergeDataFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMergeDataFiles.Size = New System.Drawing.Size(113, 25)
        Me.cmdMergeDataFiles.TabIndex = 16
        Me.cmdMergeDataFiles.Text = "C&ombine"
        Me.cmdMergeDataFiles.UseVisualStyleBackColor = False
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(16, 32)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(409, 17)
        Me._Label1_1.TabIndex = 1
        Me._Label1_1.Text = "Indicate the format for the new data file."
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(15, 8)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(421, 17)
        Me._Label1_0.TabIndex = 0
        Me._Label1_0.Text = "Select the CALNEVIO data files to combine."
        '
        'lblDataFileName
        '
        Me.lblDataFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDataFileName.BackColor = System.Drawing.SystemColors.Control
        Me.lblDataFileName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDataFileName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataFileName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDataFileName.Location = New System.Drawing.Point(13, 430)
        Me.lblDataFileName.Name = "lblDataFileName"
        Me.lblDataFileName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDataFileName.Size = New System.Drawing.Size(285, 17)
        Me.lblDataFileName.TabIndex = 14
        Me.lblDataFileName.Text = "Data file"
        '
        'lblRecordCount
        '
        Me.lblRecordCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRecordCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecordCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecordCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecordCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecordCount.Location = New System.Drawing.Point(13, 458)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecordCount.Size = New System.Drawing.Size(283, 17)
        Me.lblRecordCount.TabIndex = 15
        Me.lblRecordCount.Text = "Number of records"
        '
        'GLASSDataSet
        '
        Me.GLASSDataSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GLASSDataSet.FormattingEnabled = True
        Me.GLASSDataSet.Location = New System.Drawing.Point(126, 34)
        Me.GLASSDataSet.Name = "GLASSDataSet"
        Me.GLASSDataSet.Size = New System.Drawing.Size(151, 22)
        Me.GLASSDataSet.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 14)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Data set:"
        '
        'frmDataFilesCombine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(987, 488)
        Me.Controls.Add(Me.cmdStopAnalysis)
        Me.Controls.Add(Me.picMessages)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdMergeDataFiles)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label1_0)
        Me.Controls.Add(Me.lblDataFileName)
        Me.Controls.Add(Me.lblRecordCount)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(89, 116)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDataFilesCombine"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Combine or export data files"
        CType(Me.picMessages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.CALSAZA_Panel.ResumeLayout(False)
        Me.CALSAZA_Panel.PerformLayout()
        Me.GlassOptionsPanel.ResumeLayout(False)
        Me.GlassOptionsPanel.PerformLayout()
        Me.RISPanel.ResumeLayout(False)
        Me.RISPanel.PerformLayout()
        Me.SamplesPanel.ResumeLayout(False)
        Me.SamplesPanel.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents BrowseRISFile As System.Windows.Forms.Button
    Friend WithEvents RISFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GlassOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SampleGenital As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Blood As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Genital As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Stool As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Urine As System.Windows.Forms.CheckBox
    Friend WithEvents SampleUrine As System.Windows.Forms.CheckBox
    Friend WithEvents SampleBlood As System.Windows.Forms.CheckBox
    Friend WithEvents SampleStool As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DataYear As System.Windows.Forms.ComboBox
    Friend WithEvents CALSAZA_Panel As System.Windows.Forms.Panel
    Friend WithEvents CALSAZA_Year As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CALSAZA_Month As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents EnableRISCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents BrowseSamplesFile As System.Windows.Forms.Button
    Friend WithEvents SamplesFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EnableSampleStatisticsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents SamplesPanel As System.Windows.Forms.Panel
    Friend WithEvents RISPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GLASSDataSet As System.Windows.Forms.ComboBox
#End Region
End Class
End Namespace
