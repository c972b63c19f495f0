Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmClusterAlertType
#Region "Windows Form Designer generated code "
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
	Public CommonDialogBoxOpen As System.Windows.Forms.OpenFileDialog
	Public CommonDialogBoxSave As System.Windows.Forms.SaveFileDialog
	Public CommonDialogBoxFont As System.Windows.Forms.FontDialog
	Public CommonDialogBoxColor As System.Windows.Forms.ColorDialog
	Public CommonDialogBoxPrint As System.Windows.Forms.PrintDialog
	Public WithEvents txtGeoFile As System.Windows.Forms.TextBox
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents cboLocationInformation As System.Windows.Forms.ComboBox
	Public WithEvents cboNumMonteCarloSimulations As System.Windows.Forms.ComboBox
	Public WithEvents txtNumberOfBaselineDays As System.Windows.Forms.TextBox
	Public WithEvents txtMaximumClusterLength As System.Windows.Forms.TextBox
	Public WithEvents txtThresholdValue As System.Windows.Forms.TextBox
	Public WithEvents lblLocationFile As System.Windows.Forms.Label
	Public WithEvents lblLocationField As System.Windows.Forms.Label
	Public WithEvents lblNumberOfBaselineDays As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents _Label11_1 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblThresholdUnits As System.Windows.Forms.Label
	Public WithEvents lblThresholdModifier As System.Windows.Forms.Label
	Public WithEvents lblThresholdVariable As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents fraClusterAlertParameters As System.Windows.Forms.GroupBox
	Public WithEvents lblSaTScanTrademark As System.Windows.Forms.Label
	Public WithEvents fraClusterAlertThreshold As System.Windows.Forms.GroupBox
	Public WithEvents cmbDateSummaryFormat As System.Windows.Forms.ComboBox
	Public WithEvents _optAnalysisType_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisType_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optAnalysisType_1 As System.Windows.Forms.RadioButton
	Public WithEvents fraAnalysisTimeType As System.Windows.Forms.Panel
	Public WithEvents cboClusterAlgorithm As System.Windows.Forms.ComboBox
	Public WithEvents _lblAnalysisSummaryVariable_0 As System.Windows.Forms.Label
	Public WithEvents fraAnalysisMethod As System.Windows.Forms.GroupBox
	Public WithEvents txtStartDate As System.Windows.Forms.TextBox
	Public WithEvents _optStartDateType_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optStartDateType_0 As System.Windows.Forms.RadioButton
	Public WithEvents lblStartDate As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.Panel
	Public WithEvents _optEndDateType_0 As System.Windows.Forms.RadioButton
	Public WithEvents txtEndDate As System.Windows.Forms.TextBox
	Public WithEvents _optEndDateType_1 As System.Windows.Forms.RadioButton
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.Panel
	Public WithEvents fraDateSelection As System.Windows.Forms.GroupBox
	Public WithEvents _cmdAction_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
	Public WithEvents Label11 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblAnalysisSummaryVariable As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents optAnalysisType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optEndDateType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents optStartDateType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClusterAlertType))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialogBoxSave = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialogBoxFont = New System.Windows.Forms.FontDialog()
		Me.CommonDialogBoxColor = New System.Windows.Forms.ColorDialog()
		Me.CommonDialogBoxPrint = New System.Windows.Forms.PrintDialog()
		Me.fraClusterAlertParameters = New System.Windows.Forms.GroupBox()
		Me.txtGeoFile = New System.Windows.Forms.TextBox()
		Me.cmdBrowse = New System.Windows.Forms.Button()
		Me.cboLocationInformation = New System.Windows.Forms.ComboBox()
		Me.cboNumMonteCarloSimulations = New System.Windows.Forms.ComboBox()
		Me.txtNumberOfBaselineDays = New System.Windows.Forms.TextBox()
		Me.txtMaximumClusterLength = New System.Windows.Forms.TextBox()
		Me.txtThresholdValue = New System.Windows.Forms.TextBox()
		Me.lblLocationFile = New System.Windows.Forms.Label()
		Me.lblLocationField = New System.Windows.Forms.Label()
		Me.lblNumberOfBaselineDays = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me._Label11_1 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.lblThresholdUnits = New System.Windows.Forms.Label()
		Me.lblThresholdModifier = New System.Windows.Forms.Label()
		Me.lblThresholdVariable = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.fraClusterAlertThreshold = New System.Windows.Forms.GroupBox()
		Me.lblSaTScanTrademark = New System.Windows.Forms.Label()
		Me.fraAnalysisMethod = New System.Windows.Forms.GroupBox()
		Me.cmbDateSummaryFormat = New System.Windows.Forms.ComboBox()
		Me.fraAnalysisTimeType = New System.Windows.Forms.Panel()
		Me._optAnalysisType_2 = New System.Windows.Forms.RadioButton()
		Me._optAnalysisType_0 = New System.Windows.Forms.RadioButton()
		Me._optAnalysisType_1 = New System.Windows.Forms.RadioButton()
		Me.cboClusterAlgorithm = New System.Windows.Forms.ComboBox()
		Me._lblAnalysisSummaryVariable_0 = New System.Windows.Forms.Label()
		Me.fraDateSelection = New System.Windows.Forms.GroupBox()
		Me.Frame4 = New System.Windows.Forms.Panel()
		Me.txtStartDate = New System.Windows.Forms.TextBox()
		Me._optStartDateType_1 = New System.Windows.Forms.RadioButton()
		Me._optStartDateType_0 = New System.Windows.Forms.RadioButton()
		Me.lblStartDate = New System.Windows.Forms.Label()
		Me.Frame5 = New System.Windows.Forms.Panel()
		Me._optEndDateType_0 = New System.Windows.Forms.RadioButton()
		Me.txtEndDate = New System.Windows.Forms.TextBox()
		Me._optEndDateType_1 = New System.Windows.Forms.RadioButton()
		Me.lblEndDate = New System.Windows.Forms.Label()
		Me._cmdAction_1 = New System.Windows.Forms.Button()
		Me._cmdAction_0 = New System.Windows.Forms.Button()
		Me.Label11 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.lblAnalysisSummaryVariable = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.optAnalysisType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.optEndDateType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.optStartDateType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		Me.fraClusterAlertParameters.SuspendLayout()
		Me.fraClusterAlertThreshold.SuspendLayout()
		Me.fraAnalysisMethod.SuspendLayout()
		Me.fraAnalysisTimeType.SuspendLayout()
		Me.fraDateSelection.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame5.SuspendLayout()
		CType(Me.Label11, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optAnalysisType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optEndDateType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optStartDateType, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraClusterAlertParameters
		'
		Me.fraClusterAlertParameters.BackColor = System.Drawing.SystemColors.Control
		Me.fraClusterAlertParameters.Controls.Add(Me.txtGeoFile)
		Me.fraClusterAlertParameters.Controls.Add(Me.cmdBrowse)
		Me.fraClusterAlertParameters.Controls.Add(Me.cboLocationInformation)
		Me.fraClusterAlertParameters.Controls.Add(Me.cboNumMonteCarloSimulations)
		Me.fraClusterAlertParameters.Controls.Add(Me.txtNumberOfBaselineDays)
		Me.fraClusterAlertParameters.Controls.Add(Me.txtMaximumClusterLength)
		Me.fraClusterAlertParameters.Controls.Add(Me.txtThresholdValue)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblLocationFile)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblLocationField)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblNumberOfBaselineDays)
		Me.fraClusterAlertParameters.Controls.Add(Me.Label9)
		Me.fraClusterAlertParameters.Controls.Add(Me._Label11_1)
		Me.fraClusterAlertParameters.Controls.Add(Me.Label1)
		Me.fraClusterAlertParameters.Controls.Add(Me.Label3)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblThresholdUnits)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblThresholdModifier)
		Me.fraClusterAlertParameters.Controls.Add(Me.lblThresholdVariable)
		Me.fraClusterAlertParameters.Controls.Add(Me.Label2)
		Me.fraClusterAlertParameters.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraClusterAlertParameters.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraClusterAlertParameters.Location = New System.Drawing.Point(12, 179)
		Me.fraClusterAlertParameters.Name = "fraClusterAlertParameters"
		Me.fraClusterAlertParameters.Padding = New System.Windows.Forms.Padding(0)
		Me.fraClusterAlertParameters.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraClusterAlertParameters.Size = New System.Drawing.Size(537, 162)
		Me.fraClusterAlertParameters.TabIndex = 19
		Me.fraClusterAlertParameters.TabStop = False
		'
		'txtGeoFile
		'
		Me.txtGeoFile.AcceptsReturn = True
		Me.txtGeoFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtGeoFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtGeoFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtGeoFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtGeoFile.Location = New System.Drawing.Point(156, 122)
		Me.txtGeoFile.MaxLength = 0
		Me.txtGeoFile.Name = "txtGeoFile"
		Me.txtGeoFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtGeoFile.Size = New System.Drawing.Size(257, 20)
		Me.txtGeoFile.TabIndex = 36
		Me.txtGeoFile.Text = "txtGeoFile"
		'
		'cmdBrowse
		'
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(418, 121)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(101, 24)
		Me.cmdBrowse.TabIndex = 37
		Me.cmdBrowse.Text = "&Browse"
		Me.cmdBrowse.UseVisualStyleBackColor = False
		'
		'cboLocationInformation
		'
		Me.cboLocationInformation.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cboLocationInformation.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cboLocationInformation.BackColor = System.Drawing.SystemColors.Window
		Me.cboLocationInformation.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLocationInformation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLocationInformation.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboLocationInformation.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLocationInformation.Location = New System.Drawing.Point(156, 98)
		Me.cboLocationInformation.Name = "cboLocationInformation"
		Me.cboLocationInformation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboLocationInformation.Size = New System.Drawing.Size(149, 22)
		Me.cboLocationInformation.TabIndex = 34
		'
		'cboNumMonteCarloSimulations
		'
		Me.cboNumMonteCarloSimulations.BackColor = System.Drawing.SystemColors.Window
		Me.cboNumMonteCarloSimulations.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboNumMonteCarloSimulations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboNumMonteCarloSimulations.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboNumMonteCarloSimulations.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboNumMonteCarloSimulations.Location = New System.Drawing.Point(429, 32)
		Me.cboNumMonteCarloSimulations.Name = "cboNumMonteCarloSimulations"
		Me.cboNumMonteCarloSimulations.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboNumMonteCarloSimulations.Size = New System.Drawing.Size(54, 22)
		Me.cboNumMonteCarloSimulations.TabIndex = 31
		'
		'txtNumberOfBaselineDays
		'
		Me.txtNumberOfBaselineDays.AcceptsReturn = True
		Me.txtNumberOfBaselineDays.BackColor = System.Drawing.SystemColors.Window
		Me.txtNumberOfBaselineDays.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNumberOfBaselineDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNumberOfBaselineDays.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNumberOfBaselineDays.Location = New System.Drawing.Point(156, 32)
		Me.txtNumberOfBaselineDays.MaxLength = 0
		Me.txtNumberOfBaselineDays.Name = "txtNumberOfBaselineDays"
		Me.txtNumberOfBaselineDays.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNumberOfBaselineDays.Size = New System.Drawing.Size(54, 20)
		Me.txtNumberOfBaselineDays.TabIndex = 24
		Me.txtNumberOfBaselineDays.Text = "txtNumberOfBaselineDays"
		'
		'txtMaximumClusterLength
		'
		Me.txtMaximumClusterLength.AcceptsReturn = True
		Me.txtMaximumClusterLength.BackColor = System.Drawing.SystemColors.Window
		Me.txtMaximumClusterLength.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMaximumClusterLength.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMaximumClusterLength.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMaximumClusterLength.Location = New System.Drawing.Point(156, 10)
		Me.txtMaximumClusterLength.MaxLength = 0
		Me.txtMaximumClusterLength.Name = "txtMaximumClusterLength"
		Me.txtMaximumClusterLength.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMaximumClusterLength.Size = New System.Drawing.Size(54, 20)
		Me.txtMaximumClusterLength.TabIndex = 21
		Me.txtMaximumClusterLength.Text = "txtMaximumClusterLength"
		'
		'txtThresholdValue
		'
		Me.txtThresholdValue.AcceptsReturn = True
		Me.txtThresholdValue.BackColor = System.Drawing.SystemColors.Window
		Me.txtThresholdValue.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtThresholdValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtThresholdValue.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtThresholdValue.Location = New System.Drawing.Point(429, 10)
		Me.txtThresholdValue.MaxLength = 0
		Me.txtThresholdValue.Name = "txtThresholdValue"
		Me.txtThresholdValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtThresholdValue.Size = New System.Drawing.Size(54, 20)
		Me.txtThresholdValue.TabIndex = 28
		Me.txtThresholdValue.Text = "txtThresholdValue"
		'
		'lblLocationFile
		'
		Me.lblLocationFile.BackColor = System.Drawing.SystemColors.Control
		Me.lblLocationFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLocationFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLocationFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLocationFile.Location = New System.Drawing.Point(18, 125)
		Me.lblLocationFile.Name = "lblLocationFile"
		Me.lblLocationFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLocationFile.Size = New System.Drawing.Size(145, 23)
		Me.lblLocationFile.TabIndex = 35
		Me.lblLocationFile.Text = "File name"
		'
		'lblLocationField
		'
		Me.lblLocationField.BackColor = System.Drawing.SystemColors.Control
		Me.lblLocationField.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLocationField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLocationField.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLocationField.Location = New System.Drawing.Point(18, 101)
		Me.lblLocationField.Name = "lblLocationField"
		Me.lblLocationField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLocationField.Size = New System.Drawing.Size(184, 17)
		Me.lblLocationField.TabIndex = 33
		Me.lblLocationField.Text = "lblLocationField"
		'
		'lblNumberOfBaselineDays
		'
		Me.lblNumberOfBaselineDays.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumberOfBaselineDays.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumberOfBaselineDays.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumberOfBaselineDays.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumberOfBaselineDays.Location = New System.Drawing.Point(8, 35)
		Me.lblNumberOfBaselineDays.Name = "lblNumberOfBaselineDays"
		Me.lblNumberOfBaselineDays.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumberOfBaselineDays.Size = New System.Drawing.Size(152, 14)
		Me.lblNumberOfBaselineDays.TabIndex = 23
		Me.lblNumberOfBaselineDays.Text = "Baseline data"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(212, 35)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(58, 18)
		Me.Label9.TabIndex = 25
		Me.Label9.Text = "Days"
		'
		'_Label11_1
		'
		Me._Label11_1.BackColor = System.Drawing.SystemColors.Control
		Me._Label11_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label11_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label11_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.SetIndex(Me._Label11_1, CType(1, Short))
		Me._Label11_1.Location = New System.Drawing.Point(280, 35)
		Me._Label11_1.Name = "_Label11_1"
		Me._Label11_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label11_1.Size = New System.Drawing.Size(152, 24)
		Me._Label11_1.TabIndex = 30
		Me._Label11_1.Text = "Monte Carlo simulations"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 13)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(152, 23)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "Maximum cluster length"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(212, 13)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(58, 18)
		Me.Label3.TabIndex = 22
		Me.Label3.Text = "Days"
		'
		'lblThresholdUnits
		'
		Me.lblThresholdUnits.BackColor = System.Drawing.SystemColors.Control
		Me.lblThresholdUnits.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblThresholdUnits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblThresholdUnits.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblThresholdUnits.Location = New System.Drawing.Point(485, 13)
		Me.lblThresholdUnits.Name = "lblThresholdUnits"
		Me.lblThresholdUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblThresholdUnits.Size = New System.Drawing.Size(45, 21)
		Me.lblThresholdUnits.TabIndex = 29
		Me.lblThresholdUnits.Text = "Days"
		'
		'lblThresholdModifier
		'
		Me.lblThresholdModifier.BackColor = System.Drawing.SystemColors.Control
		Me.lblThresholdModifier.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblThresholdModifier.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblThresholdModifier.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblThresholdModifier.Location = New System.Drawing.Point(411, 13)
		Me.lblThresholdModifier.Name = "lblThresholdModifier"
		Me.lblThresholdModifier.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblThresholdModifier.Size = New System.Drawing.Size(20, 18)
		Me.lblThresholdModifier.TabIndex = 27
		Me.lblThresholdModifier.Text = ">="
		'
		'lblThresholdVariable
		'
		Me.lblThresholdVariable.BackColor = System.Drawing.SystemColors.Control
		Me.lblThresholdVariable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblThresholdVariable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblThresholdVariable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblThresholdVariable.Location = New System.Drawing.Point(280, 13)
		Me.lblThresholdVariable.Name = "lblThresholdVariable"
		Me.lblThresholdVariable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblThresholdVariable.Size = New System.Drawing.Size(152, 24)
		Me.lblThresholdVariable.TabIndex = 26
		Me.lblThresholdVariable.Text = "Recurrence interval"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 76)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(155, 24)
		Me.Label2.TabIndex = 32
		Me.Label2.Text = "Additional information"
		'
		'fraClusterAlertThreshold
		'
		Me.fraClusterAlertThreshold.BackColor = System.Drawing.SystemColors.Control
		Me.fraClusterAlertThreshold.Controls.Add(Me.lblSaTScanTrademark)
		Me.fraClusterAlertThreshold.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraClusterAlertThreshold.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraClusterAlertThreshold.Location = New System.Drawing.Point(12, 341)
		Me.fraClusterAlertThreshold.Name = "fraClusterAlertThreshold"
		Me.fraClusterAlertThreshold.Padding = New System.Windows.Forms.Padding(0)
		Me.fraClusterAlertThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraClusterAlertThreshold.Size = New System.Drawing.Size(537, 89)
		Me.fraClusterAlertThreshold.TabIndex = 38
		Me.fraClusterAlertThreshold.TabStop = False
		'
		'lblSaTScanTrademark
		'
		Me.lblSaTScanTrademark.AutoEllipsis = True
		Me.lblSaTScanTrademark.BackColor = System.Drawing.SystemColors.Control
		Me.lblSaTScanTrademark.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSaTScanTrademark.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSaTScanTrademark.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSaTScanTrademark.Location = New System.Drawing.Point(9, 13)
		Me.lblSaTScanTrademark.Name = "lblSaTScanTrademark"
		Me.lblSaTScanTrademark.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSaTScanTrademark.Size = New System.Drawing.Size(522, 68)
		Me.lblSaTScanTrademark.TabIndex = 39
		Me.lblSaTScanTrademark.Text = resources.GetString("lblSaTScanTrademark.Text")
		'
		'fraAnalysisMethod
		'
		Me.fraAnalysisMethod.BackColor = System.Drawing.SystemColors.Control
		Me.fraAnalysisMethod.Controls.Add(Me.cmbDateSummaryFormat)
		Me.fraAnalysisMethod.Controls.Add(Me.fraAnalysisTimeType)
		Me.fraAnalysisMethod.Controls.Add(Me.cboClusterAlgorithm)
		Me.fraAnalysisMethod.Controls.Add(Me._lblAnalysisSummaryVariable_0)
		Me.fraAnalysisMethod.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAnalysisMethod.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAnalysisMethod.Location = New System.Drawing.Point(12, 2)
		Me.fraAnalysisMethod.Name = "fraAnalysisMethod"
		Me.fraAnalysisMethod.Padding = New System.Windows.Forms.Padding(0)
		Me.fraAnalysisMethod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAnalysisMethod.Size = New System.Drawing.Size(537, 96)
		Me.fraAnalysisMethod.TabIndex = 0
		Me.fraAnalysisMethod.TabStop = False
		'
		'cmbDateSummaryFormat
		'
		Me.cmbDateSummaryFormat.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbDateSummaryFormat.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbDateSummaryFormat.BackColor = System.Drawing.SystemColors.Window
		Me.cmbDateSummaryFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbDateSummaryFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDateSummaryFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbDateSummaryFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbDateSummaryFormat.Location = New System.Drawing.Point(47, 50)
		Me.cmbDateSummaryFormat.Name = "cmbDateSummaryFormat"
		Me.cmbDateSummaryFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbDateSummaryFormat.Size = New System.Drawing.Size(79, 22)
		Me.cmbDateSummaryFormat.TabIndex = 3
		Me.cmbDateSummaryFormat.Visible = False
		'
		'fraAnalysisTimeType
		'
		Me.fraAnalysisTimeType.BackColor = System.Drawing.SystemColors.Control
		Me.fraAnalysisTimeType.Controls.Add(Me._optAnalysisType_2)
		Me.fraAnalysisTimeType.Controls.Add(Me._optAnalysisType_0)
		Me.fraAnalysisTimeType.Controls.Add(Me._optAnalysisType_1)
		Me.fraAnalysisTimeType.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraAnalysisTimeType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAnalysisTimeType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAnalysisTimeType.Location = New System.Drawing.Point(141, 43)
		Me.fraAnalysisTimeType.Name = "fraAnalysisTimeType"
		Me.fraAnalysisTimeType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAnalysisTimeType.Size = New System.Drawing.Size(366, 51)
		Me.fraAnalysisTimeType.TabIndex = 4
		'
		'_optAnalysisType_2
		'
		Me._optAnalysisType_2.BackColor = System.Drawing.SystemColors.Control
		Me._optAnalysisType_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optAnalysisType_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAnalysisType_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAnalysisType.SetIndex(Me._optAnalysisType_2, CType(2, Short))
		Me._optAnalysisType_2.Location = New System.Drawing.Point(11, 32)
		Me._optAnalysisType_2.Name = "_optAnalysisType_2"
		Me._optAnalysisType_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAnalysisType_2.Size = New System.Drawing.Size(257, 15)
		Me._optAnalysisType_2.TabIndex = 7
		Me._optAnalysisType_2.TabStop = True
		Me._optAnalysisType_2.Text = "Simulated prospective"
		Me._optAnalysisType_2.UseVisualStyleBackColor = False
		'
		'_optAnalysisType_0
		'
		Me._optAnalysisType_0.BackColor = System.Drawing.SystemColors.Control
		Me._optAnalysisType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optAnalysisType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAnalysisType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAnalysisType.SetIndex(Me._optAnalysisType_0, CType(0, Short))
		Me._optAnalysisType_0.Location = New System.Drawing.Point(11, -2)
		Me._optAnalysisType_0.Name = "_optAnalysisType_0"
		Me._optAnalysisType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAnalysisType_0.Size = New System.Drawing.Size(257, 15)
		Me._optAnalysisType_0.TabIndex = 5
		Me._optAnalysisType_0.TabStop = True
		Me._optAnalysisType_0.Text = "Retrospective"
		Me._optAnalysisType_0.UseVisualStyleBackColor = False
		'
		'_optAnalysisType_1
		'
		Me._optAnalysisType_1.BackColor = System.Drawing.SystemColors.Control
		Me._optAnalysisType_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optAnalysisType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAnalysisType_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAnalysisType.SetIndex(Me._optAnalysisType_1, CType(1, Short))
		Me._optAnalysisType_1.Location = New System.Drawing.Point(11, 15)
		Me._optAnalysisType_1.Name = "_optAnalysisType_1"
		Me._optAnalysisType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAnalysisType_1.Size = New System.Drawing.Size(257, 15)
		Me._optAnalysisType_1.TabIndex = 6
		Me._optAnalysisType_1.TabStop = True
		Me._optAnalysisType_1.Text = "Prospective"
		Me._optAnalysisType_1.UseVisualStyleBackColor = False
		'
		'cboClusterAlgorithm
		'
		Me.cboClusterAlgorithm.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cboClusterAlgorithm.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cboClusterAlgorithm.BackColor = System.Drawing.SystemColors.Window
		Me.cboClusterAlgorithm.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboClusterAlgorithm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboClusterAlgorithm.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboClusterAlgorithm.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboClusterAlgorithm.Location = New System.Drawing.Point(154, 14)
		Me.cboClusterAlgorithm.Name = "cboClusterAlgorithm"
		Me.cboClusterAlgorithm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboClusterAlgorithm.Size = New System.Drawing.Size(275, 22)
		Me.cboClusterAlgorithm.TabIndex = 2
		'
		'_lblAnalysisSummaryVariable_0
		'
		Me._lblAnalysisSummaryVariable_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblAnalysisSummaryVariable_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblAnalysisSummaryVariable_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblAnalysisSummaryVariable_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_0, CType(0, Short))
		Me._lblAnalysisSummaryVariable_0.Location = New System.Drawing.Point(8, 17)
		Me._lblAnalysisSummaryVariable_0.Name = "_lblAnalysisSummaryVariable_0"
		Me._lblAnalysisSummaryVariable_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblAnalysisSummaryVariable_0.Size = New System.Drawing.Size(116, 17)
		Me._lblAnalysisSummaryVariable_0.TabIndex = 1
		Me._lblAnalysisSummaryVariable_0.Text = "Analysis method"
		'
		'fraDateSelection
		'
		Me.fraDateSelection.BackColor = System.Drawing.SystemColors.Control
		Me.fraDateSelection.Controls.Add(Me.Frame4)
		Me.fraDateSelection.Controls.Add(Me.Frame5)
		Me.fraDateSelection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraDateSelection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDateSelection.Location = New System.Drawing.Point(12, 99)
		Me.fraDateSelection.Name = "fraDateSelection"
		Me.fraDateSelection.Padding = New System.Windows.Forms.Padding(0)
		Me.fraDateSelection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDateSelection.Size = New System.Drawing.Size(537, 80)
		Me.fraDateSelection.TabIndex = 8
		Me.fraDateSelection.TabStop = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.txtStartDate)
		Me.Frame4.Controls.Add(Me._optStartDateType_1)
		Me.Frame4.Controls.Add(Me._optStartDateType_0)
		Me.Frame4.Controls.Add(Me.lblStartDate)
		Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(7, 8)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(237, 70)
		Me.Frame4.TabIndex = 9
		'
		'txtStartDate
		'
		Me.txtStartDate.AcceptsReturn = True
		Me.txtStartDate.BackColor = System.Drawing.SystemColors.Window
		Me.txtStartDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtStartDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtStartDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtStartDate.Location = New System.Drawing.Point(30, 41)
		Me.txtStartDate.MaxLength = 0
		Me.txtStartDate.Name = "txtStartDate"
		Me.txtStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtStartDate.Size = New System.Drawing.Size(100, 20)
		Me.txtStartDate.TabIndex = 13
		Me.txtStartDate.Text = "txtStartDate"
		'
		'_optStartDateType_1
		'
		Me._optStartDateType_1.BackColor = System.Drawing.SystemColors.Control
		Me._optStartDateType_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optStartDateType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optStartDateType_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optStartDateType.SetIndex(Me._optStartDateType_1, CType(1, Short))
		Me._optStartDateType_1.Location = New System.Drawing.Point(14, 46)
		Me._optStartDateType_1.Name = "_optStartDateType_1"
		Me._optStartDateType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optStartDateType_1.Size = New System.Drawing.Size(18, 15)
		Me._optStartDateType_1.TabIndex = 12
		Me._optStartDateType_1.TabStop = True
		Me._optStartDateType_1.UseVisualStyleBackColor = False
		'
		'_optStartDateType_0
		'
		Me._optStartDateType_0.BackColor = System.Drawing.SystemColors.Control
		Me._optStartDateType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optStartDateType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optStartDateType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optStartDateType.SetIndex(Me._optStartDateType_0, CType(0, Short))
		Me._optStartDateType_0.Location = New System.Drawing.Point(14, 24)
		Me._optStartDateType_0.Name = "_optStartDateType_0"
		Me._optStartDateType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optStartDateType_0.Size = New System.Drawing.Size(183, 15)
		Me._optStartDateType_0.TabIndex = 11
		Me._optStartDateType_0.TabStop = True
		Me._optStartDateType_0.Text = "First isolate found"
		Me._optStartDateType_0.UseVisualStyleBackColor = False
		'
		'lblStartDate
		'
		Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartDate.Location = New System.Drawing.Point(1, 6)
		Me.lblStartDate.Name = "lblStartDate"
		Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStartDate.Size = New System.Drawing.Size(233, 19)
		Me.lblStartDate.TabIndex = 10
		Me.lblStartDate.Text = "Start date"
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me._optEndDateType_0)
		Me.Frame5.Controls.Add(Me.txtEndDate)
		Me.Frame5.Controls.Add(Me._optEndDateType_1)
		Me.Frame5.Controls.Add(Me.lblEndDate)
		Me.Frame5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame5.Location = New System.Drawing.Point(256, 8)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame5.Size = New System.Drawing.Size(237, 70)
		Me.Frame5.TabIndex = 14
		'
		'_optEndDateType_0
		'
		Me._optEndDateType_0.BackColor = System.Drawing.SystemColors.Control
		Me._optEndDateType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optEndDateType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optEndDateType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optEndDateType.SetIndex(Me._optEndDateType_0, CType(0, Short))
		Me._optEndDateType_0.Location = New System.Drawing.Point(14, 26)
		Me._optEndDateType_0.Name = "_optEndDateType_0"
		Me._optEndDateType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optEndDateType_0.Size = New System.Drawing.Size(183, 15)
		Me._optEndDateType_0.TabIndex = 16
		Me._optEndDateType_0.TabStop = True
		Me._optEndDateType_0.Text = "Last isolate found"
		Me._optEndDateType_0.UseVisualStyleBackColor = False
		'
		'txtEndDate
		'
		Me.txtEndDate.AcceptsReturn = True
		Me.txtEndDate.BackColor = System.Drawing.SystemColors.Window
		Me.txtEndDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtEndDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtEndDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtEndDate.Location = New System.Drawing.Point(30, 40)
		Me.txtEndDate.MaxLength = 0
		Me.txtEndDate.Name = "txtEndDate"
		Me.txtEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtEndDate.Size = New System.Drawing.Size(100, 20)
		Me.txtEndDate.TabIndex = 18
		Me.txtEndDate.Text = "txtEndDate"
		'
		'_optEndDateType_1
		'
		Me._optEndDateType_1.BackColor = System.Drawing.SystemColors.Control
		Me._optEndDateType_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optEndDateType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optEndDateType_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optEndDateType.SetIndex(Me._optEndDateType_1, CType(1, Short))
		Me._optEndDateType_1.Location = New System.Drawing.Point(14, 46)
		Me._optEndDateType_1.Name = "_optEndDateType_1"
		Me._optEndDateType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optEndDateType_1.Size = New System.Drawing.Size(18, 15)
		Me._optEndDateType_1.TabIndex = 17
		Me._optEndDateType_1.TabStop = True
		Me._optEndDateType_1.UseVisualStyleBackColor = False
		'
		'lblEndDate
		'
		Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEndDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEndDate.Location = New System.Drawing.Point(1, 7)
		Me.lblEndDate.Name = "lblEndDate"
		Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEndDate.Size = New System.Drawing.Size(233, 19)
		Me.lblEndDate.TabIndex = 15
		Me.lblEndDate.Text = "End date"
		'
		'_cmdAction_1
		'
		Me._cmdAction_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_1, CType(1, Short))
		Me._cmdAction_1.Location = New System.Drawing.Point(558, 41)
		Me._cmdAction_1.Name = "_cmdAction_1"
		Me._cmdAction_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_1.Size = New System.Drawing.Size(105, 25)
		Me._cmdAction_1.TabIndex = 41
		Me._cmdAction_1.Text = "&Cancel"
		Me._cmdAction_1.UseVisualStyleBackColor = False
		'
		'_cmdAction_0
		'
		Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
		Me._cmdAction_0.Location = New System.Drawing.Point(558, 8)
		Me._cmdAction_0.Name = "_cmdAction_0"
		Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdAction_0.Size = New System.Drawing.Size(105, 25)
		Me._cmdAction_0.TabIndex = 40
		Me._cmdAction_0.Text = "&OK"
		Me._cmdAction_0.UseVisualStyleBackColor = False
		'
		'frmClusterAlertType
		'
		Me.Icon = My.Forms.MDICalnevio.Icon
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(670, 444)
		Me.Controls.Add(Me.fraClusterAlertParameters)
		Me.Controls.Add(Me.fraClusterAlertThreshold)
		Me.Controls.Add(Me.fraAnalysisMethod)
		Me.Controls.Add(Me.fraDateSelection)
		Me.Controls.Add(Me._cmdAction_1)
		Me.Controls.Add(Me._cmdAction_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmClusterAlertType"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Cluster detection"
		Me.fraClusterAlertParameters.ResumeLayout(False)
		Me.fraClusterAlertParameters.PerformLayout()
		Me.fraClusterAlertThreshold.ResumeLayout(False)
		Me.fraAnalysisMethod.ResumeLayout(False)
		Me.fraAnalysisTimeType.ResumeLayout(False)
		Me.fraDateSelection.ResumeLayout(False)
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		Me.Frame5.ResumeLayout(False)
		Me.Frame5.PerformLayout()
		CType(Me.Label11, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.optAnalysisType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.optEndDateType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.optStartDateType, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
End Namespace
