Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
    Public WithEvents _cmdAction_0 As System.Windows.Forms.Button
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents lblCompileDate As System.Windows.Forms.Label
    Public WithEvents _Label1_25 As System.Windows.Forms.Label
    Public WithEvents _Label1_24 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents _Label1_20 As System.Windows.Forms.Label
    Public WithEvents _Label1_11 As System.Windows.Forms.Label
    Public WithEvents _Label1_17 As System.Windows.Forms.Label
    Public WithEvents _Label1_12 As System.Windows.Forms.Label
    Public WithEvents _Label1_10 As System.Windows.Forms.Label
    Public WithEvents _Label1_9 As System.Windows.Forms.Label
    Public WithEvents _Label1_8 As System.Windows.Forms.Label
    Public WithEvents _Label1_14 As System.Windows.Forms.Label
    Public WithEvents lblMainJMSapp As System.Windows.Forms.Label
    Public WithEvents lblCopyright As System.Windows.Forms.Label
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdAction As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdAction_0 = New System.Windows.Forms.Button
        Me._Label1_6 = New System.Windows.Forms.Label
        Me.lblCompileDate = New System.Windows.Forms.Label
        Me._Label1_25 = New System.Windows.Forms.Label
        Me._Label1_24 = New System.Windows.Forms.Label
        Me._Label1_3 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_5 = New System.Windows.Forms.Label
        Me._Label1_20 = New System.Windows.Forms.Label
        Me._Label1_11 = New System.Windows.Forms.Label
        Me._Label1_17 = New System.Windows.Forms.Label
        Me._Label1_12 = New System.Windows.Forms.Label
        Me._Label1_10 = New System.Windows.Forms.Label
        Me._Label1_9 = New System.Windows.Forms.Label
        Me._Label1_8 = New System.Windows.Forms.Label
        Me._Label1_14 = New System.Windows.Forms.Label
        Me.lblMainJMSapp = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmdAction = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.CALNEVIODotOrgLink = New System.Windows.Forms.LinkLabel
        Me.WHOLink = New System.Windows.Forms.LinkLabel
        Me.BuildNumberTextBox = New System.Windows.Forms.Label
        Me.DrDorrotroEmail = New System.Windows.Forms.LinkLabel
        Me.DrJalvetraEmail = New System.Windows.Forms.LinkLabel
        Me.HelpEmail = New System.Windows.Forms.LinkLabel
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdAction_0
        '
        Me._cmdAction_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAction_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAction_0.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdAction_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdAction_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.SetIndex(Me._cmdAction_0, CType(0, Short))
        Me._cmdAction_0.Location = New System.Drawing.Point(333, 289)
        Me._cmdAction_0.Name = "_cmdAction_0"
        Me._cmdAction_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAction_0.Size = New System.Drawing.Size(73, 25)
        Me._cmdAction_0.TabIndex = 0
        Me._cmdAction_0.Text = "&OK"
        Me._cmdAction_0.UseVisualStyleBackColor = False
        Me._cmdAction_0.Visible = False
        '
        '_Label1_6
        '
        Me._Label1_6.BackColor = System.Drawing.Color.Transparent
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
        Me._Label1_6.Location = New System.Drawing.Point(11, 246)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(97, 20)
        Me._Label1_6.TabIndex = 26
        Me._Label1_6.Text = "Technical support"
        '
        'lblCompileDate
        '
        Me.lblCompileDate.BackColor = System.Drawing.Color.Transparent
        Me.lblCompileDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompileDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompileDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompileDate.Location = New System.Drawing.Point(399, 241)
        Me.lblCompileDate.Name = "lblCompileDate"
        Me.lblCompileDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompileDate.Size = New System.Drawing.Size(165, 17)
        Me.lblCompileDate.TabIndex = 22
        Me.lblCompileDate.Text = "Build date"
        '
        '_Label1_25
        '
        Me._Label1_25.BackColor = System.Drawing.Color.Transparent
        Me._Label1_25.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_25.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_25, CType(25, Short))
        Me._Label1_25.Location = New System.Drawing.Point(399, 212)
        Me._Label1_25.Name = "_Label1_25"
        Me._Label1_25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_25.Size = New System.Drawing.Size(92, 17)
        Me._Label1_25.TabIndex = 21
        Me._Label1_25.Text = "CALNEVIO 2016"
        '
        '_Label1_24
        '
        Me._Label1_24.BackColor = System.Drawing.Color.Transparent
        Me._Label1_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_24.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_24, CType(24, Short))
        Me._Label1_24.Location = New System.Drawing.Point(399, 112)
        Me._Label1_24.Name = "_Label1_24"
        Me._Label1_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_24.Size = New System.Drawing.Size(257, 17)
        Me._Label1_24.TabIndex = 20
        Me._Label1_24.Text = "Switzerland"
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.Color.Transparent
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_3, CType(3, Short))
        Me._Label1_3.Location = New System.Drawing.Point(399, 67)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(337, 19)
        Me._Label1_3.TabIndex = 19
        Me._Label1_3.Text = "Antimicrobial Drug Resistance"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.Color.Transparent
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(399, 53)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(293, 17)
        Me._Label1_1.TabIndex = 18
        Me._Label1_1.Text = "World Health Organization"
        '
        '_Label1_5
        '
        Me._Label1_5.BackColor = System.Drawing.Color.Transparent
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(399, 98)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(257, 17)
        Me._Label1_5.TabIndex = 17
        Me._Label1_5.Text = "1211 Geneva 27"
        '
        '_Label1_20
        '
        Me._Label1_20.BackColor = System.Drawing.Color.Transparent
        Me._Label1_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_20, CType(20, Short))
        Me._Label1_20.Location = New System.Drawing.Point(11, 123)
        Me._Label1_20.Name = "_Label1_20"
        Me._Label1_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_20.Size = New System.Drawing.Size(257, 16)
        Me._Label1_20.TabIndex = 16
        Me._Label1_20.Text = "Microbiology Laboratory"
        '
        '_Label1_11
        '
        Me._Label1_11.BackColor = System.Drawing.Color.Transparent
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_11, CType(11, Short))
        Me._Label1_11.Location = New System.Drawing.Point(11, 50)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(261, 17)
        Me._Label1_11.TabIndex = 15
        Me._Label1_11.Text = "Jane Doe, Richard Roe"
        '
        '_Label1_17
        '
        Me._Label1_17.BackColor = System.Drawing.Color.Transparent
        Me._Label1_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_17, CType(17, Short))
        Me._Label1_17.Location = New System.Drawing.Point(11, 67)
        Me._Label1_17.Name = "_Label1_17"
        Me._Label1_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_17.Size = New System.Drawing.Size(344, 40)
        Me._Label1_17.TabIndex = 14
        Me._Label1_17.Text = "WHO Collaborating Centre for the Surveillance of Antimicrobial Resistance"
        '
        '_Label1_12
        '
        Me._Label1_12.BackColor = System.Drawing.Color.Transparent
        Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_12, CType(12, Short))
        Me._Label1_12.Location = New System.Drawing.Point(11, 172)
        Me._Label1_12.Name = "_Label1_12"
        Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_12.Size = New System.Drawing.Size(257, 16)
        Me._Label1_12.TabIndex = 13
        Me._Label1_12.Text = "United States"
        '
        '_Label1_10
        '
        Me._Label1_10.BackColor = System.Drawing.Color.Transparent
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_10, CType(10, Short))
        Me._Label1_10.Location = New System.Drawing.Point(11, 107)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(225, 17)
        Me._Label1_10.TabIndex = 12
        Me._Label1_10.Text = "Example General Hospital"
        '
        '_Label1_9
        '
        Me._Label1_9.BackColor = System.Drawing.Color.Transparent
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_9, CType(9, Short))
        Me._Label1_9.Location = New System.Drawing.Point(11, 141)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(257, 14)
        Me._Label1_9.TabIndex = 11
        Me._Label1_9.Text = "100 Example Street"
        '
        '_Label1_8
        '
        Me._Label1_8.BackColor = System.Drawing.Color.Transparent
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_8, CType(8, Short))
        Me._Label1_8.Location = New System.Drawing.Point(11, 155)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(257, 16)
        Me._Label1_8.TabIndex = 10
        Me._Label1_8.Text = "Exampleton, Example State  00000"
        '
        '_Label1_14
        '
        Me._Label1_14.BackColor = System.Drawing.Color.Transparent
        Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label1_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_14, CType(14, Short))
        Me._Label1_14.Location = New System.Drawing.Point(11, 201)
        Me._Label1_14.Name = "_Label1_14"
        Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_14.Size = New System.Drawing.Size(97, 33)
        Me._Label1_14.TabIndex = 4
        Me._Label1_14.Text = "e-mail"
        '
        'lblMainJMSapp
        '
        Me.lblMainJMSapp.BackColor = System.Drawing.Color.Transparent
        Me.lblMainJMSapp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainJMSapp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainJMSapp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMainJMSapp.Location = New System.Drawing.Point(307, 8)
        Me.lblMainJMSapp.Name = "lblMainJMSapp"
        Me.lblMainJMSapp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMainJMSapp.Size = New System.Drawing.Size(125, 20)
        Me.lblMainJMSapp.TabIndex = 2
        Me.lblMainJMSapp.Text = "CALNEVIO 2016"
        Me.lblMainJMSapp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyright.Location = New System.Drawing.Point(399, 196)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyright.Size = New System.Drawing.Size(268, 17)
        Me.lblCopyright.TabIndex = 1
        Me.lblCopyright.Text = "Copyright"
        '
        'CALNEVIODotOrgLink
        '
        Me.CALNEVIODotOrgLink.AutoSize = True
        Me.CALNEVIODotOrgLink.Location = New System.Drawing.Point(399, 141)
        Me.CALNEVIODotOrgLink.Name = "CALNEVIODotOrgLink"
        Me.CALNEVIODotOrgLink.Size = New System.Drawing.Size(95, 14)
        Me.CALNEVIODotOrgLink.TabIndex = 27
        Me.CALNEVIODotOrgLink.TabStop = True
        Me.CALNEVIODotOrgLink.Text = "www.amr-software.example"
        '
        'WHOLink
        '
        Me.WHOLink.AutoSize = True
        Me.WHOLink.Location = New System.Drawing.Point(399, 157)
        Me.WHOLink.Name = "WHOLink"
        Me.WHOLink.Size = New System.Drawing.Size(236, 14)
        Me.WHOLink.TabIndex = 28
        Me.WHOLink.TabStop = True
        Me.WHOLink.Text = "www.who.int/drugresistance/whonetsoftware"
        '
        'BuildNumberTextBox
        '
        Me.BuildNumberTextBox.AutoSize = True
        Me.BuildNumberTextBox.Location = New System.Drawing.Point(399, 258)
        Me.BuildNumberTextBox.Name = "BuildNumberTextBox"
        Me.BuildNumberTextBox.Size = New System.Drawing.Size(69, 14)
        Me.BuildNumberTextBox.TabIndex = 29
        Me.BuildNumberTextBox.Text = "Build number"
        '
        'DrDorrotroEmail
        '
        Me.DrDorrotroEmail.AutoSize = True
        Me.DrDorrotroEmail.Location = New System.Drawing.Point(112, 205)
        Me.DrDorrotroEmail.Name = "DrDorrotroEmail"
        Me.DrDorrotroEmail.Size = New System.Drawing.Size(259, 14)
        Me.DrDorrotroEmail.TabIndex = 30
        Me.DrDorrotroEmail.TabStop = True
        Me.DrDorrotroEmail.Text = "Dr. Jane Doe (jdoe@lab.example)"
        '
        'DrJalvetraEmail
        '
        Me.DrJalvetraEmail.AutoSize = True
        Me.DrJalvetraEmail.Location = New System.Drawing.Point(112, 220)
        Me.DrJalvetraEmail.Name = "DrJalvetraEmail"
        Me.DrJalvetraEmail.Size = New System.Drawing.Size(196, 14)
        Me.DrJalvetraEmail.TabIndex = 31
        Me.DrJalvetraEmail.TabStop = True
        Me.DrJalvetraEmail.Text = "Dr. Richard Roe (rroe@amr-software.example)"
        '
        'HelpEmail
        '
        Me.HelpEmail.AutoSize = True
        Me.HelpEmail.Location = New System.Drawing.Point(112, 246)
        Me.HelpEmail.Name = "HelpEmail"
        Me.HelpEmail.Size = New System.Drawing.Size(94, 14)
        Me.HelpEmail.TabIndex = 32
        Me.HelpEmail.TabStop = True
        Me.HelpEmail.Text = "help@amr-software.example"
        '
        'frmAbout
        '
        Me.AcceptButton = Me._cmdAction_0
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cmdAction_0
        Me.ClientSize = New System.Drawing.Size(738, 323)
        Me.Controls.Add(Me.HelpEmail)
        Me.Controls.Add(Me.DrJalvetraEmail)
        Me.Controls.Add(Me.DrDorrotroEmail)
        Me.Controls.Add(Me.BuildNumberTextBox)
        Me.Controls.Add(Me.WHOLink)
        Me.Controls.Add(Me.CALNEVIODotOrgLink)
        Me.Controls.Add(Me._cmdAction_0)
        Me.Controls.Add(Me._Label1_6)
        Me.Controls.Add(Me.lblCompileDate)
        Me.Controls.Add(Me._Label1_25)
        Me.Controls.Add(Me._Label1_24)
        Me.Controls.Add(Me._Label1_3)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me._Label1_5)
        Me.Controls.Add(Me._Label1_20)
        Me.Controls.Add(Me._Label1_11)
        Me.Controls.Add(Me._Label1_17)
        Me.Controls.Add(Me._Label1_12)
        Me.Controls.Add(Me._Label1_10)
        Me.Controls.Add(Me._Label1_9)
        Me.Controls.Add(Me._Label1_8)
        Me.Controls.Add(Me._Label1_14)
        Me.Controls.Add(Me.lblMainJMSapp)
        Me.Controls.Add(Me.lblCopyright)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(88, 90)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CALNEVIODotOrgLink As System.Windows.Forms.LinkLabel
    Friend WithEvents WHOLink As System.Windows.Forms.LinkLabel
    Friend WithEvents BuildNumberTextBox As System.Windows.Forms.Label
    Friend WithEvents DrDorrotroEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents DrJalvetraEmail As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpEmail As System.Windows.Forms.LinkLabel
#End Region
End Class
End Namespace
