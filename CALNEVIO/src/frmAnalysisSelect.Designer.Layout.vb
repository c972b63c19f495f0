Namespace CALNEVIO
Partial Class frmAnalysisSelect
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._picAnalysisFormats_3 = New System.Windows.Forms.Panel
        Me.chkIsolateAlertSummary = New System.Windows.Forms.CheckBox
        Me.chkIsolateAlertListing = New System.Windows.Forms.CheckBox
        Me._optAnalysisFormat_11 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_10 = New System.Windows.Forms.RadioButton
        Me._picAnalysisFormats_1 = New System.Windows.Forms.Panel
        Me._optAnalysisFormat_4 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_5 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_6 = New System.Windows.Forms.RadioButton
        Me._chkTablesGraphs_0 = New System.Windows.Forms.CheckBox
        Me._chkTablesGraphs_1 = New System.Windows.Forms.CheckBox
        Me._picAnalysisFormats_2 = New System.Windows.Forms.Panel
        Me._optAnalysisFormat_9 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_7 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_8 = New System.Windows.Forms.RadioButton
        Me._chkTablesGraphs_2 = New System.Windows.Forms.CheckBox
        Me._chkTablesGraphs_3 = New System.Windows.Forms.CheckBox
        Me._chkTablesGraphs_4 = New System.Windows.Forms.CheckBox
        Me._chkTablesGraphs_5 = New System.Windows.Forms.CheckBox
        Me.fraClusterAlertOptions = New System.Windows.Forms.GroupBox
        Me._cmdClusterAlertType_2 = New System.Windows.Forms.Button
        Me._lblClusterAlertMethod_2 = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me._picAntibioticParameters_2 = New System.Windows.Forms.Panel
        Me._cmdClusterAlertType_1 = New System.Windows.Forms.Button
        Me.cmdEditProfiles = New System.Windows.Forms.Button
        Me.cmbProfileNames = New System.Windows.Forms.ComboBox
        Me._chkClusterAlertOptions_1 = New System.Windows.Forms.CheckBox
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._lblSummary_1 = New System.Windows.Forms.Label
        Me._lblClusterAlertMethod_1 = New System.Windows.Forms.Label
        Me.fraListingSummaryOptions = New System.Windows.Forms.GroupBox
        Me._cmdClusterAlertType_0 = New System.Windows.Forms.Button
        Me._chkClusterAlertOptions_0 = New System.Windows.Forms.CheckBox
        Me.cmdIsolateAlerts = New System.Windows.Forms.Button
        Me.chkLineListingIncludeIsolateAlerts = New System.Windows.Forms.CheckBox
        Me._lblClusterAlertMethod_0 = New System.Windows.Forms.Label
        Me._lblSummary_0 = New System.Windows.Forms.Label
        Me.lblListing = New System.Windows.Forms.Label
        Me.fraAnalysisTypes = New System.Windows.Forms.GroupBox
        Me._optAnalysisOptions_6 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_4 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_3 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_1 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_0 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_5 = New System.Windows.Forms.RadioButton
        Me._optAnalysisOptions_2 = New System.Windows.Forms.RadioButton
        Me.fraAnalysisFormats = New System.Windows.Forms.GroupBox
        Me.picSummaryVariables = New System.Windows.Forms.Panel
        Me._cmbAnalysisSummaryVariable_3 = New System.Windows.Forms.ComboBox
        Me._cmbDateSummaryFormat_3 = New System.Windows.Forms.ComboBox
        Me._lblAnalysisSummaryVariable_3 = New System.Windows.Forms.Label
        Me._cmbAnalysisSummaryVariable_0 = New System.Windows.Forms.ComboBox
        Me._cmbDateSummaryFormat_0 = New System.Windows.Forms.ComboBox
        Me._cmbDateSummaryFormat_4 = New System.Windows.Forms.ComboBox
        Me._cmbAnalysisSummaryVariable_4 = New System.Windows.Forms.ComboBox
        Me._cmbDateSummaryFormat_1 = New System.Windows.Forms.ComboBox
        Me._cmbAnalysisSummaryVariable_1 = New System.Windows.Forms.ComboBox
        Me._cmbAnalysisSummaryVariable_2 = New System.Windows.Forms.ComboBox
        Me._cmbDateSummaryFormat_2 = New System.Windows.Forms.ComboBox
        Me._lblAnalysisSummaryVariable_0 = New System.Windows.Forms.Label
        Me._lblAnalysisSummaryVariable_4 = New System.Windows.Forms.Label
        Me._Label5_3 = New System.Windows.Forms.Label
        Me._Label5_2 = New System.Windows.Forms.Label
        Me._lblAnalysisSummaryVariable_1 = New System.Windows.Forms.Label
        Me._lblAnalysisSummaryVariable_2 = New System.Windows.Forms.Label
        Me._picAnalysisFormats_0 = New System.Windows.Forms.Panel
        Me._optAnalysisFormat_0 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_1 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_2 = New System.Windows.Forms.RadioButton
        Me._optAnalysisFormat_3 = New System.Windows.Forms.RadioButton
        Me.fraAntibioticParameters = New System.Windows.Forms.GroupBox
        Me._picAntibioticParameters_1 = New System.Windows.Forms.Panel
        Me.cmbXAxisAntibiotic = New System.Windows.Forms.ComboBox
        Me.cmbYAxisAntibiotic = New System.Windows.Forms.ComboBox
        Me.lblXAxis = New System.Windows.Forms.Label
        Me._Label2_0 = New System.Windows.Forms.Label
        Me._picAntibioticParameters_0 = New System.Windows.Forms.Panel
        Me.cmdBrowseHistogramAntibiotics = New System.Windows.Forms.Button
        Me._optHistogramAntibiotics_1 = New System.Windows.Forms.RadioButton
        Me._optHistogramAntibiotics_0 = New System.Windows.Forms.RadioButton
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label5 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.chkClusterAlertOptions = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.chkTablesGraphs = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmbAnalysisSummaryVariable = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cmbDateSummaryFormat = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.cmdClusterAlertType = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lblAnalysisSummaryVariable = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblClusterAlertMethod = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblSummary = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.optAnalysisFormat = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optAnalysisOptions = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.optHistogramAntibiotics = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.picAnalysisFormats = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.picAntibioticParameters = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me._picAnalysisFormats_3.SuspendLayout()
        Me._picAnalysisFormats_1.SuspendLayout()
        Me._picAnalysisFormats_2.SuspendLayout()
        Me.fraClusterAlertOptions.SuspendLayout()
        Me._picAntibioticParameters_2.SuspendLayout()
        Me.fraListingSummaryOptions.SuspendLayout()
        Me.fraAnalysisTypes.SuspendLayout()
        Me.fraAnalysisFormats.SuspendLayout()
        Me.picSummaryVariables.SuspendLayout()
        Me._picAnalysisFormats_0.SuspendLayout()
        Me.fraAntibioticParameters.SuspendLayout()
        Me._picAntibioticParameters_1.SuspendLayout()
        Me._picAntibioticParameters_0.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkClusterAlertOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTablesGraphs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDateSummaryFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdClusterAlertType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblClusterAlertMethod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optAnalysisFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optAnalysisOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optHistogramAntibiotics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAnalysisFormats, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAntibioticParameters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_picAnalysisFormats_3
        '
        Me._picAnalysisFormats_3.BackColor = System.Drawing.SystemColors.Control
        Me._picAnalysisFormats_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAnalysisFormats_3.Controls.Add(Me.chkIsolateAlertSummary)
        Me._picAnalysisFormats_3.Controls.Add(Me.chkIsolateAlertListing)
        Me._picAnalysisFormats_3.Controls.Add(Me._optAnalysisFormat_11)
        Me._picAnalysisFormats_3.Controls.Add(Me._optAnalysisFormat_10)
        Me._picAnalysisFormats_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAnalysisFormats_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAnalysisFormats_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAnalysisFormats.SetIndex(Me._picAnalysisFormats_3, CType(3, Short))
        Me._picAnalysisFormats_3.Location = New System.Drawing.Point(781, 14)
        Me._picAnalysisFormats_3.Name = "_picAnalysisFormats_3"
        Me._picAnalysisFormats_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAnalysisFormats_3.Size = New System.Drawing.Size(240, 120)
        Me._picAnalysisFormats_3.TabIndex = 27
        Me._picAnalysisFormats_3.TabStop = True
        '
        'chkIsolateAlertSummary
        '
        Me.chkIsolateAlertSummary.BackColor = System.Drawing.SystemColors.Control
        Me.chkIsolateAlertSummary.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIsolateAlertSummary.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIsolateAlertSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIsolateAlertSummary.Location = New System.Drawing.Point(29, 53)
        Me.chkIsolateAlertSummary.Name = "chkIsolateAlertSummary"
        Me.chkIsolateAlertSummary.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIsolateAlertSummary.Size = New System.Drawing.Size(142, 17)
        Me.chkIsolateAlertSummary.TabIndex = 31
        Me.chkIsolateAlertSummary.Text = "Summary"
        Me.chkIsolateAlertSummary.UseVisualStyleBackColor = False
        '
        'chkIsolateAlertListing
        '
        Me.chkIsolateAlertListing.BackColor = System.Drawing.SystemColors.Control
        Me.chkIsolateAlertListing.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIsolateAlertListing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIsolateAlertListing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIsolateAlertListing.Location = New System.Drawing.Point(29, 38)
        Me.chkIsolateAlertListing.Name = "chkIsolateAlertListing"
        Me.chkIsolateAlertListing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIsolateAlertListing.Size = New System.Drawing.Size(142, 17)
        Me.chkIsolateAlertListing.TabIndex = 30
        Me.chkIsolateAlertListing.Text = "Listing"
        Me.chkIsolateAlertListing.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_11
        '
        Me._optAnalysisFormat_11.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_11.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_11, CType(11, Short))
        Me._optAnalysisFormat_11.Location = New System.Drawing.Point(3, 21)
        Me._optAnalysisFormat_11.Name = "_optAnalysisFormat_11"
        Me._optAnalysisFormat_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_11.Size = New System.Drawing.Size(225, 17)
        Me._optAnalysisFormat_11.TabIndex = 29
        Me._optAnalysisFormat_11.TabStop = True
        Me._optAnalysisFormat_11.Text = "Format 2"
        Me._optAnalysisFormat_11.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_10
        '
        Me._optAnalysisFormat_10.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_10.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_10, CType(10, Short))
        Me._optAnalysisFormat_10.Location = New System.Drawing.Point(3, 4)
        Me._optAnalysisFormat_10.Name = "_optAnalysisFormat_10"
        Me._optAnalysisFormat_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_10.Size = New System.Drawing.Size(225, 17)
        Me._optAnalysisFormat_10.TabIndex = 28
        Me._optAnalysisFormat_10.TabStop = True
        Me._optAnalysisFormat_10.Text = "Format 1"
        Me._optAnalysisFormat_10.UseVisualStyleBackColor = False
        '
        '_picAnalysisFormats_1
        '
        Me._picAnalysisFormats_1.BackColor = System.Drawing.SystemColors.Control
        Me._picAnalysisFormats_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAnalysisFormats_1.Controls.Add(Me._optAnalysisFormat_4)
        Me._picAnalysisFormats_1.Controls.Add(Me._optAnalysisFormat_5)
        Me._picAnalysisFormats_1.Controls.Add(Me._optAnalysisFormat_6)
        Me._picAnalysisFormats_1.Controls.Add(Me._chkTablesGraphs_0)
        Me._picAnalysisFormats_1.Controls.Add(Me._chkTablesGraphs_1)
        Me._picAnalysisFormats_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAnalysisFormats_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAnalysisFormats_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAnalysisFormats.SetIndex(Me._picAnalysisFormats_1, CType(1, Short))
        Me._picAnalysisFormats_1.Location = New System.Drawing.Point(679, 14)
        Me._picAnalysisFormats_1.Name = "_picAnalysisFormats_1"
        Me._picAnalysisFormats_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAnalysisFormats_1.Size = New System.Drawing.Size(115, 120)
        Me._picAnalysisFormats_1.TabIndex = 21
        Me._picAnalysisFormats_1.TabStop = True
        '
        '_optAnalysisFormat_4
        '
        Me._optAnalysisFormat_4.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_4.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_4, CType(4, Short))
        Me._optAnalysisFormat_4.Location = New System.Drawing.Point(1, 5)
        Me._optAnalysisFormat_4.Name = "_optAnalysisFormat_4"
        Me._optAnalysisFormat_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_4.Size = New System.Drawing.Size(225, 17)
        Me._optAnalysisFormat_4.TabIndex = 22
        Me._optAnalysisFormat_4.TabStop = True
        Me._optAnalysisFormat_4.Text = "Format 1"
        Me._optAnalysisFormat_4.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_5
        '
        Me._optAnalysisFormat_5.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_5.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_5, CType(5, Short))
        Me._optAnalysisFormat_5.Location = New System.Drawing.Point(1, 21)
        Me._optAnalysisFormat_5.Name = "_optAnalysisFormat_5"
        Me._optAnalysisFormat_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_5.Size = New System.Drawing.Size(225, 17)
        Me._optAnalysisFormat_5.TabIndex = 23
        Me._optAnalysisFormat_5.TabStop = True
        Me._optAnalysisFormat_5.Text = "Format 2"
        Me._optAnalysisFormat_5.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_6
        '
        Me._optAnalysisFormat_6.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_6.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_6, CType(6, Short))
        Me._optAnalysisFormat_6.Location = New System.Drawing.Point(1, 71)
        Me._optAnalysisFormat_6.Name = "_optAnalysisFormat_6"
        Me._optAnalysisFormat_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_6.Size = New System.Drawing.Size(225, 17)
        Me._optAnalysisFormat_6.TabIndex = 26
        Me._optAnalysisFormat_6.TabStop = True
        Me._optAnalysisFormat_6.Text = "Format 3"
        Me._optAnalysisFormat_6.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_0
        '
        Me._chkTablesGraphs_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_0, CType(0, Short))
        Me._chkTablesGraphs_0.Location = New System.Drawing.Point(31, 38)
        Me._chkTablesGraphs_0.Name = "_chkTablesGraphs_0"
        Me._chkTablesGraphs_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_0.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_0.TabIndex = 24
        Me._chkTablesGraphs_0.Text = "Tables"
        Me._chkTablesGraphs_0.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_1
        '
        Me._chkTablesGraphs_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_1, CType(1, Short))
        Me._chkTablesGraphs_1.Location = New System.Drawing.Point(31, 55)
        Me._chkTablesGraphs_1.Name = "_chkTablesGraphs_1"
        Me._chkTablesGraphs_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_1.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_1.TabIndex = 25
        Me._chkTablesGraphs_1.Text = "Graphs"
        Me._chkTablesGraphs_1.UseVisualStyleBackColor = False
        '
        '_picAnalysisFormats_2
        '
        Me._picAnalysisFormats_2.BackColor = System.Drawing.SystemColors.Control
        Me._picAnalysisFormats_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAnalysisFormats_2.Controls.Add(Me._optAnalysisFormat_9)
        Me._picAnalysisFormats_2.Controls.Add(Me._optAnalysisFormat_7)
        Me._picAnalysisFormats_2.Controls.Add(Me._optAnalysisFormat_8)
        Me._picAnalysisFormats_2.Controls.Add(Me._chkTablesGraphs_2)
        Me._picAnalysisFormats_2.Controls.Add(Me._chkTablesGraphs_3)
        Me._picAnalysisFormats_2.Controls.Add(Me._chkTablesGraphs_4)
        Me._picAnalysisFormats_2.Controls.Add(Me._chkTablesGraphs_5)
        Me._picAnalysisFormats_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAnalysisFormats_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAnalysisFormats_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAnalysisFormats.SetIndex(Me._picAnalysisFormats_2, CType(2, Short))
        Me._picAnalysisFormats_2.Location = New System.Drawing.Point(580, 14)
        Me._picAnalysisFormats_2.Name = "_picAnalysisFormats_2"
        Me._picAnalysisFormats_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAnalysisFormats_2.Size = New System.Drawing.Size(389, 120)
        Me._picAnalysisFormats_2.TabIndex = 14
        Me._picAnalysisFormats_2.TabStop = True
        '
        '_optAnalysisFormat_9
        '
        Me._optAnalysisFormat_9.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_9, CType(9, Short))
        Me._optAnalysisFormat_9.Location = New System.Drawing.Point(1, 102)
        Me._optAnalysisFormat_9.Name = "_optAnalysisFormat_9"
        Me._optAnalysisFormat_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_9.Size = New System.Drawing.Size(368, 17)
        Me._optAnalysisFormat_9.TabIndex = 77
        Me._optAnalysisFormat_9.TabStop = True
        Me._optAnalysisFormat_9.Text = "Format 3"
        Me._optAnalysisFormat_9.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_7
        '
        Me._optAnalysisFormat_7.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_7.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_7, CType(7, Short))
        Me._optAnalysisFormat_7.Location = New System.Drawing.Point(1, 4)
        Me._optAnalysisFormat_7.Name = "_optAnalysisFormat_7"
        Me._optAnalysisFormat_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_7.Size = New System.Drawing.Size(348, 17)
        Me._optAnalysisFormat_7.TabIndex = 15
        Me._optAnalysisFormat_7.TabStop = True
        Me._optAnalysisFormat_7.Text = "Format 1"
        Me._optAnalysisFormat_7.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_8
        '
        Me._optAnalysisFormat_8.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_8, CType(8, Short))
        Me._optAnalysisFormat_8.Location = New System.Drawing.Point(1, 53)
        Me._optAnalysisFormat_8.Name = "_optAnalysisFormat_8"
        Me._optAnalysisFormat_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_8.Size = New System.Drawing.Size(368, 17)
        Me._optAnalysisFormat_8.TabIndex = 18
        Me._optAnalysisFormat_8.TabStop = True
        Me._optAnalysisFormat_8.Text = "Format 2"
        Me._optAnalysisFormat_8.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_2
        '
        Me._chkTablesGraphs_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_2, CType(2, Short))
        Me._chkTablesGraphs_2.Location = New System.Drawing.Point(30, 19)
        Me._chkTablesGraphs_2.Name = "_chkTablesGraphs_2"
        Me._chkTablesGraphs_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_2.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_2.TabIndex = 16
        Me._chkTablesGraphs_2.Text = "Tables"
        Me._chkTablesGraphs_2.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_3
        '
        Me._chkTablesGraphs_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_3, CType(3, Short))
        Me._chkTablesGraphs_3.Location = New System.Drawing.Point(30, 35)
        Me._chkTablesGraphs_3.Name = "_chkTablesGraphs_3"
        Me._chkTablesGraphs_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_3.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_3.TabIndex = 17
        Me._chkTablesGraphs_3.Text = "Graphs"
        Me._chkTablesGraphs_3.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_4
        '
        Me._chkTablesGraphs_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_4, CType(4, Short))
        Me._chkTablesGraphs_4.Location = New System.Drawing.Point(30, 69)
        Me._chkTablesGraphs_4.Name = "_chkTablesGraphs_4"
        Me._chkTablesGraphs_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_4.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_4.TabIndex = 19
        Me._chkTablesGraphs_4.Text = "Tables"
        Me._chkTablesGraphs_4.UseVisualStyleBackColor = False
        '
        '_chkTablesGraphs_5
        '
        Me._chkTablesGraphs_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkTablesGraphs_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkTablesGraphs_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkTablesGraphs_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTablesGraphs.SetIndex(Me._chkTablesGraphs_5, CType(5, Short))
        Me._chkTablesGraphs_5.Location = New System.Drawing.Point(30, 85)
        Me._chkTablesGraphs_5.Name = "_chkTablesGraphs_5"
        Me._chkTablesGraphs_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkTablesGraphs_5.Size = New System.Drawing.Size(142, 17)
        Me._chkTablesGraphs_5.TabIndex = 20
        Me._chkTablesGraphs_5.Text = "Graphs"
        Me._chkTablesGraphs_5.UseVisualStyleBackColor = False
        '
        'fraClusterAlertOptions
        '
        Me.fraClusterAlertOptions.BackColor = System.Drawing.SystemColors.Control
        Me.fraClusterAlertOptions.Controls.Add(Me._cmdClusterAlertType_2)
        Me.fraClusterAlertOptions.Controls.Add(Me._lblClusterAlertMethod_2)
        Me.fraClusterAlertOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraClusterAlertOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraClusterAlertOptions.Location = New System.Drawing.Point(580, 260)
        Me.fraClusterAlertOptions.Name = "fraClusterAlertOptions"
        Me.fraClusterAlertOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.fraClusterAlertOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraClusterAlertOptions.Size = New System.Drawing.Size(565, 83)
        Me.fraClusterAlertOptions.TabIndex = 74
        Me.fraClusterAlertOptions.TabStop = False
        Me.fraClusterAlertOptions.Text = "Cluster alerts"
        '
        '_cmdClusterAlertType_2
        '
        Me._cmdClusterAlertType_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdClusterAlertType_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdClusterAlertType_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdClusterAlertType_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClusterAlertType.SetIndex(Me._cmdClusterAlertType_2, CType(2, Short))
        Me._cmdClusterAlertType_2.Location = New System.Drawing.Point(28, 32)
        Me._cmdClusterAlertType_2.Name = "_cmdClusterAlertType_2"
        Me._cmdClusterAlertType_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdClusterAlertType_2.Size = New System.Drawing.Size(145, 25)
        Me._cmdClusterAlertType_2.TabIndex = 75
        Me._cmdClusterAlertType_2.Text = "Options"
        Me._cmdClusterAlertType_2.UseVisualStyleBackColor = False
        '
        '_lblClusterAlertMethod_2
        '
        Me._lblClusterAlertMethod_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblClusterAlertMethod_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblClusterAlertMethod_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblClusterAlertMethod_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClusterAlertMethod.SetIndex(Me._lblClusterAlertMethod_2, CType(2, Short))
        Me._lblClusterAlertMethod_2.Location = New System.Drawing.Point(183, 37)
        Me._lblClusterAlertMethod_2.Name = "_lblClusterAlertMethod_2"
        Me._lblClusterAlertMethod_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblClusterAlertMethod_2.Size = New System.Drawing.Size(189, 25)
        Me._lblClusterAlertMethod_2.TabIndex = 76
        Me._lblClusterAlertMethod_2.Text = "lblClusterAlertMethod"
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(465, 394)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(105, 25)
        Me.cmdClose.TabIndex = 65
        Me.cmdClose.Text = "&OK"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        '_picAntibioticParameters_2
        '
        Me._picAntibioticParameters_2.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticParameters_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticParameters_2.Controls.Add(Me._cmdClusterAlertType_1)
        Me._picAntibioticParameters_2.Controls.Add(Me.cmdEditProfiles)
        Me._picAntibioticParameters_2.Controls.Add(Me.cmbProfileNames)
        Me._picAntibioticParameters_2.Controls.Add(Me._chkClusterAlertOptions_1)
        Me._picAntibioticParameters_2.Controls.Add(Me._Label1_0)
        Me._picAntibioticParameters_2.Controls.Add(Me._lblSummary_1)
        Me._picAntibioticParameters_2.Controls.Add(Me._lblClusterAlertMethod_1)
        Me._picAntibioticParameters_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticParameters_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticParameters_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticParameters.SetIndex(Me._picAntibioticParameters_2, CType(2, Short))
        Me._picAntibioticParameters_2.Location = New System.Drawing.Point(7, 397)
        Me._picAntibioticParameters_2.Name = "_picAntibioticParameters_2"
        Me._picAntibioticParameters_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticParameters_2.Size = New System.Drawing.Size(550, 94)
        Me._picAntibioticParameters_2.TabIndex = 57
        Me._picAntibioticParameters_2.TabStop = True
        '
        '_cmdClusterAlertType_1
        '
        Me._cmdClusterAlertType_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdClusterAlertType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdClusterAlertType_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdClusterAlertType_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClusterAlertType.SetIndex(Me._cmdClusterAlertType_1, CType(1, Short))
        Me._cmdClusterAlertType_1.Location = New System.Drawing.Point(328, 40)
        Me._cmdClusterAlertType_1.Name = "_cmdClusterAlertType_1"
        Me._cmdClusterAlertType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdClusterAlertType_1.Size = New System.Drawing.Size(145, 25)
        Me._cmdClusterAlertType_1.TabIndex = 63
        Me._cmdClusterAlertType_1.Text = "Options"
        Me._cmdClusterAlertType_1.UseVisualStyleBackColor = False
        '
        'cmdEditProfiles
        '
        Me.cmdEditProfiles.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditProfiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEditProfiles.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditProfiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditProfiles.Location = New System.Drawing.Point(328, 3)
        Me.cmdEditProfiles.Name = "cmdEditProfiles"
        Me.cmdEditProfiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEditProfiles.Size = New System.Drawing.Size(145, 25)
        Me.cmdEditProfiles.TabIndex = 60
        Me.cmdEditProfiles.Text = "Edit Profiles"
        Me.cmdEditProfiles.UseVisualStyleBackColor = False
        '
        'cmbProfileNames
        '
        Me.cmbProfileNames.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbProfileNames.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbProfileNames.BackColor = System.Drawing.SystemColors.Window
        Me.cmbProfileNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbProfileNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfileNames.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbProfileNames.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbProfileNames.Location = New System.Drawing.Point(125, 5)
        Me.cmbProfileNames.Name = "cmbProfileNames"
        Me.cmbProfileNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbProfileNames.Size = New System.Drawing.Size(200, 22)
        Me.cmbProfileNames.TabIndex = 59
        '
        '_chkClusterAlertOptions_1
        '
        Me._chkClusterAlertOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkClusterAlertOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkClusterAlertOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkClusterAlertOptions_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClusterAlertOptions.SetIndex(Me._chkClusterAlertOptions_1, CType(1, Short))
        Me._chkClusterAlertOptions_1.Location = New System.Drawing.Point(119, 41)
        Me._chkClusterAlertOptions_1.Name = "_chkClusterAlertOptions_1"
        Me._chkClusterAlertOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkClusterAlertOptions_1.Size = New System.Drawing.Size(163, 21)
        Me._chkClusterAlertOptions_1.TabIndex = 62
        Me._chkClusterAlertOptions_1.Text = "Include cluster alerts"
        Me._chkClusterAlertOptions_1.UseVisualStyleBackColor = False
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(2, 9)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(121, 18)
        Me._Label1_0.TabIndex = 58
        Me._Label1_0.Text = "Resistance profile"
        '
        '_lblSummary_1
        '
        Me._lblSummary_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblSummary_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblSummary_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblSummary_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSummary.SetIndex(Me._lblSummary_1, CType(1, Short))
        Me._lblSummary_1.Location = New System.Drawing.Point(2, 44)
        Me._lblSummary_1.Name = "_lblSummary_1"
        Me._lblSummary_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblSummary_1.Size = New System.Drawing.Size(93, 17)
        Me._lblSummary_1.TabIndex = 61
        Me._lblSummary_1.Text = "Summary"
        '
        '_lblClusterAlertMethod_1
        '
        Me._lblClusterAlertMethod_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblClusterAlertMethod_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblClusterAlertMethod_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblClusterAlertMethod_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClusterAlertMethod.SetIndex(Me._lblClusterAlertMethod_1, CType(1, Short))
        Me._lblClusterAlertMethod_1.Location = New System.Drawing.Point(136, 66)
        Me._lblClusterAlertMethod_1.Name = "_lblClusterAlertMethod_1"
        Me._lblClusterAlertMethod_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblClusterAlertMethod_1.Size = New System.Drawing.Size(178, 17)
        Me._lblClusterAlertMethod_1.TabIndex = 64
        Me._lblClusterAlertMethod_1.Text = "lblClusterAlertMethod"
        '
        'fraListingSummaryOptions
        '
        Me.fraListingSummaryOptions.BackColor = System.Drawing.SystemColors.Control
        Me.fraListingSummaryOptions.Controls.Add(Me._cmdClusterAlertType_0)
        Me.fraListingSummaryOptions.Controls.Add(Me._chkClusterAlertOptions_0)
        Me.fraListingSummaryOptions.Controls.Add(Me.cmdIsolateAlerts)
        Me.fraListingSummaryOptions.Controls.Add(Me.chkLineListingIncludeIsolateAlerts)
        Me.fraListingSummaryOptions.Controls.Add(Me._lblClusterAlertMethod_0)
        Me.fraListingSummaryOptions.Controls.Add(Me._lblSummary_0)
        Me.fraListingSummaryOptions.Controls.Add(Me.lblListing)
        Me.fraListingSummaryOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraListingSummaryOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraListingSummaryOptions.Location = New System.Drawing.Point(580, 137)
        Me.fraListingSummaryOptions.Name = "fraListingSummaryOptions"
        Me.fraListingSummaryOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.fraListingSummaryOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraListingSummaryOptions.Size = New System.Drawing.Size(565, 115)
        Me.fraListingSummaryOptions.TabIndex = 66
        Me.fraListingSummaryOptions.TabStop = False
        Me.fraListingSummaryOptions.Text = "Options"
        '
        '_cmdClusterAlertType_0
        '
        Me._cmdClusterAlertType_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdClusterAlertType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdClusterAlertType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdClusterAlertType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClusterAlertType.SetIndex(Me._cmdClusterAlertType_0, CType(0, Short))
        Me._cmdClusterAlertType_0.Location = New System.Drawing.Point(301, 52)
        Me._cmdClusterAlertType_0.Name = "_cmdClusterAlertType_0"
        Me._cmdClusterAlertType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdClusterAlertType_0.Size = New System.Drawing.Size(145, 25)
        Me._cmdClusterAlertType_0.TabIndex = 72
        Me._cmdClusterAlertType_0.Text = "Options"
        Me._cmdClusterAlertType_0.UseVisualStyleBackColor = False
        '
        '_chkClusterAlertOptions_0
        '
        Me._chkClusterAlertOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkClusterAlertOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkClusterAlertOptions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkClusterAlertOptions_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkClusterAlertOptions.SetIndex(Me._chkClusterAlertOptions_0, CType(0, Short))
        Me._chkClusterAlertOptions_0.Location = New System.Drawing.Point(87, 51)
        Me._chkClusterAlertOptions_0.Name = "_chkClusterAlertOptions_0"
        Me._chkClusterAlertOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkClusterAlertOptions_0.Size = New System.Drawing.Size(209, 29)
        Me._chkClusterAlertOptions_0.TabIndex = 71
        Me._chkClusterAlertOptions_0.Text = "Include cluster alerts"
        Me._chkClusterAlertOptions_0.UseVisualStyleBackColor = False
        '
        'cmdIsolateAlerts
        '
        Me.cmdIsolateAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIsolateAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIsolateAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIsolateAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIsolateAlerts.Location = New System.Drawing.Point(301, 14)
        Me.cmdIsolateAlerts.Name = "cmdIsolateAlerts"
        Me.cmdIsolateAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIsolateAlerts.Size = New System.Drawing.Size(145, 25)
        Me.cmdIsolateAlerts.TabIndex = 69
        Me.cmdIsolateAlerts.Text = "Options"
        Me.cmdIsolateAlerts.UseVisualStyleBackColor = False
        '
        'chkLineListingIncludeIsolateAlerts
        '
        Me.chkLineListingIncludeIsolateAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.chkLineListingIncludeIsolateAlerts.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLineListingIncludeIsolateAlerts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLineListingIncludeIsolateAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLineListingIncludeIsolateAlerts.Location = New System.Drawing.Point(87, 16)
        Me.chkLineListingIncludeIsolateAlerts.Name = "chkLineListingIncludeIsolateAlerts"
        Me.chkLineListingIncludeIsolateAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLineListingIncludeIsolateAlerts.Size = New System.Drawing.Size(209, 26)
        Me.chkLineListingIncludeIsolateAlerts.TabIndex = 68
        Me.chkLineListingIncludeIsolateAlerts.Text = "Include isolate alerts"
        Me.chkLineListingIncludeIsolateAlerts.UseVisualStyleBackColor = False
        '
        '_lblClusterAlertMethod_0
        '
        Me._lblClusterAlertMethod_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblClusterAlertMethod_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblClusterAlertMethod_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblClusterAlertMethod_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClusterAlertMethod.SetIndex(Me._lblClusterAlertMethod_0, CType(0, Short))
        Me._lblClusterAlertMethod_0.Location = New System.Drawing.Point(105, 80)
        Me._lblClusterAlertMethod_0.Name = "_lblClusterAlertMethod_0"
        Me._lblClusterAlertMethod_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblClusterAlertMethod_0.Size = New System.Drawing.Size(189, 25)
        Me._lblClusterAlertMethod_0.TabIndex = 73
        Me._lblClusterAlertMethod_0.Text = "lblClusterAlertMethod"
        '
        '_lblSummary_0
        '
        Me._lblSummary_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblSummary_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblSummary_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblSummary_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSummary.SetIndex(Me._lblSummary_0, CType(0, Short))
        Me._lblSummary_0.Location = New System.Drawing.Point(16, 54)
        Me._lblSummary_0.Name = "_lblSummary_0"
        Me._lblSummary_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblSummary_0.Size = New System.Drawing.Size(93, 17)
        Me._lblSummary_0.TabIndex = 70
        Me._lblSummary_0.Text = "Summary"
        '
        'lblListing
        '
        Me.lblListing.BackColor = System.Drawing.SystemColors.Control
        Me.lblListing.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblListing.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListing.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblListing.Location = New System.Drawing.Point(18, 19)
        Me.lblListing.Name = "lblListing"
        Me.lblListing.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblListing.Size = New System.Drawing.Size(93, 17)
        Me.lblListing.TabIndex = 67
        Me.lblListing.Text = "Listing"
        '
        'fraAnalysisTypes
        '
        Me.fraAnalysisTypes.BackColor = System.Drawing.SystemColors.Control
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_6)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_4)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_3)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_1)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_0)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_5)
        Me.fraAnalysisTypes.Controls.Add(Me._optAnalysisOptions_2)
        Me.fraAnalysisTypes.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAnalysisTypes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAnalysisTypes.Location = New System.Drawing.Point(7, 6)
        Me.fraAnalysisTypes.Name = "fraAnalysisTypes"
        Me.fraAnalysisTypes.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAnalysisTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAnalysisTypes.Size = New System.Drawing.Size(565, 92)
        Me.fraAnalysisTypes.TabIndex = 0
        Me.fraAnalysisTypes.TabStop = False
        Me.fraAnalysisTypes.Text = "&Analysis type"
        '
        '_optAnalysisOptions_6
        '
        Me._optAnalysisOptions_6.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_6, CType(6, Short))
        Me._optAnalysisOptions_6.Location = New System.Drawing.Point(295, 70)
        Me._optAnalysisOptions_6.Name = "_optAnalysisOptions_6"
        Me._optAnalysisOptions_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_6.Size = New System.Drawing.Size(265, 17)
        Me._optAnalysisOptions_6.TabIndex = 7
        Me._optAnalysisOptions_6.TabStop = True
        Me._optAnalysisOptions_6.Text = "&Cluster alerts"
        Me._optAnalysisOptions_6.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_4
        '
        Me._optAnalysisOptions_4.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_4, CType(4, Short))
        Me._optAnalysisOptions_4.Location = New System.Drawing.Point(295, 38)
        Me._optAnalysisOptions_4.Name = "_optAnalysisOptions_4"
        Me._optAnalysisOptions_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_4.Size = New System.Drawing.Size(265, 17)
        Me._optAnalysisOptions_4.TabIndex = 5
        Me._optAnalysisOptions_4.TabStop = True
        Me._optAnalysisOptions_4.Text = "Resistance &profiles"
        Me._optAnalysisOptions_4.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_3
        '
        Me._optAnalysisOptions_3.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_3.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_3, CType(3, Short))
        Me._optAnalysisOptions_3.Location = New System.Drawing.Point(295, 22)
        Me._optAnalysisOptions_3.Name = "_optAnalysisOptions_3"
        Me._optAnalysisOptions_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_3.Size = New System.Drawing.Size(262, 17)
        Me._optAnalysisOptions_3.TabIndex = 4
        Me._optAnalysisOptions_3.TabStop = True
        Me._optAnalysisOptions_3.Text = "&Scatterplot"
        Me._optAnalysisOptions_3.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_1
        '
        Me._optAnalysisOptions_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_1.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_1, CType(1, Short))
        Me._optAnalysisOptions_1.Location = New System.Drawing.Point(8, 40)
        Me._optAnalysisOptions_1.Name = "_optAnalysisOptions_1"
        Me._optAnalysisOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_1.Size = New System.Drawing.Size(289, 17)
        Me._optAnalysisOptions_1.TabIndex = 2
        Me._optAnalysisOptions_1.TabStop = True
        Me._optAnalysisOptions_1.Text = "%&RIS and test measurements"
        Me._optAnalysisOptions_1.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_0
        '
        Me._optAnalysisOptions_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_0.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_0, CType(0, Short))
        Me._optAnalysisOptions_0.Location = New System.Drawing.Point(8, 24)
        Me._optAnalysisOptions_0.Name = "_optAnalysisOptions_0"
        Me._optAnalysisOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_0.Size = New System.Drawing.Size(289, 17)
        Me._optAnalysisOptions_0.TabIndex = 1
        Me._optAnalysisOptions_0.TabStop = True
        Me._optAnalysisOptions_0.Text = "Isolate &listing and summary"
        Me._optAnalysisOptions_0.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_5
        '
        Me._optAnalysisOptions_5.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_5, CType(5, Short))
        Me._optAnalysisOptions_5.Location = New System.Drawing.Point(295, 54)
        Me._optAnalysisOptions_5.Name = "_optAnalysisOptions_5"
        Me._optAnalysisOptions_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_5.Size = New System.Drawing.Size(265, 17)
        Me._optAnalysisOptions_5.TabIndex = 6
        Me._optAnalysisOptions_5.TabStop = True
        Me._optAnalysisOptions_5.Text = "&BacTrack"
        Me._optAnalysisOptions_5.UseVisualStyleBackColor = False
        '
        '_optAnalysisOptions_2
        '
        Me._optAnalysisOptions_2.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisOptions_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisOptions_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisOptions_2.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisOptions.SetIndex(Me._optAnalysisOptions_2, CType(2, Short))
        Me._optAnalysisOptions_2.Location = New System.Drawing.Point(8, 58)
        Me._optAnalysisOptions_2.Name = "_optAnalysisOptions_2"
        Me._optAnalysisOptions_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisOptions_2.Size = New System.Drawing.Size(289, 17)
        Me._optAnalysisOptions_2.TabIndex = 3
        Me._optAnalysisOptions_2.TabStop = True
        Me._optAnalysisOptions_2.Text = "&Multi-File %RIS and distributions"
        Me._optAnalysisOptions_2.UseVisualStyleBackColor = False
        '
        'fraAnalysisFormats
        '
        Me.fraAnalysisFormats.BackColor = System.Drawing.SystemColors.Control
        Me.fraAnalysisFormats.Controls.Add(Me.picSummaryVariables)
        Me.fraAnalysisFormats.Controls.Add(Me._picAnalysisFormats_0)
        Me.fraAnalysisFormats.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAnalysisFormats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAnalysisFormats.Location = New System.Drawing.Point(7, 102)
        Me.fraAnalysisFormats.Name = "fraAnalysisFormats"
        Me.fraAnalysisFormats.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAnalysisFormats.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAnalysisFormats.Size = New System.Drawing.Size(565, 168)
        Me.fraAnalysisFormats.TabIndex = 8
        Me.fraAnalysisFormats.TabStop = False
        Me.fraAnalysisFormats.Text = "Report &format"
        '
        'picSummaryVariables
        '
        Me.picSummaryVariables.BackColor = System.Drawing.SystemColors.Control
        Me.picSummaryVariables.Controls.Add(Me._cmbAnalysisSummaryVariable_3)
        Me.picSummaryVariables.Controls.Add(Me._cmbDateSummaryFormat_3)
        Me.picSummaryVariables.Controls.Add(Me._lblAnalysisSummaryVariable_3)
        Me.picSummaryVariables.Controls.Add(Me._cmbAnalysisSummaryVariable_0)
        Me.picSummaryVariables.Controls.Add(Me._cmbDateSummaryFormat_0)
        Me.picSummaryVariables.Controls.Add(Me._cmbDateSummaryFormat_4)
        Me.picSummaryVariables.Controls.Add(Me._cmbAnalysisSummaryVariable_4)
        Me.picSummaryVariables.Controls.Add(Me._cmbDateSummaryFormat_1)
        Me.picSummaryVariables.Controls.Add(Me._cmbAnalysisSummaryVariable_1)
        Me.picSummaryVariables.Controls.Add(Me._cmbAnalysisSummaryVariable_2)
        Me.picSummaryVariables.Controls.Add(Me._cmbDateSummaryFormat_2)
        Me.picSummaryVariables.Controls.Add(Me._lblAnalysisSummaryVariable_0)
        Me.picSummaryVariables.Controls.Add(Me._lblAnalysisSummaryVariable_4)
        Me.picSummaryVariables.Controls.Add(Me._Label5_3)
        Me.picSummaryVariables.Controls.Add(Me._Label5_2)
        Me.picSummaryVariables.Controls.Add(Me._lblAnalysisSummaryVariable_1)
        Me.picSummaryVariables.Controls.Add(Me._lblAnalysisSummaryVariable_2)
        Me.picSummaryVariables.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSummaryVariables.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSummaryVariables.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picSummaryVariables.Location = New System.Drawing.Point(232, 11)
        Me.picSummaryVariables.Name = "picSummaryVariables"
        Me.picSummaryVariables.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSummaryVariables.Size = New System.Drawing.Size(326, 153)
        Me.picSummaryVariables.TabIndex = 32
        Me.picSummaryVariables.TabStop = True
        '
        '_cmbAnalysisSummaryVariable_3
        '
        Me._cmbAnalysisSummaryVariable_3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAnalysisSummaryVariable_3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAnalysisSummaryVariable_3.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAnalysisSummaryVariable_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAnalysisSummaryVariable_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAnalysisSummaryVariable_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAnalysisSummaryVariable_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisSummaryVariable.SetIndex(Me._cmbAnalysisSummaryVariable_3, CType(3, Short))
        Me._cmbAnalysisSummaryVariable_3.Location = New System.Drawing.Point(65, 93)
        Me._cmbAnalysisSummaryVariable_3.Name = "_cmbAnalysisSummaryVariable_3"
        Me._cmbAnalysisSummaryVariable_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAnalysisSummaryVariable_3.Size = New System.Drawing.Size(172, 22)
        Me._cmbAnalysisSummaryVariable_3.TabIndex = 48
        '
        '_cmbDateSummaryFormat_3
        '
        Me._cmbDateSummaryFormat_3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbDateSummaryFormat_3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbDateSummaryFormat_3.BackColor = System.Drawing.SystemColors.Window
        Me._cmbDateSummaryFormat_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbDateSummaryFormat_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDateSummaryFormat_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbDateSummaryFormat_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateSummaryFormat.SetIndex(Me._cmbDateSummaryFormat_3, CType(3, Short))
        Me._cmbDateSummaryFormat_3.Location = New System.Drawing.Point(240, 93)
        Me._cmbDateSummaryFormat_3.Name = "_cmbDateSummaryFormat_3"
        Me._cmbDateSummaryFormat_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbDateSummaryFormat_3.Size = New System.Drawing.Size(79, 22)
        Me._cmbDateSummaryFormat_3.TabIndex = 49
        '
        '_lblAnalysisSummaryVariable_3
        '
        Me._lblAnalysisSummaryVariable_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblAnalysisSummaryVariable_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAnalysisSummaryVariable_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAnalysisSummaryVariable_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_3, CType(3, Short))
        Me._lblAnalysisSummaryVariable_3.Location = New System.Drawing.Point(47, 94)
        Me._lblAnalysisSummaryVariable_3.Name = "_lblAnalysisSummaryVariable_3"
        Me._lblAnalysisSummaryVariable_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAnalysisSummaryVariable_3.Size = New System.Drawing.Size(13, 17)
        Me._lblAnalysisSummaryVariable_3.TabIndex = 47
        Me._lblAnalysisSummaryVariable_3.Text = "4."
        '
        '_cmbAnalysisSummaryVariable_0
        '
        Me._cmbAnalysisSummaryVariable_0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAnalysisSummaryVariable_0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAnalysisSummaryVariable_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAnalysisSummaryVariable_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAnalysisSummaryVariable_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAnalysisSummaryVariable_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAnalysisSummaryVariable_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisSummaryVariable.SetIndex(Me._cmbAnalysisSummaryVariable_0, CType(0, Short))
        Me._cmbAnalysisSummaryVariable_0.Location = New System.Drawing.Point(65, 23)
        Me._cmbAnalysisSummaryVariable_0.Name = "_cmbAnalysisSummaryVariable_0"
        Me._cmbAnalysisSummaryVariable_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAnalysisSummaryVariable_0.Size = New System.Drawing.Size(172, 22)
        Me._cmbAnalysisSummaryVariable_0.TabIndex = 36
        '
        '_cmbDateSummaryFormat_0
        '
        Me._cmbDateSummaryFormat_0.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbDateSummaryFormat_0.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbDateSummaryFormat_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbDateSummaryFormat_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbDateSummaryFormat_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDateSummaryFormat_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbDateSummaryFormat_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateSummaryFormat.SetIndex(Me._cmbDateSummaryFormat_0, CType(0, Short))
        Me._cmbDateSummaryFormat_0.Location = New System.Drawing.Point(240, 23)
        Me._cmbDateSummaryFormat_0.Name = "_cmbDateSummaryFormat_0"
        Me._cmbDateSummaryFormat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbDateSummaryFormat_0.Size = New System.Drawing.Size(79, 22)
        Me._cmbDateSummaryFormat_0.TabIndex = 37
        '
        '_cmbDateSummaryFormat_4
        '
        Me._cmbDateSummaryFormat_4.BackColor = System.Drawing.SystemColors.Window
        Me._cmbDateSummaryFormat_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbDateSummaryFormat_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDateSummaryFormat_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbDateSummaryFormat_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateSummaryFormat.SetIndex(Me._cmbDateSummaryFormat_4, CType(4, Short))
        Me._cmbDateSummaryFormat_4.Location = New System.Drawing.Point(240, 121)
        Me._cmbDateSummaryFormat_4.Name = "_cmbDateSummaryFormat_4"
        Me._cmbDateSummaryFormat_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbDateSummaryFormat_4.Size = New System.Drawing.Size(79, 22)
        Me._cmbDateSummaryFormat_4.TabIndex = 46
        '
        '_cmbAnalysisSummaryVariable_4
        '
        Me._cmbAnalysisSummaryVariable_4.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAnalysisSummaryVariable_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAnalysisSummaryVariable_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAnalysisSummaryVariable_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAnalysisSummaryVariable_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisSummaryVariable.SetIndex(Me._cmbAnalysisSummaryVariable_4, CType(4, Short))
        Me._cmbAnalysisSummaryVariable_4.Location = New System.Drawing.Point(65, 121)
        Me._cmbAnalysisSummaryVariable_4.Name = "_cmbAnalysisSummaryVariable_4"
        Me._cmbAnalysisSummaryVariable_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAnalysisSummaryVariable_4.Size = New System.Drawing.Size(172, 22)
        Me._cmbAnalysisSummaryVariable_4.TabIndex = 45
        '
        '_cmbDateSummaryFormat_1
        '
        Me._cmbDateSummaryFormat_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbDateSummaryFormat_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbDateSummaryFormat_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbDateSummaryFormat_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbDateSummaryFormat_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDateSummaryFormat_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbDateSummaryFormat_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateSummaryFormat.SetIndex(Me._cmbDateSummaryFormat_1, CType(1, Short))
        Me._cmbDateSummaryFormat_1.Location = New System.Drawing.Point(240, 46)
        Me._cmbDateSummaryFormat_1.Name = "_cmbDateSummaryFormat_1"
        Me._cmbDateSummaryFormat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbDateSummaryFormat_1.Size = New System.Drawing.Size(79, 22)
        Me._cmbDateSummaryFormat_1.TabIndex = 40
        '
        '_cmbAnalysisSummaryVariable_1
        '
        Me._cmbAnalysisSummaryVariable_1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAnalysisSummaryVariable_1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAnalysisSummaryVariable_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAnalysisSummaryVariable_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAnalysisSummaryVariable_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAnalysisSummaryVariable_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAnalysisSummaryVariable_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisSummaryVariable.SetIndex(Me._cmbAnalysisSummaryVariable_1, CType(1, Short))
        Me._cmbAnalysisSummaryVariable_1.Location = New System.Drawing.Point(65, 46)
        Me._cmbAnalysisSummaryVariable_1.Name = "_cmbAnalysisSummaryVariable_1"
        Me._cmbAnalysisSummaryVariable_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAnalysisSummaryVariable_1.Size = New System.Drawing.Size(172, 22)
        Me._cmbAnalysisSummaryVariable_1.TabIndex = 39
        '
        '_cmbAnalysisSummaryVariable_2
        '
        Me._cmbAnalysisSummaryVariable_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbAnalysisSummaryVariable_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbAnalysisSummaryVariable_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbAnalysisSummaryVariable_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbAnalysisSummaryVariable_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbAnalysisSummaryVariable_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbAnalysisSummaryVariable_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAnalysisSummaryVariable.SetIndex(Me._cmbAnalysisSummaryVariable_2, CType(2, Short))
        Me._cmbAnalysisSummaryVariable_2.Location = New System.Drawing.Point(65, 69)
        Me._cmbAnalysisSummaryVariable_2.Name = "_cmbAnalysisSummaryVariable_2"
        Me._cmbAnalysisSummaryVariable_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbAnalysisSummaryVariable_2.Size = New System.Drawing.Size(172, 22)
        Me._cmbAnalysisSummaryVariable_2.TabIndex = 42
        '
        '_cmbDateSummaryFormat_2
        '
        Me._cmbDateSummaryFormat_2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._cmbDateSummaryFormat_2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._cmbDateSummaryFormat_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbDateSummaryFormat_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbDateSummaryFormat_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDateSummaryFormat_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbDateSummaryFormat_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDateSummaryFormat.SetIndex(Me._cmbDateSummaryFormat_2, CType(2, Short))
        Me._cmbDateSummaryFormat_2.Location = New System.Drawing.Point(240, 69)
        Me._cmbDateSummaryFormat_2.Name = "_cmbDateSummaryFormat_2"
        Me._cmbDateSummaryFormat_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbDateSummaryFormat_2.Size = New System.Drawing.Size(79, 22)
        Me._cmbDateSummaryFormat_2.TabIndex = 43
        '
        '_lblAnalysisSummaryVariable_0
        '
        Me._lblAnalysisSummaryVariable_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblAnalysisSummaryVariable_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAnalysisSummaryVariable_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAnalysisSummaryVariable_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_0, CType(0, Short))
        Me._lblAnalysisSummaryVariable_0.Location = New System.Drawing.Point(49, 27)
        Me._lblAnalysisSummaryVariable_0.Name = "_lblAnalysisSummaryVariable_0"
        Me._lblAnalysisSummaryVariable_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAnalysisSummaryVariable_0.Size = New System.Drawing.Size(13, 17)
        Me._lblAnalysisSummaryVariable_0.TabIndex = 35
        Me._lblAnalysisSummaryVariable_0.Text = "1."
        '
        '_lblAnalysisSummaryVariable_4
        '
        Me._lblAnalysisSummaryVariable_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblAnalysisSummaryVariable_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAnalysisSummaryVariable_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAnalysisSummaryVariable_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_4, CType(4, Short))
        Me._lblAnalysisSummaryVariable_4.Location = New System.Drawing.Point(2, 124)
        Me._lblAnalysisSummaryVariable_4.Name = "_lblAnalysisSummaryVariable_4"
        Me._lblAnalysisSummaryVariable_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAnalysisSummaryVariable_4.Size = New System.Drawing.Size(72, 17)
        Me._lblAnalysisSummaryVariable_4.TabIndex = 44
        Me._lblAnalysisSummaryVariable_4.Text = "Columns"
        '
        '_Label5_3
        '
        Me._Label5_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label5_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label5_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label5_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.SetIndex(Me._Label5_3, CType(3, Short))
        Me._Label5_3.Location = New System.Drawing.Point(4, 27)
        Me._Label5_3.Name = "_Label5_3"
        Me._Label5_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label5_3.Size = New System.Drawing.Size(50, 17)
        Me._Label5_3.TabIndex = 34
        Me._Label5_3.Text = "Rows"
        '
        '_Label5_2
        '
        Me._Label5_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label5_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label5_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label5_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.SetIndex(Me._Label5_2, CType(2, Short))
        Me._Label5_2.Location = New System.Drawing.Point(66, 6)
        Me._Label5_2.Name = "_Label5_2"
        Me._Label5_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label5_2.Size = New System.Drawing.Size(224, 19)
        Me._Label5_2.TabIndex = 33
        Me._Label5_2.Text = "S&ummary"
        '
        '_lblAnalysisSummaryVariable_1
        '
        Me._lblAnalysisSummaryVariable_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblAnalysisSummaryVariable_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAnalysisSummaryVariable_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAnalysisSummaryVariable_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_1, CType(1, Short))
        Me._lblAnalysisSummaryVariable_1.Location = New System.Drawing.Point(49, 48)
        Me._lblAnalysisSummaryVariable_1.Name = "_lblAnalysisSummaryVariable_1"
        Me._lblAnalysisSummaryVariable_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAnalysisSummaryVariable_1.Size = New System.Drawing.Size(13, 17)
        Me._lblAnalysisSummaryVariable_1.TabIndex = 38
        Me._lblAnalysisSummaryVariable_1.Text = "2."
        '
        '_lblAnalysisSummaryVariable_2
        '
        Me._lblAnalysisSummaryVariable_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblAnalysisSummaryVariable_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblAnalysisSummaryVariable_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblAnalysisSummaryVariable_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAnalysisSummaryVariable.SetIndex(Me._lblAnalysisSummaryVariable_2, CType(2, Short))
        Me._lblAnalysisSummaryVariable_2.Location = New System.Drawing.Point(49, 70)
        Me._lblAnalysisSummaryVariable_2.Name = "_lblAnalysisSummaryVariable_2"
        Me._lblAnalysisSummaryVariable_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblAnalysisSummaryVariable_2.Size = New System.Drawing.Size(13, 17)
        Me._lblAnalysisSummaryVariable_2.TabIndex = 41
        Me._lblAnalysisSummaryVariable_2.Text = "3."
        '
        '_picAnalysisFormats_0
        '
        Me._picAnalysisFormats_0.BackColor = System.Drawing.SystemColors.Control
        Me._picAnalysisFormats_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAnalysisFormats_0.Controls.Add(Me._optAnalysisFormat_0)
        Me._picAnalysisFormats_0.Controls.Add(Me._optAnalysisFormat_1)
        Me._picAnalysisFormats_0.Controls.Add(Me._optAnalysisFormat_2)
        Me._picAnalysisFormats_0.Controls.Add(Me._optAnalysisFormat_3)
        Me._picAnalysisFormats_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAnalysisFormats_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAnalysisFormats_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAnalysisFormats.SetIndex(Me._picAnalysisFormats_0, CType(0, Short))
        Me._picAnalysisFormats_0.Location = New System.Drawing.Point(6, 16)
        Me._picAnalysisFormats_0.Name = "_picAnalysisFormats_0"
        Me._picAnalysisFormats_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAnalysisFormats_0.Size = New System.Drawing.Size(222, 148)
        Me._picAnalysisFormats_0.TabIndex = 9
        Me._picAnalysisFormats_0.TabStop = True
        '
        '_optAnalysisFormat_0
        '
        Me._optAnalysisFormat_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_0.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_0, CType(0, Short))
        Me._optAnalysisFormat_0.Location = New System.Drawing.Point(2, 5)
        Me._optAnalysisFormat_0.Name = "_optAnalysisFormat_0"
        Me._optAnalysisFormat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_0.Size = New System.Drawing.Size(219, 17)
        Me._optAnalysisFormat_0.TabIndex = 10
        Me._optAnalysisFormat_0.TabStop = True
        Me._optAnalysisFormat_0.Text = "Format 1"
        Me._optAnalysisFormat_0.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_1
        '
        Me._optAnalysisFormat_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_1.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_1, CType(1, Short))
        Me._optAnalysisFormat_1.Location = New System.Drawing.Point(1, 21)
        Me._optAnalysisFormat_1.Name = "_optAnalysisFormat_1"
        Me._optAnalysisFormat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_1.Size = New System.Drawing.Size(219, 17)
        Me._optAnalysisFormat_1.TabIndex = 11
        Me._optAnalysisFormat_1.TabStop = True
        Me._optAnalysisFormat_1.Text = "Format 2"
        Me._optAnalysisFormat_1.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_2
        '
        Me._optAnalysisFormat_2.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_2.ForeColor = System.Drawing.Color.Black
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_2, CType(2, Short))
        Me._optAnalysisFormat_2.Location = New System.Drawing.Point(1, 37)
        Me._optAnalysisFormat_2.Name = "_optAnalysisFormat_2"
        Me._optAnalysisFormat_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_2.Size = New System.Drawing.Size(219, 17)
        Me._optAnalysisFormat_2.TabIndex = 12
        Me._optAnalysisFormat_2.TabStop = True
        Me._optAnalysisFormat_2.Text = "Format 3"
        Me._optAnalysisFormat_2.UseVisualStyleBackColor = False
        '
        '_optAnalysisFormat_3
        '
        Me._optAnalysisFormat_3.BackColor = System.Drawing.SystemColors.Control
        Me._optAnalysisFormat_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAnalysisFormat_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAnalysisFormat_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnalysisFormat.SetIndex(Me._optAnalysisFormat_3, CType(3, Short))
        Me._optAnalysisFormat_3.Location = New System.Drawing.Point(1, 53)
        Me._optAnalysisFormat_3.Name = "_optAnalysisFormat_3"
        Me._optAnalysisFormat_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAnalysisFormat_3.Size = New System.Drawing.Size(219, 17)
        Me._optAnalysisFormat_3.TabIndex = 13
        Me._optAnalysisFormat_3.TabStop = True
        Me._optAnalysisFormat_3.Text = "Format 4"
        Me._optAnalysisFormat_3.UseVisualStyleBackColor = False
        '
        'fraAntibioticParameters
        '
        Me.fraAntibioticParameters.BackColor = System.Drawing.SystemColors.Control
        Me.fraAntibioticParameters.Controls.Add(Me._picAntibioticParameters_1)
        Me.fraAntibioticParameters.Controls.Add(Me._picAntibioticParameters_0)
        Me.fraAntibioticParameters.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAntibioticParameters.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAntibioticParameters.Location = New System.Drawing.Point(7, 276)
        Me.fraAntibioticParameters.Name = "fraAntibioticParameters"
        Me.fraAntibioticParameters.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAntibioticParameters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAntibioticParameters.Size = New System.Drawing.Size(565, 115)
        Me.fraAntibioticParameters.TabIndex = 47
        Me.fraAntibioticParameters.TabStop = False
        Me.fraAntibioticParameters.Text = "Antibiotics"
        '
        '_picAntibioticParameters_1
        '
        Me._picAntibioticParameters_1.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticParameters_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticParameters_1.Controls.Add(Me.cmbXAxisAntibiotic)
        Me._picAntibioticParameters_1.Controls.Add(Me.cmbYAxisAntibiotic)
        Me._picAntibioticParameters_1.Controls.Add(Me.lblXAxis)
        Me._picAntibioticParameters_1.Controls.Add(Me._Label2_0)
        Me._picAntibioticParameters_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticParameters_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticParameters_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticParameters.SetIndex(Me._picAntibioticParameters_1, CType(1, Short))
        Me._picAntibioticParameters_1.Location = New System.Drawing.Point(201, 24)
        Me._picAntibioticParameters_1.Name = "_picAntibioticParameters_1"
        Me._picAntibioticParameters_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticParameters_1.Size = New System.Drawing.Size(440, 65)
        Me._picAntibioticParameters_1.TabIndex = 52
        Me._picAntibioticParameters_1.TabStop = True
        '
        'cmbXAxisAntibiotic
        '
        Me.cmbXAxisAntibiotic.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbXAxisAntibiotic.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbXAxisAntibiotic.BackColor = System.Drawing.SystemColors.Window
        Me.cmbXAxisAntibiotic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbXAxisAntibiotic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbXAxisAntibiotic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbXAxisAntibiotic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbXAxisAntibiotic.Location = New System.Drawing.Point(96, 5)
        Me.cmbXAxisAntibiotic.Name = "cmbXAxisAntibiotic"
        Me.cmbXAxisAntibiotic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbXAxisAntibiotic.Size = New System.Drawing.Size(283, 22)
        Me.cmbXAxisAntibiotic.TabIndex = 54
        '
        'cmbYAxisAntibiotic
        '
        Me.cmbYAxisAntibiotic.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbYAxisAntibiotic.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbYAxisAntibiotic.BackColor = System.Drawing.SystemColors.Window
        Me.cmbYAxisAntibiotic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbYAxisAntibiotic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYAxisAntibiotic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbYAxisAntibiotic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbYAxisAntibiotic.Location = New System.Drawing.Point(96, 32)
        Me.cmbYAxisAntibiotic.Name = "cmbYAxisAntibiotic"
        Me.cmbYAxisAntibiotic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbYAxisAntibiotic.Size = New System.Drawing.Size(283, 22)
        Me.cmbYAxisAntibiotic.TabIndex = 56
        '
        'lblXAxis
        '
        Me.lblXAxis.BackColor = System.Drawing.SystemColors.Control
        Me.lblXAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXAxis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXAxis.Location = New System.Drawing.Point(8, 8)
        Me.lblXAxis.Name = "lblXAxis"
        Me.lblXAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXAxis.Size = New System.Drawing.Size(81, 17)
        Me.lblXAxis.TabIndex = 53
        Me.lblXAxis.Text = "&X-Axis"
        '
        '_Label2_0
        '
        Me._Label2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.SetIndex(Me._Label2_0, CType(0, Short))
        Me._Label2_0.Location = New System.Drawing.Point(8, 32)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(81, 17)
        Me._Label2_0.TabIndex = 55
        Me._Label2_0.Text = "&Y-Axis"
        '
        '_picAntibioticParameters_0
        '
        Me._picAntibioticParameters_0.BackColor = System.Drawing.SystemColors.Control
        Me._picAntibioticParameters_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._picAntibioticParameters_0.Controls.Add(Me.cmdBrowseHistogramAntibiotics)
        Me._picAntibioticParameters_0.Controls.Add(Me._optHistogramAntibiotics_1)
        Me._picAntibioticParameters_0.Controls.Add(Me._optHistogramAntibiotics_0)
        Me._picAntibioticParameters_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picAntibioticParameters_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picAntibioticParameters_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAntibioticParameters.SetIndex(Me._picAntibioticParameters_0, CType(0, Short))
        Me._picAntibioticParameters_0.Location = New System.Drawing.Point(7, 15)
        Me._picAntibioticParameters_0.Name = "_picAntibioticParameters_0"
        Me._picAntibioticParameters_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picAntibioticParameters_0.Size = New System.Drawing.Size(377, 87)
        Me._picAntibioticParameters_0.TabIndex = 48
        Me._picAntibioticParameters_0.TabStop = True
        '
        'cmdBrowseHistogramAntibiotics
        '
        Me.cmdBrowseHistogramAntibiotics.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseHistogramAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowseHistogramAntibiotics.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseHistogramAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseHistogramAntibiotics.Location = New System.Drawing.Point(24, 40)
        Me.cmdBrowseHistogramAntibiotics.Name = "cmdBrowseHistogramAntibiotics"
        Me.cmdBrowseHistogramAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowseHistogramAntibiotics.Size = New System.Drawing.Size(89, 25)
        Me.cmdBrowseHistogramAntibiotics.TabIndex = 51
        Me.cmdBrowseHistogramAntibiotics.Text = "Browse"
        Me.cmdBrowseHistogramAntibiotics.UseVisualStyleBackColor = False
        '
        '_optHistogramAntibiotics_1
        '
        Me._optHistogramAntibiotics_1.BackColor = System.Drawing.SystemColors.Control
        Me._optHistogramAntibiotics_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHistogramAntibiotics_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHistogramAntibiotics_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHistogramAntibiotics.SetIndex(Me._optHistogramAntibiotics_1, CType(1, Short))
        Me._optHistogramAntibiotics_1.Location = New System.Drawing.Point(8, 24)
        Me._optHistogramAntibiotics_1.Name = "_optHistogramAntibiotics_1"
        Me._optHistogramAntibiotics_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHistogramAntibiotics_1.Size = New System.Drawing.Size(337, 17)
        Me._optHistogramAntibiotics_1.TabIndex = 50
        Me._optHistogramAntibiotics_1.TabStop = True
        Me._optHistogramAntibiotics_1.Text = "Select antibiotics"
        Me._optHistogramAntibiotics_1.UseVisualStyleBackColor = False
        '
        '_optHistogramAntibiotics_0
        '
        Me._optHistogramAntibiotics_0.BackColor = System.Drawing.SystemColors.Control
        Me._optHistogramAntibiotics_0.Checked = True
        Me._optHistogramAntibiotics_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optHistogramAntibiotics_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optHistogramAntibiotics_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optHistogramAntibiotics.SetIndex(Me._optHistogramAntibiotics_0, CType(0, Short))
        Me._optHistogramAntibiotics_0.Location = New System.Drawing.Point(8, 8)
        Me._optHistogramAntibiotics_0.Name = "_optHistogramAntibiotics_0"
        Me._optHistogramAntibiotics_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optHistogramAntibiotics_0.Size = New System.Drawing.Size(193, 17)
        Me._optHistogramAntibiotics_0.TabIndex = 49
        Me._optHistogramAntibiotics_0.TabStop = True
        Me._optHistogramAntibiotics_0.Text = "All antibiotics"
        Me._optHistogramAntibiotics_0.UseVisualStyleBackColor = False
        '
        'frmAnalysisSelect
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(580, 430)
        Me.Controls.Add(Me._picAnalysisFormats_3)
        Me.Controls.Add(Me._picAnalysisFormats_1)
        Me.Controls.Add(Me._picAnalysisFormats_2)
        Me.Controls.Add(Me.fraClusterAlertOptions)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me._picAntibioticParameters_2)
        Me.Controls.Add(Me.fraListingSummaryOptions)
        Me.Controls.Add(Me.fraAnalysisTypes)
        Me.Controls.Add(Me.fraAnalysisFormats)
        Me.Controls.Add(Me.fraAntibioticParameters)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(10, 63)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnalysisSelect"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Analysis Selection"
        Me._picAnalysisFormats_3.ResumeLayout(False)
        Me._picAnalysisFormats_1.ResumeLayout(False)
        Me._picAnalysisFormats_2.ResumeLayout(False)
        Me.fraClusterAlertOptions.ResumeLayout(False)
        Me._picAntibioticParameters_2.ResumeLayout(False)
        Me.fraListingSummaryOptions.ResumeLayout(False)
        Me.fraAnalysisTypes.ResumeLayout(False)
        Me.fraAnalysisFormats.ResumeLayout(False)
        Me.picSummaryVariables.ResumeLayout(False)
        Me._picAnalysisFormats_0.ResumeLayout(False)
        Me.fraAntibioticParameters.ResumeLayout(False)
        Me._picAntibioticParameters_1.ResumeLayout(False)
        Me._picAntibioticParameters_0.ResumeLayout(False)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkClusterAlertOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTablesGraphs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDateSummaryFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdClusterAlertType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblAnalysisSummaryVariable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblClusterAlertMethod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optAnalysisFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optAnalysisOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.optHistogramAntibiotics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAnalysisFormats, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAntibioticParameters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
