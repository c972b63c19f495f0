/*
 * Collects a macro name and the sections to include, then saves the macro to a file the user
 * picks. The caller calls LoadForm with a folder first and, after the dialog returns OK, reads the
 * saved path from RetrieveMacroName. Typing a name enables the options group and Save. Save adds
 * the macro extension, shows a SaveFileDialog, writes the checkbox choices through
 * modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters, and closes the form with OK.
 * Cancel closes it with Cancel without writing anything.
 */
using System.Windows.Forms;

namespace CALNEVIO
{
    internal class NewMacroCreationForm : TorroTec.FormTemplate
    {
        // The IContainer is used for disposing of the components
        private System.ComponentModel.IContainer components;

        // Creating the components
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.TextBox txtMacroName;
        /// <summary>
        /// Setting DialogResult to Cancel, and making this the form's CancelButton, lets the button
        /// and the Escape key close the dialog without a click handler.
        /// </summary>
        public System.Windows.Forms.Button cmdCancel;
        /// <summary>
        /// This is the form's AcceptButton, so Enter runs the same save as a click. It sets no
        /// DialogResult, so the form stays open when the file dialog is cancelled.
        /// </summary>
        public System.Windows.Forms.Button cmdSave;
        /// <summary>
        /// All seven section checkboxes start checked. Each one maps to one MacroSaveSelections
        /// field in cmdSave_Click, and this one maps to IsolateAlerts.
        /// </summary>
        public System.Windows.Forms.CheckBox chkMicrobiologicalAlerts;
        public System.Windows.Forms.CheckBox chkLab;
        public System.Windows.Forms.CheckBox chkOutput;
        public System.Windows.Forms.CheckBox chkDataFiles;
        public System.Windows.Forms.CheckBox chkIsolates;
        public System.Windows.Forms.CheckBox chkOrganisms;
        public System.Windows.Forms.CheckBox chkAnalysisType;
        public System.Windows.Forms.Label lblSaveInstructions;
        /// <summary>
        /// The group starts disabled. txtMacroName_TextChanged enables it only while the name box
        /// holds some text.
        /// </summary>
        public System.Windows.Forms.GroupBox OptionsFrame;
        public System.Windows.Forms.Label Label2;

        /// <summary>
        /// The folder location where the macro is to be saved
        /// </summary>
        private string MacroFolderPath { get; set; } = string.Empty;

        /// <summary>
        /// The final saved path of the macro
        /// </summary>
        private string SelectedMacro { get; set; } = string.Empty;

        [System.Diagnostics.DebuggerNonUserCode()]
        public NewMacroCreationForm()
        {
            // Every control field is null until this call creates it.
            this.InitializeComponent();
        }
        #region Windows Form Designer generated code

        /// <summary>
        /// Dispose of any used resources
        /// </summary>
        /// <param name="Disposing">Wether of not the components are still in use</param>
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            // The container owns ToolTip1, so disposing it also disposes the tooltip.
            if (Disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// New Macro Creation Form Initializer
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NewMacroCreationForm));
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.txtMacroName = new System.Windows.Forms.TextBox();
            this.txtMacroName.TextChanged += new System.EventHandler(this.txtMacroName_TextChanged);
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdSave = new System.Windows.Forms.Button();
            this.cmdSave.Click += new System.EventHandler(this.cmdSave_Click);
            this.OptionsFrame = new System.Windows.Forms.GroupBox();
            this.chkMicrobiologicalAlerts = new System.Windows.Forms.CheckBox();
            this.chkLab = new System.Windows.Forms.CheckBox();
            this.chkOutput = new System.Windows.Forms.CheckBox();
            this.chkDataFiles = new System.Windows.Forms.CheckBox();
            this.chkIsolates = new System.Windows.Forms.CheckBox();
            this.chkOrganisms = new System.Windows.Forms.CheckBox();
            this.chkAnalysisType = new System.Windows.Forms.CheckBox();
            this.lblSaveInstructions = new System.Windows.Forms.Label();
            this.Label2 = new System.Windows.Forms.Label();
            this.OptionsFrame.SuspendLayout();
            this.SuspendLayout();
            this.txtMacroName.AcceptsReturn = true;
            this.txtMacroName.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.txtMacroName.BackColor = System.Drawing.SystemColors.Window;
            this.txtMacroName.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.txtMacroName.Font = this.Font;
            this.txtMacroName.ForeColor = System.Drawing.SystemColors.WindowText;
            this.txtMacroName.Location = new System.Drawing.Point(12, 29);
            this.txtMacroName.MaxLength = 0;
            this.txtMacroName.Name = "txtMacroName";
            this.txtMacroName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.txtMacroName.Size = new System.Drawing.Size(385, 20);
            this.txtMacroName.TabIndex = 0;
            this.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCancel.DialogResult = DialogResult.Cancel;
            this.cmdCancel.Font = this.Font;
            this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCancel.Location = new System.Drawing.Point(303, 91);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCancel.Size = new System.Drawing.Size(94, 25);
            this.cmdCancel.TabIndex = 3;
            this.cmdCancel.Text = "&Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdSave.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.cmdSave.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSave.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSave.Font = this.Font;
            this.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSave.Location = new System.Drawing.Point(303, 60);
            this.cmdSave.Name = "cmdSave";
            this.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSave.Size = new System.Drawing.Size(94, 25);
            this.cmdSave.TabIndex = 2;
            this.cmdSave.Text = "&Save";
            this.cmdSave.UseVisualStyleBackColor = true;
            this.OptionsFrame.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.OptionsFrame.BackColor = System.Drawing.SystemColors.Control;
            this.OptionsFrame.Controls.Add(this.chkMicrobiologicalAlerts);
            this.OptionsFrame.Controls.Add(this.chkLab);
            this.OptionsFrame.Controls.Add(this.chkOutput);
            this.OptionsFrame.Controls.Add(this.chkDataFiles);
            this.OptionsFrame.Controls.Add(this.chkIsolates);
            this.OptionsFrame.Controls.Add(this.chkOrganisms);
            this.OptionsFrame.Controls.Add(this.chkAnalysisType);
            this.OptionsFrame.Controls.Add(this.lblSaveInstructions);
            this.OptionsFrame.Enabled = false;
            this.OptionsFrame.Font = this.Font;
            this.OptionsFrame.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OptionsFrame.Location = new System.Drawing.Point(12, 55);
            this.OptionsFrame.Name = "OptionsFrame";
            this.OptionsFrame.Padding = new System.Windows.Forms.Padding(0);
            this.OptionsFrame.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OptionsFrame.Size = new System.Drawing.Size(285, 210);
            this.OptionsFrame.TabIndex = 1;
            this.OptionsFrame.TabStop = false;
            this.chkMicrobiologicalAlerts.BackColor = System.Drawing.SystemColors.Control;
            this.chkMicrobiologicalAlerts.Checked = true;
            this.chkMicrobiologicalAlerts.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMicrobiologicalAlerts.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkMicrobiologicalAlerts.Font = this.Font;
            this.chkMicrobiologicalAlerts.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkMicrobiologicalAlerts.Location = new System.Drawing.Point(20, 183);
            this.chkMicrobiologicalAlerts.Name = "chkMicrobiologicalAlerts";
            this.chkMicrobiologicalAlerts.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkMicrobiologicalAlerts.Size = new System.Drawing.Size(251, 21);
            this.chkMicrobiologicalAlerts.TabIndex = 6;
            this.chkMicrobiologicalAlerts.Text = "Microbiological alerts";
            this.chkMicrobiologicalAlerts.UseVisualStyleBackColor = true;
            this.chkLab.BackColor = System.Drawing.SystemColors.Control;
            this.chkLab.Checked = true;
            this.chkLab.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkLab.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkLab.Font = this.Font;
            this.chkLab.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkLab.Location = new System.Drawing.Point(20, 40);
            this.chkLab.Name = "chkLab";
            this.chkLab.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkLab.Size = new System.Drawing.Size(251, 21);
            this.chkLab.TabIndex = 0;
            this.chkLab.Text = "Laboratory";
            this.chkLab.UseVisualStyleBackColor = true;
            this.chkOutput.BackColor = System.Drawing.SystemColors.Control;
            this.chkOutput.Checked = true;
            this.chkOutput.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkOutput.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkOutput.Font = this.Font;
            this.chkOutput.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkOutput.Location = new System.Drawing.Point(20, 159);
            this.chkOutput.Name = "chkOutput";
            this.chkOutput.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkOutput.Size = new System.Drawing.Size(251, 21);
            this.chkOutput.TabIndex = 5;
            this.chkOutput.Text = "Ou&tput";
            this.chkOutput.UseVisualStyleBackColor = true;
            this.chkDataFiles.BackColor = System.Drawing.SystemColors.Control;
            this.chkDataFiles.Checked = true;
            this.chkDataFiles.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkDataFiles.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkDataFiles.Font = this.Font;
            this.chkDataFiles.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkDataFiles.Location = new System.Drawing.Point(20, 136);
            this.chkDataFiles.Name = "chkDataFiles";
            this.chkDataFiles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkDataFiles.Size = new System.Drawing.Size(251, 21);
            this.chkDataFiles.TabIndex = 4;
            this.chkDataFiles.Text = "&Data files";
            this.chkDataFiles.UseVisualStyleBackColor = true;
            this.chkIsolates.BackColor = System.Drawing.SystemColors.Control;
            this.chkIsolates.Checked = true;
            this.chkIsolates.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIsolates.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkIsolates.Font = this.Font;
            this.chkIsolates.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkIsolates.Location = new System.Drawing.Point(20, 112);
            this.chkIsolates.Name = "chkIsolates";
            this.chkIsolates.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkIsolates.Size = new System.Drawing.Size(251, 21);
            this.chkIsolates.TabIndex = 3;
            this.chkIsolates.Text = "&Isolates";
            this.chkIsolates.UseVisualStyleBackColor = true;
            this.chkOrganisms.BackColor = System.Drawing.SystemColors.Control;
            this.chkOrganisms.Checked = true;
            this.chkOrganisms.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkOrganisms.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkOrganisms.Font = this.Font;
            this.chkOrganisms.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkOrganisms.Location = new System.Drawing.Point(20, 88);
            this.chkOrganisms.Name = "chkOrganisms";
            this.chkOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkOrganisms.Size = new System.Drawing.Size(251, 21);
            this.chkOrganisms.TabIndex = 2;
            this.chkOrganisms.Text = "&Organisms";
            this.chkOrganisms.UseVisualStyleBackColor = true;
            this.chkAnalysisType.BackColor = System.Drawing.SystemColors.Control;
            this.chkAnalysisType.Checked = true;
            this.chkAnalysisType.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAnalysisType.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkAnalysisType.Font = this.Font;
            this.chkAnalysisType.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkAnalysisType.Location = new System.Drawing.Point(20, 64);
            this.chkAnalysisType.Name = "chkAnalysisType";
            this.chkAnalysisType.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkAnalysisType.Size = new System.Drawing.Size(251, 21);
            this.chkAnalysisType.TabIndex = 1;
            this.chkAnalysisType.Text = "&Analysis type and options";
            this.chkAnalysisType.UseVisualStyleBackColor = true;
            this.lblSaveInstructions.BackColor = System.Drawing.SystemColors.Control;
            this.lblSaveInstructions.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblSaveInstructions.Font = this.Font;
            this.lblSaveInstructions.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSaveInstructions.Location = new System.Drawing.Point(8, 16);
            this.lblSaveInstructions.Name = "lblSaveInstructions";
            this.lblSaveInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblSaveInstructions.Size = new System.Drawing.Size(265, 33);
            this.lblSaveInstructions.TabIndex = 3;
            this.lblSaveInstructions.Text = "What information do you want to save?";
            this.Label2.BackColor = System.Drawing.SystemColors.Control;
            this.Label2.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label2.Font = this.Font;
            this.Label2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label2.Location = new System.Drawing.Point(12, 9);
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label2.Size = new System.Drawing.Size(154, 17);
            this.Label2.TabIndex = 0;
            this.Label2.Text = "&Macro name";
            this.AcceptButton = this.cmdSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new System.Drawing.Size(409, 277);
            this.Controls.Add(this.txtMacroName);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdSave);
            this.Controls.Add(this.OptionsFrame);
            this.Controls.Add(this.Label2);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Location = new System.Drawing.Point(4, 23);
            this.Name = "NewMacroCreationForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Save macro";
            this.OptionsFrame.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion Windows Form Designer generated code

        /// <summary>
        /// Translates strings on this form
        /// </summary>
        protected override void ApplyTranslations()
        {
            // This replaces the designer's fixed English captions with resource strings, so it
            // must run after InitializeComponent has created the controls.
            this.Text = TorroTec.TorroTec_Resources.Resources.SaveMacro;
            this.cmdCancel.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
            this.cmdSave.Text = TorroTec.TorroTec_Resources.Resources.Save1;
            this.chkMicrobiologicalAlerts.Text = TorroTec.TorroTec_Resources.Resources.MicrobiologicalAlerts;
            this.chkLab.Text = TorroTec.TorroTec_Resources.Resources.Laboratory;
            this.chkOutput.Text = TorroTec.TorroTec_Resources.Resources.Output1;
            this.chkDataFiles.Text = TorroTec.TorroTec_Resources.Resources.DataFiles1;
            this.chkIsolates.Text = TorroTec.TorroTec_Resources.Resources.Isolates1;
            this.chkOrganisms.Text = TorroTec.TorroTec_Resources.Resources.Organisms1;
            this.lblSaveInstructions.Text = TorroTec.TorroTec_Resources.Resources.WhatInformationDoYouWantToSave;
            this.chkAnalysisType.Text = TorroTec.TorroTec_Resources.Resources.AnalysisTypeAndOptions1;
            this.Label2.Text = TorroTec.TorroTec_Resources.Resources.MacroName1;
        }

        /// <summary>
        /// Sets the folder location where the macro is to be saved
        /// </summary>
        /// <param name="TheMacroPath">The folder location to save the macro.</param>
        public void LoadForm(string TheMacroPath)
        {
            // The folder seeds Globals.s_commonDialogPath and is the fallback path. The dialog
            // itself opens in Globals.s_applicationMacroPathCurrent.
            this.MacroFolderPath = TheMacroPath;
        }

        /// <summary>
        /// Gets the macro name
        /// </summary>
        public string RetrieveMacroName()
        {
            // This holds the full folder-plus-file path. It stays empty unless a save has
            // completed.
            return SelectedMacro;
        }

        /// <summary>
        /// Check if the enter macro name is valid. Disable and Enable Macro option frame and save button
        /// </summary>
        private void txtMacroName_TextChanged(object eventSender, System.EventArgs eventArgs)
        {
            // Text that is only spaces still counts as set, because this test is IsNullOrEmpty.
            // For example, "  " enables Save.
            bool isMacroNameSet = !string.IsNullOrEmpty(txtMacroName.Text);

            this.cmdSave.Enabled = isMacroNameSet;
            this.OptionsFrame.Enabled = isMacroNameSet;
        }

        /// <summary>
        /// Invoke save dialog to select the folder to save macro
        /// </summary>
        private void cmdSave_Click(System.Object sender, System.EventArgs e)
        {
            Globals.s_commonDialogPath = MacroFolderPath;
            string macroPath = MacroFolderPath;
            string macroName;
            // The check ignores case and trims the name first. For example, "Weekly" becomes
            // "Weekly" plus TorroTec.FileExtensions.Macro, and a name already ending in that
            // extension is kept as trimmed.
            if (!txtMacroName.Text.Trim().EndsWith(TorroTec.FileExtensions.Macro, System.StringComparison.InvariantCultureIgnoreCase))
            {
                macroName = txtMacroName.Text.Trim() + TorroTec.FileExtensions.Macro;
            }
            else
            {
                macroName = txtMacroName.Text.Trim();
            }
            // Execute the save file dialog
            try
            {
                // The finally block restores the cursor even if the dialog throws.
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                using (SaveFileDialog fileDialog = new System.Windows.Forms.SaveFileDialog())
                {
                    fileDialog.AddExtension = true;
                    fileDialog.Filter = $"{TorroTec.TorroTec_Resources.Resources.MacroFiles}|*.mcr|{TorroTec.TorroTec_Resources.Resources.AllFiles}|*.*";
                    fileDialog.InitialDirectory = Globals.s_applicationMacroPathCurrent;
                    fileDialog.FileName = macroName;
                    // The dialog does not ask before overwriting. An existing file is handled
                    // later by TorroTec.FileHelper.ReplaceFile.
                    fileDialog.OverwritePrompt = false;
                    if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        // The trailing backslash lets macroPath + macroName rebuild the full path.
                        // For example, "D\a.mcr" splits into "D\" and "a.mcr".
                        macroPath = $"{System.IO.Path.GetDirectoryName(fileDialog.FileName)}\\";
                        macroName = System.IO.Path.GetFileName(fileDialog.FileName);
                    }
                    else
                    {
                        // Clearing both parts makes the check below skip the write, so the form
                        // stays open.
                        macroName = "";
                        macroPath = "";
                    }
                }
            }
            finally
            {
                this.Cursor = System.Windows.Forms.Cursors.Arrow;
            }

            // Save the contents of the file to a new file or to a selected position
            if (!string.IsNullOrEmpty(macroPath + macroName))
            {
                // An existing file is passed to ReplaceFile before the StreamWriter opens that
                // path.
                if (System.IO.File.Exists(macroPath + macroName))
                {
                    TorroTec.FileHelper.ReplaceFile(macroPath, macroName, true);
                }
                // The description is the untrimmed text box content, while the file name was
                // trimmed.
                var macroDescription = txtMacroName.Text;

                // ToBoolean maps any nonzero CheckState to true. Checked and Indeterminate become
                // true, and Unchecked becomes false.
                MacroSaveSelections macroSavingSelections = default;
                macroSavingSelections.Laboratory = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkLab.CheckState);
                macroSavingSelections.AnalysisType = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkAnalysisType.CheckState);
                macroSavingSelections.Organisms = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkOrganisms.CheckState);
                macroSavingSelections.Isolates = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkIsolates.CheckState);
                macroSavingSelections.DataFiles = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkDataFiles.CheckState);
                macroSavingSelections.Output = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkOutput.CheckState);
                macroSavingSelections.IsolateAlerts = Microsoft.VisualBasic.CompilerServices.Conversions.ToBoolean(chkMicrobiologicalAlerts.CheckState);

                // The writer creates or overwrites the file and is disposed once the parameters
                // are written.
                using (System.IO.StreamWriter macroStream = new System.IO.StreamWriter(macroPath + macroName))
                {
                    // The callee takes these arguments by ref, so they must be locals. It receives
                    // a one-element ExpertRule array and the fixed name "MACROS".
                    ExpertRule[] dummyExpertRuleSummary = new ExpertRule[1];

                    var dummyBuiltInExpertRuleName = "MACROS";
                    modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref dummyBuiltInExpertRuleName, macroStream, ref macroDescription, ref macroSavingSelections, ref dummyExpertRuleSummary);
                }

                //Save these values for further reference
                SelectedMacro = macroPath + macroName;
                // Setting DialogResult to OK tells the caller the save succeeded, so SelectedMacro
                // can be read through RetrieveMacroName.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
    }
}
