Namespace CALNEVIO
Partial Class MDICalnevio
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDICalnevio))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me._mnuMain_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLaboratoryAction_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLaboratoryAction_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuLaboratoryAction_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSep0 = New System.Windows.Forms.ToolStripSeparator()
        Me.LabFromDataMenuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.TessyMenuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewLaboratoryToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateLaboratoryToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElretiaMenuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewLaboratoryToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateLaboratoryToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GlassMenuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewLaboratoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateLaboratoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuUpdateLabEUCAST_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileLocations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectAntibioticCodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepRecentLab = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRecentLab = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepExit = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuMain_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuDataFilesCombine_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuDataFilesCombine_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileConvertOptions_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuFileConvertOptions_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepRecentDataFile = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuModifyReportFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuModifyDataFileStructure = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuSepEditReport_1 = New System.Windows.Forms.ToolStripSeparator()
        Me._mnuRecentData_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRecentData_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRecentData_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuRecentData_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuMain_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQuickAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me._mnuMain_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommonDialogBoxOpen = New System.Windows.Forms.OpenFileDialog()
        Me.mnuDataFilesCombine = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuFileConvertOptions = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuLaboratoryAction = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuLaboratoryCreate = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuMain = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuRecentData = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuSepEditReport = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.mnuUpdateLabEUCAST = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.MainMenu1.SuspendLayout()
        CType(Me.mnuDataFilesCombine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuFileConvertOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuLaboratoryAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuLaboratoryCreate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuRecentData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuSepEditReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mnuUpdateLabEUCAST, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuMain_0, Me._mnuMain_1, Me._mnuMain_2, Me._mnuMain_3})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(454, 24)
        Me.MainMenu1.TabIndex = 1
        '
        '_mnuMain_0
        '
        Me._mnuMain_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuLaboratoryAction_0, Me._mnuLaboratoryAction_1, Me._mnuLaboratoryAction_2, Me.mnuFileSep0, Me.LabFromDataMenuOption, Me.TessyMenuOption, Me.ElretiaMenuOption, Me.GlassMenuOption, Me._mnuUpdateLabEUCAST_5, Me.mnuFileSep1, Me.mnuFileLocations, Me.mnuSelectLanguage, Me.mnuFonts, Me.mnuSelectAntibioticCodes, Me.mnuSepRecentLab, Me.mnuRecentLab, Me.mnuSepExit, Me.mnuExit})
        Me.mnuMain.SetIndex(Me._mnuMain_0, CType(0, Short))
        Me._mnuMain_0.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me._mnuMain_0.Name = "_mnuMain_0"
        Me._mnuMain_0.Size = New System.Drawing.Size(37, 20)
        Me._mnuMain_0.Text = "&File"
        '
        '_mnuLaboratoryAction_0
        '
        Me.mnuLaboratoryAction.SetIndex(Me._mnuLaboratoryAction_0, CType(0, Short))
        Me._mnuLaboratoryAction_0.Name = "_mnuLaboratoryAction_0"
        Me._mnuLaboratoryAction_0.Size = New System.Drawing.Size(257, 22)
        Me._mnuLaboratoryAction_0.Text = "&New laboratory"
        '
        '_mnuLaboratoryAction_1
        '
        Me.mnuLaboratoryAction.SetIndex(Me._mnuLaboratoryAction_1, CType(1, Short))
        Me._mnuLaboratoryAction_1.Name = "_mnuLaboratoryAction_1"
        Me._mnuLaboratoryAction_1.Size = New System.Drawing.Size(257, 22)
        Me._mnuLaboratoryAction_1.Text = "&Open laboratory"
        '
        '_mnuLaboratoryAction_2
        '
        Me.mnuLaboratoryAction.SetIndex(Me._mnuLaboratoryAction_2, CType(2, Short))
        Me._mnuLaboratoryAction_2.Name = "_mnuLaboratoryAction_2"
        Me._mnuLaboratoryAction_2.Size = New System.Drawing.Size(257, 22)
        Me._mnuLaboratoryAction_2.Text = "&Modify laboratory"
        Me._mnuLaboratoryAction_2.Visible = False
        '
        'mnuFileSep0
        '
        Me.mnuFileSep0.Name = "mnuFileSep0"
        Me.mnuFileSep0.Size = New System.Drawing.Size(254, 6)
        '
        'LabFromDataMenuOption
        '
        Me.mnuLaboratoryCreate.SetIndex(Me.LabFromDataMenuOption, CType(0, Short))
        Me.LabFromDataMenuOption.Name = "LabFromDataMenuOption"
        Me.LabFromDataMenuOption.Size = New System.Drawing.Size(257, 22)
        Me.LabFromDataMenuOption.Text = "Create a laboratory from a &data file"
        '
        'TessyMenuOption
        '
        Me.TessyMenuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewLaboratoryToolStripMenuItem1, Me.UpdateLaboratoryToolStripMenuItem1})
        Me.TessyMenuOption.Name = "TessyMenuOption"
        Me.TessyMenuOption.Size = New System.Drawing.Size(257, 22)
        Me.TessyMenuOption.Text = "TESSy"
        '
        'NewLaboratoryToolStripMenuItem1
        '
        Me.NewLaboratoryToolStripMenuItem1.Name = "NewLaboratoryToolStripMenuItem1"
        Me.NewLaboratoryToolStripMenuItem1.Size = New System.Drawing.Size(169, 22)
        Me.NewLaboratoryToolStripMenuItem1.Text = "New laboratory"
        '
        'UpdateLaboratoryToolStripMenuItem1
        '
        Me.UpdateLaboratoryToolStripMenuItem1.Name = "UpdateLaboratoryToolStripMenuItem1"
        Me.UpdateLaboratoryToolStripMenuItem1.Size = New System.Drawing.Size(169, 22)
        Me.UpdateLaboratoryToolStripMenuItem1.Text = "Update laboratory"
        '
        'ElretiaMenuOption
        '
        Me.ElretiaMenuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewLaboratoryToolStripMenuItem2, Me.UpdateLaboratoryToolStripMenuItem2})
        Me.ElretiaMenuOption.Name = "ElretiaMenuOption"
        Me.ElretiaMenuOption.Size = New System.Drawing.Size(257, 22)
        Me.ElretiaMenuOption.Text = "CALNEVIO-Elretia"
        '
        'NewLaboratoryToolStripMenuItem2
        '
        Me.NewLaboratoryToolStripMenuItem2.Name = "NewLaboratoryToolStripMenuItem2"
        Me.NewLaboratoryToolStripMenuItem2.Size = New System.Drawing.Size(169, 22)
        Me.NewLaboratoryToolStripMenuItem2.Text = "New laboratory"
        '
        'UpdateLaboratoryToolStripMenuItem2
        '
        Me.UpdateLaboratoryToolStripMenuItem2.Name = "UpdateLaboratoryToolStripMenuItem2"
        Me.UpdateLaboratoryToolStripMenuItem2.Size = New System.Drawing.Size(169, 22)
        Me.UpdateLaboratoryToolStripMenuItem2.Text = "Update laboratory"
        '
        'GlassMenuOption
        '
        Me.GlassMenuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewLaboratoryToolStripMenuItem, Me.UpdateLaboratoryToolStripMenuItem})
        Me.GlassMenuOption.Name = "GlassMenuOption"
        Me.GlassMenuOption.Size = New System.Drawing.Size(257, 22)
        Me.GlassMenuOption.Text = DataFileFormats.GLASS
        '
        'NewLaboratoryToolStripMenuItem
        '
        Me.NewLaboratoryToolStripMenuItem.Name = "NewLaboratoryToolStripMenuItem"
        Me.NewLaboratoryToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.NewLaboratoryToolStripMenuItem.Text = "New laboratory"
        '
        'UpdateLaboratoryToolStripMenuItem
        '
        Me.UpdateLaboratoryToolStripMenuItem.Name = "UpdateLaboratoryToolStripMenuItem"
        Me.UpdateLaboratoryToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.UpdateLaboratoryToolStripMenuItem.Text = "Update laboratory"
        '
        '_mnuUpdateLabEUCAST_5
        '
        Me.mnuUpdateLabEUCAST.SetIndex(Me._mnuUpdateLabEUCAST_5, CType(5, Short))
        Me._mnuUpdateLabEUCAST_5.Name = "_mnuUpdateLabEUCAST_5"
        Me._mnuUpdateLabEUCAST_5.Size = New System.Drawing.Size(257, 22)
        Me._mnuUpdateLabEUCAST_5.Text = "Update a laboratory to EUCAST"
        Me._mnuUpdateLabEUCAST_5.Visible = False
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Name = "mnuFileSep1"
        Me.mnuFileSep1.Size = New System.Drawing.Size(254, 6)
        '
        'mnuFileLocations
        '
        Me.mnuFileLocations.Name = "mnuFileLocations"
        Me.mnuFileLocations.Size = New System.Drawing.Size(257, 22)
        Me.mnuFileLocations.Text = "F&ile locations"
        '
        'mnuSelectLanguage
        '
        Me.mnuSelectLanguage.Name = "mnuSelectLanguage"
        Me.mnuSelectLanguage.Size = New System.Drawing.Size(257, 22)
        Me.mnuSelectLanguage.Text = "Select &language"
        '
        'mnuFonts
        '
        Me.mnuFonts.Enabled = False
        Me.mnuFonts.Name = "mnuFonts"
        Me.mnuFonts.Size = New System.Drawing.Size(257, 22)
        Me.mnuFonts.Text = "Select &fonts"
        '
        'mnuSelectAntibioticCodes
        '
        Me.mnuSelectAntibioticCodes.Name = "mnuSelectAntibioticCodes"
        Me.mnuSelectAntibioticCodes.Size = New System.Drawing.Size(257, 22)
        Me.mnuSelectAntibioticCodes.Text = "Select &antibiotic codes"
        '
        'mnuSepRecentLab
        '
        Me.mnuSepRecentLab.Name = "mnuSepRecentLab"
        Me.mnuSepRecentLab.Size = New System.Drawing.Size(254, 6)
        Me.mnuSepRecentLab.Visible = False
        '
        'mnuRecentLab
        '
        Me.mnuRecentLab.Name = "mnuRecentLab"
        Me.mnuRecentLab.Size = New System.Drawing.Size(257, 22)
        Me.mnuRecentLab.Text = "&1"
        Me.mnuRecentLab.Visible = False
        '
        'mnuSepExit
        '
        Me.mnuSepExit.Name = "mnuSepExit"
        Me.mnuSepExit.Size = New System.Drawing.Size(254, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(257, 22)
        Me.mnuExit.Text = "E&xit"
        '
        '_mnuMain_1
        '
        Me._mnuMain_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewData, Me.mnuOpenData, Me.mnuSep1, Me._mnuDataFilesCombine_0, Me._mnuDataFilesCombine_1, Me._mnuFileConvertOptions_0, Me._mnuFileConvertOptions_1, Me.mnuSepRecentDataFile, Me.mnuModifyReportFormat, Me.mnuModifyDataFileStructure, Me._mnuSepEditReport_1, Me._mnuRecentData_0, Me._mnuRecentData_1, Me._mnuRecentData_2, Me._mnuRecentData_3})
        Me.mnuMain.SetIndex(Me._mnuMain_1, CType(1, Short))
        Me._mnuMain_1.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me._mnuMain_1.Name = "_mnuMain_1"
        Me._mnuMain_1.Size = New System.Drawing.Size(73, 20)
        Me._mnuMain_1.Text = "Data &entry"
        Me._mnuMain_1.Visible = False
        '
        'mnuNewData
        '
        Me.mnuNewData.Name = "mnuNewData"
        Me.mnuNewData.Size = New System.Drawing.Size(316, 22)
        Me.mnuNewData.Text = "&New data file"
        '
        'mnuOpenData
        '
        Me.mnuOpenData.Name = "mnuOpenData"
        Me.mnuOpenData.Size = New System.Drawing.Size(316, 22)
        Me.mnuOpenData.Text = "&Open data file"
        '
        'mnuSep1
        '
        Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(313, 6)
        '
        '_mnuDataFilesCombine_0
        '
        Me.mnuDataFilesCombine.SetIndex(Me._mnuDataFilesCombine_0, CType(0, Short))
        Me._mnuDataFilesCombine_0.Name = "_mnuDataFilesCombine_0"
        Me._mnuDataFilesCombine_0.Size = New System.Drawing.Size(316, 22)
        Me._mnuDataFilesCombine_0.Text = "Combine or e&xport data files"
        '
        '_mnuDataFilesCombine_1
        '
        Me.mnuDataFilesCombine.SetIndex(Me._mnuDataFilesCombine_1, CType(1, Short))
        Me._mnuDataFilesCombine_1.Name = "_mnuDataFilesCombine_1"
        Me._mnuDataFilesCombine_1.Size = New System.Drawing.Size(316, 22)
        Me._mnuDataFilesCombine_1.Text = "Convert EARSS data to EARS-Net data"
        '
        '_mnuFileConvertOptions_0
        '
        Me.mnuFileConvertOptions.SetIndex(Me._mnuFileConvertOptions_0, CType(0, Short))
        Me._mnuFileConvertOptions_0.Name = "_mnuFileConvertOptions_0"
        Me._mnuFileConvertOptions_0.Size = New System.Drawing.Size(316, 22)
        Me._mnuFileConvertOptions_0.Text = "&Encrypt patient information"
        '
        '_mnuFileConvertOptions_1
        '
        Me.mnuFileConvertOptions.SetIndex(Me._mnuFileConvertOptions_1, CType(1, Short))
        Me._mnuFileConvertOptions_1.Name = "_mnuFileConvertOptions_1"
        Me._mnuFileConvertOptions_1.Size = New System.Drawing.Size(316, 22)
        Me._mnuFileConvertOptions_1.Text = "&Update CALNEVIO for DOS data file"
        Me._mnuFileConvertOptions_1.Visible = False
        '
        'mnuSepRecentDataFile
        '
        Me.mnuSepRecentDataFile.Name = "mnuSepRecentDataFile"
        Me.mnuSepRecentDataFile.Size = New System.Drawing.Size(313, 6)
        '
        'mnuModifyReportFormat
        '
        Me.mnuModifyReportFormat.Name = "mnuModifyReportFormat"
        Me.mnuModifyReportFormat.Size = New System.Drawing.Size(316, 22)
        Me.mnuModifyReportFormat.Text = "Modify clinical report"
        '
        'mnuModifyDataFileStructure
        '
        Me.mnuModifyDataFileStructure.Name = "mnuModifyDataFileStructure"
        Me.mnuModifyDataFileStructure.Size = New System.Drawing.Size(316, 22)
        Me.mnuModifyDataFileStructure.Text = "Modify data file structure"
        Me.mnuModifyDataFileStructure.Enabled = False
        '
        '_mnuSepEditReport_1
        '
        Me._mnuSepEditReport_1.Name = "_mnuSepEditReport_1"
        Me._mnuSepEditReport_1.Size = New System.Drawing.Size(313, 6)
        '
        '_mnuRecentData_0
        '
        Me.mnuRecentData.SetIndex(Me._mnuRecentData_0, CType(0, Short))
        Me._mnuRecentData_0.Name = "_mnuRecentData_0"
        Me._mnuRecentData_0.Size = New System.Drawing.Size(316, 22)
        Me._mnuRecentData_0.Text = "&1"
        '
        '_mnuRecentData_1
        '
        Me.mnuRecentData.SetIndex(Me._mnuRecentData_1, CType(1, Short))
        Me._mnuRecentData_1.Name = "_mnuRecentData_1"
        Me._mnuRecentData_1.Size = New System.Drawing.Size(316, 22)
        Me._mnuRecentData_1.Text = "&2"
        '
        '_mnuRecentData_2
        '
        Me.mnuRecentData.SetIndex(Me._mnuRecentData_2, CType(2, Short))
        Me._mnuRecentData_2.Name = "_mnuRecentData_2"
        Me._mnuRecentData_2.Size = New System.Drawing.Size(316, 22)
        Me._mnuRecentData_2.Text = "&3"
        '
        '_mnuRecentData_3
        '
        Me.mnuRecentData.SetIndex(Me._mnuRecentData_3, CType(3, Short))
        Me._mnuRecentData_3.Name = "_mnuRecentData_3"
        Me._mnuRecentData_3.Size = New System.Drawing.Size(316, 22)
        Me._mnuRecentData_3.Text = "&4"
        '
        '_mnuMain_2
        '
        Me._mnuMain_2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnalysis, Me.mnuQuickAnalysis})
        Me.mnuMain.SetIndex(Me._mnuMain_2, CType(2, Short))
        Me._mnuMain_2.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me._mnuMain_2.Name = "_mnuMain_2"
        Me._mnuMain_2.Size = New System.Drawing.Size(87, 20)
        Me._mnuMain_2.Text = "Data &analysis"
        Me._mnuMain_2.Visible = False
        '
        'mnuAnalysis
        '
        Me.mnuAnalysis.Name = "mnuAnalysis"
        Me.mnuAnalysis.Size = New System.Drawing.Size(149, 22)
        Me.mnuAnalysis.Text = "Data &analysis"
        '
        'mnuQuickAnalysis
        '
        Me.mnuQuickAnalysis.Name = "mnuQuickAnalysis"
        Me.mnuQuickAnalysis.Size = New System.Drawing.Size(149, 22)
        Me.mnuQuickAnalysis.Text = "&Quick analysis"
        '
        '_mnuMain_3
        '
        Me._mnuMain_3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.mnuAbout})
        Me.mnuMain.SetIndex(Me._mnuMain_3, CType(3, Short))
        Me._mnuMain_3.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me._mnuMain_3.Name = "_mnuMain_3"
        Me._mnuMain_3.Size = New System.Drawing.Size(44, 20)
        Me._mnuMain_3.Text = "&Help"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.DocumentationToolStripMenuItem.Text = "Documentation"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(157, 22)
        Me.mnuAbout.Text = "&About"
        '
        'MDICalnevio
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(454, 457)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(116, 133)
        Me.Name = "MDICalnevio"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System.CodeDom.CodeMethodInvokeExpression"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.mnuDataFilesCombine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuFileConvertOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuLaboratoryAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuLaboratoryCreate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuRecentData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuSepEditReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuUpdateLabEUCAST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Sits under the Help menu next to About. Declaring it WithEvents lets a Handles clause in
    ''' this class receive its Click events.
    ''' </summary>
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Its caption comes from DataFileFormats.GLASS rather than a literal. It is the parent of the
    ''' two New/Update laboratory items below that have no number suffix.
    ''' </summary>
    Friend WithEvents GlassMenuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewLaboratoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateLaboratoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Parent of the New/Update items suffixed 1, while ElretiaMenuOption owns those suffixed 2.
    ''' Match each suffix to its parent before wiring handlers.
    ''' </summary>
    Friend WithEvents TessyMenuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewLaboratoryToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateLaboratoryToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElretiaMenuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewLaboratoryToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateLaboratoryToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
