using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Linq;
using System.Data;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	[DesignerGenerated()]
	public partial class ProfileConfigurationForm : FormTemplate
	{

    public enum Mode
    {
      SingleLab,
      MultiLab
    }

    #region Controls
    internal Button BeginAnalysisButton;
    internal Label MinimumTestedPercentageLabel;
    internal Label MaximumPercentIntermediateLabel;
    internal Label MaximumPercentUnknownLabel;
    internal CheckBox UseEcoliForGramNegativeCheckbox;
    internal CheckBox SpecialExclusionRulesCheckbox;
    internal Label MaximumPercentNSLabel;
    internal CheckBox IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox;
    internal Button SelectDataFilesButton;
    internal NumericUpDown MaximumPercentNotTestedNumericUpDown;
    internal NumericUpDown MaximumPercentIntermediateNumericUpDown;
    internal NumericUpDown MaximumPercentUnknownNumericUpDown;
    internal NumericUpDown MaximumPercentResistantNumericUpDown;
    internal CheckBox FilterOnLabAndCountryCheckbox;
    internal Button Cancel_Button;
    internal Label AnalysisSummaryMessageLabel;
    internal Label AnalysisInProgressLabel;
    internal CheckBox AdvancedOptionsCheckbox;
    internal Panel MainPanel;
    internal Panel AdvancedOptionsPanel;
    #endregion Controls

    #region Thread
    private BackgroundWorker _workerThread;
    #endregion Thread

    #region Constants
    private const string NoMessageFormatString = "{0}        {1} = {2:#,###}";
    private const string MessageFormatString = "{0} - {1}      {2} = {3:#,###}";
    #endregion Constants

    #region Properties
    private Mode FormMode { get; set; }
    /// <summary>
    /// The data files used for the analysis 
    /// </summary>
    private FileNameInfo[] DataFiles { get; set; } = Array.Empty<FileNameInfo>();
    private bool AutomaticallyRunAndSaveProfiles {get; set;}
    #endregion Properties
    #region Event Handlers
    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
      this.BeginAnalysisButton = new System.Windows.Forms.Button();
      BeginAnalysisButton.Click += BeginAnalysisButton_Click;
      this.MinimumTestedPercentageLabel = new System.Windows.Forms.Label();
      this.MaximumPercentIntermediateLabel = new System.Windows.Forms.Label();
      this.MaximumPercentUnknownLabel = new System.Windows.Forms.Label();
      this.UseEcoliForGramNegativeCheckbox = new System.Windows.Forms.CheckBox();
      this.SpecialExclusionRulesCheckbox = new System.Windows.Forms.CheckBox();
      this.MaximumPercentNSLabel = new System.Windows.Forms.Label();
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox = new System.Windows.Forms.CheckBox();
      this.SelectDataFilesButton = new System.Windows.Forms.Button();
      SelectDataFilesButton.Click += SelectDataFilesButton_Click;
      this.MaximumPercentNotTestedNumericUpDown = new System.Windows.Forms.NumericUpDown();
      this.MaximumPercentIntermediateNumericUpDown = new System.Windows.Forms.NumericUpDown();
      this.MaximumPercentUnknownNumericUpDown = new System.Windows.Forms.NumericUpDown();
      this.MaximumPercentResistantNumericUpDown = new System.Windows.Forms.NumericUpDown();
      this.FilterOnLabAndCountryCheckbox = new System.Windows.Forms.CheckBox();
      this.Cancel_Button = new System.Windows.Forms.Button();
      this.Cancel_Button.Click += Cancel_Button_Click;
      this.AnalysisSummaryMessageLabel = new System.Windows.Forms.Label();
      this.AnalysisInProgressLabel = new System.Windows.Forms.Label();
      this.AdvancedOptionsCheckbox = new System.Windows.Forms.CheckBox();
      this.AdvancedOptionsCheckbox.CheckedChanged += ShowAdvancedOptionsCheckbox_CheckedChanged;
      this.MainPanel = new System.Windows.Forms.Panel();
      this.AdvancedOptionsPanel = new System.Windows.Forms.Panel();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentNotTestedNumericUpDown).BeginInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentIntermediateNumericUpDown).BeginInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentUnknownNumericUpDown).BeginInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentResistantNumericUpDown).BeginInit();
      this.MainPanel.SuspendLayout();
      this.AdvancedOptionsPanel.SuspendLayout();
      this.SuspendLayout();
      // 
      // BeginAnalysisButton
      // 
      this.BeginAnalysisButton.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
      this.BeginAnalysisButton.Location = new System.Drawing.Point(583, 346);
      this.BeginAnalysisButton.Name = "BeginAnalysisButton";
      this.BeginAnalysisButton.Size = new System.Drawing.Size(179, 23);
      this.BeginAnalysisButton.TabIndex = 1;
      this.BeginAnalysisButton.Text = "Begin analysis";
      this.BeginAnalysisButton.UseVisualStyleBackColor = true;
      // 
      // MinimumTestedPercentageLabel
      // 
      this.MinimumTestedPercentageLabel.AutoSize = true;
      this.MinimumTestedPercentageLabel.Location = new System.Drawing.Point(3, 11);
      this.MinimumTestedPercentageLabel.Name = "MinimumTestedPercentageLabel";
      this.MinimumTestedPercentageLabel.Size = new System.Drawing.Size(119, 13);
      this.MinimumTestedPercentageLabel.TabIndex = 6;
      this.MinimumTestedPercentageLabel.Text = "Minimum percent tested";
      // 
      // MaximumPercentIntermediateLabel
      // 
      this.MaximumPercentIntermediateLabel.AutoSize = true;
      this.MaximumPercentIntermediateLabel.Location = new System.Drawing.Point(3, 37);
      this.MaximumPercentIntermediateLabel.Name = "MaximumPercentIntermediateLabel";
      this.MaximumPercentIntermediateLabel.Size = new System.Drawing.Size(150, 13);
      this.MaximumPercentIntermediateLabel.TabIndex = 8;
      this.MaximumPercentIntermediateLabel.Text = "Maximum percent intermediate";
      // 
      // MaximumPercentUnknownLabel
      // 
      this.MaximumPercentUnknownLabel.AutoSize = true;
      this.MaximumPercentUnknownLabel.Location = new System.Drawing.Point(3, 63);
      this.MaximumPercentUnknownLabel.Name = "MaximumPercentUnknownLabel";
      this.MaximumPercentUnknownLabel.Size = new System.Drawing.Size(137, 13);
      this.MaximumPercentUnknownLabel.TabIndex = 10;
      this.MaximumPercentUnknownLabel.Text = "Maximum percent unknown";
      // 
      // UseEcoliForGramNegativeCheckbox
      // 
      this.UseEcoliForGramNegativeCheckbox.AutoSize = true;
      this.UseEcoliForGramNegativeCheckbox.Checked = true;
      this.UseEcoliForGramNegativeCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
      this.UseEcoliForGramNegativeCheckbox.Location = new System.Drawing.Point(6, 131);
      this.UseEcoliForGramNegativeCheckbox.Name = "UseEcoliForGramNegativeCheckbox";
      this.UseEcoliForGramNegativeCheckbox.Size = new System.Drawing.Size(418, 17);
      this.UseEcoliForGramNegativeCheckbox.TabIndex = 5;
      this.UseEcoliForGramNegativeCheckbox.Text = "Use Escherichia coli for the Gram negative profile instead of Klebsiella pneumonia" +
    "e.";
      this.UseEcoliForGramNegativeCheckbox.UseVisualStyleBackColor = true;
      // 
      // SpecialExclusionRulesCheckbox
      // 
      this.SpecialExclusionRulesCheckbox.AutoSize = true;
      this.SpecialExclusionRulesCheckbox.Location = new System.Drawing.Point(6, 154);
      this.SpecialExclusionRulesCheckbox.Name = "SpecialExclusionRulesCheckbox";
      this.SpecialExclusionRulesCheckbox.Size = new System.Drawing.Size(359, 17);
      this.SpecialExclusionRulesCheckbox.TabIndex = 6;
      this.SpecialExclusionRulesCheckbox.Text = "Enable the special exclusion rules for certain organisms and antibiotics.";
      this.SpecialExclusionRulesCheckbox.UseVisualStyleBackColor = true;
      // 
      // MaximumPercentNSLabel
      // 
      this.MaximumPercentNSLabel.AutoSize = true;
      this.MaximumPercentNSLabel.Location = new System.Drawing.Point(3, 89);
      this.MaximumPercentNSLabel.Name = "MaximumPercentNSLabel";
      this.MaximumPercentNSLabel.Size = new System.Drawing.Size(167, 13);
      this.MaximumPercentNSLabel.TabIndex = 14;
      this.MaximumPercentNSLabel.Text = "Maximum percent non-susceptible";
      // 
      // IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox
      // 
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.AutoSize = true;
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Location = new System.Drawing.Point(6, 177);
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Name = "IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox";
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Size = new System.Drawing.Size(496, 17);
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.TabIndex = 7;
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Text = "Ignore the maximum percent non-susceptible for Staphylococcus aureus with Oxacill" +
    "in and Cefoxitin.";
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.UseVisualStyleBackColor = true;
      // 
      // SelectDataFilesButton
      // 
      this.SelectDataFilesButton.Location = new System.Drawing.Point(3, 3);
      this.SelectDataFilesButton.Name = "SelectDataFilesButton";
      this.SelectDataFilesButton.Size = new System.Drawing.Size(254, 23);
      this.SelectDataFilesButton.TabIndex = 0;
      this.SelectDataFilesButton.Text = "Select data files";
      this.SelectDataFilesButton.UseVisualStyleBackColor = true;
      // 
      // MaximumPercentNotTestedNumericUpDown
      // 
      this.MaximumPercentNotTestedNumericUpDown.Location = new System.Drawing.Point(265, 9);
      this.MaximumPercentNotTestedNumericUpDown.Name = "MaximumPercentNotTestedNumericUpDown";
      this.MaximumPercentNotTestedNumericUpDown.Size = new System.Drawing.Size(39, 20);
      this.MaximumPercentNotTestedNumericUpDown.TabIndex = 1;
      this.MaximumPercentNotTestedNumericUpDown.Value = new decimal(new int[] {
                                                                      85,
                                                                      0,
                                                                      0,
                                                                      0});
      // 
      // MaximumPercentIntermediateNumericUpDown
      // 
      this.MaximumPercentIntermediateNumericUpDown.Location = new System.Drawing.Point(265, 35);
      this.MaximumPercentIntermediateNumericUpDown.Name = "MaximumPercentIntermediateNumericUpDown";
      this.MaximumPercentIntermediateNumericUpDown.Size = new System.Drawing.Size(39, 20);
      this.MaximumPercentIntermediateNumericUpDown.TabIndex = 2;
      this.MaximumPercentIntermediateNumericUpDown.Value = new decimal(new int[] {
                                                                      10,
                                                                      0,
                                                                      0,
                                                                      0});
      // 
      // MaximumPercentUnknownNumericUpDown
      // 
      this.MaximumPercentUnknownNumericUpDown.Location = new System.Drawing.Point(265, 61);
      this.MaximumPercentUnknownNumericUpDown.Name = "MaximumPercentUnknownNumericUpDown";
      this.MaximumPercentUnknownNumericUpDown.Size = new System.Drawing.Size(39, 20);
      this.MaximumPercentUnknownNumericUpDown.TabIndex = 3;
      this.MaximumPercentUnknownNumericUpDown.Value = new decimal(new int[] {
                                                                      10,
                                                                      0,
                                                                      0,
                                                                      0});
      // 
      // MaximumPercentResistantNumericUpDown
      // 
      this.MaximumPercentResistantNumericUpDown.Location = new System.Drawing.Point(265, 87);
      this.MaximumPercentResistantNumericUpDown.Name = "MaximumPercentResistantNumericUpDown";
      this.MaximumPercentResistantNumericUpDown.Size = new System.Drawing.Size(39, 20);
      this.MaximumPercentResistantNumericUpDown.TabIndex = 4;
      this.MaximumPercentResistantNumericUpDown.Value = new decimal(new int[] {
                                                                      99,
                                                                      0,
                                                                      0,
                                                                      0});
      // 
      // FilterOnLabAndCountryCheckbox
      // 
      this.FilterOnLabAndCountryCheckbox.AutoSize = true;
      this.FilterOnLabAndCountryCheckbox.Location = new System.Drawing.Point(6, 200);
      this.FilterOnLabAndCountryCheckbox.Name = "FilterOnLabAndCountryCheckbox";
      this.FilterOnLabAndCountryCheckbox.Size = new System.Drawing.Size(229, 17);
      this.FilterOnLabAndCountryCheckbox.TabIndex = 15;
      this.FilterOnLabAndCountryCheckbox.Text = "Use a filter for laboratory and country code.";
      this.FilterOnLabAndCountryCheckbox.UseVisualStyleBackColor = true;
      // 
      // Cancel_Button
      // 
      this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
      this.Cancel_Button.Location = new System.Drawing.Point(398, 346);
      this.Cancel_Button.Name = "Cancel_Button";
      this.Cancel_Button.Size = new System.Drawing.Size(179, 23);
      this.Cancel_Button.TabIndex = 2;
      this.Cancel_Button.Text = "&Cancel";
      this.Cancel_Button.UseVisualStyleBackColor = true;
      // 
      // AnalysisSummaryMessageLabel
      // 
      this.AnalysisSummaryMessageLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
      this.AnalysisSummaryMessageLabel.Location = new System.Drawing.Point(12, 309);
      this.AnalysisSummaryMessageLabel.Name = "AnalysisSummaryMessageLabel";
      this.AnalysisSummaryMessageLabel.Size = new System.Drawing.Size(750, 13);
      this.AnalysisSummaryMessageLabel.TabIndex = 3;
      this.AnalysisSummaryMessageLabel.Text = "Report and macro name";
      this.AnalysisSummaryMessageLabel.Visible = false;
      // 
      // AnalysisInProgressLabel
      // 
      this.AnalysisInProgressLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
      this.AnalysisInProgressLabel.Location = new System.Drawing.Point(12, 330);
      this.AnalysisInProgressLabel.Name = "AnalysisInProgressLabel";
      this.AnalysisInProgressLabel.Size = new System.Drawing.Size(750, 13);
      this.AnalysisInProgressLabel.TabIndex = 4;
      this.AnalysisInProgressLabel.Text = "Analysis in progres...";
      this.AnalysisInProgressLabel.Visible = false;
      // 
      // AdvancedOptionsCheckbox
      // 
      this.AdvancedOptionsCheckbox.AutoSize = true;
      this.AdvancedOptionsCheckbox.Location = new System.Drawing.Point(3, 32);
      this.AdvancedOptionsCheckbox.Name = "AdvancedOptionsCheckbox";
      this.AdvancedOptionsCheckbox.Size = new System.Drawing.Size(112, 17);
      this.AdvancedOptionsCheckbox.TabIndex = 1;
      this.AdvancedOptionsCheckbox.Text = "Advanced options";
      this.AdvancedOptionsCheckbox.UseVisualStyleBackColor = true;
      // 
      // MainPanel
      // 
      this.MainPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.MainPanel.Controls.Add(this.AdvancedOptionsCheckbox);
      this.MainPanel.Controls.Add(this.AdvancedOptionsPanel);
      this.MainPanel.Controls.Add(this.SelectDataFilesButton);
      this.MainPanel.Location = new System.Drawing.Point(12, 12);
      this.MainPanel.Name = "MainPanel";
      this.MainPanel.Size = new System.Drawing.Size(750, 287);
      this.MainPanel.TabIndex = 17;
      // 
      // AdvancedOptionsPanel
      // 
      this.AdvancedOptionsPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.AdvancedOptionsPanel.Controls.Add(this.UseEcoliForGramNegativeCheckbox);
      this.AdvancedOptionsPanel.Controls.Add(this.MinimumTestedPercentageLabel);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentNSLabel);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentIntermediateLabel);
      this.AdvancedOptionsPanel.Controls.Add(this.FilterOnLabAndCountryCheckbox);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentUnknownLabel);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentNotTestedNumericUpDown);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentUnknownNumericUpDown);
      this.AdvancedOptionsPanel.Controls.Add(this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentResistantNumericUpDown);
      this.AdvancedOptionsPanel.Controls.Add(this.SpecialExclusionRulesCheckbox);
      this.AdvancedOptionsPanel.Controls.Add(this.MaximumPercentIntermediateNumericUpDown);
      this.AdvancedOptionsPanel.Enabled = false;
      this.AdvancedOptionsPanel.Location = new System.Drawing.Point(3, 55);
      this.AdvancedOptionsPanel.Name = "AdvancedOptionsPanel";
      this.AdvancedOptionsPanel.Size = new System.Drawing.Size(744, 229);
      this.AdvancedOptionsPanel.TabIndex = 0;
      // 
      // ProfileConfigurationForm
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.AutoSize = true;
      this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.ClientSize = new System.Drawing.Size(774, 381);
      this.Controls.Add(this.MainPanel);
      this.Controls.Add(this.AnalysisInProgressLabel);
      this.Controls.Add(this.AnalysisSummaryMessageLabel);
      this.Controls.Add(this.Cancel_Button);
      this.Controls.Add(this.BeginAnalysisButton);
      this.Name = "ProfileConfigurationForm";
      this.Text = "Automatic antibiotic profile configuration";
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentNotTestedNumericUpDown).EndInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentIntermediateNumericUpDown).EndInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentUnknownNumericUpDown).EndInit();
      ((System.ComponentModel.ISupportInitialize)this.MaximumPercentResistantNumericUpDown).EndInit();
      this.MainPanel.ResumeLayout(false);
      this.MainPanel.PerformLayout();
      this.AdvancedOptionsPanel.ResumeLayout(false);
      this.AdvancedOptionsPanel.PerformLayout();
      this.Load += FormLoadHandler;
      this.Closing += CancelThreadOnFormClose;
      this.ResumeLayout(false);
    }

    private void FormLoadHandler(object s, EventArgs e)
    {
      modAnalysisRoutines.ReportSummaryProgressMessage += HandleSummaryProgressMessage;
      modAnalysisRoutines.ReportProgress += AnalysisProgressEventHandler;
      modAnalysisRoutines.ReportCompletion += AnalysisCompletionEventHandler;
      AdvancedOptionsCheckbox.Checked = false;

      if(AutomaticallyRunAndSaveProfiles)
      {
        BeginAnalysisButton.PerformClick();
      }
    }


    private void RunAnalyses(object s, DoWorkEventArgs e)
    {
      Thread.CurrentThread.CurrentCulture = (CultureInfo)e.Argument;
      Thread.CurrentThread.CurrentUICulture = (CultureInfo)e.Argument;
      if(Globals.CancelAnalysis)
        return;
      
      //clean up the temporary files before running the analysis
      FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
      var intermediateProfileData = GenerateProfiles(DataFiles)
      ;
      e.Result = intermediateProfileData;
    }

    private void WorkerThreadCompleted(object s, RunWorkerCompletedEventArgs e)
    {
      if(_workerThread != null)
      {
        _workerThread.DoWork -= RunAnalyses;
        _workerThread.RunWorkerCompleted -= WorkerThreadCompleted;
        _workerThread.Dispose();
        _workerThread = null;
      }

      if(!IsDisposed)
      {
        if(e.Error != null)
        {
          bool ErrorMessage = false;
          modMiscellaneous.SystemErrorHandler(e.Error, "WorkerThreadCompleted", "ProfileConfigurationForm", false, ref ErrorMessage, false);
        }

        BeginInvoke(new System.Action(
          () =>
          {
            if(e.Cancelled || e.Error != null || Globals.CancelAnalysis)
            {
              ToggleControls(true);
              return;
            }


            DataTable intermediateProfileData = (DataTable)e.Result;
            string laboratoryCode = string.Empty;
            string countryCode = string.Empty;
            if(FormMode == Mode.SingleLab)
            {
              laboratoryCode = Globals.Laboratory.LaboratoryCode;
              countryCode = Globals.Laboratory.CountryCode;
            }
            if (intermediateProfileData != null)
            {
              if(AutomaticallyRunAndSaveProfiles)
              {
                //group the profiles
                var profileData = ProfileSelectionForm.GenerateGroupedDisplay(intermediateProfileData, Globals.s_applicationConfigPath, laboratoryCode, countryCode);
                if(profileData.Rows.Count > 0)
                {
                    ProfileExporter.UpdateCurrentInstance(profileData, Globals.s_profileNames, 20, Globals.s_labDrugs,
                      ref Globals.s_profileDrugs, ref Globals.s_numProfileDrugsPrimary, ref Globals.s_numProfileDrugsTotal);
                  DialogResult = DialogResult.OK;
                }
              }
              else
              {
                //show the ProfileSelectionForm
                using (ProfileSelectionForm profileSelectionForm = new ProfileSelectionForm(intermediateProfileData,
                  Globals.s_applicationConfigPath, laboratoryCode, countryCode))
                {
                  if (FormHelper.ShowModalChild(this, profileSelectionForm) == DialogResult.OK)
                  {
                    var profileData = profileSelectionForm.RetrieveGroupings();

                    switch (FormMode)
                    {
                      case Mode.SingleLab:
                        ProfileExporter.UpdateCurrentInstance(profileData, Globals.s_profileNames, 20, Globals.s_labDrugs,
                          ref Globals.s_profileDrugs, ref Globals.s_numProfileDrugsPrimary, ref Globals.s_numProfileDrugsTotal);
                        MessageBox.Show(Resources.TheAntibioticProfilesHaveBeenUpdated);
                        break;
                      case Mode.MultiLab:
                        throw new NotImplementedException("Multi-lab configuration is not supported.");
                    }

                    DialogResult = DialogResult.OK;
                  }
                }
              }
            }
            else
            {
              if(!AutomaticallyRunAndSaveProfiles)
              {
                MessageBox.Show(Resources.TheAnalysisProducedNoResults);
              }
            }

            this.Close();
          }));
      }
    }

    private DataTable GenerateProfiles(FileNameInfo[] dataFiles)
    {
      bool saveBatchMode = Globals.s_batchMode;
      try
      {
        Globals.s_batchMode = true;

        //run the analysis to generate the intermediate tables
        string intermediateTableFilename = $"{Guid.NewGuid()}.sqlite";
        FileHelper.AddTempFile(intermediateTableFilename, Globals.s_tempFiles, Globals.TemporaryFilesPath, null);

        //Temporarily save the user's configurations
        int[,] currentProfileConfigurations = new int[Globals.s_profileDrugs.GetLength(0),Globals.s_profileDrugs.GetLength(1)];
        Array.Copy(Globals.s_profileDrugs, currentProfileConfigurations, Globals.s_profileDrugs.Length);

        try
        {
          RunProfileAnalysis(dataFiles, intermediateTableFilename);
        }
        finally
        {
          //Restore the user's configurations
          Array.Copy(currentProfileConfigurations, Globals.s_profileDrugs, currentProfileConfigurations.Length);
        }

        //create the indexes
        string intermediateTablesPathAndFilename = Globals.TemporaryFilesPath + intermediateTableFilename;
        ProfileDatabaseIndexer.CreateProfileIndexes(intermediateTablesPathAndFilename);

        //run the routine to generate the profiles
        int minPercentTested = Convert.ToInt32(MaximumPercentNotTestedNumericUpDown.Value);
        int maxPercentIntermediate = Convert.ToInt32(MaximumPercentIntermediateNumericUpDown.Value);
        int maxPercentUnknown = Convert.ToInt32(MaximumPercentUnknownNumericUpDown.Value);
        int maxPercentNonSusceptible = Convert.ToInt32(MaximumPercentResistantNumericUpDown.Value);
        ProfileGenerator profileGenerator = new ProfileGenerator(intermediateTablesPathAndFilename,
          Globals.s_applicationConfigPath, Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode,
          minPercentTested, maxPercentIntermediate, maxPercentUnknown, maxPercentNonSusceptible,
          UseEcoliForGramNegativeCheckbox.Checked, 
          SpecialExclusionRulesCheckbox.Checked, 
          IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Checked
          );
        return profileGenerator.GenerateProfileDataTable();
      }
      finally 
      {
        Globals.s_batchMode = saveBatchMode;
      }
    }

    private void RunProfileAnalysis(FileNameInfo[] dataFiles, string outputFileName)
    {

      //export options
      AnalysisExportFiles analysisExportFiles = new AnalysisExportFiles();
      analysisExportFiles.NumExportFiles = 1;
      analysisExportFiles.OutputFileFormat = DataFileFormats.SQLite;
      analysisExportFiles.FirstExportFilePath = Globals.TemporaryFilesPath;
      analysisExportFiles.FirstExportFileName = outputFileName;

      //set up the data filters
      CoreFieldPositions coreFieldPositions = new CoreFieldPositions();
      coreFieldPositions.FindStandardFields(Globals.s_labDataFields, 1);
      Criteria[] filterCriteria = new Criteria[1];
      if (FilterOnLabAndCountryCheckbox.Checked)
      {
        filterCriteria = new Criteria[3];
        filterCriteria[1].FieldName = TorroTec.CommonFields.Hidden.Laboratory;
        filterCriteria[1].VariableFieldNumber = coreFieldPositions.Laboratory;
        filterCriteria[1].TextValues = "\t" + Globals.Laboratory.LaboratoryCode + "\t";
        filterCriteria[2].FieldName = TorroTec.CommonFields.Hidden.Country_A;
        filterCriteria[2].VariableFieldNumber = coreFieldPositions.Country;
        filterCriteria[2].TextValues = "\t" + Globals.Laboratory.CountryCode + "\t";
      }

      ReportComponent[] RequestedReportList = new ReportComponent[1];
      bool[] MultiReportOption = new bool[1];
      if (Globals.CancelAnalysis == false)
      {
        modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
        Globals.s_saTScanClusterCount = 0;//save time dont attempt to produce SATScan files
        string calnevioReportMacroName = "QUICK_ANALYSIS";
        string calnevioReportMacroPathAndFilename = Globals.ApplicationStandardReportsMacroTemplatePath + "Shared\\";
        OutputModes outputMode = OutputModes.File;
        bool showAdvancedExportOptions = true;
        bool addAnalysisField = true;
        int combineDataFilesOption = 0;
        modAnalysisRoutines.MacroAnalyses.ReadRunReport(ref calnevioReportMacroName, ref calnevioReportMacroPathAndFilename,
          ProfileGenerator.ProfileGeneratorReportName, ref RequestedReportList, ref MultiReportOption, 
          ref dataFiles, ref filterCriteria, ref outputMode, ref analysisExportFiles, ref showAdvancedExportOptions,
          ref addAnalysisField, ref combineDataFilesOption);
      }
    }

    private void HandleSummaryProgressMessage(string summaryProgressMessage)
    {
      if(!IsDisposed)
      {
        BeginInvoke(new System.Action(
          () =>
          {
            AnalysisSummaryMessageLabel.Text = summaryProgressMessage;
          }));
      }
    }

    private void SelectDataFilesButton_Click(object sender, EventArgs e)
    {
      using (FileSelection FileSelector = new FileSelection(DataFiles, DataFileFormats.CALNEVIO, Globals.s_applicationDataPathCurrent,
        Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, false, false, true,
        Globals.s_dataFileFavorites))
      {
        if (FormHelper.ShowModalChild(this, FileSelector, false) == DialogResult.OK)
        {
          FileNameInfo[] inputFiles = DataFiles;
          var filterInfo = "";
          var excludeMarkedAsSkip = false;
          FileSelector.RetrieveFormOptions(ref inputFiles, ref filterInfo, ref excludeMarkedAsSkip, ref Globals.s_dataFileFavorites);
          DataFiles = inputFiles;
        }
      }
    }

    private void BeginAnalysisButton_Click(object sender, EventArgs e)
    {
      if (DataFiles.Count() == 0)
      {
        MessageBox.Show(Resources.SelectTheDataFilesThatYouWantToIncludeInTheAnalysis);
        return;
      }
      ToggleControls(false);
      Globals.s_userRequestedCancellation = false;
      Globals.CancelAnalysis = false;
      Globals.s_saTScanClusterCount = 0;
      Globals.s_quickAnalysisRunning = true;
      _workerThread = new BackgroundWorker();
      _workerThread.DoWork += RunAnalyses;
      _workerThread.RunWorkerCompleted += WorkerThreadCompleted;
      _workerThread.RunWorkerAsync(Application.CurrentCulture);
    }

    private void Cancel_Button_Click(object sender, EventArgs e)
    {
      if (_workerThread != null && _workerThread.IsBusy && !Globals.CancelAnalysis)
      {
        AskCancel();
        return;
      }
      Close();
    }

    private void ShowAdvancedOptionsCheckbox_CheckedChanged(object sender, EventArgs e)
    {
      CheckBox chk = (CheckBox)sender;
      AdvancedOptionsPanel.Enabled = chk.Checked;
    }

    private void CancelThreadOnFormClose(object s, CancelEventArgs e)
    {
      if (_workerThread != null && _workerThread.IsBusy && !Globals.CancelAnalysis)
      {
        if (!AskCancel())
        {
          e.Cancel = true;
          return;
        }
      }

      modAnalysisRoutines.ReportSummaryProgressMessage -= HandleSummaryProgressMessage;
      modAnalysisRoutines.ReportProgress -= AnalysisProgressEventHandler;
      modAnalysisRoutines.ReportCompletion -= AnalysisCompletionEventHandler;

      CALNEVIO_MainForm mainForm = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
      if (mainForm != null)
      {
        mainForm.SetMenuVisibility();
      }

      Globals.s_calnevioSection = string.Empty;
    }

    private void ToggleControls(bool enabled)
    {
      BeginAnalysisButton.Enabled = enabled;
      MainPanel.Enabled = enabled;

      AnalysisSummaryMessageLabel.Visible = !enabled;
      AnalysisInProgressLabel.Visible = !enabled;

      if (enabled)
        Cursor = Cursors.Arrow;
      else
        Cursor = Cursors.WaitCursor;
    }

    private bool AskCancel()
    {
      if (MessageBox.Show(Resources.DoYouWantToCancelTheAnalysis, Resources.Cancel, MessageBoxButtons.YesNo) == DialogResult.Yes)
      {
        Cancel_Button.Enabled = false;

        Globals.s_userRequestedCancellation = true;
        return true;
      }
      return false;
    }

    private void AnalysisProgressEventHandler(bool analyzingData, string progressMessage, long rowCount)
    {
      BeginInvoke(new System.Action(
        () =>
        {
          string progressString;

          if (analyzingData)
          {
            if (rowCount < 0L)
            {
              if (string.IsNullOrWhiteSpace(progressMessage))
              {
                progressString = Resources.AnalysisInProgress;
              }
              else
              {
                progressString = progressMessage;
              }
            }
            else
            {
              if (string.IsNullOrWhiteSpace(progressMessage))
              {
                progressString = string.Format(NoMessageFormatString, Resources.AnalysisInProgress, Resources.NumberOfRecords, rowCount);
              }
              else
              {
                progressString = string.Format(MessageFormatString, Resources.AnalysisInProgress, progressMessage, Resources.NumberOfRecords, rowCount);
              }
            }
          }
          else
          {
            progressString = string.Format(MessageFormatString, Resources.ReadingFile, progressMessage, Resources.NumberOfRecords, rowCount);
          }

          AnalysisInProgressLabel.Text = progressString;
        }));

    }

    private void AnalysisCompletionEventHandler(bool analyzingData, long total)
    {
      if (!IsDisposed)
      {
        BeginInvoke(new System.Action(
          () =>
          {
            string progressString;
            if (analyzingData)
            {
              progressString = Resources.AnalysisFinished;
            }
            else
            {
              progressString = Resources.ReadingFile;
            }
            AnalysisInProgressLabel.Text = string.Format(NoMessageFormatString, progressString, Resources.Total, total);
          }));
      }
    }

    #endregion Event Handlers

    protected override void ApplyTranslations()
    {
      this.Text = TorroTec.TorroTec_Resources.Resources.AutomaticAntibioticProfileConfiguration;
      this.SelectDataFilesButton.Text = TorroTec.TorroTec_Resources.Resources.SelectDataFiles;
      this.AdvancedOptionsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.AdvancedOptions;
      this.MinimumTestedPercentageLabel.Text = TorroTec.TorroTec_Resources.Resources.MinimumPercentTested;
      this.MaximumPercentIntermediateLabel.Text = TorroTec.TorroTec_Resources.Resources.MaximumPercentIntermediate;
      this.MaximumPercentUnknownLabel.Text = TorroTec.TorroTec_Resources.Resources.MaximumPercentUnknown;
      this.MaximumPercentNSLabel.Text = TorroTec.TorroTec_Resources.Resources.MaximumPercentNonSusceptible;
      this.UseEcoliForGramNegativeCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseEscherichiaColiForTheGram;
      this.SpecialExclusionRulesCheckbox.Text = TorroTec.TorroTec_Resources.Resources.EnableTheSpecialExclusionRulesForCertainOrganismsAndAntibiotics;
      this.IgnoreMaximumResistanceFor_sau_OXA_FOX_Checkbox.Text = TorroTec.TorroTec_Resources.Resources.IgnoreTheMaximumPercentNonSusceptibleFor;
      this.FilterOnLabAndCountryCheckbox.Text = TorroTec.TorroTec_Resources.Resources.UseAFilterForLaboratoryAndCountryCode;
      this.Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
      this.BeginAnalysisButton.Text = TorroTec.TorroTec_Resources.Resources.BeginAnalysis1;
      this.AnalysisSummaryMessageLabel.Text = string.Empty;
      this.AnalysisInProgressLabel.Text = string.Empty;
    }
  }
}
