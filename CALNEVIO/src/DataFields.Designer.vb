Namespace CALNEVIO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataFields
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdAction As System.Windows.Forms.Button
    Public WithEvents lblReportName As System.Windows.Forms.Label
    Public WithEvents fraQuickAnalysisSections As System.Windows.Forms.GroupBox
    Public WithEvents lstQuickAnalysisSections As System.Windows.Forms.ListBox
    Public WithEvents fraQuickAnalysisOutput As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdAction = New System.Windows.Forms.Button
        Me.lblReportName = New System.Windows.Forms.Label
        Me.fraQuickAnalysisSections = New System.Windows.Forms.GroupBox
        Me.lstQuickAnalysisSections = New System.Windows.Forms.ListBox
        Me.fraQuickAnalysisOutput = New System.Windows.Forms.GroupBox
        Me.fraQuickAnalysisSections.SuspendLayout()
        Me.SuspendLayout()
        Me.cmdAction.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAction.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAction.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAction.Location = New System.Drawing.Point(515, 7)
        Me.cmdAction.Name = "cmdAction"
        Me.cmdAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAction.Size = New System.Drawing.Size(101, 25)
        Me.cmdAction.TabIndex = 6
        Me.cmdAction.Text = "&OK"
        Me.cmdAction.UseVisualStyleBackColor = False
        Me.lblReportName.BackColor = System.Drawing.SystemColors.Control
        Me.lblReportName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReportName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportName.Location = New System.Drawing.Point(16, 12)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReportName.Size = New System.Drawing.Size(376, 21)
        Me.lblReportName.TabIndex = 7
        Me.lblReportName.Text = "lblReportName"
        Me.fraQuickAnalysisSections.BackColor = System.Drawing.SystemColors.Control
        Me.fraQuickAnalysisSections.Controls.Add(Me.lstQuickAnalysisSections)
        Me.fraQuickAnalysisSections.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraQuickAnalysisSections.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraQuickAnalysisSections.Location = New System.Drawing.Point(5, 34)
        Me.fraQuickAnalysisSections.Name = "fraQuickAnalysisSections"
        Me.fraQuickAnalysisSections.Padding = New System.Windows.Forms.Padding(0)
        Me.fraQuickAnalysisSections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraQuickAnalysisSections.Size = New System.Drawing.Size(192, 336)
        Me.fraQuickAnalysisSections.TabIndex = 8
        Me.fraQuickAnalysisSections.TabStop = False
        Me.lstQuickAnalysisSections.BackColor = System.Drawing.SystemColors.Window
        Me.lstQuickAnalysisSections.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstQuickAnalysisSections.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstQuickAnalysisSections.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstQuickAnalysisSections.ItemHeight = 16
        Me.lstQuickAnalysisSections.Location = New System.Drawing.Point(8, 18)
        Me.lstQuickAnalysisSections.Name = "lstQuickAnalysisSections"
        Me.lstQuickAnalysisSections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstQuickAnalysisSections.Size = New System.Drawing.Size(177, 292)
        Me.lstQuickAnalysisSections.TabIndex = 1
        Me.fraQuickAnalysisOutput.BackColor = System.Drawing.SystemColors.Control
        Me.fraQuickAnalysisOutput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraQuickAnalysisOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraQuickAnalysisOutput.Location = New System.Drawing.Point(198, 34)
        Me.fraQuickAnalysisOutput.Name = "fraQuickAnalysisOutput"
        Me.fraQuickAnalysisOutput.Padding = New System.Windows.Forms.Padding(0)
        Me.fraQuickAnalysisOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraQuickAnalysisOutput.Size = New System.Drawing.Size(424, 336)
        Me.fraQuickAnalysisOutput.TabIndex = 9
        Me.fraQuickAnalysisOutput.TabStop = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 404)
        Me.Controls.Add(Me.fraQuickAnalysisOutput)
        Me.Controls.Add(Me.fraQuickAnalysisSections)
        Me.Controls.Add(Me.cmdAction)
        Me.Controls.Add(Me.lblReportName)
        Me.Name = "QUICKOUT2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data fields"
        Me.fraQuickAnalysisSections.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
