Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDataEntryBacTrack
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
	Public WithEvents lstResistanceProfile As System.Windows.Forms.ListBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents cmdListPatients As System.Windows.Forms.Button
	Public WithEvents lstProfileLocationDistribution As System.Windows.Forms.ListBox
	Public WithEvents lstUnusualAbx As System.Windows.Forms.ListBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblUnusualAntibiotics As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDataEntryBacTrack))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lstResistanceProfile = New System.Windows.Forms.ListBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdPrint = New System.Windows.Forms.Button()
		Me.cmdSave = New System.Windows.Forms.Button()
		Me.cmdListPatients = New System.Windows.Forms.Button()
		Me.lstProfileLocationDistribution = New System.Windows.Forms.ListBox()
		Me.lstUnusualAbx = New System.Windows.Forms.ListBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lblUnusualAntibiotics = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Isolate summary"
		Me.ClientSize = New System.Drawing.Size(619, 399)
		Me.Location = New System.Drawing.Point(9, 40)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmDataEntryBacTrack"
		Me.lstResistanceProfile.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstResistanceProfile.Size = New System.Drawing.Size(123, 133)
		Me.lstResistanceProfile.Location = New System.Drawing.Point(216, 264)
		Me.lstResistanceProfile.Sorted = True
		Me.lstResistanceProfile.TabIndex = 8
		Me.lstResistanceProfile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstResistanceProfile.BackColor = System.Drawing.SystemColors.Window
		Me.lstResistanceProfile.CausesValidation = True
		Me.lstResistanceProfile.Enabled = True
		Me.lstResistanceProfile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstResistanceProfile.IntegralHeight = True
		Me.lstResistanceProfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstResistanceProfile.SelectionMode = System.Windows.Forms.SelectionMode.One
		Me.lstResistanceProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstResistanceProfile.TabStop = True
		Me.lstResistanceProfile.Visible = True
		Me.lstResistanceProfile.MultiColumn = False
		Me.lstResistanceProfile.Name = "lstResistanceProfile"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(145, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(472, 304)
		Me.cmdCancel.TabIndex = 7
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdPrint.Text = "&Print"
		Me.AcceptButton = Me.cmdPrint
		Me.cmdPrint.Size = New System.Drawing.Size(145, 25)
		Me.cmdPrint.Location = New System.Drawing.Point(472, 336)
		Me.cmdPrint.TabIndex = 6
		Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.CausesValidation = True
		Me.cmdPrint.Enabled = True
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.TabStop = True
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdSave.Text = "&Continue"
		Me.cmdSave.Size = New System.Drawing.Size(145, 25)
		Me.cmdSave.Location = New System.Drawing.Point(472, 272)
		Me.cmdSave.TabIndex = 0
		Me.cmdSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.CausesValidation = True
		Me.cmdSave.Enabled = True
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSave.TabStop = True
		Me.cmdSave.Name = "cmdSave"
		Me.cmdListPatients.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdListPatients.Text = "Patients"
		Me.cmdListPatients.Enabled = False
		Me.cmdListPatients.Size = New System.Drawing.Size(145, 25)
		Me.cmdListPatients.Location = New System.Drawing.Point(472, 368)
		Me.cmdListPatients.TabIndex = 5
		Me.cmdListPatients.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdListPatients.BackColor = System.Drawing.SystemColors.Control
		Me.cmdListPatients.CausesValidation = True
		Me.cmdListPatients.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdListPatients.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdListPatients.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdListPatients.TabStop = True
		Me.cmdListPatients.Name = "cmdListPatients"
		Me.lstProfileLocationDistribution.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstProfileLocationDistribution.Size = New System.Drawing.Size(121, 133)
		Me.lstProfileLocationDistribution.Location = New System.Drawing.Point(344, 264)
		Me.lstProfileLocationDistribution.TabIndex = 2
		Me.lstProfileLocationDistribution.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstProfileLocationDistribution.BackColor = System.Drawing.SystemColors.Window
		Me.lstProfileLocationDistribution.CausesValidation = True
		Me.lstProfileLocationDistribution.Enabled = True
		Me.lstProfileLocationDistribution.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstProfileLocationDistribution.IntegralHeight = True
		Me.lstProfileLocationDistribution.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstProfileLocationDistribution.SelectionMode = System.Windows.Forms.SelectionMode.One
		Me.lstProfileLocationDistribution.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstProfileLocationDistribution.Sorted = False
		Me.lstProfileLocationDistribution.TabStop = True
		Me.lstProfileLocationDistribution.Visible = True
		Me.lstProfileLocationDistribution.MultiColumn = False
		Me.lstProfileLocationDistribution.Name = "lstProfileLocationDistribution"
		Me.lstUnusualAbx.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstUnusualAbx.Size = New System.Drawing.Size(203, 133)
		Me.lstUnusualAbx.Location = New System.Drawing.Point(8, 264)
		Me.lstUnusualAbx.Sorted = True
		Me.lstUnusualAbx.TabIndex = 1
		Me.lstUnusualAbx.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstUnusualAbx.BackColor = System.Drawing.SystemColors.Window
		Me.lstUnusualAbx.CausesValidation = True
		Me.lstUnusualAbx.Enabled = True
		Me.lstUnusualAbx.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstUnusualAbx.IntegralHeight = True
		Me.lstUnusualAbx.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstUnusualAbx.SelectionMode = System.Windows.Forms.SelectionMode.One
		Me.lstUnusualAbx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstUnusualAbx.TabStop = True
		Me.lstUnusualAbx.Visible = True
		Me.lstUnusualAbx.MultiColumn = False
		Me.lstUnusualAbx.Name = "lstUnusualAbx"
		Me.Label2.Text = "Resistance profile"
		Me.Label2.Size = New System.Drawing.Size(121, 17)
		Me.Label2.Location = New System.Drawing.Point(216, 248)
		Me.Label2.TabIndex = 9
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = False
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "Locations"
		Me.Label1.Size = New System.Drawing.Size(158, 17)
		Me.Label1.Location = New System.Drawing.Point(344, 248)
		Me.Label1.TabIndex = 4
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = False
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.lblUnusualAntibiotics.Text = "Low frequency results"
		Me.lblUnusualAntibiotics.Size = New System.Drawing.Size(177, 17)
		Me.lblUnusualAntibiotics.Location = New System.Drawing.Point(9, 247)
		Me.lblUnusualAntibiotics.TabIndex = 3
		Me.lblUnusualAntibiotics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUnusualAntibiotics.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblUnusualAntibiotics.BackColor = System.Drawing.SystemColors.Control
		Me.lblUnusualAntibiotics.Enabled = True
		Me.lblUnusualAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUnusualAntibiotics.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUnusualAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUnusualAntibiotics.UseMnemonic = True
		Me.lblUnusualAntibiotics.Visible = True
		Me.lblUnusualAntibiotics.AutoSize = False
		Me.lblUnusualAntibiotics.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblUnusualAntibiotics.Name = "lblUnusualAntibiotics"
		Me.Controls.Add(lstResistanceProfile)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdPrint)
		Me.Controls.Add(cmdSave)
		Me.Controls.Add(cmdListPatients)
		Me.Controls.Add(lstProfileLocationDistribution)
		Me.Controls.Add(lstUnusualAbx)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.Controls.Add(lblUnusualAntibiotics)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
