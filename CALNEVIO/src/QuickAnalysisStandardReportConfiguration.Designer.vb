Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickAnalysisStandardReportConfiguration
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
    Public WithEvents DataAlertsExpectedSpecimenStartDateTextbox As System.Windows.Forms.TextBox
    Public WithEvents DataAlertsExpectedSpecimenEndDateTextbox As System.Windows.Forms.TextBox
    Public WithEvents DataAlertsDataFileConfigCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents DataAlertsLabConfigCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents ExpectedSpecimenDatesLabel As System.Windows.Forms.Label
    Public WithEvents StartDateLabel As System.Windows.Forms.Label
    Public WithEvents EndDateLabel As System.Windows.Forms.Label
    Public WithEvents DataAlertsFrame As System.Windows.Forms.GroupBox
    Public WithEvents StatisticsAntibioticResultsCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents StatisticsOrganismsCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents StatisticsDataFieldsCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents StatisticsLabel As System.Windows.Forms.GroupBox
    Public WithEvents AnalysisSummaryCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents AnalysisSummaryFrame As System.Windows.Forms.GroupBox
    Public WithEvents OkButton As System.Windows.Forms.Button
    ' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.
	' Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.DataAlertsFrame = New System.Windows.Forms.GroupBox
		Me.ExpectedSpecimenDatesPanel = New System.Windows.Forms.Panel
		Me.ExpectedSpecimenDatesLabel = New System.Windows.Forms.Label
		Me.DataAlertsExpectedSpecimenStartDateTextbox = New System.Windows.Forms.TextBox
		Me.EndDateLabel = New System.Windows.Forms.Label
		Me.DataAlertsExpectedSpecimenEndDateTextbox = New System.Windows.Forms.TextBox
		Me.StartDateLabel = New System.Windows.Forms.Label
		Me.DataAlertsDataFileConfigCheckbox = New System.Windows.Forms.CheckBox
		Me.DataAlertsLabConfigCheckbox = New System.Windows.Forms.CheckBox
		Me.StatisticsLabel = New System.Windows.Forms.GroupBox
		Me.StatisticsAntibioticResultsCheckbox = New System.Windows.Forms.CheckBox
		Me.StatisticsOrganismsCheckbox = New System.Windows.Forms.CheckBox
		Me.StatisticsDataFieldsCheckbox = New System.Windows.Forms.CheckBox
		Me.AnalysisSummaryFrame = New System.Windows.Forms.GroupBox
		Me.AnalysisSummaryCheckbox = New System.Windows.Forms.CheckBox
		Me.OkButton = New System.Windows.Forms.Button
		Me.DataAlertsFrame.SuspendLayout()
		Me.ExpectedSpecimenDatesPanel.SuspendLayout()
		Me.StatisticsLabel.SuspendLayout()
		Me.AnalysisSummaryFrame.SuspendLayout()
		Me.SuspendLayout()
		'
		'DataAlertsFrame
		'
		Me.DataAlertsFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.DataAlertsFrame.BackColor = System.Drawing.SystemColors.Control
		Me.DataAlertsFrame.Controls.Add(Me.ExpectedSpecimenDatesPanel)
		Me.DataAlertsFrame.Controls.Add(Me.DataAlertsDataFileConfigCheckbox)
		Me.DataAlertsFrame.Controls.Add(Me.DataAlertsLabConfigCheckbox)
		Me.DataAlertsFrame.Font = Me.Font
		Me.DataAlertsFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataAlertsFrame.Location = New System.Drawing.Point(12, 147)
		Me.DataAlertsFrame.Name = "DataAlertsFrame"
		Me.DataAlertsFrame.Padding = New System.Windows.Forms.Padding(0)
		Me.DataAlertsFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAlertsFrame.Size = New System.Drawing.Size(271, 135)
		Me.DataAlertsFrame.TabIndex = 3
		Me.DataAlertsFrame.TabStop = False
		Me.DataAlertsFrame.Text = "Data alerts"
		'
		'ExpectedSpecimenDatesPanel
		'
		Me.ExpectedSpecimenDatesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ExpectedSpecimenDatesPanel.Controls.Add(Me.ExpectedSpecimenDatesLabel)
		Me.ExpectedSpecimenDatesPanel.Controls.Add(Me.DataAlertsExpectedSpecimenStartDateTextbox)
		Me.ExpectedSpecimenDatesPanel.Controls.Add(Me.EndDateLabel)
		Me.ExpectedSpecimenDatesPanel.Controls.Add(Me.DataAlertsExpectedSpecimenEndDateTextbox)
		Me.ExpectedSpecimenDatesPanel.Controls.Add(Me.StartDateLabel)
		Me.ExpectedSpecimenDatesPanel.Location = New System.Drawing.Point(3, 58)
		Me.ExpectedSpecimenDatesPanel.Name = "ExpectedSpecimenDatesPanel"
		Me.ExpectedSpecimenDatesPanel.Size = New System.Drawing.Size(265, 74)
		Me.ExpectedSpecimenDatesPanel.TabIndex = 2
		'
		'ExpectedSpecimenDatesLabel
		'
		Me.ExpectedSpecimenDatesLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ExpectedSpecimenDatesLabel.BackColor = System.Drawing.SystemColors.Control
		Me.ExpectedSpecimenDatesLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.ExpectedSpecimenDatesLabel.Font = Me.Font
		Me.ExpectedSpecimenDatesLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ExpectedSpecimenDatesLabel.Location = New System.Drawing.Point(3, 5)
		Me.ExpectedSpecimenDatesLabel.Name = "ExpectedSpecimenDatesLabel"
		Me.ExpectedSpecimenDatesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExpectedSpecimenDatesLabel.Size = New System.Drawing.Size(259, 13)
		Me.ExpectedSpecimenDatesLabel.TabIndex = 13
		Me.ExpectedSpecimenDatesLabel.Text = "Expected specimen dates"
		'
		'DataAlertsExpectedSpecimenStartDateTextbox
		'
		Me.DataAlertsExpectedSpecimenStartDateTextbox.AcceptsReturn = True
		Me.DataAlertsExpectedSpecimenStartDateTextbox.BackColor = System.Drawing.SystemColors.Window
		Me.DataAlertsExpectedSpecimenStartDateTextbox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataAlertsExpectedSpecimenStartDateTextbox.Font = Me.Font
		Me.DataAlertsExpectedSpecimenStartDateTextbox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataAlertsExpectedSpecimenStartDateTextbox.Location = New System.Drawing.Point(140, 21)
		Me.DataAlertsExpectedSpecimenStartDateTextbox.MaxLength = 0
		Me.DataAlertsExpectedSpecimenStartDateTextbox.Name = "DataAlertsExpectedSpecimenStartDateTextbox"
		Me.DataAlertsExpectedSpecimenStartDateTextbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAlertsExpectedSpecimenStartDateTextbox.Size = New System.Drawing.Size(116, 20)
		Me.DataAlertsExpectedSpecimenStartDateTextbox.TabIndex = 0
		'
		'EndDateLabel
		'
		Me.EndDateLabel.BackColor = System.Drawing.SystemColors.Control
		Me.EndDateLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.EndDateLabel.Font = Me.Font
		Me.EndDateLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.EndDateLabel.Location = New System.Drawing.Point(11, 50)
		Me.EndDateLabel.Name = "EndDateLabel"
		Me.EndDateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EndDateLabel.Size = New System.Drawing.Size(124, 17)
		Me.EndDateLabel.TabIndex = 16
		Me.EndDateLabel.Text = "End date"
		'
		'DataAlertsExpectedSpecimenEndDateTextbox
		'
		Me.DataAlertsExpectedSpecimenEndDateTextbox.AcceptsReturn = True
		Me.DataAlertsExpectedSpecimenEndDateTextbox.BackColor = System.Drawing.SystemColors.Window
		Me.DataAlertsExpectedSpecimenEndDateTextbox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataAlertsExpectedSpecimenEndDateTextbox.Font = Me.Font
		Me.DataAlertsExpectedSpecimenEndDateTextbox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataAlertsExpectedSpecimenEndDateTextbox.Location = New System.Drawing.Point(140, 47)
		Me.DataAlertsExpectedSpecimenEndDateTextbox.MaxLength = 0
		Me.DataAlertsExpectedSpecimenEndDateTextbox.Name = "DataAlertsExpectedSpecimenEndDateTextbox"
		Me.DataAlertsExpectedSpecimenEndDateTextbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAlertsExpectedSpecimenEndDateTextbox.Size = New System.Drawing.Size(116, 20)
		Me.DataAlertsExpectedSpecimenEndDateTextbox.TabIndex = 1
		'
		'StartDateLabel
		'
		Me.StartDateLabel.BackColor = System.Drawing.SystemColors.Control
		Me.StartDateLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.StartDateLabel.Font = Me.Font
		Me.StartDateLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StartDateLabel.Location = New System.Drawing.Point(11, 24)
		Me.StartDateLabel.Name = "StartDateLabel"
		Me.StartDateLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartDateLabel.Size = New System.Drawing.Size(124, 19)
		Me.StartDateLabel.TabIndex = 14
		Me.StartDateLabel.Text = "Start date"
		'
		'DataAlertsDataFileConfigCheckbox
		'
		Me.DataAlertsDataFileConfigCheckbox.AutoSize = True
		Me.DataAlertsDataFileConfigCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.DataAlertsDataFileConfigCheckbox.Checked = True
		Me.DataAlertsDataFileConfigCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DataAlertsDataFileConfigCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.DataAlertsDataFileConfigCheckbox.Font = Me.Font
		Me.DataAlertsDataFileConfigCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataAlertsDataFileConfigCheckbox.Location = New System.Drawing.Point(3, 39)
		Me.DataAlertsDataFileConfigCheckbox.Name = "DataAlertsDataFileConfigCheckbox"
		Me.DataAlertsDataFileConfigCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAlertsDataFileConfigCheckbox.Size = New System.Drawing.Size(129, 17)
		Me.DataAlertsDataFileConfigCheckbox.TabIndex = 1
		Me.DataAlertsDataFileConfigCheckbox.Text = "Data file configuration"
		Me.DataAlertsDataFileConfigCheckbox.UseVisualStyleBackColor = True
		'
		'DataAlertsLabConfigCheckbox
		'
		Me.DataAlertsLabConfigCheckbox.AutoSize = True
		Me.DataAlertsLabConfigCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.DataAlertsLabConfigCheckbox.Checked = True
		Me.DataAlertsLabConfigCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DataAlertsLabConfigCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.DataAlertsLabConfigCheckbox.Font = Me.Font
		Me.DataAlertsLabConfigCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DataAlertsLabConfigCheckbox.Location = New System.Drawing.Point(3, 16)
		Me.DataAlertsLabConfigCheckbox.Name = "DataAlertsLabConfigCheckbox"
		Me.DataAlertsLabConfigCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAlertsLabConfigCheckbox.Size = New System.Drawing.Size(140, 17)
		Me.DataAlertsLabConfigCheckbox.TabIndex = 0
		Me.DataAlertsLabConfigCheckbox.Text = "Laboratory configuration"
		Me.DataAlertsLabConfigCheckbox.UseVisualStyleBackColor = True
		'
		'StatisticsLabel
		'
		Me.StatisticsLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.StatisticsLabel.BackColor = System.Drawing.SystemColors.Control
		Me.StatisticsLabel.Controls.Add(Me.StatisticsAntibioticResultsCheckbox)
		Me.StatisticsLabel.Controls.Add(Me.StatisticsOrganismsCheckbox)
		Me.StatisticsLabel.Controls.Add(Me.StatisticsDataFieldsCheckbox)
		Me.StatisticsLabel.Font = Me.Font
		Me.StatisticsLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StatisticsLabel.Location = New System.Drawing.Point(12, 52)
		Me.StatisticsLabel.Name = "StatisticsLabel"
		Me.StatisticsLabel.Padding = New System.Windows.Forms.Padding(0)
		Me.StatisticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatisticsLabel.Size = New System.Drawing.Size(271, 89)
		Me.StatisticsLabel.TabIndex = 1
		Me.StatisticsLabel.TabStop = False
		Me.StatisticsLabel.Text = "Statistics"
		'
		'StatisticsAntibioticResultsCheckbox
		'
		Me.StatisticsAntibioticResultsCheckbox.AutoSize = True
		Me.StatisticsAntibioticResultsCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.StatisticsAntibioticResultsCheckbox.Checked = True
		Me.StatisticsAntibioticResultsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.StatisticsAntibioticResultsCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.StatisticsAntibioticResultsCheckbox.Font = Me.Font
		Me.StatisticsAntibioticResultsCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StatisticsAntibioticResultsCheckbox.Location = New System.Drawing.Point(3, 64)
		Me.StatisticsAntibioticResultsCheckbox.Name = "StatisticsAntibioticResultsCheckbox"
		Me.StatisticsAntibioticResultsCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatisticsAntibioticResultsCheckbox.Size = New System.Drawing.Size(102, 17)
		Me.StatisticsAntibioticResultsCheckbox.TabIndex = 2
		Me.StatisticsAntibioticResultsCheckbox.Text = "Antibiotic results"
		Me.StatisticsAntibioticResultsCheckbox.UseVisualStyleBackColor = True
		'
		'StatisticsOrganismsCheckbox
		'
		Me.StatisticsOrganismsCheckbox.AutoSize = True
		Me.StatisticsOrganismsCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.StatisticsOrganismsCheckbox.Checked = True
		Me.StatisticsOrganismsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.StatisticsOrganismsCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.StatisticsOrganismsCheckbox.Font = Me.Font
		Me.StatisticsOrganismsCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StatisticsOrganismsCheckbox.Location = New System.Drawing.Point(3, 41)
		Me.StatisticsOrganismsCheckbox.Name = "StatisticsOrganismsCheckbox"
		Me.StatisticsOrganismsCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatisticsOrganismsCheckbox.Size = New System.Drawing.Size(75, 17)
		Me.StatisticsOrganismsCheckbox.TabIndex = 1
		Me.StatisticsOrganismsCheckbox.Text = "Organisms"
		Me.StatisticsOrganismsCheckbox.UseVisualStyleBackColor = True
		'
		'StatisticsDataFieldsCheckbox
		'
		Me.StatisticsDataFieldsCheckbox.AutoSize = True
		Me.StatisticsDataFieldsCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.StatisticsDataFieldsCheckbox.Checked = True
		Me.StatisticsDataFieldsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.StatisticsDataFieldsCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.StatisticsDataFieldsCheckbox.Font = Me.Font
		Me.StatisticsDataFieldsCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.StatisticsDataFieldsCheckbox.Location = New System.Drawing.Point(3, 18)
		Me.StatisticsDataFieldsCheckbox.Name = "StatisticsDataFieldsCheckbox"
		Me.StatisticsDataFieldsCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatisticsDataFieldsCheckbox.Size = New System.Drawing.Size(76, 17)
		Me.StatisticsDataFieldsCheckbox.TabIndex = 0
		Me.StatisticsDataFieldsCheckbox.Text = "Data fields"
		Me.StatisticsDataFieldsCheckbox.UseVisualStyleBackColor = True
		'
		'AnalysisSummaryFrame
		'
		Me.AnalysisSummaryFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.AnalysisSummaryFrame.BackColor = System.Drawing.SystemColors.Control
		Me.AnalysisSummaryFrame.Controls.Add(Me.AnalysisSummaryCheckbox)
		Me.AnalysisSummaryFrame.Font = Me.Font
		Me.AnalysisSummaryFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AnalysisSummaryFrame.Location = New System.Drawing.Point(12, 5)
		Me.AnalysisSummaryFrame.Name = "AnalysisSummaryFrame"
		Me.AnalysisSummaryFrame.Padding = New System.Windows.Forms.Padding(0)
		Me.AnalysisSummaryFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AnalysisSummaryFrame.Size = New System.Drawing.Size(271, 41)
		Me.AnalysisSummaryFrame.TabIndex = 0
		Me.AnalysisSummaryFrame.TabStop = False
		Me.AnalysisSummaryFrame.Text = "Analysis summary"
		'
		'AnalysisSummaryCheckbox
		'
		Me.AnalysisSummaryCheckbox.AutoSize = True
		Me.AnalysisSummaryCheckbox.BackColor = System.Drawing.SystemColors.Control
		Me.AnalysisSummaryCheckbox.Checked = True
		Me.AnalysisSummaryCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.AnalysisSummaryCheckbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.AnalysisSummaryCheckbox.Font = Me.Font
		Me.AnalysisSummaryCheckbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AnalysisSummaryCheckbox.Location = New System.Drawing.Point(3, 16)
		Me.AnalysisSummaryCheckbox.Name = "AnalysisSummaryCheckbox"
		Me.AnalysisSummaryCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AnalysisSummaryCheckbox.Size = New System.Drawing.Size(69, 17)
		Me.AnalysisSummaryCheckbox.TabIndex = 0
		Me.AnalysisSummaryCheckbox.Text = "Summary"
		Me.AnalysisSummaryCheckbox.UseVisualStyleBackColor = True
		'
		'OkButton
		'
		Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.OkButton.BackColor = System.Drawing.SystemColors.Control
		Me.OkButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OkButton.Font = Me.Font
		Me.OkButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OkButton.Location = New System.Drawing.Point(178, 286)
		Me.OkButton.Name = "OkButton"
		Me.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OkButton.Size = New System.Drawing.Size(105, 25)
		Me.OkButton.TabIndex = 4
		Me.OkButton.Text = "&OK"
		Me.OkButton.UseVisualStyleBackColor = True
		'
		'QuickAnalysisStandardReportConfiguration
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(295, 320)
		Me.Controls.Add(Me.DataAlertsFrame)
		Me.Controls.Add(Me.StatisticsLabel)
		Me.Controls.Add(Me.AnalysisSummaryFrame)
		Me.Controls.Add(Me.OkButton)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = Me.Font
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(311, 359)
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(311, 359)
		Me.Name = "QuickAnalysisStandardReportConfiguration"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Options"
		Me.DataAlertsFrame.ResumeLayout(False)
		Me.DataAlertsFrame.PerformLayout()
		Me.ExpectedSpecimenDatesPanel.ResumeLayout(False)
		Me.ExpectedSpecimenDatesPanel.PerformLayout()
		Me.StatisticsLabel.ResumeLayout(False)
		Me.StatisticsLabel.PerformLayout()
		Me.AnalysisSummaryFrame.ResumeLayout(False)
		Me.AnalysisSummaryFrame.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents ExpectedSpecimenDatesPanel As System.Windows.Forms.Panel
#End Region
End Class
End Namespace
