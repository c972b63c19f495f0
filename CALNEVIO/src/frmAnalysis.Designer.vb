Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnalysis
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
	Public WithEvents cmdMacros As System.Windows.Forms.Button
	Public WithEvents cmdStopAnalysis As System.Windows.Forms.Button
	Public WithEvents cmdStartAnalysis As System.Windows.Forms.Button
	Public WithEvents txtSecondExportFile As System.Windows.Forms.TextBox
	Public WithEvents txtFirstExportFile As System.Windows.Forms.TextBox
	Public WithEvents lblSecondExportFile As System.Windows.Forms.Label
	Public WithEvents lblFirstExportFile As System.Windows.Forms.Label
	Public WithEvents picExportFilenames As System.Windows.Forms.Panel
	Public WithEvents cmbOutputDestinations As System.Windows.Forms.ComboBox
	Public WithEvents lblOutputDestinations As System.Windows.Forms.Label
	Public WithEvents _fraItem_4 As System.Windows.Forms.GroupBox
	Public WithEvents lstAnalysisFiles As System.Windows.Forms.ListBox
	Public WithEvents cmdAnalysisFiles As System.Windows.Forms.Button
	Public WithEvents lblSeparateAnalyses As System.Windows.Forms.Label
	Public WithEvents _fraItem_3 As System.Windows.Forms.GroupBox
	Public WithEvents lstIsolatesCriteria As System.Windows.Forms.ListBox
	Public WithEvents cmdIsolatesSelective As System.Windows.Forms.Button
	Public WithEvents _fraItem_2 As System.Windows.Forms.GroupBox
	Public WithEvents lstAnalysisOrganisms As System.Windows.Forms.ListBox
	Public WithEvents cmdAnalysisOrganisms As System.Windows.Forms.Button
	Public WithEvents lblGroupOrganismsUser As System.Windows.Forms.Label
	Public WithEvents _fraItem_1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOnePerPatient As System.Windows.Forms.Button
	Public WithEvents cmdAnalysisOptions As System.Windows.Forms.Button
	Public WithEvents cmdAnalysisType As System.Windows.Forms.Button
	Public WithEvents lstAnalysisType As System.Windows.Forms.ListBox
	Public WithEvents _fraItem_0 As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents fraItem As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnalysis))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdMacros = New System.Windows.Forms.Button()
		Me.cmdStopAnalysis = New System.Windows.Forms.Button()
		Me.cmdStartAnalysis = New System.Windows.Forms.Button()
		Me._fraItem_4 = New System.Windows.Forms.GroupBox()
		Me.picExportFilenames = New System.Windows.Forms.Panel()
		Me.txtSecondExportFile = New System.Windows.Forms.TextBox()
		Me.txtFirstExportFile = New System.Windows.Forms.TextBox()
		Me.lblSecondExportFile = New System.Windows.Forms.Label()
		Me.lblFirstExportFile = New System.Windows.Forms.Label()
		Me.cmbOutputDestinations = New System.Windows.Forms.ComboBox()
		Me.lblOutputDestinations = New System.Windows.Forms.Label()
		Me._fraItem_3 = New System.Windows.Forms.GroupBox()
		Me.lstAnalysisFiles = New System.Windows.Forms.ListBox()
		Me.cmdAnalysisFiles = New System.Windows.Forms.Button()
		Me.lblSeparateAnalyses = New System.Windows.Forms.Label()
		Me._fraItem_2 = New System.Windows.Forms.GroupBox()
		Me.lstIsolatesCriteria = New System.Windows.Forms.ListBox()
		Me.cmdIsolatesSelective = New System.Windows.Forms.Button()
		Me._fraItem_1 = New System.Windows.Forms.GroupBox()
		Me.lstAnalysisOrganisms = New System.Windows.Forms.ListBox()
		Me.cmdAnalysisOrganisms = New System.Windows.Forms.Button()
		Me.lblGroupOrganismsUser = New System.Windows.Forms.Label()
		Me._fraItem_0 = New System.Windows.Forms.GroupBox()
		Me.cmdOnePerPatient = New System.Windows.Forms.Button()
		Me.cmdAnalysisOptions = New System.Windows.Forms.Button()
		Me.cmdAnalysisType = New System.Windows.Forms.Button()
		Me.lstAnalysisType = New System.Windows.Forms.ListBox()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.fraItem = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me.picMessageBox = New System.Windows.Forms.TextBox() With {.TabStop = False}
		Me._fraItem_4.SuspendLayout()
		Me.picExportFilenames.SuspendLayout()
		Me._fraItem_3.SuspendLayout()
		Me._fraItem_2.SuspendLayout()
		Me._fraItem_1.SuspendLayout()
		Me._fraItem_0.SuspendLayout()
		CType(Me.fraItem, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdMacros
		'
		Me.cmdMacros.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMacros.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdMacros, "cmdMacros")
		Me.cmdMacros.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMacros.Name = "cmdMacros"
		Me.cmdMacros.UseVisualStyleBackColor = False
		'
		'cmdStopAnalysis
		'
		Me.cmdStopAnalysis.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStopAnalysis.Cursor = System.Windows.Forms.Cursors.Arrow
		resources.ApplyResources(Me.cmdStopAnalysis, "cmdStopAnalysis")
		Me.cmdStopAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStopAnalysis.Name = "cmdStopAnalysis"
		Me.cmdStopAnalysis.UseVisualStyleBackColor = False
		'
		'cmdStartAnalysis
		'
		Me.cmdStartAnalysis.BackColor = System.Drawing.SystemColors.Control
		Me.cmdStartAnalysis.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdStartAnalysis, "cmdStartAnalysis")
		Me.cmdStartAnalysis.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdStartAnalysis.Name = "cmdStartAnalysis"
		Me.cmdStartAnalysis.UseVisualStyleBackColor = False
		'
		'_fraItem_4
		'
		Me._fraItem_4.BackColor = System.Drawing.SystemColors.Control
		Me._fraItem_4.Controls.Add(Me.picExportFilenames)
		Me._fraItem_4.Controls.Add(Me.cmbOutputDestinations)
		Me._fraItem_4.Controls.Add(Me.lblOutputDestinations)
		resources.ApplyResources(Me._fraItem_4, "_fraItem_4")
		Me._fraItem_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraItem.SetIndex(Me._fraItem_4, CType(4, Short))
		Me._fraItem_4.Name = "_fraItem_4"
		Me._fraItem_4.TabStop = False
		'
		'picExportFilenames
		'
		Me.picExportFilenames.BackColor = System.Drawing.SystemColors.Control
		Me.picExportFilenames.Controls.Add(Me.txtSecondExportFile)
		Me.picExportFilenames.Controls.Add(Me.txtFirstExportFile)
		Me.picExportFilenames.Controls.Add(Me.lblSecondExportFile)
		Me.picExportFilenames.Controls.Add(Me.lblFirstExportFile)
		Me.picExportFilenames.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.picExportFilenames, "picExportFilenames")
		Me.picExportFilenames.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picExportFilenames.Name = "picExportFilenames"
		Me.picExportFilenames.TabStop = True
		'
		'txtSecondExportFile
		'
		Me.txtSecondExportFile.AcceptsReturn = True
		Me.txtSecondExportFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtSecondExportFile.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.txtSecondExportFile, "txtSecondExportFile")
		Me.txtSecondExportFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSecondExportFile.Name = "txtSecondExportFile"
		'
		'txtFirstExportFile
		'
		Me.txtFirstExportFile.AcceptsReturn = True
		Me.txtFirstExportFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtFirstExportFile.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.txtFirstExportFile, "txtFirstExportFile")
		Me.txtFirstExportFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFirstExportFile.Name = "txtFirstExportFile"
		'
		'lblSecondExportFile
		'
		Me.lblSecondExportFile.BackColor = System.Drawing.SystemColors.Control
		Me.lblSecondExportFile.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lblSecondExportFile, "lblSecondExportFile")
		Me.lblSecondExportFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSecondExportFile.Name = "lblSecondExportFile"
		'
		'lblFirstExportFile
		'
		Me.lblFirstExportFile.BackColor = System.Drawing.SystemColors.Control
		Me.lblFirstExportFile.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lblFirstExportFile, "lblFirstExportFile")
		Me.lblFirstExportFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFirstExportFile.Name = "lblFirstExportFile"
		'
		'cmbOutputDestinations
		'
		Me.cmbOutputDestinations.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
		Me.cmbOutputDestinations.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cmbOutputDestinations.BackColor = System.Drawing.SystemColors.Window
		Me.cmbOutputDestinations.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbOutputDestinations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		resources.ApplyResources(Me.cmbOutputDestinations, "cmbOutputDestinations")
		Me.cmbOutputDestinations.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbOutputDestinations.Name = "cmbOutputDestinations"
		'
		'lblOutputDestinations
		'
		Me.lblOutputDestinations.BackColor = System.Drawing.SystemColors.Control
		Me.lblOutputDestinations.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lblOutputDestinations, "lblOutputDestinations")
		Me.lblOutputDestinations.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOutputDestinations.Name = "lblOutputDestinations"
		'
		'_fraItem_3
		'
		Me._fraItem_3.BackColor = System.Drawing.SystemColors.Control
		Me._fraItem_3.Controls.Add(Me.lstAnalysisFiles)
		Me._fraItem_3.Controls.Add(Me.cmdAnalysisFiles)
		Me._fraItem_3.Controls.Add(Me.lblSeparateAnalyses)
		resources.ApplyResources(Me._fraItem_3, "_fraItem_3")
		Me._fraItem_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraItem.SetIndex(Me._fraItem_3, CType(3, Short))
		Me._fraItem_3.Name = "_fraItem_3"
		Me._fraItem_3.TabStop = False
		'
		'lstAnalysisFiles
		'
		Me.lstAnalysisFiles.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisFiles.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lstAnalysisFiles, "lstAnalysisFiles")
		Me.lstAnalysisFiles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisFiles.Name = "lstAnalysisFiles"
		'
		'cmdAnalysisFiles
		'
		Me.cmdAnalysisFiles.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAnalysisFiles.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdAnalysisFiles, "cmdAnalysisFiles")
		Me.cmdAnalysisFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAnalysisFiles.Name = "cmdAnalysisFiles"
		Me.cmdAnalysisFiles.UseVisualStyleBackColor = False
		'
		'lblSeparateAnalyses
		'
		Me.lblSeparateAnalyses.BackColor = System.Drawing.SystemColors.Control
		Me.lblSeparateAnalyses.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lblSeparateAnalyses, "lblSeparateAnalyses")
		Me.lblSeparateAnalyses.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSeparateAnalyses.Name = "lblSeparateAnalyses"
		'
		'_fraItem_2
		'
		Me._fraItem_2.BackColor = System.Drawing.SystemColors.Control
		Me._fraItem_2.Controls.Add(Me.lstIsolatesCriteria)
		Me._fraItem_2.Controls.Add(Me.cmdIsolatesSelective)
		resources.ApplyResources(Me._fraItem_2, "_fraItem_2")
		Me._fraItem_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraItem.SetIndex(Me._fraItem_2, CType(2, Short))
		Me._fraItem_2.Name = "_fraItem_2"
		Me._fraItem_2.TabStop = False
		'
		'lstIsolatesCriteria
		'
		Me.lstIsolatesCriteria.BackColor = System.Drawing.SystemColors.Window
		Me.lstIsolatesCriteria.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lstIsolatesCriteria, "lstIsolatesCriteria")
		Me.lstIsolatesCriteria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIsolatesCriteria.Name = "lstIsolatesCriteria"
		'
		'cmdIsolatesSelective
		'
		Me.cmdIsolatesSelective.BackColor = System.Drawing.SystemColors.Control
		Me.cmdIsolatesSelective.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdIsolatesSelective, "cmdIsolatesSelective")
		Me.cmdIsolatesSelective.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdIsolatesSelective.Name = "cmdIsolatesSelective"
		Me.cmdIsolatesSelective.UseVisualStyleBackColor = False
		'
		'_fraItem_1
		'
		Me._fraItem_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraItem_1.Controls.Add(Me.lstAnalysisOrganisms)
		Me._fraItem_1.Controls.Add(Me.cmdAnalysisOrganisms)
		Me._fraItem_1.Controls.Add(Me.lblGroupOrganismsUser)
		resources.ApplyResources(Me._fraItem_1, "_fraItem_1")
		Me._fraItem_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraItem.SetIndex(Me._fraItem_1, CType(1, Short))
		Me._fraItem_1.Name = "_fraItem_1"
		Me._fraItem_1.TabStop = False
		'
		'lstAnalysisOrganisms
		'
		Me.lstAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lstAnalysisOrganisms, "lstAnalysisOrganisms")
		Me.lstAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisOrganisms.Name = "lstAnalysisOrganisms"
		'
		'cmdAnalysisOrganisms
		'
		Me.cmdAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdAnalysisOrganisms, "cmdAnalysisOrganisms")
		Me.cmdAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAnalysisOrganisms.Name = "cmdAnalysisOrganisms"
		Me.cmdAnalysisOrganisms.UseVisualStyleBackColor = False
		'
		'lblGroupOrganismsUser
		'
		Me.lblGroupOrganismsUser.BackColor = System.Drawing.SystemColors.Control
		Me.lblGroupOrganismsUser.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lblGroupOrganismsUser, "lblGroupOrganismsUser")
		Me.lblGroupOrganismsUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblGroupOrganismsUser.Name = "lblGroupOrganismsUser"
		'
		'_fraItem_0
		'
		Me._fraItem_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraItem_0.Controls.Add(Me.cmdOnePerPatient)
		Me._fraItem_0.Controls.Add(Me.cmdAnalysisOptions)
		Me._fraItem_0.Controls.Add(Me.cmdAnalysisType)
		Me._fraItem_0.Controls.Add(Me.lstAnalysisType)
		resources.ApplyResources(Me._fraItem_0, "_fraItem_0")
		Me._fraItem_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraItem.SetIndex(Me._fraItem_0, CType(0, Short))
		Me._fraItem_0.Name = "_fraItem_0"
		Me._fraItem_0.TabStop = False
		'
		'cmdOnePerPatient
		'
		Me.cmdOnePerPatient.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOnePerPatient.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdOnePerPatient, "cmdOnePerPatient")
		Me.cmdOnePerPatient.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOnePerPatient.Name = "cmdOnePerPatient"
		Me.cmdOnePerPatient.UseVisualStyleBackColor = False
		'
		'cmdAnalysisOptions
		'
		Me.cmdAnalysisOptions.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAnalysisOptions.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdAnalysisOptions, "cmdAnalysisOptions")
		Me.cmdAnalysisOptions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAnalysisOptions.Name = "cmdAnalysisOptions"
		Me.cmdAnalysisOptions.UseVisualStyleBackColor = False
		'
		'cmdAnalysisType
		'
		Me.cmdAnalysisType.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAnalysisType.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdAnalysisType, "cmdAnalysisType")
		Me.cmdAnalysisType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAnalysisType.Name = "cmdAnalysisType"
		Me.cmdAnalysisType.UseVisualStyleBackColor = False
		'
		'lstAnalysisType
		'
		Me.lstAnalysisType.BackColor = System.Drawing.SystemColors.Window
		Me.lstAnalysisType.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.lstAnalysisType, "lstAnalysisType")
		Me.lstAnalysisType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstAnalysisType.Name = "lstAnalysisType"
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.cmdClose, "cmdClose")
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'picMessageBox
		'
		resources.ApplyResources(Me.picMessageBox, "picMessageBox")
		Me.picMessageBox.Name = "picMessageBox"
		Me.picMessageBox.ReadOnly = True
		'
		'frmAnalysis
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Controls.Add(Me.picMessageBox)
		Me.Controls.Add(Me.cmdMacros)
		Me.Controls.Add(Me.cmdStopAnalysis)
		Me.Controls.Add(Me.cmdStartAnalysis)
		Me.Controls.Add(Me._fraItem_4)
		Me.Controls.Add(Me._fraItem_3)
		Me.Controls.Add(Me._fraItem_2)
		Me.Controls.Add(Me._fraItem_1)
		Me.Controls.Add(Me._fraItem_0)
		Me.Controls.Add(Me.cmdClose)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAnalysis"
		Me.ShowInTaskbar = False
		Me._fraItem_4.ResumeLayout(False)
		Me.picExportFilenames.ResumeLayout(False)
		Me.picExportFilenames.PerformLayout()
		Me._fraItem_3.ResumeLayout(False)
		Me._fraItem_2.ResumeLayout(False)
		Me._fraItem_1.ResumeLayout(False)
		Me._fraItem_0.ResumeLayout(False)
		CType(Me.fraItem, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
	Friend WithEvents picMessageBox As System.Windows.Forms.TextBox
End Class
End Namespace
