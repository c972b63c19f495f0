Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAnalysisOptions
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
	Public WithEvents cmbAnalysisBreakpoints As System.Windows.Forms.ComboBox
	Public WithEvents chkCombineMethods As System.Windows.Forms.CheckBox
	Public WithEvents cmbMethodPriority As System.Windows.Forms.ComboBox
    Public WithEvents _optHalfDilutions_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optHalfDilutions_1 As System.Windows.Forms.RadioButton
	Public WithEvents chkUseExpertInterpretations As System.Windows.Forms.CheckBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents lblHalfDilutions As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _cmbMeasurementRange_3 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbMeasurementRange_2 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbMeasurementRange_1 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbMeasurementRange_0 As System.Windows.Forms.ComboBox
    Public WithEvents _optRISPerctCount_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optRISPerctCount_1 As System.Windows.Forms.RadioButton
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents cmbQCStrains As System.Windows.Forms.ComboBox
    Public WithEvents _optHistogramQCLines_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optHistogramQCLines_1 As System.Windows.Forms.RadioButton
	Public WithEvents Frame8 As System.Windows.Forms.GroupBox
    Public WithEvents _optProfileSummaryByIsolate_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optProfileSummaryByIsolate_0 As System.Windows.Forms.RadioButton
	Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents _optProfileIntermediates_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optProfileIntermediates_0 As System.Windows.Forms.RadioButton
	Public WithEvents Picture4 As System.Windows.Forms.Panel
	Public WithEvents txtNumMissingAbxInProfile As System.Windows.Forms.TextBox
    Public WithEvents _optResistancePatternsOmit_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optResistancePatternsOmit_0 As System.Windows.Forms.RadioButton
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Picture2 As System.Windows.Forms.Panel
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents _optScatterplotPerctCount_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optScatterplotPerctCount_1 As System.Windows.Forms.RadioButton
	Public WithEvents chkRegressionLine As System.Windows.Forms.CheckBox
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _optLineListSummaryByIsolate_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optLineListSummaryByIsolate_1 As System.Windows.Forms.RadioButton
	Public WithEvents Picture3 As System.Windows.Forms.Panel
    Public WithEvents _optLineListResultFormat_0 As System.Windows.Forms.RadioButton
	Public WithEvents chkEncryptPatientInfo As System.Windows.Forms.CheckBox
    Public WithEvents _optLineListResultFormat_1 As System.Windows.Forms.RadioButton
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmbMeasurementRange As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
	Public WithEvents optHalfDilutions As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optHistogramQCLines As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optLineListResultFormat As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optLineListSummaryByIsolate As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optProfileIntermediates As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optProfileSummaryByIsolate As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optRISPerctCount As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optResistancePatternsOmit As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optScatterplotPerctCount As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmbAnalysisBreakpoints = New System.Windows.Forms.ComboBox
        Me.chkCombineMethods = New System.Windows.Forms.CheckBox
        Me.cmbMethodPriority = New System.Windows.Forms.ComboBox
        Me._optHalfDilutions_0 = New System.Windows.Forms.RadioButton
        Me._optHalfDilutions_1 = New System.Windows.Forms.RadioButton
        Me.chkUseExpertInterpretations = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblHalfDilutions = New System.Windows.Forms.Label
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me._cmbMeasurementRange_3 = New System.Windows.Forms.ComboBox
        Me._cmbMeasurementRange_2 = New System.Windows.Forms.ComboBox
        Me._cmbMeasurementRange_1 = New System.Windows.Forms.ComboBox
        Me._cmbMeasurementRange_0 = New System.Windows.Forms.ComboBox
        Me._optRISPerctCount_0 = New System.Windows.Forms.RadioButton
        Me._optRISPerctCount_1 = New System.Windows.Forms.RadioButton
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Frame8 = New System.Windows.Forms.GroupBox
        Me.cmbQCStrains = New System.Windows.Forms.ComboBox
        Me._optHistogramQCLines_0 = New System.Windows.Forms.RadioButton
        Me._optHistogramQCLines_1 = New System.Windows.Forms.RadioButton
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.Panel
        Me._optProfileSummaryByIsolate_1 = New System.Windows.Forms.RadioButton
        Me._optProfileSummaryByIsolate_0 = New System.Windows.Forms.RadioButton
        Me.Picture4 = New System.Windows.Forms.Panel
        Me._optProfileIntermediates_1 = New System.Windows.Forms.RadioButton
        Me._optProfileIntermediates_0 = New System.Windows.Forms.RadioButton
        Me.Picture2 = New System.Windows.Forms.Panel
        Me.txtNumMissingAbxInProfile = New System.Windows.Forms.TextBox
        Me._optResistancePatternsOmit_1 = New System.Windows.Forms.RadioButton
        Me._optResistancePatternsOmit_0 = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me._optScatterplotPerctCount_0 = New System.Windows.Forms.RadioButton
        Me._optScatterplotPerctCount_1 = New System.Windows.Forms.RadioButton
        Me.chkRegressionLine = New System.Windows.Forms.CheckBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Picture3 = New System.Windows.Forms.Panel
        Me._optLineListSummaryByIsolate_0 = New System.Windows.Forms.RadioButton
        Me._optLineListSummaryByIsolate_1 = New System.Windows.Forms.RadioButton
        Me._optLineListResultFormat_0 = New System.Windows.Forms.RadioButton
        Me.chkEncryptPatientInfo = New System.Windows.Forms.CheckBox
        Me._optLineListResultFormat_1 = New System.Windows.Forms.RadioButton
        Me.Label25 = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmbMeasurementRange = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.optHalfDilutions = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optHistogramQCLines = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optLineListResultFormat = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optLineListSummaryByIsolate = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optProfileIntermediates = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optProfileSummaryByIsolate = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optRISPerctCount = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optResistancePatternsOmit = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optScatterplotPerctCount = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame8.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.Picture4.SuspendLayout()
        Me.Picture2.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Picture3.SuspendLayout()
        CType(Me.cmbMeasurementRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optHalfDilutions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optHistogramQCLines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optLineListResultFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optLineListSummaryByIsolate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optProfileIntermediates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optProfileSummaryByIsolate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optRISPerctCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optResistancePatternsOmit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optScatterplotPerctCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmbAnalysisBreakpoints)
        Me.Frame1.Controls.Add(Me.chkCombineMethods)
        Me.Frame1.Controls.Add(Me.cmbMethodPriority)
        Me.Frame1.Controls.Add(Me._optHalfDilutions_0)
        Me.Frame1.Controls.Add(Me._optHalfDilutions_1)
        Me.Frame1.Controls.Add(Me.chkUseExpertInterpretations)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.lblHalfDilutions)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(6, 4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(308, 180)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Test interpretations"
        '
        'cmbAnalysisBreakpoints
        '
        Me.cmbAnalysisBreakpoints.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbAnalysisBreakpoints.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbAnalysisBreakpoints.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAnalysisBreakpoints.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAnalysisBreakpoints.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnalysisBreakpoints.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAnalysisBreakpoints.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisBreakpoints.Location = New System.Drawing.Point(110, 148)
        Me.cmbAnalysisBreakpoints.Name = "cmbAnalysisBreakpoints"
        Me.cmbAnalysisBreakpoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAnalysisBreakpoints.Size = New System.Drawing.Size(168, 22)
        Me.cmbAnalysisBreakpoints.TabIndex = 9
        '
        'chkCombineMethods
        '
        Me.chkCombineMethods.BackColor = System.Drawing.SystemColors.Control
        Me.chkCombineMethods.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCombineMethods.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCombineMethods.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCombineMethods.Location = New System.Drawing.Point(11, 38)
        Me.chkCombineMethods.Name = "chkCombineMethods"
        Me.chkCombineMethods.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCombineMethods.Size = New System.Drawing.Size(285, 16)
        Me.chkCombineMethods.TabIndex = 2
        Me.chkCombineMethods.Text = "Combine disk, MIC, and Etest results"
        Me.chkCombineMethods.UseVisualStyleBackColor = False
        '
        'cmbMethodPriority
        '
        Me.cmbMethodPriority.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbMethodPriority.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbMethodPriority.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMethodPriority.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMethodPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMethodPriority.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMethodPriority.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMethodPriority.Location = New System.Drawing.Point(110, 58)
        Me.cmbMethodPriority.Name = "cmbMethodPriority"
        Me.cmbMethodPriority.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMethodPriority.Size = New System.Drawing.Size(168, 22)
        Me.cmbMethodPriority.TabIndex = 4
        '
        '_optHalfDilutions_0
        '
        Me._optHalfDilutions_0.BackColor = System.Drawing.SystemColors.Control
        Me._optHalfDilutions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHalfDilutions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHalfDilutions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHalfDilutions.SetIndex(Me._optHalfDilutions_0, CType(0, Short))
        Me._optHalfDilutions_0.Location = New System.Drawing.Point(20, 99)
        Me._optHalfDilutions_0.Name = "_optHalfDilutions_0"
        Me._optHalfDilutions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHalfDilutions_0.Size = New System.Drawing.Size(285, 21)
        Me._optHalfDilutions_0.TabIndex = 6
        Me._optHalfDilutions_0.TabStop = True
        Me._optHalfDilutions_0.Text = "Round up to full dilution (Recommended)"
        Me._optHalfDilutions_0.UseVisualStyleBackColor = False
        '
        '_optHalfDilutions_1
        '
        Me._optHalfDilutions_1.BackColor = System.Drawing.SystemColors.Control
        Me._optHalfDilutions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHalfDilutions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHalfDilutions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHalfDilutions.SetIndex(Me._optHalfDilutions_1, CType(1, Short))
        Me._optHalfDilutions_1.Location = New System.Drawing.Point(20, 119)
        Me._optHalfDilutions_1.Name = "_optHalfDilutions_1"
        Me._optHalfDilutions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHalfDilutions_1.Size = New System.Drawing.Size(285, 15)
        Me._optHalfDilutions_1.TabIndex = 7
        Me._optHalfDilutions_1.TabStop = True
        Me._optHalfDilutions_1.Text = "Do not round up"
        Me._optHalfDilutions_1.UseVisualStyleBackColor = False
        '
        'chkUseExpertInterpretations
        '
        Me.chkUseExpertInterpretations.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseExpertInterpretations.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseExpertInterpretations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseExpertInterpretations.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseExpertInterpretations.Location = New System.Drawing.Point(10, 16)
        Me.chkUseExpertInterpretations.Name = "chkUseExpertInterpretations"
        Me.chkUseExpertInterpretations.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseExpertInterpretations.Size = New System.Drawing.Size(285, 17)
        Me.chkUseExpertInterpretations.TabIndex = 1
        Me.chkUseExpertInterpretations.Text = "Use expert interpretation rules"
        Me.chkUseExpertInterpretations.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(10, 151)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(106, 20)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Breakpoints"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(33, 61)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(71, 17)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "Priority"
        '
        'lblHalfDilutions
        '
        Me.lblHalfDilutions.BackColor = System.Drawing.SystemColors.Control
        Me.lblHalfDilutions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHalfDilutions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHalfDilutions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHalfDilutions.Location = New System.Drawing.Point(10, 86)
        Me.lblHalfDilutions.Name = "lblHalfDilutions"
        Me.lblHalfDilutions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHalfDilutions.Size = New System.Drawing.Size(216, 17)
        Me.lblHalfDilutions.TabIndex = 5
        Me.lblHalfDilutions.Text = "MIC and Etest half-dilutions"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me._cmbMeasurementRange_3)
        Me.Frame3.Controls.Add(Me._cmbMeasurementRange_2)
        Me.Frame3.Controls.Add(Me._cmbMeasurementRange_1)
        Me.Frame3.Controls.Add(Me._cmbMeasurementRange_0)
        Me.Frame3.Controls.Add(Me._optRISPerctCount_0)
        Me.Frame3.Controls.Add(Me._optRISPerctCount_1)
        Me.Frame3.Controls.Add(Me.Label23)
        Me.Frame3.Controls.Add(Me.Label22)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(6, 325)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(308, 107)
        Me.Frame3.TabIndex = 14
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "%RIS and histograms"
        '
        '_cmbMeasurementRange_3
        '
        Me._cmbMeasurementRange_3.BackColor = System.Drawing.SystemColors.Window
        Me._cmbMeasurementRange_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbMeasurementRange_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbMeasurementRange_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbMeasurementRange_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMeasurementRange.SetIndex(Me._cmbMeasurementRange_3, CType(3, Short))
        Me._cmbMeasurementRange_3.Location = New System.Drawing.Point(195, 81)
        Me._cmbMeasurementRange_3.Name = "_cmbMeasurementRange_3"
        Me._cmbMeasurementRange_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbMeasurementRange_3.Size = New System.Drawing.Size(55, 22)
        Me._cmbMeasurementRange_3.TabIndex = 25
        '
        '_cmbMeasurementRange_2
        '
        Me._cmbMeasurementRange_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbMeasurementRange_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbMeasurementRange_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbMeasurementRange_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbMeasurementRange_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMeasurementRange.SetIndex(Me._cmbMeasurementRange_2, CType(2, Short))
        Me._cmbMeasurementRange_2.Location = New System.Drawing.Point(130, 80)
        Me._cmbMeasurementRange_2.Name = "_cmbMeasurementRange_2"
        Me._cmbMeasurementRange_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbMeasurementRange_2.Size = New System.Drawing.Size(55, 22)
        Me._cmbMeasurementRange_2.TabIndex = 23
        '
        '_cmbMeasurementRange_1
        '
        Me._cmbMeasurementRange_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbMeasurementRange_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbMeasurementRange_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbMeasurementRange_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbMeasurementRange_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMeasurementRange.SetIndex(Me._cmbMeasurementRange_1, CType(1, Short))
        Me._cmbMeasurementRange_1.Location = New System.Drawing.Point(194, 58)
        Me._cmbMeasurementRange_1.Name = "_cmbMeasurementRange_1"
        Me._cmbMeasurementRange_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbMeasurementRange_1.Size = New System.Drawing.Size(55, 22)
        Me._cmbMeasurementRange_1.TabIndex = 20
        '
        '_cmbMeasurementRange_0
        '
        Me._cmbMeasurementRange_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbMeasurementRange_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbMeasurementRange_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbMeasurementRange_0.Enabled = False
        Me._cmbMeasurementRange_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbMeasurementRange_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMeasurementRange.SetIndex(Me._cmbMeasurementRange_0, CType(0, Short))
        Me._cmbMeasurementRange_0.Location = New System.Drawing.Point(130, 57)
        Me._cmbMeasurementRange_0.Name = "_cmbMeasurementRange_0"
        Me._cmbMeasurementRange_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbMeasurementRange_0.Size = New System.Drawing.Size(55, 22)
        Me._cmbMeasurementRange_0.TabIndex = 18
        '
        '_optRISPerctCount_0
        '
        Me._optRISPerctCount_0.BackColor = System.Drawing.SystemColors.Control
        Me._optRISPerctCount_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optRISPerctCount_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optRISPerctCount_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRISPerctCount.SetIndex(Me._optRISPerctCount_0, CType(0, Short))
        Me._optRISPerctCount_0.Location = New System.Drawing.Point(8, 19)
        Me._optRISPerctCount_0.Name = "_optRISPerctCount_0"
        Me._optRISPerctCount_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optRISPerctCount_0.Size = New System.Drawing.Size(295, 17)
        Me._optRISPerctCount_0.TabIndex = 15
        Me._optRISPerctCount_0.TabStop = True
        Me._optRISPerctCount_0.Text = "Percentage of isolates"
        Me._optRISPerctCount_0.UseVisualStyleBackColor = False
        '
        '_optRISPerctCount_1
        '
        Me._optRISPerctCount_1.BackColor = System.Drawing.SystemColors.Control
        Me._optRISPerctCount_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optRISPerctCount_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optRISPerctCount_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRISPerctCount.SetIndex(Me._optRISPerctCount_1, CType(1, Short))
        Me._optRISPerctCount_1.Location = New System.Drawing.Point(8, 35)
        Me._optRISPerctCount_1.Name = "_optRISPerctCount_1"
        Me._optRISPerctCount_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optRISPerctCount_1.Size = New System.Drawing.Size(295, 17)
        Me._optRISPerctCount_1.TabIndex = 16
        Me._optRISPerctCount_1.TabStop = True
        Me._optRISPerctCount_1.Text = "Number of isolates"
        Me._optRISPerctCount_1.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(251, 83)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(29, 17)
        Me.Label23.TabIndex = 26
        Me.Label23.Text = "ug/ml"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(186, 82)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(16, 17)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "--"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(186, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(16, 17)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "--"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(135, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "MIC and Etest"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(252, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(29, 17)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "mm"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(135, 17)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Disk diffusion"
        '
        'Frame8
        '
        Me.Frame8.BackColor = System.Drawing.SystemColors.Control
        Me.Frame8.Controls.Add(Me.cmbQCStrains)
        Me.Frame8.Controls.Add(Me._optHistogramQCLines_0)
        Me.Frame8.Controls.Add(Me._optHistogramQCLines_1)
        Me.Frame8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame8.Location = New System.Drawing.Point(318, 4)
        Me.Frame8.Name = "Frame8"
        Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame8.Size = New System.Drawing.Size(304, 75)
        Me.Frame8.TabIndex = 27
        Me.Frame8.TabStop = False
        Me.Frame8.Text = "Histograms"
        '
        'cmbQCStrains
        '
        Me.cmbQCStrains.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbQCStrains.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbQCStrains.BackColor = System.Drawing.SystemColors.Window
        Me.cmbQCStrains.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbQCStrains.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQCStrains.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbQCStrains.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbQCStrains.Location = New System.Drawing.Point(142, 43)
        Me.cmbQCStrains.Name = "cmbQCStrains"
        Me.cmbQCStrains.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbQCStrains.Size = New System.Drawing.Size(126, 22)
        Me.cmbQCStrains.TabIndex = 30
        '
        '_optHistogramQCLines_0
        '
        Me._optHistogramQCLines_0.BackColor = System.Drawing.SystemColors.Control
        Me._optHistogramQCLines_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHistogramQCLines_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHistogramQCLines_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHistogramQCLines.SetIndex(Me._optHistogramQCLines_0, CType(0, Short))
        Me._optHistogramQCLines_0.Location = New System.Drawing.Point(8, 16)
        Me._optHistogramQCLines_0.Name = "_optHistogramQCLines_0"
        Me._optHistogramQCLines_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHistogramQCLines_0.Size = New System.Drawing.Size(249, 21)
        Me._optHistogramQCLines_0.TabIndex = 28
        Me._optHistogramQCLines_0.TabStop = True
        Me._optHistogramQCLines_0.Text = "Breakpoints"
        Me._optHistogramQCLines_0.UseVisualStyleBackColor = False
        '
        '_optHistogramQCLines_1
        '
        Me._optHistogramQCLines_1.BackColor = System.Drawing.SystemColors.Control
        Me._optHistogramQCLines_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHistogramQCLines_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHistogramQCLines_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHistogramQCLines.SetIndex(Me._optHistogramQCLines_1, CType(1, Short))
        Me._optHistogramQCLines_1.Location = New System.Drawing.Point(8, 45)
        Me._optHistogramQCLines_1.Name = "_optHistogramQCLines_1"
        Me._optHistogramQCLines_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHistogramQCLines_1.Size = New System.Drawing.Size(139, 16)
        Me._optHistogramQCLines_1.TabIndex = 29
        Me._optHistogramQCLines_1.TabStop = True
        Me._optHistogramQCLines_1.Text = "Quality control"
        Me._optHistogramQCLines_1.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.Picture1)
        Me.Frame5.Controls.Add(Me.Picture4)
        Me.Frame5.Controls.Add(Me.Picture2)
        Me.Frame5.Controls.Add(Me.Label26)
        Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(319, 184)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(304, 190)
        Me.Frame5.TabIndex = 35
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Resistance profile"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Controls.Add(Me._optProfileSummaryByIsolate_1)
        Me.Picture1.Controls.Add(Me._optProfileSummaryByIsolate_0)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(12, 145)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(280, 36)
        Me.Picture1.TabIndex = 47
        Me.Picture1.TabStop = True
        '
        '_optProfileSummaryByIsolate_1
        '
        Me._optProfileSummaryByIsolate_1.BackColor = System.Drawing.SystemColors.Control
        Me._optProfileSummaryByIsolate_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optProfileSummaryByIsolate_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optProfileSummaryByIsolate_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optProfileSummaryByIsolate.SetIndex(Me._optProfileSummaryByIsolate_1, CType(1, Short))
        Me._optProfileSummaryByIsolate_1.Location = New System.Drawing.Point(0, 21)
        Me._optProfileSummaryByIsolate_1.Name = "_optProfileSummaryByIsolate_1"
        Me._optProfileSummaryByIsolate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optProfileSummaryByIsolate_1.Size = New System.Drawing.Size(286, 17)
        Me._optProfileSummaryByIsolate_1.TabIndex = 49
        Me._optProfileSummaryByIsolate_1.TabStop = True
        Me._optProfileSummaryByIsolate_1.Text = "Number of isolates"
        Me._optProfileSummaryByIsolate_1.UseVisualStyleBackColor = False
        '
        '_optProfileSummaryByIsolate_0
        '
        Me._optProfileSummaryByIsolate_0.BackColor = System.Drawing.SystemColors.Control
        Me._optProfileSummaryByIsolate_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optProfileSummaryByIsolate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optProfileSummaryByIsolate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optProfileSummaryByIsolate.SetIndex(Me._optProfileSummaryByIsolate_0, CType(0, Short))
        Me._optProfileSummaryByIsolate_0.Location = New System.Drawing.Point(0, 2)
        Me._optProfileSummaryByIsolate_0.Name = "_optProfileSummaryByIsolate_0"
        Me._optProfileSummaryByIsolate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optProfileSummaryByIsolate_0.Size = New System.Drawing.Size(284, 17)
        Me._optProfileSummaryByIsolate_0.TabIndex = 48
        Me._optProfileSummaryByIsolate_0.TabStop = True
        Me._optProfileSummaryByIsolate_0.Text = "Number of patients"
        Me._optProfileSummaryByIsolate_0.UseVisualStyleBackColor = False
        '
        'Picture4
        '
        Me.Picture4.BackColor = System.Drawing.SystemColors.Control
        Me.Picture4.Controls.Add(Me._optProfileIntermediates_1)
        Me.Picture4.Controls.Add(Me._optProfileIntermediates_0)
        Me.Picture4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture4.Location = New System.Drawing.Point(9, 15)
        Me.Picture4.Name = "Picture4"
        Me.Picture4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture4.Size = New System.Drawing.Size(283, 33)
        Me.Picture4.TabIndex = 36
        Me.Picture4.TabStop = True
        '
        '_optProfileIntermediates_1
        '
        Me._optProfileIntermediates_1.BackColor = System.Drawing.SystemColors.Control
        Me._optProfileIntermediates_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optProfileIntermediates_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optProfileIntermediates_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optProfileIntermediates.SetIndex(Me._optProfileIntermediates_1, CType(1, Short))
        Me._optProfileIntermediates_1.Location = New System.Drawing.Point(0, 17)
        Me._optProfileIntermediates_1.Name = "_optProfileIntermediates_1"
        Me._optProfileIntermediates_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optProfileIntermediates_1.Size = New System.Drawing.Size(284, 17)
        Me._optProfileIntermediates_1.TabIndex = 38
        Me._optProfileIntermediates_1.TabStop = True
        Me._optProfileIntermediates_1.Text = "Group intermediate with susceptible"
        Me._optProfileIntermediates_1.UseVisualStyleBackColor = False
        '
        '_optProfileIntermediates_0
        '
        Me._optProfileIntermediates_0.BackColor = System.Drawing.SystemColors.Control
        Me._optProfileIntermediates_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optProfileIntermediates_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optProfileIntermediates_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optProfileIntermediates.SetIndex(Me._optProfileIntermediates_0, CType(0, Short))
        Me._optProfileIntermediates_0.Location = New System.Drawing.Point(0, 0)
        Me._optProfileIntermediates_0.Name = "_optProfileIntermediates_0"
        Me._optProfileIntermediates_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optProfileIntermediates_0.Size = New System.Drawing.Size(284, 17)
        Me._optProfileIntermediates_0.TabIndex = 37
        Me._optProfileIntermediates_0.TabStop = True
        Me._optProfileIntermediates_0.Text = "Group intermediate with resistant"
        Me._optProfileIntermediates_0.UseVisualStyleBackColor = False
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Controls.Add(Me.txtNumMissingAbxInProfile)
        Me.Picture2.Controls.Add(Me._optResistancePatternsOmit_1)
        Me.Picture2.Controls.Add(Me._optResistancePatternsOmit_0)
        Me.Picture2.Controls.Add(Me.Label4)
        Me.Picture2.Controls.Add(Me.Label1)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Location = New System.Drawing.Point(9, 54)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(285, 72)
        Me.Picture2.TabIndex = 39
        '
        'txtNumMissingAbxInProfile
        '
        Me.txtNumMissingAbxInProfile.AcceptsReturn = True
        Me.txtNumMissingAbxInProfile.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumMissingAbxInProfile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumMissingAbxInProfile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumMissingAbxInProfile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumMissingAbxInProfile.Location = New System.Drawing.Point(245, 50)
        Me.txtNumMissingAbxInProfile.MaxLength = 0
        Me.txtNumMissingAbxInProfile.Name = "txtNumMissingAbxInProfile"
        Me.txtNumMissingAbxInProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumMissingAbxInProfile.Size = New System.Drawing.Size(33, 20)
        Me.txtNumMissingAbxInProfile.TabIndex = 44
        Me.txtNumMissingAbxInProfile.Text = "1"
        '
        '_optResistancePatternsOmit_1
        '
        Me._optResistancePatternsOmit_1.BackColor = System.Drawing.SystemColors.Control
        Me._optResistancePatternsOmit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optResistancePatternsOmit_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optResistancePatternsOmit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optResistancePatternsOmit.SetIndex(Me._optResistancePatternsOmit_1, CType(1, Short))
        Me._optResistancePatternsOmit_1.Location = New System.Drawing.Point(0, 23)
        Me._optResistancePatternsOmit_1.Name = "_optResistancePatternsOmit_1"
        Me._optResistancePatternsOmit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optResistancePatternsOmit_1.Size = New System.Drawing.Size(283, 28)
        Me._optResistancePatternsOmit_1.TabIndex = 41
        Me._optResistancePatternsOmit_1.TabStop = True
        Me._optResistancePatternsOmit_1.Text = "Omit isolate if profile antibiotics are missing"
        Me._optResistancePatternsOmit_1.UseVisualStyleBackColor = False
        '
        '_optResistancePatternsOmit_0
        '
        Me._optResistancePatternsOmit_0.BackColor = System.Drawing.SystemColors.Control
        Me._optResistancePatternsOmit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optResistancePatternsOmit_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optResistancePatternsOmit_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optResistancePatternsOmit.SetIndex(Me._optResistancePatternsOmit_0, CType(0, Short))
        Me._optResistancePatternsOmit_0.Location = New System.Drawing.Point(0, 3)
        Me._optResistancePatternsOmit_0.Name = "_optResistancePatternsOmit_0"
        Me._optResistancePatternsOmit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optResistancePatternsOmit_0.Size = New System.Drawing.Size(273, 17)
        Me._optResistancePatternsOmit_0.TabIndex = 40
        Me._optResistancePatternsOmit_0.TabStop = True
        Me._optResistancePatternsOmit_0.Text = "Include all isolates"
        Me._optResistancePatternsOmit_0.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(18, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(216, 17)
        Me.Label4.TabIndex = 42
        Me.Label4.Text = "How many antibiotics?"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(229, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 33)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = ">="
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(6, 129)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(216, 17)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "Summary"
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._optScatterplotPerctCount_0)
        Me.Frame4.Controls.Add(Me._optScatterplotPerctCount_1)
        Me.Frame4.Controls.Add(Me.chkRegressionLine)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(318, 89)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(304, 85)
        Me.Frame4.TabIndex = 31
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Scatterplot"
        '
        '_optScatterplotPerctCount_0
        '
        Me._optScatterplotPerctCount_0.BackColor = System.Drawing.SystemColors.Control
        Me._optScatterplotPerctCount_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optScatterplotPerctCount_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optScatterplotPerctCount_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optScatterplotPerctCount.SetIndex(Me._optScatterplotPerctCount_0, CType(0, Short))
        Me._optScatterplotPerctCount_0.Location = New System.Drawing.Point(11, 15)
        Me._optScatterplotPerctCount_0.Name = "_optScatterplotPerctCount_0"
        Me._optScatterplotPerctCount_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optScatterplotPerctCount_0.Size = New System.Drawing.Size(282, 17)
        Me._optScatterplotPerctCount_0.TabIndex = 32
        Me._optScatterplotPerctCount_0.TabStop = True
        Me._optScatterplotPerctCount_0.Text = "Percentage of isolates"
        Me._optScatterplotPerctCount_0.UseVisualStyleBackColor = False
        '
        '_optScatterplotPerctCount_1
        '
        Me._optScatterplotPerctCount_1.BackColor = System.Drawing.SystemColors.Control
        Me._optScatterplotPerctCount_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optScatterplotPerctCount_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optScatterplotPerctCount_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optScatterplotPerctCount.SetIndex(Me._optScatterplotPerctCount_1, CType(1, Short))
        Me._optScatterplotPerctCount_1.Location = New System.Drawing.Point(11, 32)
        Me._optScatterplotPerctCount_1.Name = "_optScatterplotPerctCount_1"
        Me._optScatterplotPerctCount_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optScatterplotPerctCount_1.Size = New System.Drawing.Size(282, 17)
        Me._optScatterplotPerctCount_1.TabIndex = 33
        Me._optScatterplotPerctCount_1.TabStop = True
        Me._optScatterplotPerctCount_1.Text = "Number of isolates"
        Me._optScatterplotPerctCount_1.UseVisualStyleBackColor = False
        '
        'chkRegressionLine
        '
        Me.chkRegressionLine.BackColor = System.Drawing.SystemColors.Control
        Me.chkRegressionLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRegressionLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRegressionLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRegressionLine.Location = New System.Drawing.Point(11, 55)
        Me.chkRegressionLine.Name = "chkRegressionLine"
        Me.chkRegressionLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRegressionLine.Size = New System.Drawing.Size(280, 17)
        Me.chkRegressionLine.TabIndex = 34
        Me.chkRegressionLine.Text = "Regression line"
        Me.chkRegressionLine.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Picture3)
        Me.Frame2.Controls.Add(Me._optLineListResultFormat_0)
        Me.Frame2.Controls.Add(Me.chkEncryptPatientInfo)
        Me.Frame2.Controls.Add(Me._optLineListResultFormat_1)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(6, 190)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(308, 129)
        Me.Frame2.TabIndex = 10
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Isolate listing and summary"
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.Controls.Add(Me._optLineListSummaryByIsolate_0)
        Me.Picture3.Controls.Add(Me._optLineListSummaryByIsolate_1)
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture3.Location = New System.Drawing.Point(14, 86)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(273, 36)
        Me.Picture3.TabIndex = 51
        Me.Picture3.TabStop = True
        '
        '_optLineListSummaryByIsolate_0
        '
        Me._optLineListSummaryByIsolate_0.BackColor = System.Drawing.SystemColors.Control
        Me._optLineListSummaryByIsolate_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLineListSummaryByIsolate_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLineListSummaryByIsolate_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineListSummaryByIsolate.SetIndex(Me._optLineListSummaryByIsolate_0, CType(0, Short))
        Me._optLineListSummaryByIsolate_0.Location = New System.Drawing.Point(4, 0)
        Me._optLineListSummaryByIsolate_0.Name = "_optLineListSummaryByIsolate_0"
        Me._optLineListSummaryByIsolate_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLineListSummaryByIsolate_0.Size = New System.Drawing.Size(279, 19)
        Me._optLineListSummaryByIsolate_0.TabIndex = 53
        Me._optLineListSummaryByIsolate_0.TabStop = True
        Me._optLineListSummaryByIsolate_0.Text = "Number of patients"
        Me._optLineListSummaryByIsolate_0.UseVisualStyleBackColor = False
        '
        '_optLineListSummaryByIsolate_1
        '
        Me._optLineListSummaryByIsolate_1.BackColor = System.Drawing.SystemColors.Control
        Me._optLineListSummaryByIsolate_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLineListSummaryByIsolate_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLineListSummaryByIsolate_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineListSummaryByIsolate.SetIndex(Me._optLineListSummaryByIsolate_1, CType(1, Short))
        Me._optLineListSummaryByIsolate_1.Location = New System.Drawing.Point(4, 19)
        Me._optLineListSummaryByIsolate_1.Name = "_optLineListSummaryByIsolate_1"
        Me._optLineListSummaryByIsolate_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLineListSummaryByIsolate_1.Size = New System.Drawing.Size(281, 21)
        Me._optLineListSummaryByIsolate_1.TabIndex = 52
        Me._optLineListSummaryByIsolate_1.TabStop = True
        Me._optLineListSummaryByIsolate_1.Text = "Number of isolates"
        Me._optLineListSummaryByIsolate_1.UseVisualStyleBackColor = False
        '
        '_optLineListResultFormat_0
        '
        Me._optLineListResultFormat_0.BackColor = System.Drawing.SystemColors.Control
        Me._optLineListResultFormat_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLineListResultFormat_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLineListResultFormat_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineListResultFormat.SetIndex(Me._optLineListResultFormat_0, CType(0, Short))
        Me._optLineListResultFormat_0.Location = New System.Drawing.Point(10, 15)
        Me._optLineListResultFormat_0.Name = "_optLineListResultFormat_0"
        Me._optLineListResultFormat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLineListResultFormat_0.Size = New System.Drawing.Size(290, 17)
        Me._optLineListResultFormat_0.TabIndex = 11
        Me._optLineListResultFormat_0.TabStop = True
        Me._optLineListResultFormat_0.Text = "Test results"
        Me._optLineListResultFormat_0.UseVisualStyleBackColor = False
        '
        'chkEncryptPatientInfo
        '
        Me.chkEncryptPatientInfo.BackColor = System.Drawing.SystemColors.Control
        Me.chkEncryptPatientInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEncryptPatientInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncryptPatientInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEncryptPatientInfo.Location = New System.Drawing.Point(11, 50)
        Me.chkEncryptPatientInfo.Name = "chkEncryptPatientInfo"
        Me.chkEncryptPatientInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEncryptPatientInfo.Size = New System.Drawing.Size(290, 17)
        Me.chkEncryptPatientInfo.TabIndex = 13
        Me.chkEncryptPatientInfo.Text = "&Encrypt patient information"
        Me.chkEncryptPatientInfo.UseVisualStyleBackColor = False
        '
        '_optLineListResultFormat_1
        '
        Me._optLineListResultFormat_1.BackColor = System.Drawing.SystemColors.Control
        Me._optLineListResultFormat_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optLineListResultFormat_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optLineListResultFormat_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLineListResultFormat.SetIndex(Me._optLineListResultFormat_1, CType(1, Short))
        Me._optLineListResultFormat_1.Location = New System.Drawing.Point(10, 31)
        Me._optLineListResultFormat_1.Name = "_optLineListResultFormat_1"
        Me._optLineListResultFormat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optLineListResultFormat_1.Size = New System.Drawing.Size(290, 17)
        Me._optLineListResultFormat_1.TabIndex = 12
        Me._optLineListResultFormat_1.TabStop = True
        Me._optLineListResultFormat_1.Text = "Test interpretations"
        Me._optLineListResultFormat_1.UseVisualStyleBackColor = False
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(10, 70)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(216, 17)
        Me.Label25.TabIndex = 46
        Me.Label25.Text = "Summary"
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(521, 408)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(102, 25)
        Me.cmdClose.TabIndex = 45
        Me.cmdClose.Text = "&OK"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'frmAnalysisOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(628, 444)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame8)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdClose)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(35, 68)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnalysisOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Analysis options"
        Me.Frame1.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame8.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.Picture4.ResumeLayout(False)
        Me.Picture2.ResumeLayout(False)
        Me.Picture2.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Picture3.ResumeLayout(False)
        CType(Me.cmbMeasurementRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optHalfDilutions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optHistogramQCLines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optLineListResultFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optLineListSummaryByIsolate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optProfileIntermediates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optProfileSummaryByIsolate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optRISPerctCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optResistancePatternsOmit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optScatterplotPerctCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
