/*
 * Collects the settings of an analysis in the shared Globals (study type, organisms, isolate
 * criteria, data files, output format and export file names), shows them in list boxes and runs
 * the analysis on a BackgroundWorker. LoadHandler resets the settings and subscribes to three
 * static progress events on modAnalysisRoutines, and FormClosingHandler removes those
 * subscriptions again. Each selection button opens a dialog that writes back into Globals, then a
 * Display method refreshes the matching list. The output combo and AdjustExportFileBoxes call each
 * other through SelectedIndexChanged to keep the mode, the file count and the visible boxes in
 * step. BeginAnalysisButton_Click validates the settings, locks the screen with AnalysisInProgress
 * and starts RunAnalysis on a new worker. BackgroundWorkCompleted disposes that worker and unlocks
 * the screen on the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using System.ComponentModel;
using System.IO;
using Microsoft.VisualBasic;
using System.Threading;
using System.Globalization;
using System.Drawing;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Sets up an analysis from the globals in Globals and runs it on a BackgroundWorker.
    /// Selections are shown in the list boxes, and the progress events are shown in the status
    /// label.
    /// </summary>
    internal class AnalysisConfigurationMainForm : FormTemplate
    {
        /// <summary>
        /// Owns the tooltip component and is disposed in Dispose; the controls below are released
        /// through the form's own Controls collection.
        /// </summary>
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button MacrosButton;
        public System.Windows.Forms.Button StopAnalysisButton;
        public System.Windows.Forms.Button BeginAnalysisButton;
        public System.Windows.Forms.TextBox SecondExportFileTextBox;
        public System.Windows.Forms.TextBox FirstExportFileTextBox;
        public System.Windows.Forms.Label SecondExportFileLabel;
        public System.Windows.Forms.Label FirstExportFileLabel;
        /// <summary>
        /// Panel that holds both file name boxes, their labels, the Browse buttons and the DHIS2
        /// button; AdjustExportFileBoxes shows or hides it from the export file count.
        /// </summary>
        public System.Windows.Forms.Panel picExportFilenames;
        public System.Windows.Forms.ComboBox OutputFormatsComboBox;
        public System.Windows.Forms.Label OutputTypesLabel;
        public System.Windows.Forms.GroupBox OutputGroupBox;
        /// <summary>
        /// Filled by DisplayDataFileSelections with key/value pairs, not plain strings, so code
        /// that reads its items must expect that type.
        /// </summary>
        public System.Windows.Forms.ListBox lstAnalysisFiles;
        public System.Windows.Forms.Button DataFilesButton;
        public System.Windows.Forms.Label lblSeparateAnalyses;
        public System.Windows.Forms.GroupBox DataFileSelectionGroupBox;
        public System.Windows.Forms.ListBox lstIsolatesCriteria;
        public System.Windows.Forms.Button IsolateFiltersButton;
        public System.Windows.Forms.GroupBox IsolateCriteriaGroupBox;
        public System.Windows.Forms.ListBox lstAnalysisOrganisms;
        public System.Windows.Forms.Button OrganismsButton;
        public System.Windows.Forms.Label lblGroupOrganismsUser;
        public System.Windows.Forms.GroupBox OrganismSelectionGroupBox;
        public System.Windows.Forms.Button OnePerPatientButton;
        public System.Windows.Forms.Button AnalysisOptionsButton;
        public System.Windows.Forms.Button AnalysisTypeButton;
        public System.Windows.Forms.ListBox lstAnalysisType;
        public System.Windows.Forms.GroupBox AnalysisTypeGroupBox;
        public System.Windows.Forms.Button CloseFormButton;
        /// <summary>
        /// Written from the three progress handlers through BeginInvoke and from
        /// BackgroundWorkCompleted; it is visible only while a run is busy.
        /// </summary>
        internal System.Windows.Forms.Label AnalysisStatusLabel;
        /// <summary>
        /// Shown only when the output format is DHIS2, in place of the file name boxes.
        /// </summary>
        internal System.Windows.Forms.Button DHIS2_ConfigureOutputFilesButton;
        internal System.Windows.Forms.Button BrowseOutputFile2_Button;
        internal System.Windows.Forms.Button BrowseOutputFile1_Button;

        /// <summary>
        /// Folder of the last macro chosen in MacrosButton_Click; it is passed to the macro dialog
        /// on the next open and to ReadRunMacro by ref, so either may change it.
        /// </summary>
        private string _macroFilePath;
        /// <summary>
        /// Name of the last macro chosen; filled by the macro dialog and passed by ref to
        /// ReadRunMacro.
        /// </summary>
        private string _macroFileName;

        /// <summary>
        /// Set true on every load and passed by ref to BeginAnalysis, then cleared by RunAnalysis,
        /// so only the first run after a load sees true.
        /// </summary>
        private bool _firstAnalysisOfSession;

        /// <summary>
        /// Null when no run is active. BeginAnalysisButton_Click builds a new worker for each run,
        /// BackgroundWorkCompleted nulls it, and FormClosingHandler reads it to tell whether a run
        /// is busy.
        /// </summary>
        private BackgroundWorker _workerThread;

        /// <summary>
        /// Releases the component container only on an explicit dispose; finalizer calls pass false
        /// and leave managed objects alone.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            // The null check covers a form disposed before InitializeComponent assigned the
            // container.
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Builds and lays out every control and wires all the event handlers used below; a new
        /// handler must be attached here or it never runs. Layout is suspended while children are
        /// added and resumed at the end to avoid repeated relayout.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.MacrosButton = new System.Windows.Forms.Button();
            this.StopAnalysisButton = new System.Windows.Forms.Button();
            this.BeginAnalysisButton = new System.Windows.Forms.Button();
            this.OutputGroupBox = new System.Windows.Forms.GroupBox();
            this.picExportFilenames = new System.Windows.Forms.Panel();
            this.BrowseOutputFile2_Button = new System.Windows.Forms.Button();
            this.BrowseOutputFile1_Button = new System.Windows.Forms.Button();
            this.DHIS2_ConfigureOutputFilesButton = new System.Windows.Forms.Button();
            this.SecondExportFileTextBox = new System.Windows.Forms.TextBox();
            this.FirstExportFileTextBox = new System.Windows.Forms.TextBox();
            this.SecondExportFileLabel = new System.Windows.Forms.Label();
            this.FirstExportFileLabel = new System.Windows.Forms.Label();
            this.OutputFormatsComboBox = new System.Windows.Forms.ComboBox();
            this.OutputTypesLabel = new System.Windows.Forms.Label();
            this.DataFileSelectionGroupBox = new System.Windows.Forms.GroupBox();
            this.lstAnalysisFiles = new System.Windows.Forms.ListBox();
            this.DataFilesButton = new System.Windows.Forms.Button();
            this.lblSeparateAnalyses = new System.Windows.Forms.Label();
            this.IsolateCriteriaGroupBox = new System.Windows.Forms.GroupBox();
            this.lstIsolatesCriteria = new System.Windows.Forms.ListBox();
            this.IsolateFiltersButton = new System.Windows.Forms.Button();
            this.OrganismSelectionGroupBox = new System.Windows.Forms.GroupBox();
            this.lstAnalysisOrganisms = new System.Windows.Forms.ListBox();
            this.OrganismsButton = new System.Windows.Forms.Button();
            this.lblGroupOrganismsUser = new System.Windows.Forms.Label();
            this.AnalysisTypeGroupBox = new System.Windows.Forms.GroupBox();
            this.OnePerPatientButton = new System.Windows.Forms.Button();
            this.AnalysisOptionsButton = new System.Windows.Forms.Button();
            this.AnalysisTypeButton = new System.Windows.Forms.Button();
            this.lstAnalysisType = new System.Windows.Forms.ListBox();
            this.CloseFormButton = new System.Windows.Forms.Button();
            this.AnalysisStatusLabel = new System.Windows.Forms.Label();
            this.OutputGroupBox.SuspendLayout();
            this.picExportFilenames.SuspendLayout();
            this.DataFileSelectionGroupBox.SuspendLayout();
            this.IsolateCriteriaGroupBox.SuspendLayout();
            this.OrganismSelectionGroupBox.SuspendLayout();
            this.AnalysisTypeGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // MacrosButton
            // 
            this.MacrosButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.MacrosButton.BackColor = System.Drawing.SystemColors.Control;
            this.MacrosButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MacrosButton.Font = this.Font;
            this.MacrosButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MacrosButton.Location = new System.Drawing.Point(12, 472);
            this.MacrosButton.Name = "MacrosButton";
            this.MacrosButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MacrosButton.Size = new System.Drawing.Size(132, 27);
            this.MacrosButton.TabIndex = 5;
            this.MacrosButton.Text = "&Macros";
            this.MacrosButton.UseVisualStyleBackColor = true;
            this.MacrosButton.Click += new System.EventHandler(this.MacrosButton_Click);
            // 
            // StopAnalysisButton
            // 
            this.StopAnalysisButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.StopAnalysisButton.BackColor = System.Drawing.SystemColors.Control;
            this.StopAnalysisButton.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.StopAnalysisButton.Font = this.Font;
            this.StopAnalysisButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.StopAnalysisButton.Location = new System.Drawing.Point(379, 472);
            this.StopAnalysisButton.Name = "StopAnalysisButton";
            this.StopAnalysisButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.StopAnalysisButton.Size = new System.Drawing.Size(170, 27);
            this.StopAnalysisButton.TabIndex = 7;
            this.StopAnalysisButton.Text = "&Stop analysis";
            this.StopAnalysisButton.UseVisualStyleBackColor = true;
            this.StopAnalysisButton.Click += new System.EventHandler(this.StopAnalysisButton_Click);
            // 
            // BeginAnalysisButton
            // 
            this.BeginAnalysisButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.BeginAnalysisButton.BackColor = System.Drawing.SystemColors.Control;
            this.BeginAnalysisButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.BeginAnalysisButton.Font = this.Font;
            this.BeginAnalysisButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.BeginAnalysisButton.Location = new System.Drawing.Point(555, 472);
            this.BeginAnalysisButton.Name = "BeginAnalysisButton";
            this.BeginAnalysisButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.BeginAnalysisButton.Size = new System.Drawing.Size(170, 27);
            this.BeginAnalysisButton.TabIndex = 6;
            this.BeginAnalysisButton.Text = "&Begin analysis";
            this.BeginAnalysisButton.UseVisualStyleBackColor = true;
            this.BeginAnalysisButton.Click += new System.EventHandler(this.BeginAnalysisButton_Click);
            // 
            // OutputGroupBox
            // 
            this.OutputGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.OutputGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.OutputGroupBox.Controls.Add(this.picExportFilenames);
            this.OutputGroupBox.Controls.Add(this.OutputFormatsComboBox);
            this.OutputGroupBox.Controls.Add(this.OutputTypesLabel);
            this.OutputGroupBox.Font = this.Font;
            this.OutputGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OutputGroupBox.Location = new System.Drawing.Point(369, 317);
            this.OutputGroupBox.Name = "OutputGroupBox";
            this.OutputGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.OutputGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OutputGroupBox.Size = new System.Drawing.Size(491, 149);
            this.OutputGroupBox.TabIndex = 4;
            this.OutputGroupBox.TabStop = false;
            // 
            // picExportFilenames
            // 
            this.picExportFilenames.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.picExportFilenames.BackColor = System.Drawing.SystemColors.Control;
            this.picExportFilenames.Controls.Add(this.BrowseOutputFile2_Button);
            this.picExportFilenames.Controls.Add(this.BrowseOutputFile1_Button);
            this.picExportFilenames.Controls.Add(this.DHIS2_ConfigureOutputFilesButton);
            this.picExportFilenames.Controls.Add(this.SecondExportFileTextBox);
            this.picExportFilenames.Controls.Add(this.FirstExportFileTextBox);
            this.picExportFilenames.Controls.Add(this.SecondExportFileLabel);
            this.picExportFilenames.Controls.Add(this.FirstExportFileLabel);
            this.picExportFilenames.Cursor = System.Windows.Forms.Cursors.Default;
            this.picExportFilenames.Font = this.Font;
            this.picExportFilenames.ForeColor = System.Drawing.SystemColors.ControlText;
            this.picExportFilenames.Location = new System.Drawing.Point(3, 51);
            this.picExportFilenames.Name = "picExportFilenames";
            this.picExportFilenames.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.picExportFilenames.Size = new System.Drawing.Size(484, 94);
            this.picExportFilenames.TabIndex = 1;
            this.picExportFilenames.TabStop = true;
            // 
            // BrowseOutputFile2_Button
            // 
            this.BrowseOutputFile2_Button.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.BrowseOutputFile2_Button.Location = new System.Drawing.Point(380, 47);
            this.BrowseOutputFile2_Button.Name = "BrowseOutputFile2_Button";
            this.BrowseOutputFile2_Button.Size = new System.Drawing.Size(101, 23);
            this.BrowseOutputFile2_Button.TabIndex = 25;
            this.BrowseOutputFile2_Button.Text = "&Browse";
            this.BrowseOutputFile2_Button.UseVisualStyleBackColor = true;
            this.BrowseOutputFile2_Button.Click += new System.EventHandler(this.BrowseOutputFile2_Button_Click);
            // 
            // BrowseOutputFile1_Button
            // 
            this.BrowseOutputFile1_Button.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.BrowseOutputFile1_Button.Location = new System.Drawing.Point(380, -1);
            this.BrowseOutputFile1_Button.Name = "BrowseOutputFile1_Button";
            this.BrowseOutputFile1_Button.Size = new System.Drawing.Size(101, 23);
            this.BrowseOutputFile1_Button.TabIndex = 24;
            this.BrowseOutputFile1_Button.Text = "&Browse";
            this.BrowseOutputFile1_Button.UseVisualStyleBackColor = true;
            this.BrowseOutputFile1_Button.Click += new System.EventHandler(this.BrowseOutputFile1_Button_Click);
            // 
            // DHIS2_ConfigureOutputFilesButton
            // 
            this.DHIS2_ConfigureOutputFilesButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.DHIS2_ConfigureOutputFilesButton.Location = new System.Drawing.Point(3, 22);
            this.DHIS2_ConfigureOutputFilesButton.Name = "DHIS2_ConfigureOutputFilesButton";
            this.DHIS2_ConfigureOutputFilesButton.Size = new System.Drawing.Size(478, 23);
            this.DHIS2_ConfigureOutputFilesButton.TabIndex = 23;
            this.DHIS2_ConfigureOutputFilesButton.Text = "Configure output files";
            this.DHIS2_ConfigureOutputFilesButton.UseVisualStyleBackColor = true;
            this.DHIS2_ConfigureOutputFilesButton.Visible = false;
            this.DHIS2_ConfigureOutputFilesButton.Click += new System.EventHandler(this.DHIS2_ConfigureOutputFilesButton_Click);
            // 
            // SecondExportFileTextBox
            // 
            this.SecondExportFileTextBox.AcceptsReturn = true;
            this.SecondExportFileTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.SecondExportFileTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.SecondExportFileTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.SecondExportFileTextBox.Font = this.Font;
            this.SecondExportFileTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.SecondExportFileTextBox.Location = new System.Drawing.Point(3, 70);
            this.SecondExportFileTextBox.MaxLength = 0;
            this.SecondExportFileTextBox.Name = "SecondExportFileTextBox";
            this.SecondExportFileTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SecondExportFileTextBox.Size = new System.Drawing.Size(476, 20);
            this.SecondExportFileTextBox.TabIndex = 1;
            this.SecondExportFileTextBox.Leave += new System.EventHandler(this.SecondExportFileTextBox_Leave);
            // 
            // FirstExportFileTextBox
            // 
            this.FirstExportFileTextBox.AcceptsReturn = true;
            this.FirstExportFileTextBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.FirstExportFileTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.FirstExportFileTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.FirstExportFileTextBox.Font = this.Font;
            this.FirstExportFileTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.FirstExportFileTextBox.Location = new System.Drawing.Point(3, 22);
            this.FirstExportFileTextBox.MaxLength = 0;
            this.FirstExportFileTextBox.Name = "FirstExportFileTextBox";
            this.FirstExportFileTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FirstExportFileTextBox.Size = new System.Drawing.Size(476, 20);
            this.FirstExportFileTextBox.TabIndex = 0;
            this.FirstExportFileTextBox.Leave += new System.EventHandler(this.FirstExportFileTextBox_Leave);
            // 
            // SecondExportFileLabel
            // 
            this.SecondExportFileLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.SecondExportFileLabel.BackColor = System.Drawing.SystemColors.Control;
            this.SecondExportFileLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.SecondExportFileLabel.Font = this.Font;
            this.SecondExportFileLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SecondExportFileLabel.Location = new System.Drawing.Point(3, 47);
            this.SecondExportFileLabel.Name = "SecondExportFileLabel";
            this.SecondExportFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SecondExportFileLabel.Size = new System.Drawing.Size(137, 19);
            this.SecondExportFileLabel.TabIndex = 22;
            this.SecondExportFileLabel.Text = "File &2";
            // 
            // FirstExportFileLabel
            // 
            this.FirstExportFileLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.FirstExportFileLabel.BackColor = System.Drawing.SystemColors.Control;
            this.FirstExportFileLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FirstExportFileLabel.Font = this.Font;
            this.FirstExportFileLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FirstExportFileLabel.Location = new System.Drawing.Point(3, 3);
            this.FirstExportFileLabel.Name = "FirstExportFileLabel";
            this.FirstExportFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FirstExportFileLabel.Size = new System.Drawing.Size(137, 16);
            this.FirstExportFileLabel.TabIndex = 20;
            this.FirstExportFileLabel.Text = "File &name";
            // 
            // OutputFormatsComboBox
            // 
            this.OutputFormatsComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.OutputFormatsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.OutputFormatsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.OutputFormatsComboBox.BackColor = System.Drawing.SystemColors.Window;
            this.OutputFormatsComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.OutputFormatsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.OutputFormatsComboBox.Font = this.Font;
            this.OutputFormatsComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.OutputFormatsComboBox.Location = new System.Drawing.Point(159, 17);
            this.OutputFormatsComboBox.Name = "OutputFormatsComboBox";
            this.OutputFormatsComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OutputFormatsComboBox.Size = new System.Drawing.Size(328, 21);
            this.OutputFormatsComboBox.TabIndex = 0;
            this.OutputFormatsComboBox.SelectedIndexChanged += new System.EventHandler(this.OutputFormatsComboBox_SelectedIndexChanged);
            // 
            // OutputTypesLabel
            // 
            this.OutputTypesLabel.BackColor = System.Drawing.SystemColors.Control;
            this.OutputTypesLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.OutputTypesLabel.Font = this.Font;
            this.OutputTypesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OutputTypesLabel.Location = new System.Drawing.Point(3, 20);
            this.OutputTypesLabel.Name = "OutputTypesLabel";
            this.OutputTypesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OutputTypesLabel.Size = new System.Drawing.Size(148, 19);
            this.OutputTypesLabel.TabIndex = 17;
            this.OutputTypesLabel.Text = "Output";
            // 
            // DataFileSelectionGroupBox
            // 
            this.DataFileSelectionGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            this.DataFileSelectionGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.DataFileSelectionGroupBox.Controls.Add(this.lstAnalysisFiles);
            this.DataFileSelectionGroupBox.Controls.Add(this.DataFilesButton);
            this.DataFileSelectionGroupBox.Controls.Add(this.lblSeparateAnalyses);
            this.DataFileSelectionGroupBox.Font = this.Font;
            this.DataFileSelectionGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataFileSelectionGroupBox.Location = new System.Drawing.Point(14, 317);
            this.DataFileSelectionGroupBox.Name = "DataFileSelectionGroupBox";
            this.DataFileSelectionGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.DataFileSelectionGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataFileSelectionGroupBox.Size = new System.Drawing.Size(349, 149);
            this.DataFileSelectionGroupBox.TabIndex = 3;
            this.DataFileSelectionGroupBox.TabStop = false;
            // 
            // lstAnalysisFiles
            // 
            this.lstAnalysisFiles.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lstAnalysisFiles.BackColor = System.Drawing.SystemColors.Window;
            this.lstAnalysisFiles.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstAnalysisFiles.Font = this.Font;
            this.lstAnalysisFiles.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstAnalysisFiles.Location = new System.Drawing.Point(3, 50);
            this.lstAnalysisFiles.Name = "lstAnalysisFiles";
            this.lstAnalysisFiles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstAnalysisFiles.Size = new System.Drawing.Size(342, 82);
            this.lstAnalysisFiles.TabIndex = 1;
            // 
            // DataFilesButton
            // 
            this.DataFilesButton.BackColor = System.Drawing.SystemColors.Control;
            this.DataFilesButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataFilesButton.Font = this.Font;
            this.DataFilesButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataFilesButton.Location = new System.Drawing.Point(3, 17);
            this.DataFilesButton.Name = "DataFilesButton";
            this.DataFilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataFilesButton.Size = new System.Drawing.Size(140, 27);
            this.DataFilesButton.TabIndex = 0;
            this.DataFilesButton.Text = "&Data files";
            this.DataFilesButton.UseVisualStyleBackColor = true;
            this.DataFilesButton.Click += new System.EventHandler(this.DataFilesButton_Click);
            // 
            // lblSeparateAnalyses
            // 
            this.lblSeparateAnalyses.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblSeparateAnalyses.BackColor = System.Drawing.SystemColors.Control;
            this.lblSeparateAnalyses.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblSeparateAnalyses.Font = this.Font;
            this.lblSeparateAnalyses.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSeparateAnalyses.Location = new System.Drawing.Point(148, 17);
            this.lblSeparateAnalyses.Name = "lblSeparateAnalyses";
            this.lblSeparateAnalyses.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblSeparateAnalyses.Size = new System.Drawing.Size(198, 27);
            this.lblSeparateAnalyses.TabIndex = 14;
            this.lblSeparateAnalyses.Text = "(Separate analyses)";
            this.lblSeparateAnalyses.Visible = false;
            // 
            // IsolateCriteriaGroupBox
            // 
            this.IsolateCriteriaGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.IsolateCriteriaGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.IsolateCriteriaGroupBox.Controls.Add(this.lstIsolatesCriteria);
            this.IsolateCriteriaGroupBox.Controls.Add(this.IsolateFiltersButton);
            this.IsolateCriteriaGroupBox.Font = this.Font;
            this.IsolateCriteriaGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IsolateCriteriaGroupBox.Location = new System.Drawing.Point(369, 171);
            this.IsolateCriteriaGroupBox.Name = "IsolateCriteriaGroupBox";
            this.IsolateCriteriaGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.IsolateCriteriaGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.IsolateCriteriaGroupBox.Size = new System.Drawing.Size(491, 138);
            this.IsolateCriteriaGroupBox.TabIndex = 2;
            this.IsolateCriteriaGroupBox.TabStop = false;
            // 
            // lstIsolatesCriteria
            // 
            this.lstIsolatesCriteria.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lstIsolatesCriteria.BackColor = System.Drawing.SystemColors.Window;
            this.lstIsolatesCriteria.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstIsolatesCriteria.Font = this.Font;
            this.lstIsolatesCriteria.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstIsolatesCriteria.Location = new System.Drawing.Point(3, 50);
            this.lstIsolatesCriteria.Name = "lstIsolatesCriteria";
            this.lstIsolatesCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstIsolatesCriteria.Size = new System.Drawing.Size(484, 82);
            this.lstIsolatesCriteria.TabIndex = 1;
            // 
            // IsolateFiltersButton
            // 
            this.IsolateFiltersButton.BackColor = System.Drawing.SystemColors.Control;
            this.IsolateFiltersButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.IsolateFiltersButton.Font = this.Font;
            this.IsolateFiltersButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IsolateFiltersButton.Location = new System.Drawing.Point(3, 17);
            this.IsolateFiltersButton.Name = "IsolateFiltersButton";
            this.IsolateFiltersButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.IsolateFiltersButton.Size = new System.Drawing.Size(140, 27);
            this.IsolateFiltersButton.TabIndex = 0;
            this.IsolateFiltersButton.Text = "&Isolates";
            this.IsolateFiltersButton.UseVisualStyleBackColor = true;
            this.IsolateFiltersButton.Click += new System.EventHandler(this.IsolateFiltersButton_Click);
            // 
            // OrganismSelectionGroupBox
            // 
            this.OrganismSelectionGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.OrganismSelectionGroupBox.Controls.Add(this.lstAnalysisOrganisms);
            this.OrganismSelectionGroupBox.Controls.Add(this.OrganismsButton);
            this.OrganismSelectionGroupBox.Controls.Add(this.lblGroupOrganismsUser);
            this.OrganismSelectionGroupBox.Font = this.Font;
            this.OrganismSelectionGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OrganismSelectionGroupBox.Location = new System.Drawing.Point(14, 171);
            this.OrganismSelectionGroupBox.Name = "OrganismSelectionGroupBox";
            this.OrganismSelectionGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.OrganismSelectionGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OrganismSelectionGroupBox.Size = new System.Drawing.Size(349, 138);
            this.OrganismSelectionGroupBox.TabIndex = 1;
            this.OrganismSelectionGroupBox.TabStop = false;
            // 
            // lstAnalysisOrganisms
            // 
            this.lstAnalysisOrganisms.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lstAnalysisOrganisms.BackColor = System.Drawing.SystemColors.Window;
            this.lstAnalysisOrganisms.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstAnalysisOrganisms.Font = this.Font;
            this.lstAnalysisOrganisms.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstAnalysisOrganisms.Location = new System.Drawing.Point(3, 50);
            this.lstAnalysisOrganisms.Name = "lstAnalysisOrganisms";
            this.lstAnalysisOrganisms.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstAnalysisOrganisms.Size = new System.Drawing.Size(342, 82);
            this.lstAnalysisOrganisms.TabIndex = 1;
            // 
            // OrganismsButton
            // 
            this.OrganismsButton.BackColor = System.Drawing.SystemColors.Control;
            this.OrganismsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.OrganismsButton.Font = this.Font;
            this.OrganismsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OrganismsButton.Location = new System.Drawing.Point(3, 17);
            this.OrganismsButton.Name = "OrganismsButton";
            this.OrganismsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OrganismsButton.Size = new System.Drawing.Size(140, 27);
            this.OrganismsButton.TabIndex = 0;
            this.OrganismsButton.Text = "&Organisms";
            this.OrganismsButton.UseVisualStyleBackColor = true;
            this.OrganismsButton.Click += new System.EventHandler(this.OrganismsButton_Click);
            // 
            // lblGroupOrganismsUser
            // 
            this.lblGroupOrganismsUser.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lblGroupOrganismsUser.BackColor = System.Drawing.SystemColors.Control;
            this.lblGroupOrganismsUser.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblGroupOrganismsUser.Font = this.Font;
            this.lblGroupOrganismsUser.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblGroupOrganismsUser.Location = new System.Drawing.Point(150, 17);
            this.lblGroupOrganismsUser.Name = "lblGroupOrganismsUser";
            this.lblGroupOrganismsUser.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblGroupOrganismsUser.Size = new System.Drawing.Size(195, 27);
            this.lblGroupOrganismsUser.TabIndex = 7;
            this.lblGroupOrganismsUser.Text = "(One organism)";
            this.lblGroupOrganismsUser.Visible = false;
            // 
            // AnalysisTypeGroupBox
            // 
            this.AnalysisTypeGroupBox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.AnalysisTypeGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.AnalysisTypeGroupBox.Controls.Add(this.OnePerPatientButton);
            this.AnalysisTypeGroupBox.Controls.Add(this.AnalysisOptionsButton);
            this.AnalysisTypeGroupBox.Controls.Add(this.AnalysisTypeButton);
            this.AnalysisTypeGroupBox.Controls.Add(this.lstAnalysisType);
            this.AnalysisTypeGroupBox.Font = this.Font;
            this.AnalysisTypeGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AnalysisTypeGroupBox.Location = new System.Drawing.Point(14, 13);
            this.AnalysisTypeGroupBox.Name = "AnalysisTypeGroupBox";
            this.AnalysisTypeGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.AnalysisTypeGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AnalysisTypeGroupBox.Size = new System.Drawing.Size(847, 151);
            this.AnalysisTypeGroupBox.TabIndex = 0;
            this.AnalysisTypeGroupBox.TabStop = false;
            // 
            // OnePerPatientButton
            // 
            this.OnePerPatientButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.OnePerPatientButton.BackColor = System.Drawing.SystemColors.Control;
            this.OnePerPatientButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.OnePerPatientButton.Font = this.Font;
            this.OnePerPatientButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OnePerPatientButton.Location = new System.Drawing.Point(675, 16);
            this.OnePerPatientButton.Name = "OnePerPatientButton";
            this.OnePerPatientButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OnePerPatientButton.Size = new System.Drawing.Size(169, 27);
            this.OnePerPatientButton.TabIndex = 2;
            this.OnePerPatientButton.Text = "O&ne per patient";
            this.OnePerPatientButton.UseVisualStyleBackColor = true;
            this.OnePerPatientButton.Click += new System.EventHandler(this.OnePerPatientButton_Click);
            // 
            // AnalysisOptionsButton
            // 
            this.AnalysisOptionsButton.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.AnalysisOptionsButton.BackColor = System.Drawing.SystemColors.Control;
            this.AnalysisOptionsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.AnalysisOptionsButton.Font = this.Font;
            this.AnalysisOptionsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AnalysisOptionsButton.Location = new System.Drawing.Point(500, 16);
            this.AnalysisOptionsButton.Name = "AnalysisOptionsButton";
            this.AnalysisOptionsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AnalysisOptionsButton.Size = new System.Drawing.Size(169, 27);
            this.AnalysisOptionsButton.TabIndex = 1;
            this.AnalysisOptionsButton.Text = "O&ptions";
            this.AnalysisOptionsButton.UseVisualStyleBackColor = true;
            this.AnalysisOptionsButton.Click += new System.EventHandler(this.AnalysisOptionsButton_Click);
            // 
            // AnalysisTypeButton
            // 
            this.AnalysisTypeButton.BackColor = System.Drawing.SystemColors.Control;
            this.AnalysisTypeButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.AnalysisTypeButton.Font = this.Font;
            this.AnalysisTypeButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AnalysisTypeButton.Location = new System.Drawing.Point(3, 16);
            this.AnalysisTypeButton.Name = "AnalysisTypeButton";
            this.AnalysisTypeButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AnalysisTypeButton.Size = new System.Drawing.Size(140, 27);
            this.AnalysisTypeButton.TabIndex = 0;
            this.AnalysisTypeButton.Text = "&Analysis type";
            this.AnalysisTypeButton.UseVisualStyleBackColor = true;
            this.AnalysisTypeButton.Click += new System.EventHandler(this.AnalysisTypeButton_Click);
            // 
            // lstAnalysisType
            // 
            this.lstAnalysisType.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.lstAnalysisType.BackColor = System.Drawing.SystemColors.Window;
            this.lstAnalysisType.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstAnalysisType.Font = this.Font;
            this.lstAnalysisType.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstAnalysisType.Location = new System.Drawing.Point(3, 50);
            this.lstAnalysisType.Name = "lstAnalysisType";
            this.lstAnalysisType.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstAnalysisType.Size = new System.Drawing.Size(839, 95);
            this.lstAnalysisType.TabIndex = 3;
            // 
            // CloseFormButton
            // 
            this.CloseFormButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.CloseFormButton.BackColor = System.Drawing.SystemColors.Control;
            this.CloseFormButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.CloseFormButton.Font = this.Font;
            this.CloseFormButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CloseFormButton.Location = new System.Drawing.Point(731, 472);
            this.CloseFormButton.Name = "CloseFormButton";
            this.CloseFormButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CloseFormButton.Size = new System.Drawing.Size(132, 27);
            this.CloseFormButton.TabIndex = 8;
            this.CloseFormButton.Text = "E&xit";
            this.CloseFormButton.UseVisualStyleBackColor = true;
            this.CloseFormButton.Click += new System.EventHandler(this.CloseFormButton_Click);
            // 
            // AnalysisStatusLabel
            // 
            this.AnalysisStatusLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.AnalysisStatusLabel.Location = new System.Drawing.Point(12, 502);
            this.AnalysisStatusLabel.Name = "AnalysisStatusLabel";
            this.AnalysisStatusLabel.Size = new System.Drawing.Size(851, 15);
            this.AnalysisStatusLabel.TabIndex = 29;
            this.AnalysisStatusLabel.Text = "[Analysis status message]";
            // 
            // AnalysisConfigurationMainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 15F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(875, 526);
            this.Controls.Add(this.AnalysisStatusLabel);
            this.Controls.Add(this.MacrosButton);
            this.Controls.Add(this.StopAnalysisButton);
            this.Controls.Add(this.OutputGroupBox);
            this.Controls.Add(this.BeginAnalysisButton);
            this.Controls.Add(this.DataFileSelectionGroupBox);
            this.Controls.Add(this.IsolateCriteriaGroupBox);
            this.Controls.Add(this.OrganismSelectionGroupBox);
            this.Controls.Add(this.AnalysisTypeGroupBox);
            this.Controls.Add(this.CloseFormButton);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Location = new System.Drawing.Point(48, 59);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(891, 565);
            this.Name = "AnalysisConfigurationMainForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Data analysis";
            this.OutputGroupBox.ResumeLayout(false);
            this.picExportFilenames.ResumeLayout(false);
            this.picExportFilenames.PerformLayout();
            this.DataFileSelectionGroupBox.ResumeLayout(false);
            this.IsolateCriteriaGroupBox.ResumeLayout(false);
            this.OrganismSelectionGroupBox.ResumeLayout(false);
            this.AnalysisTypeGroupBox.ResumeLayout(false);
            this.Load += new System.EventHandler(this.LoadHandler);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.FormClosingHandler);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Combo positions follow the order of s_outputFormats, so reordering that array changes
        /// which format each combo index selects in OutputFormatsComboBox_SelectedIndexChanged,
        /// AdjustExportFileBoxes and DisplayOutputDestination.
        /// </summary>
        public AnalysisConfigurationMainForm()
        {

            //This call is required by the Windows Form Designer.
            InitializeComponent();

            //--- these will be in this dropdown
            for (var f = 1; f <= Information.UBound(Globals.s_outputFormats, 1) ; f += 1)
            {
                // PDF is left out of the dropdown, so no combo item maps to it. The rest of the
                // form takes combo index i to be s_outputFormats[i + 1], and index 0 to be screen
                // output.
                if ((Globals.s_outputFormats[f].Name ?? "") != (DataFileFormats.PDF ?? ""))
                    OutputFormatsComboBox.Items.Add(Globals.s_outputFormats[f].DisplayName);
            }
        }

        /// <summary>
        /// Replaces the designer's default English texts with resource strings; the window title is
        /// built again in the same "name: laboratory" form by BackgroundWorkCompleted.
        /// </summary>
        protected override void ApplyTranslations()
        {
            // The title carries the laboratory name as well as the screen name.
            Text = string.Format("{0}: {1}", TorroTec_Resources.Resources.DataAnalysis, Globals.Laboratory.LaboratoryName);
            // The designer texts carry "&" access keys; the access keys that remain are those
            // present in the resource values.
            AnalysisTypeButton.Text = TorroTec_Resources.Resources.AnalysisType1;
            AnalysisOptionsButton.Text = TorroTec_Resources.Resources.Options;
            OnePerPatientButton.Text = TorroTec_Resources.Resources.OnePerPatient;
            OrganismsButton.Text = TorroTec_Resources.Resources.Organisms1;
            IsolateFiltersButton.Text = TorroTec_Resources.Resources.Isolates1;
            DataFilesButton.Text = TorroTec_Resources.Resources.DataFiles1;
            FirstExportFileLabel.Text = TorroTec_Resources.Resources.FileName1;
            SecondExportFileLabel.Text = TorroTec_Resources.Resources.File21;
            MacrosButton.Text = TorroTec_Resources.Resources.Macros1;
            BeginAnalysisButton.Text = TorroTec_Resources.Resources.BeginAnalysis1;
            StopAnalysisButton.Text = TorroTec_Resources.Resources.StopAnalysis1;
            CloseFormButton.Text = TorroTec_Resources.Resources.Exit1;
            OutputTypesLabel.Text = TorroTec_Resources.Resources.Output1;
            BrowseOutputFile1_Button.Text = TorroTec_Resources.Resources.Browse;
            BrowseOutputFile2_Button.Text = TorroTec_Resources.Resources.Browse;
        }

        /// <summary>
        /// Runs once per load. The order matters: settings are reset first, so the combo handler
        /// that follows works on the fresh globals, and the events are subscribed last, after the
        /// screen is in its idle state.
        /// </summary>
        private void LoadHandler(object eventSender, EventArgs eventArgs)
        {
            // Cleared here and hidden by AnalysisInProgress(false) below; it shows again only when
            // a run starts.
            AnalysisStatusLabel.Text = string.Empty;

            // The analysis settings are reset each time the form loads.
            modAnalysisRoutines.InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

            // The combo starts at -1, so this raises SelectedIndexChanged, which sets screen
            // output (of the settings just reset) and hides the file boxes.
            OutputFormatsComboBox.SelectedIndex = 0; //-- select screen
            // Clearing the boxes does not raise Leave, so the stored export path and name stay as
            // InitializeAnalysis left them.
            FirstExportFileTextBox.Text = string.Empty;
            SecondExportFileTextBox.Text = string.Empty;
            // Marks the next run as the first of this form's session; RunAnalysis hands the flag
            // to BeginAnalysis and then clears it.
            _firstAnalysisOfSession = true;

            // Puts the screen in its idle state: groups enabled, Begin shown, Stop hidden, status
            // label hidden and arrow cursor.
            AnalysisInProgress(false);

            // These are static events on modAnalysisRoutines, so they outlive the form.
            // FormClosingHandler removes exactly these three. A new subscription must be removed
            // there too, or a later run posts updates to a closed form.
            modAnalysisRoutines.ReportProgress += HandleAnalysisProgressUpdate;
            // SaTScan progress carries a date rather than a record count and is shown by
            // HandleSaTScanProgress.
            modAnalysisRoutines.ReportSaTScanProgress += HandleSaTScanProgress;
            // Completion totals are formatted by HandleAnalysisProgressTotals.
            modAnalysisRoutines.ReportCompletion += HandleAnalysisProgressTotals;
        }

        /// <summary>
        /// Checks the settings in a fixed order and returns at the first failure, usually after a
        /// message and with focus on the control to correct. Only when all checks pass does it lock
        /// the screen and start RunAnalysis on a new worker.
        /// </summary>
        private void BeginAnalysisButton_Click(object eventSender, EventArgs eventArgs)
        {
            // Starts false and is set to true only by the graph checks below, which refuse file
            // output for graphs.
            bool pbFileExists = false;
            // Filled by modDatabaseTools.FileExists through ref and read after each file check, so
            // a cancel in that prompt stops the run.
            bool pbCanceled = false;

            // Both cancellation flags are cleared before validation, so a cancel from the last run
            // cannot stop this one.
            Globals.s_userRequestedCancellation = false;
            Globals.CancelAnalysis = false;

            // A cluster synchronisation needs only an existing input database; the study,
            // organism, file and output checks in the else branch are all skipped for it.
            if (Globals.Analysis.Study == AnalysisStudyTypes.SynchronizeClusters)
            {
                // Both an empty setting and a path to a missing file are refused.
                if (string.IsNullOrEmpty(Globals.s_analysisClusterDetectionOptions.ClusterInputDatabase) || File.Exists(Globals.s_analysisClusterDetectionOptions.ClusterInputDatabase) == false)
                {
                    MessageBox.Show(TorroTec_Resources.Resources.TheInputDatabaseIsNotValidPleaseCheckTheMacroFile);
                    return;
                }
            }
            else
            {
                // NotSet means no analysis type was chosen yet, as after LoadHandler resets the
                // settings.
                if (Globals.Analysis.Study == AnalysisStudyTypes.NotSet) //- No study chosen
                {
                    AnalysisTypeButton.Focus();
                    Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotEnteredAnAnalysisToPerform, MsgBoxStyle.Exclamation);
                    return;
                }

                // The lists are 1-based with element 0 unused, so an upper bound of 0 means
                // nothing was chosen.
                if (Information.UBound(Globals.s_analysisOrganisms, 1) == 0)
                {
                    //- No organisms chosen
                    OrganismsButton.Focus();
                    Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotEnteredAnyOrganismsToAnalyze, MsgBoxStyle.Exclamation);
                    return;
                }

                // Same 1-based rule as the organism list.
                if (Information.UBound(Globals.s_analysisFiles, 1) == 0)
                {
                    //- No files chosen
                    DataFilesButton.Focus();
                    Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotEnteredAnyDataFilesToAnalyze, MsgBoxStyle.Exclamation);
                    return;
                }

                // Only cluster alerts whose first row variable is the organism field need more
                // than one organism.
                if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                {
                    // Guards the index into s_labDataFields; 0 and out-of-range values skip the
                    // organism check entirely.
                    if ((Globals.Analysis.ClusterAlertsRowVariable1 > 0) && (Globals.Analysis.ClusterAlertsRowVariable1 < Globals.s_labDataFields.Count()))
                    {
                        // The field's database name is compared with the organism field name, so
                        // any other row variable skips the count check.
                        if ((Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName ?? "") == (CommonFields.Microbiology.Organism ?? "")) //---- organism rows
                        {
                            // Element 0 is unused, so a count below 3 means at most one organism,
                            // e.g. length 2 holds only [1]. A single organism is allowed only when
                            // it is "ALL" or the method is TemporalPoisson.
                            if (Globals.s_analysisOrganisms.Count() < 3)
                            {
                                // The earlier organism check ensures the array has more than
                                // element 0, so element [1] exists here.
                                if ((Globals.s_analysisOrganisms[1].Code != "ALL") && Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalPoisson)
                                {
                                    MessageBox.Show(TorroTec_Resources.Resources.YouMustSelectMoreThanOneOrganism);
                                    return;
                                }
                            }
                        }
                    }
                }

                // All file checks live in this branch; screen output skips straight to starting
                // the worker.
                if (Globals.Analysis.OutputMode == OutputModes.File)
                {
                    // Folder output writes into a directory named by FirstExportFilePath; no file
                    // name is used.
                    if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
                    {
                        // The path comes from AdjustOutputFilename when the first box was left; a
                        // blank path means the box was never filled.
                        if (string.IsNullOrWhiteSpace(Globals.s_analysisExportFiles.FirstExportFilePath))
                        {
                            Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile, MsgBoxStyle.Exclamation);
                            FirstExportFileTextBox.Focus();
                            return;
                        }

                        // A missing folder can be created on OK; Cancel leaves nothing created and
                        // returns focus to the box.
                        if (Directory.Exists(Globals.s_analysisExportFiles.FirstExportFilePath) ==false)
                        {
                            //- specific Folder
                            if (MessageBox.Show(TorroTec_Resources.Resources.PressOkToCreateTheFolderOrPressCancelToReturn, TorroTec_Resources.Resources.TheFolderWasNotFound, MessageBoxButtons.OKCancel) == DialogResult.OK)
                            {
                                //- create it
                                Directory.CreateDirectory(Globals.s_analysisExportFiles.FirstExportFilePath);
                            }
                            else
                            {
                                //--- back to entry botton
                                FirstExportFileTextBox.Focus();
                                return;
                            }
                        }

                    }
                    else if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.DHIS2)
                    {
                        // The empty body is intended: when all three DHIS2 values are present,
                        // nothing is asked. Otherwise the dialog must be confirmed, or the run
                        // does not start.
                        if (!string.IsNullOrWhiteSpace(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName) &&
                            !string.IsNullOrWhiteSpace(Globals.s_analysisExportFiles.DHIS2_Options.OutputFileName1) &&
                            !string.IsNullOrWhiteSpace(Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID)) { }
                        else
                        {
                            // Opened only when one of the three DHIS2 values is blank. It receives
                            // the current DHIS2 options, the export file count, the current output
                            // path, three empty strings and the saved parent unit and level.
                            using (var additionalInputDialog = new DHIS2AdditionalInputDialog(Globals.s_analysisExportFiles.DHIS2_Options, Globals.s_analysisExportFiles.NumExportFiles, Globals.s_applicationOutputPathCurrent, string.Empty, string.Empty, string.Empty, Properties.Settings.Default.DHIS2_ParentUID, Properties.Settings.Default.DHIS2_ParentLevel))
                            {
                                // Cancel returns from the click handler, so a DHIS2 run never
                                // starts with incomplete options.
                                if (FormHelper.ShowModalChild(this, additionalInputDialog) == DialogResult.OK)
                                {
                                    // The dialog writes straight into the shared options through
                                    // ref.
                                    additionalInputDialog.RetrieveFormOptions(ref Globals.s_analysisExportFiles.DHIS2_Options);
                                    // The chosen parent unit is kept in user settings and becomes
                                    // the default the next time either dialog opens.
                                    Properties.Settings.Default.DHIS2_ParentUID = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID;
                                    Properties.Settings.Default.DHIS2_ParentLevel = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel;
                                    Properties.Settings.Default.Save();
                                }
                                else
                                {
                                    return;
                                }
                            }
                        }
                    }
                    else
                    {
                        // Plain file formats need a name; it is set by AdjustOutputFilename when
                        // the first box loses focus, not by typing alone.
                        if (string.IsNullOrEmpty(Globals.s_analysisExportFiles.FirstExportFileName))
                        {
                            Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheOutputFile, MsgBoxStyle.Exclamation);
                            FirstExportFileTextBox.Focus();
                            return;
                        }

                        // if file exists check fader read only property if ok replace and create, otherwise stay here
                        if (modDatabaseTools.FileExists(Globals.s_analysisExportFiles.FirstExportFilePath, Globals.s_analysisExportFiles.FirstExportFileName, true, ref pbCanceled) == true)
                        {
                            // Reached only when the file already exists; a false result means the
                            // user refused to replace it, so the run does not start.
                            if (FileHelper.ReplaceFile(Globals.s_analysisExportFiles.FirstExportFilePath, Globals.s_analysisExportFiles.FirstExportFileName, true) == false)
                            {
                                //--- didn't overwrite, return.
                                return;
                            }
                        }

                        // Checked even when the file did not exist, since FileExists may set it
                        // either way.
                        if (pbCanceled)
                            return;

                        // CALNEVIO SQLite output is checked after the file prompts, so the user
                        // may be asked about replacing a file before this refusal.
                        if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.CALNEVIO_SQLite)
                        {
                            // CALNEVIO SQLite output is accepted only for an isolate listing without
                            // the summary.
                            if (!(Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingAndSummary == false))
                            {
                                // In batch mode there is no one to answer a dialog, so the message
                                // goes to the console.
                                if (Globals.s_batchMode == true)
                                {
                                    // Batch runs have no window to own a message box, so the
                                    // refusal text is written to the console.
                                    Console.WriteLine(TorroTec_Resources.Resources.TheWHONETSQLiteOptionIsOnlyValidForAnIsolateListingAnalysis);
                                }
                                else
                                {
                                    // The caption is a fixed, untranslated resource naming the
                                    // format.
                                    MessageBox.Show(TorroTec_Resources.Resources.TheWHONETSQLiteOptionIsOnlyValidForAnIsolateListingAnalysis, TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SQLite, MessageBoxButtons.OK);
                                }

                                // Both paths return, so a refused CALNEVIO SQLite run never
                                // reaches the worker.
                                return;
                            }
                        }

                        // Any format whose name contains "CALNEVIO" (case-sensitive) is written in
                        // the CALNEVIO structure.
                        Globals.s_analysisExportFiles.OutputToCALNEVIOStructure = Globals.s_analysisExportFiles.OutputFileFormat.Contains("CALNEVIO");

                        // The second box is visible only when AdjustExportFileBoxes set two export
                        // files.
                        if (SecondExportFileTextBox.Visible == true)
                        {
                            // The second name comes from AdjustOutputFilename when the second box
                            // was left.
                            if (string.IsNullOrEmpty(Globals.s_analysisExportFiles.SecondExportFileName))
                            {
                                Interaction.MsgBox(TorroTec_Resources.Resources.YouHaveNotIndicatedTheNameOfTheSecondOutputFile, MsgBoxStyle.Exclamation);
                                SecondExportFileTextBox.Focus();
                                return;
                            }

                            // if file exists check fader read only property if ok replace and create, otherwise stay here
                            if (modDatabaseTools.FileExists(Globals.s_analysisExportFiles.SecondExportFilePath, Globals.s_analysisExportFiles.SecondExportFileName, true, ref pbCanceled) == true)
                            {
                                if (FileHelper.ReplaceFile(Globals.s_analysisExportFiles.SecondExportFilePath, Globals.s_analysisExportFiles.SecondExportFileName, true) == false)
                                {
                                    //--- didn't overwrite, return.
                                    return;
                                }
                            }

                            // Checked after the second file prompt for the same reason as the
                            // first.
                            if (pbCanceled)
                                return;

                            // Only the file names are upper-cased before comparing; the paths are
                            // compared as stored.
                            if (Globals.s_analysisExportFiles.FirstExportFilePath + (Globals.s_analysisExportFiles.FirstExportFileName.NullSafeUpperInvariant()) == Globals.s_analysisExportFiles.SecondExportFilePath + (Globals.s_analysisExportFiles.SecondExportFileName.NullSafeUpperInvariant()))
                            {
                                // The message shows the full first path and name, then two
                                // carriage returns, then the translated reason.
                                Interaction.MsgBox((Globals.s_analysisExportFiles.FirstExportFilePath + Globals.s_analysisExportFiles.FirstExportFileName) + "\r\r" + TorroTec_Resources.Resources.YouCannotGiveTheSameNameToBothFiles, MsgBoxStyle.OkOnly);
                                // Returning here leaves both boxes as typed; the check above runs
                                // again on the next Begin.
                                return;
                            }

                            // Both boxes are rewritten with the full resolved path, so the user
                            // sees where output will go.
                            SecondExportFileTextBox.Text = Globals.s_analysisExportFiles.SecondExportFilePath + Globals.s_analysisExportFiles.SecondExportFileName;
                        }

                        // After the first box is rewritten it holds the path and name together, so
                        // a later Leave splits that text again into the same path and name.
                        FirstExportFileTextBox.Text = Globals.s_analysisExportFiles.FirstExportFilePath + Globals.s_analysisExportFiles.FirstExportFileName;

                    }

                    // The graph checks below still run for Folder and DHIS2 formats, since they
                    // sit after that format chain.
                    if (Globals.Analysis.OutputMode == OutputModes.File)
                    {
                        // Only studies that produce graphs are listed; every other study passes
                        // through with pbFileExists still false.
                        switch (Globals.Analysis.Study)
                        {
                            // RIS without graphs may go to any file format.
                            case AnalysisStudyTypes.RIS:
                                {
                                    // Graphs can go to a file only as Excel. For RIS with graphs
                                    // in any other format, the run is refused.
                                    if (Globals.Analysis.RisShowGraphs == true)
                                    {
                                        // A missing format compares as an empty string, so it is
                                        // refused the same way.
                                        if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") != DataFileFormats.Excel)
                                            pbFileExists = true;
                                    }

                                    break;
                                }

                            // Both scatterplot kinds share this case.
                            case AnalysisStudyTypes.ScatterplotSameTestMethod:
                            case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                                {
                                    // Scatterplots are always graphs, so file output is refused
                                    // for them.
                                    pbFileExists = true;
                                    break;
                                }
                        }

                        // pbFileExists here only flags graph output to a file; it has nothing to
                        // do with an existing file.
                        if (pbFileExists == true)
                        {
                            //--- if(trying to output graphs to Text or Access - make it so they know they can only view it on the screen
                            Interaction.MsgBox(TorroTec_Resources.Resources.AtThePresentTimeGraphsMustBeViewedOnTheScreenBeforePrintingOrSavings, MsgBoxStyle.Information);
                            // Raises SelectedIndexChanged, which switches to screen output and
                            // hides the file boxes before returning.
                            OutputFormatsComboBox.SelectedIndex = 0;
                            // Returns after switching to screen, so the user must press Begin
                            // again to run on screen.
                            return;
                        }
                    }


                    // Only a notice; the run still starts.
                    if (Globals.Analysis.SeparateFileUser == true)
                    {
                        // The separate-file notice shows only for file output; the run then goes
                        // ahead.
                        if (Globals.Analysis.OutputMode == OutputModes.File)
                        {
                            //--- they are trying to output just one file for the entire analysis - this is not possible - will have to do file by file
                            Interaction.MsgBox(TorroTec_Resources.Resources.AtThePresentTimeItIsNotPossibleToExportDirectlyToAFileIfYouChooseTheSeparateAnalysisForEachFileOption, MsgBoxStyle.Information);
                        }
                    }
                }
            }

            // Cleared again just before the worker starts.
            Globals.CancelAnalysis = false;

            // The UI is locked before the worker starts, so no setting can change mid-run.
            StopAnalysisButton.Enabled = true;
            // Swaps Begin for Stop, disables the setting groups, Exit and Macros, shows the status
            // label and sets the wait cursor until BackgroundWorkCompleted reverses it.
            AnalysisInProgress(true);

            // A new worker is built for every run and disposed in BackgroundWorkCompleted.
            _workerThread = new BackgroundWorker();
            // RunAnalysis runs on a thread-pool thread and must not touch controls directly.
            _workerThread.DoWork += this.RunAnalysis;
            // Detached again in BackgroundWorkCompleted before the worker is disposed.
            _workerThread.RunWorkerCompleted += this.BackgroundWorkCompleted;
            // The UI culture is handed to RunAnalysis, which applies it to the worker thread.
            _workerThread.RunWorkerAsync(new[] { System.Windows.Forms.Application.CurrentCulture, CultureInfo.CurrentUICulture });
        }

        /// <summary>
        /// The "#,###" format adds group separators, so 12345 shows as "12,345" under an en-US
        /// culture. Zero renders as an empty string.
        /// </summary>
        private const string NoMessageTemplate = "{0}      {1} = {2:#,###}";
        /// <summary>
        /// Used when a message is present; with a count of 1234567 and an en-US culture the count
        /// part reads "1,234,567".
        /// </summary>
        private const string MessageTemplate = "{0} - {1}      {2} = {3:#,###}";

        /// <summary>
        /// Chooses the template from the phase and message: analysing with no message uses the
        /// short form, analysing with a message or reading a file uses the long form with the
        /// message after the heading.
        /// </summary>
        private void HandleAnalysisProgressUpdate(bool analyzingData, string progressMessage, long progressCount)
        {
            // Progress events come from the worker thread, so the label is updated on the UI
            // thread. BeginInvoke queues the update without blocking the worker. It needs a live
            // window handle, which is why the handlers are removed when the form closes.
            base.BeginInvoke((Action)delegate ()
            {
                // Running on the UI thread - no more cross-thread exception errors
                string lsText;

                // false means the file-reading phase, true the analysis phase.
                if (analyzingData == true)
                {
                    if (string.IsNullOrEmpty(progressMessage))
                    {
                        // An empty message drops the " - {1}" part, so no empty dash appears.
                        lsText = string.Format(NoMessageTemplate, TorroTec_Resources.Resources.AnalysisInProgress, TorroTec_Resources.Resources.NumberOfRecords, progressCount);
                    }
                    else
                    {
                        // The message sits between the heading and the record count.
                        lsText = string.Format(MessageTemplate, TorroTec_Resources.Resources.AnalysisInProgress, progressMessage, TorroTec_Resources.Resources.NumberOfRecords, progressCount);
                    }
                }
                else
                {
                    // The reading phase always uses the message form, even when no file name is
                    // given.
                    lsText = string.Format(MessageTemplate, TorroTec_Resources.Resources.ReadingFile, progressMessage, TorroTec_Resources.Resources.NumberOfRecords, progressCount);
                }

                // The last update queued wins; earlier queued updates are simply overwritten in
                // turn.
                AnalysisStatusLabel.Text = lsText;
            });
        }

        /// <summary>
        /// Shows the final count of a phase; the heading says finished for analysis and reading for
        /// file input.
        /// </summary>
        private void HandleAnalysisProgressTotals(bool analyzingData, long total)
        {
            base.BeginInvoke((Action)delegate ()
            {
                string lsText;

                // Running on the UI thread - no more cross-thread exception errors
                if (analyzingData == true)
                {
                    // Same short template as a progress update without a message, so a total of 0
                    // also shows an empty count.
                    lsText = string.Format(NoMessageTemplate, TorroTec_Resources.Resources.AnalysisFinished, TorroTec_Resources.Resources.NumberOfRecords, total);
                }
                else
                {
                    // The reading heading is reused here, so the total reads like the last
                    // reading-progress line.
                    lsText = string.Format(NoMessageTemplate, TorroTec_Resources.Resources.ReadingFile, TorroTec_Resources.Resources.NumberOfRecords, total);
                }
                AnalysisStatusLabel.Text = lsText;
            });
        }

        /// <summary>
        /// Shows the date the SaTScan step has reached instead of a record count.
        /// </summary>
        private void HandleSaTScanProgress(DateTime currentDate)
        {
            base.BeginInvoke((Action)delegate ()
            {
                // Running on the UI thread - no more cross-thread exception errors
                string lsText = $"{TorroTec_Resources.Resources.AnalysisDate}: {currentDate.ToInvarientString("d-MMM-yyyy")}";
                // Overwrites any record-count text still in the label.
                AnalysisStatusLabel.Text = lsText;
            });
        }

        /// <summary>
        /// Sets the output mode and format from the combo position and then lets
        /// AdjustExportFileBoxes resize the file area. That method may assign SelectedIndex again,
        /// which can raise this handler a second time.
        /// </summary>
        private void OutputFormatsComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // Index 0 is always screen output; its format name is cleared.
            if (OutputFormatsComboBox.SelectedIndex == 0)
            {
                // Clearing the format keeps the Begin checks for Folder, DHIS2 and CALNEVIO from
                // matching a format left over from an earlier choice.
                Globals.Analysis.OutputMode = OutputModes.Screen;
                Globals.s_analysisExportFiles.OutputFileFormat = string.Empty;
            }
            else
            {
                Globals.Analysis.OutputMode = OutputModes.File;
                // Index 0 is screen output; index 1 maps to element 2, index 2 to element 3, and
                // so on.
                Globals.s_analysisExportFiles.OutputFileFormat = Globals.s_outputFormats[OutputFormatsComboBox.SelectedIndex + 1].Name; //- arrays start at 1, the control's index at 0
            }


            // Runs on every index change, so it must not depend on the file boxes having been
            // edited first.
            AdjustExportFileBoxes();
        }

        /// <summary>
        /// Opens the data file picker preset with the current files, last path, laboratory,
        /// separate-file flag and favourites.
        /// </summary>
        private void DataFilesButton_Click(object eventSender, EventArgs eventArgs)
        {
            // The CALNEVIO format argument and the two true flags are passed as constants; their
            // meaning is set by FileSelection.
            using (var dialog = new FileSelection(Globals.s_analysisFiles, DataFileFormats.CALNEVIO, Globals.s_sessionLastPath, Globals.Laboratory.LaboratoryName, Globals.Laboratory.LaboratoryCode, Globals.Analysis.SeparateFileUser, true, true, Globals.s_dataFileFavorites))
            {
                if (FormHelper.ShowModalChild(this, dialog) == DialogResult.OK)
                {
                    // Selections, last path, separate-file choice and favourites are replaced only
                    // on OK.
                    dialog.RetrieveFormOptions(ref Globals.s_analysisFiles, ref Globals.s_sessionLastPath, ref Globals.Analysis.SeparateFileUser, ref Globals.s_dataFileFavorites);
                    // The list is refreshed only after OK, since nothing changed on cancel.
                    DisplayDataFileSelections();
                }
            }
        }

        /// <summary>
        /// Runs the multi-select organism picker on the current selection and grouping choice and
        /// then redraws the list.
        /// </summary>
        private void OrganismsButton_Click(object eventSender, EventArgs eventArgs)
        {
            try
            {
                using (var selectOrganismsForm = new SelectOrganismsForm(SelectOrganismsForm.FormModeOptions.MultiSelect))
                {
                    // The dialog starts from the current list, so a cancel leaves the selection as
                    // it was.
                    selectOrganismsForm.InitializeOrganismList(Globals.s_analysisOrganisms, Globals.Analysis.GroupOrganismsUser);
                    if (FormHelper.ShowModalChild(this, selectOrganismsForm) == DialogResult.OK)
                    {
                        // Both the organism array and the grouping flag are replaced through ref
                        // on OK.
                        selectOrganismsForm.RetrieveFormOptions(ref Globals.s_analysisOrganisms, ref Globals.Analysis.GroupOrganismsUser);
                    }
                }
                // Refreshed even when the dialog was cancelled. Errors go to SystemErrorHandler
                // instead of out of the click handler.
                DisplayOrganismSelections();
            }
            catch (Exception ex)
            {
                var pbCanceled = false;
                // The false flag and the local pbCanceled are passed for the handler's own use;
                // the result is not read here.
                modMiscellaneous.SystemErrorHandler(ex, "OrganismsButton_Click", this.Name, false, ref pbCanceled);
            }
        }

        /// <summary>
        /// Opens the analysis type picker and then rebuilds the type display and file boxes through
        /// FinishAnalysisTypeSetup.
        /// </summary>
        private void AnalysisTypeButton_Click(object eventSender, EventArgs eventArgs)
        {

            // The dialog's result is not checked; the setup below always runs. It compares against
            // the study held before the dialog opened, so leaving BacTrack can undo its fixed
            // output.
            var lastAnalysis = Globals.Analysis.Study; // what did we have before

            // The dialog takes no arguments and nothing is read back from it here, so any choice
            // it makes must already be in Globals.Analysis when it closes.
            using (var dialog = new AnalysisSelection())
            {
                FormHelper.ShowModalChild(this, dialog);
            }

            //- don't set these to okay for another analysis until
            //- the user has selected them
            FinishAnalysisTypeSetup(lastAnalysis);
        }

        /// <summary>
        /// Asks about cancelling only when a run is busy and no cancel was set yet. A Yes lets the
        /// close go ahead while the worker still runs; BackgroundWorkCompleted then skips the UI
        /// work because the form is disposed.
        /// </summary>
        private void FormClosingHandler(object eventSender, CancelEventArgs eventArgs)
        {
            // If thread is busy, fire a cancel and ask the user to wait
            if (_workerThread != null && _workerThread.IsBusy == true && Globals.CancelAnalysis == false && AskCancel() == false)
            {
                // Cancelling the close keeps the form, its event handlers and the running worker
                // as they were.
                eventArgs.Cancel = true;
                return;
            }
            // Removed only when the close goes ahead; a close that was refused above keeps the
            // handlers.
            modAnalysisRoutines.ReportProgress -= HandleAnalysisProgressUpdate;
            modAnalysisRoutines.ReportSaTScanProgress -= HandleSaTScanProgress;
            modAnalysisRoutines.ReportCompletion -= HandleAnalysisProgressTotals;
        }

        /// <summary>
        /// Goes through the Closing event, so FormClosingHandler still decides; the button is
        /// disabled during a run in any case.
        /// </summary>
        private void CloseFormButton_Click(object eventSender, EventArgs eventArgs)
        {
            Close();
        }

        /// <summary>
        /// Returns true only on Yes; on No nothing is changed.
        /// </summary>
        private bool AskCancel()
        {
            // The title uses the translated Cancel text; the message asks whether to stop the
            // current analysis.
            if (MessageBox.Show(TorroTec_Resources.Resources.DoYouWantToCancelTheAnalysis, TorroTec_Resources.Resources.Cancel, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Disables the stop button so a second cancel cannot be asked for. Only the
                // user-cancel flag is set here, not CancelAnalysis.
                StopAnalysisButton.Enabled = false;
                Globals.s_userRequestedCancellation = true;
                return true;
            }
            // A No in FormClosingHandler refuses the close.
            return false;
        }

        /// <summary>
        /// Loads the current options into the sub-options dialog and shows it; the dialog result is
        /// not checked, so any saving is left to that form.
        /// </summary>
        private void AnalysisOptionsButton_Click(object eventSender, EventArgs eventArgs)
        {
            using (var analysisSuboptionsForm = new AnalysisSubOptions())
            {
                analysisSuboptionsForm.GetAnalysisOptions();
                FormHelper.ShowModalChild(this, analysisSuboptionsForm);
            }
        }

        /// <summary>
        /// Builds the data field lookup arrays, shows the isolate criteria dialog with them, then
        /// rebuilds the abridged drug criteria and the criteria list.
        /// </summary>
        private void IsolateFiltersButton_Click(object eventSender, EventArgs eventArgs)
        {
            // Single-element arrays, element 0 unused, are passed for PutDataFieldInfoInArrays to
            // fill.
            string[] lsDatabaseCodes = new string[1];
            string[] lsDisplayText = new string[1];
            int[] lnAnalysisCodes = new int[1];
            string[] lsVariableCodes = new string[1];

            // Fills the four arrays by ref from the laboratory data fields; their sizes are
            // decided there, not by the one-element starting arrays.
            modDatabaseTools.PutDataFieldInfoInArrays(ref Globals.s_labDataFields, ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);

            using (var isolateCriteriaList = new IsolateCriteriaList())
            {
                // The arrays are handed over by ref before the dialog is shown, so the dialog can
                // read and change them.
                isolateCriteriaList.GetIsolateCriteria(ref lsDatabaseCodes, ref lsDisplayText, ref lnAnalysisCodes, ref lsVariableCodes);

                // The result is ignored; the criteria are read from the globals afterwards.
                FormHelper.ShowModalChild(this, isolateCriteriaList);
            }

            // Rebuilt whatever the dialog returned, so the abridged drug criteria always match
            // s_drugCriteria before display.
            modAnalysisRoutines.ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);

            DisplayIsolateSelections(); //- though ideally they shouldn't have changed for this analysis
        }

        /// <summary>
        /// Edits the one-per-patient settings held in s_analysisOptions.
        /// </summary>
        private void OnePerPatientButton_Click(object eventSender, EventArgs eventArgs)
        {
            // The dialog starts from the current options, so a cancel leaves them unchanged.
            using (var dialog = new OnePerPatientConfiguration(Globals.s_analysisOptions))
            {
                if (FormHelper.ShowModalChild(this, dialog) == DialogResult.OK)
                {
                    // Options are replaced only on OK.
                    Globals.s_analysisOptions = dialog.RetrieveResults();
                }
            }
        }

        /// <summary>
        /// Lets the user pick a macro file, loads its settings into the globals through
        /// ReadRunMacro and redraws every part of the screen from them.
        /// </summary>
        private void MacrosButton_Click(object eventSender, EventArgs eventArgs)
        {
            using (var macroSelection = new MacroSelectionForm())
            {
                // The last macro path is kept for the life of the form, so the dialog reopens
                // where the user left it.
                macroSelection.LoadMacroMain(_macroFilePath);
                // Cancel leaves both the macro path and every analysis setting untouched.
                if (FormHelper.ShowModalChild(this, macroSelection) == DialogResult.OK)
                {
                    // Path and name are replaced by the dialog's choice and then passed on to
                    // ReadRunMacro.
                    macroSelection.RetrieveFormOptions(ref _macroFilePath, ref _macroFileName);

                    // The study before the macro is kept so FinishAnalysisTypeSetup can undo
                    // BacTrack's fixed output if the macro chose something else.
                    var db_lastAnalysis = Globals.Analysis.Study;
                    // These locals start empty or unset and are handed by ref to ReadRunMacro.
                    FileNameInfo[] dbaFiles = { };
                    Criteria[] dbaOrganisms = { };
                    AnalysisExportFiles analysisOutputFiles = default;
                    // The wait cursor covers the macro read and the redraw below and is set back
                    // to the arrow at the end.
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    // Passed by ref to ReadRunMacro as the macro section to read.
                    var batchType = "DATA_ANALYSIS";
                    var setInRegistry = default(bool);
                    var isMacroSearch = default(bool);
                    var isMacroRun = default(bool);
                    var theOutputMode = OutputModes.NotSet;
                    var lsErrorMessage = string.Empty;

                    // Fills the analysis globals from the macro; the display calls below then show
                    // them.
                    modAnalysisRoutines.MacroAnalyses.ReadRunMacro(ref batchType, ref _macroFilePath, ref _macroFileName, ref setInRegistry, ref lsErrorMessage, ref isMacroSearch, ref isMacroRun, ref dbaFiles, ref dbaOrganisms, ref theOutputMode, ref analysisOutputFiles);


                    // The title here is built with a colon and two spaces, not the one-space form
                    // ApplyTranslations uses.
                    this.Text = TorroTec_Resources.Resources.DataAnalysis + ":  " + Globals.Laboratory.LaboratoryName;
                    // Runs before the other display calls, since it may replace the organism,
                    // criteria and output settings for BacTrack.
                    FinishAnalysisTypeSetup(db_lastAnalysis);
                    // Shows the organisms the macro loaded, or the single ALL entry
                    // FinishAnalysisTypeSetup set for BacTrack.
                    DisplayOrganismSelections();
                    // Also updates the separate-analyses label from the macro's setting.
                    DisplayDataFileSelections();
                    // Must run before DisplayIsolateSelections, which lists s_drugCriteria.
                    modAnalysisRoutines.ParseDrugCriteriaAbridged(ref Globals.s_drugCriteria, ref Globals.s_drugCriteriaAbridged);
                    DisplayIsolateSelections();
                    // Sets the combo from the mode and format the macro loaded; this in turn
                    // adjusts the file boxes.
                    DisplayOutputDestination();

                    // Repaints at once so the new settings show before the cursor returns to the
                    // arrow.
                    Refresh();
                    this.Cursor = System.Windows.Forms.Cursors.Arrow;
                }
            }
        }

        /// <summary>
        /// Nothing here stops the worker directly; after a Yes only s_userRequestedCancellation is
        /// set and the button disabled.
        /// </summary>
        private void StopAnalysisButton_Click(object eventSender, EventArgs eventArgs)
        {
            // AskCancel has already set the flag and disabled the stop button on Yes, so the two
            // lines below set the same state again.
            if (AskCancel())
            {
                Globals.s_userRequestedCancellation = true;
                // The sender is cast to Button, so this handler must stay wired only to a button.
                var stopButton = (Button)eventSender;
                stopButton.Enabled = false;
            }
        }

        /// <summary>
        /// Splits the typed text into the first export path and name globals when focus leaves the
        /// box.
        /// </summary>
        private void FirstExportFileTextBox_Leave(object eventSender, EventArgs eventArgs)
        {
            // AdjustOutputFilename takes the box by ref, so a copy is passed and then assigned
            // back to the field.
            var firstFile = FirstExportFileTextBox;
            // The path and name globals are passed by ref, so they are updated directly.
            AdjustOutputFilename(ref firstFile, ref Globals.s_analysisExportFiles.FirstExportFilePath, ref Globals.s_analysisExportFiles.FirstExportFileName);
            // Assigns the same control back; the field does not change.
            FirstExportFileTextBox = firstFile;
        }

        /// <summary>
        /// Same as the first box, for the second export path and name.
        /// </summary>
        private void SecondExportFileTextBox_Leave(object eventSender, EventArgs eventArgs)
        {
            // The copy is needed only because the method takes the control by ref.
            var secondFile = SecondExportFileTextBox;
            // Writes the second path and name globals directly through ref.
            AdjustOutputFilename(ref secondFile, ref Globals.s_analysisExportFiles.SecondExportFilePath, ref Globals.s_analysisExportFiles.SecondExportFileName);
            // Assigns the same control back to the field.
            SecondExportFileTextBox = secondFile;
        }

        /// <summary>
        /// Sets the number of export files from the output mode and study, syncs the combo to the
        /// stored format, and shows the boxes for that count. DHIS2 then overrides the visibility
        /// so only its configure button shows.
        /// </summary>
        private void AdjustExportFileBoxes()
        {
            // --- begin by seeing what formats have been chosen they may have altered options
            // --    for the number of files
            if (Globals.Analysis.OutputMode != OutputModes.File)
            {
                // Screen output has no files; the switch below then hides the panel.
                Globals.s_analysisExportFiles.NumExportFiles = 0;
            }
            else
            {

                // Shown before the count is known; the switch at the end may still hide parts of
                // it.
                picExportFilenames.Visible = true;

                // Only studies that can write a listing and a summary can need two files; every
                // other study gets one.
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            // Any other profile option writes a single file.
                            if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary)
                            {
                                // Listing-and-summary writes two files, so the second box is
                                // shown.
                                Globals.s_analysisExportFiles.NumExportFiles = 2;
                            }
                            else
                            {
                                Globals.s_analysisExportFiles.NumExportFiles = 1;
                            }

                            break;
                        }

                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                        {
                            // The combined susceptibility and RIS output writes two files.
                            if (Globals.Analysis.MultiSuscAndRis == true)
                            {
                                Globals.s_analysisExportFiles.NumExportFiles = 2;
                            }
                            else
                            {
                                Globals.s_analysisExportFiles.NumExportFiles = 1;
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                        {
                            // Listing with summary writes two files; CALNEVIO SQLite output is
                            // refused for this case by BeginAnalysisButton_Click.
                            if (Globals.Analysis.LineListingAndSummary == true)
                            {
                                Globals.s_analysisExportFiles.NumExportFiles = 2;
                            }
                            else
                            {
                                Globals.s_analysisExportFiles.NumExportFiles = 1;
                            }

                            break;
                        }

                    default:
                        {
                            // Every other study writes one file.
                            Globals.s_analysisExportFiles.NumExportFiles = 1;
                            break;
                        }
                }

                // A second reference to the same control, so the changes below apply to the first
                // box itself.
                var firstFile = FirstExportFileTextBox;

                // BacTrack's file name is fixed by FinishAnalysisTypeSetup, so the box is
                // read-only and takes the panel colour.
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                {
                    // Disabled so the fixed BacTrack name cannot be edited or changed by Leave.
                    firstFile.Enabled = false;
                    // Takes the colour of the panel that holds it so it looks read-only.
                    firstFile.BackColor = FirstExportFileTextBox.Parent.BackColor;
                }
                else
                {
                    // Any study other than BacTrack gets an editable first box again.
                    firstFile.Enabled = true;
                    firstFile.BackColor = SystemColors.Window;
                }

                // -- adjust the combo box selection
                {
                    // Read only, so a copy of the export settings is enough here.
                    var withBlock2 = Globals.s_analysisExportFiles;
                    // Searches from element 1, since element 0 is unused; an unmatched format
                    // leaves the combo as it is.
                    for (var f = 1; f <= Information.UBound(Globals.s_outputFormats, 1); f += 1)
                    {
                        if ((withBlock2.OutputFileFormat ?? "") == (Globals.s_outputFormats[f].Name ?? ""))
                        {
                            if ((Globals.s_outputFormats[f].Name ?? "") == (DataFileFormats.PDF ?? ""))
                            {
                                // Assigning a different index here raises SelectedIndexChanged,
                                // which sets the output mode and calls this method again. A PDF
                                // format is never in the combo, so the screen entry is chosen
                                // instead and the second pass runs in screen mode.
                                OutputFormatsComboBox.SelectedIndex = Globals.s_outputFormats.Skip(1).ToList().IndexOf(Globals.s_outputFormats.Skip(1).First(format => format.Name == DataFileFormats.Screen));
                            }
                            else
                            {
                                // Combo index f - 1 matches array element f because element 0 is
                                // unused. Assigning the index the combo already holds raises no
                                // SelectedIndexChanged, so calls from that handler don't recurse.
                                OutputFormatsComboBox.SelectedIndex = f - 1;
                            }

                            // Stops at the first matching format name.
                            break;
                        }
                    }
                }
            }

            // Only the counts 0, 1 and 2 are handled; any other value leaves the boxes as they
            // were.
            switch (Globals.s_analysisExportFiles.NumExportFiles)
            {
                case 0:
                    {
                        // Hides the whole file area; the DHIS2 check below may show the panel
                        // again.
                        picExportFilenames.Visible = false;
                        break;
                    }

                // The first label depends on the format: Folder output names a folder, every other
                // format a file.
                case 1:
                    {
                        // this added to allow the user to select a folder in addition to a filename
                        if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
                            FirstExportFileLabel.Text = TorroTec_Resources.Resources.Folder;
                        else
                            FirstExportFileLabel.Text = TorroTec_Resources.Resources.FileName1;

                        // The Browse button follows the box, so it is only available when the box
                        // is.
                        FirstExportFileLabel.Visible = true;
                        FirstExportFileTextBox.Visible = true;
                        BrowseOutputFile1_Button.Visible = true;

                        // The second box is hidden, which BeginAnalysisButton_Click reads as "one
                        // file only".
                        SecondExportFileLabel.Visible = false;
                        SecondExportFileTextBox.Visible = false;
                        BrowseOutputFile2_Button.Visible = false;
                        break;
                    }

                // With two files the first label takes a separate resource text from the one-file
                // case.
                case 2:
                    {
                        FirstExportFileLabel.Text = TorroTec_Resources.Resources.File2;
                        FirstExportFileLabel.Visible = true;
                        FirstExportFileTextBox.Visible = true;
                        BrowseOutputFile1_Button.Visible = true;

                        // Showing the second box makes BeginAnalysisButton_Click check its name
                        // too.
                        SecondExportFileLabel.Visible = true;
                        SecondExportFileTextBox.Visible = true;
                        BrowseOutputFile2_Button.Visible = true;
                        break;
                    }
            }

            // DHIS2 files are set through their own dialog, so the name boxes are hidden whatever
            // the file count. The panel is kept visible to show the configure button.
            if (Globals.s_analysisExportFiles.OutputFileFormat == DataFileFormats.DHIS2)
            {
                // Visible again even for a count of 0 set earlier.
                picExportFilenames.Visible = true;
                FirstExportFileLabel.Visible = false;
                FirstExportFileTextBox.Visible = false;
                BrowseOutputFile1_Button.Visible = false;
                SecondExportFileLabel.Visible = false;
                SecondExportFileTextBox.Visible = false;
                BrowseOutputFile2_Button.Visible = false;
                //- additional controls
                DHIS2_ConfigureOutputFilesButton.Visible = true;
            }
            else
            {
                // Hidden for every other format, including screen output.
                DHIS2_ConfigureOutputFilesButton.Visible = false;
            }
        }

        /// <summary>
        /// Opens the DHIS2 options dialog on demand, as BeginAnalysisButton_Click does when options
        /// are missing. OK stores the options and saves the parent unit and level; Cancel leaves
        /// them unchanged.
        /// </summary>
        private void DHIS2_ConfigureOutputFilesButton_Click(object sender, EventArgs e)
        {
            // Takes the same arguments as the dialog opened from Begin, so both start from the
            // same saved parent unit.
            using (var additionalInputDialog = new DHIS2AdditionalInputDialog(Globals.s_analysisExportFiles.DHIS2_Options, Globals.s_analysisExportFiles.NumExportFiles, Globals.s_applicationOutputPathCurrent, string.Empty, string.Empty, string.Empty, Properties.Settings.Default.DHIS2_ParentUID, Properties.Settings.Default.DHIS2_ParentLevel))
            {
                if (FormHelper.ShowModalChild(this, additionalInputDialog) == DialogResult.OK)
                {
                    // Writes straight into the shared options through ref.
                    additionalInputDialog.RetrieveFormOptions(ref Globals.s_analysisExportFiles.DHIS2_Options);
                    Properties.Settings.Default.DHIS2_ParentUID = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitID;
                    Properties.Settings.Default.DHIS2_ParentLevel = Globals.s_analysisExportFiles.DHIS2_Options.ParentOrgUnitLevel;
                    // Saves the user settings so the parent unit survives a restart.
                    Properties.Settings.Default.Save();
                }
            }
        }

        /// <summary>
        /// For Folder output it opens a folder picker; for any other format a save dialog filtered
        /// by the format's extension. The chosen path goes into the first box, and the globals are
        /// updated only when the box is later left.
        /// </summary>
        private void BrowseOutputFile1_Button_Click(object sender, EventArgs e)
        {
            // A null format compares as empty, so screen output takes the save dialog path.
            if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
            {
                // The box text is trimmed before it is tested as a folder.
                var selectedPath = FirstExportFileTextBox.Text.Trim();
                // A blank or missing folder falls back to the current output path.
                if (string.IsNullOrEmpty(selectedPath) || Directory.Exists(selectedPath) == false)
                {
                    //--- default
                    selectedPath = Globals.s_applicationOutputPathCurrent;
                }

                // Starts at the typed folder if it exists, otherwise at the current output path.
                using (var dialog = new SelectFolderDialog(selectedPath, "", true))
                {
                    if (FormHelper.ShowModalChild(this, dialog) == DialogResult.OK)
                    {
                        // The picker's result is checked again before use.
                        var completePath = dialog.SelectedPath;

                        // Only an existing folder is accepted; the stored path updates when the
                        // box is left.
                        if (!string.IsNullOrWhiteSpace(completePath) && Directory.Exists(completePath))
                        {
                            // Setting the text raises no Leave, so the stored path changes only
                            // when the box later loses focus.
                            FirstExportFileTextBox.Text = completePath;
                        }
                    }
                }
            }
            else
            {
                // A standard save dialog, shown with ShowDialog instead of through FormHelper.
                using (var dialog = new SaveFileDialog())
                {
                    // Text already in the box becomes the dialog's starting point when its folder
                    // exists.
                    var te = FirstExportFileTextBox.Text.Trim();

                    if (!string.IsNullOrEmpty(te))
                    {
                        //- make the already entered information the default
                        if (File.Exists(te) || Directory.Exists(Path.GetDirectoryName(te)))
                        {
                            // For a box holding a full path such as a folder plus "ris.xlsx", the
                            // dialog opens in that folder with that name preset.
                            dialog.InitialDirectory = Path.GetDirectoryName(te);
                            // The full typed text is passed as the file name.
                            dialog.FileName = te;
                        }
                    }

                    // An empty extension means no filter, so the dialog lists every file.
                    var extension = GetDefaultExtension(Globals.s_analysisExportFiles.OutputFileFormat);

                    if (!string.IsNullOrEmpty(extension))
                    {
                        // With AddExtension the dialog appends the filter's extension when the
                        // user types a name without one.
                        dialog.AddExtension = true;
                        // The filter reads "<format name>|*.<ext>|<all files>|*.*", e.g.
                        // "...|*.txt|...|*.*" for text output.
                        dialog.Filter = $"{Globals.s_outputFormats.Skip(1).FirstOrDefault(f => f.Name == Globals.s_analysisExportFiles.OutputFileFormat).DisplayName}|*.{extension}|{TorroTec_Resources.Resources.AllFiles}|*.*";
                    }

                    // Cancel leaves the box unchanged.
                    if (dialog.ShowDialog() == DialogResult.OK)
                    {
                        // The full chosen path goes into the box and is split into path and name
                        // when the box is left.
                        FirstExportFileTextBox.Text = dialog.FileName;
                    }
                }

            }

        }

        /// <summary>
        /// Mirrors the first Browse handler for the second box, with the same folder and file
        /// branches.
        /// </summary>
        private void BrowseOutputFile2_Button_Click(object sender, EventArgs e)
        {
            // Folder output offers a folder for the second box too.
            if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
            {
                // The typed folder is used as the start only when it exists.
                var selectedPath = SecondExportFileTextBox.Text.Trim();
                if (string.IsNullOrEmpty(selectedPath) || Directory.Exists(selectedPath) == false)
                {
                    //--- default
                    selectedPath = Globals.s_applicationOutputPathCurrent;
                }

                // Starts at the typed folder or at the current output path.
                using (var dialog = new SelectFolderDialog(selectedPath, "", true))
                {
                    if (FormHelper.ShowModalChild(this, dialog) == DialogResult.OK)
                    {
                        // The picked path is tested again before it is used.
                        var completePath = dialog.SelectedPath;

                        if (!string.IsNullOrWhiteSpace(completePath) && Directory.Exists(completePath))
                        {
                            // The globals follow only when the second box is left.
                            SecondExportFileTextBox.Text = completePath;
                        }
                    }
                }
            }
            else
            {
                // Same save dialog as the first box, with the same filter rules.
                using (var dialog = new SaveFileDialog())
                {
                    // Text already in the second box seeds the dialog when its folder exists.
                    var te = SecondExportFileTextBox.Text.Trim();

                    if (!string.IsNullOrEmpty(te))
                    {
                        //- make the already entered information the default
                        if (File.Exists(te) || Directory.Exists(Path.GetDirectoryName(te)))
                        {
                            // The folder of the typed path becomes the starting folder.
                            dialog.InitialDirectory = Path.GetDirectoryName(te);
                            // The full typed text is preset as the name.
                            dialog.FileName = te;
                        }
                    }

                    // Same extension lookup as the first box.
                    var extension = GetDefaultExtension(Globals.s_analysisExportFiles.OutputFileFormat);

                    if (!string.IsNullOrEmpty(extension))
                    {
                        // Adds the filter's extension to a name typed without one.
                        dialog.AddExtension = true;
                        dialog.Filter = $"{Globals.s_outputFormats.Skip(1).FirstOrDefault(f => f.Name == Globals.s_analysisExportFiles.OutputFileFormat).DisplayName}|*.{extension}|{TorroTec_Resources.Resources.AllFiles}|*.*";
                    }

                    // Cancel leaves the second box unchanged.
                    if (dialog.ShowDialog() == DialogResult.OK)
                    {
                        // Split into the second path and name when the box is left.
                        SecondExportFileTextBox.Text = dialog.FileName;
                    }
                }

            }
        }

        /// <summary>
        /// Returns an empty string for any format not listed, in which case the browse dialogs set
        /// no filter.
        /// </summary>
        private string GetDefaultExtension(string dataFileFormat)
        {
            // these are stored in files and checked in DB file creation.  Don't change without paying attention that the strings match there too.
            var extension = string.Empty;
            // Both SQLite formats share one extension.
            if ((dataFileFormat ?? "") == DataFileFormats.SQLite || (dataFileFormat ?? "") == DataFileFormats.CALNEVIO_SQLite)
            {
                extension = "sqlite";
            }
            else if ((dataFileFormat ?? "") == DataFileFormats.dBASE || (dataFileFormat ?? "") == DataFileFormats.dBASEIII)
            {
                // dBASE files use the laboratory code as the extension, e.g. a code of ABC gives
                // "*.ABC".
                extension = Globals.Laboratory.LaboratoryCode;
            }
            else if ((dataFileFormat ?? "") == DataFileFormats.Excel)
            {
                // Excel output uses the xlsx extension.
                extension = "xlsx";
            }
            else if ((dataFileFormat ?? "") == DataFileFormats.Text)
            {
                // Text output uses the txt extension.
                extension = "txt";
            }
            else if ((dataFileFormat ?? "") == DataFileFormats.Access)
            {
                // Access output uses the accdb extension.
                extension = "accdb";
            }
            else if ((dataFileFormat ?? "") == DataFileFormats.SaTScan)
            {
                // SaTScan output uses the cas extension.
                extension = "cas";
            }

            // Screen, Folder, DHIS2 and any unlisted format return the empty string.
            return extension;
        }

        /// <summary>
        /// Runs on the worker thread. An exception thrown here is not raised on the UI thread;
        /// BackgroundWorker passes it to BackgroundWorkCompleted in e.Error.
        /// </summary>
        private void RunAnalysis(object s, DoWorkEventArgs e)
        {
            // The worker thread does not take the UI thread's culture, so the culture is passed in
            // as the argument. Both culture and UI culture are set, so resource strings and number
            // formats match the screen.
            Thread.CurrentThread.CurrentCulture = ((CultureInfo[])e.Argument)[0];
            // The argument is the two-element array built in BeginAnalysisButton_Click: element 0
            // is the culture, element 1 the UI culture.
            Thread.CurrentThread.CurrentUICulture = ((CultureInfo[])e.Argument)[1];

            // The same study test as in BeginAnalysisButton_Click picks between a full analysis
            // and a cluster synchronisation.
            if (Globals.Analysis.Study != AnalysisStudyTypes.SynchronizeClusters)
            {
                // These locals are passed by ref to BeginAnalysis; their values after the call are
                // not read here.
                int analysisStatus = 0;
                bool pbCanceled = true;
                bool pbFileExists = true;
                bool pbSqLiteDBNotCreated = true;
                bool pbGraphsExist = true;
                bool funnelPlotGraphIsDone = false;

                // Runs the whole analysis on this worker thread; progress reaches the screen only
                // through the static events subscribed in LoadHandler.
                modAnalysisRoutines.BeginAnalysis(ref analysisStatus, ref pbCanceled, ref pbFileExists, ref pbSqLiteDBNotCreated, ref pbGraphsExist, ref _firstAnalysisOfSession, ref funnelPlotGraphIsDone);

                // Cleared only after BeginAnalysis returns, so only the first run of this form's
                // session passes true.
                _firstAnalysisOfSession = false;
            }
            else
            {
                // Cluster synchronisation takes no arguments here and reads its settings from the
                // globals.
                modAnalysisRoutines.SynchronizeClustersAnalysisRoutines.SynchronizeClusters();
            }
        }

        /// <summary>
        /// A BackgroundWorker started from the UI thread raises this event on the UI thread. It
        /// releases the worker, then restores the screen and reports the outcome.
        /// </summary>
        private void BackgroundWorkCompleted(object s, RunWorkerCompletedEventArgs e)
        {
            if (_workerThread != null)
            {
                // The worker is detached and cleared so that FormClosingHandler sees no busy run
                // and the next Begin builds a new worker.
                _workerThread.DoWork -= RunAnalysis;
                _workerThread.RunWorkerCompleted -= BackgroundWorkCompleted;
                // The worker is disposed even when the run failed, since e.Error is already held
                // by the event arguments.
                _workerThread.Dispose();
                _workerThread = null;
            }

            // The form may already be closed by the time the run ends (see FormClosingHandler),
            // and it must not be touched then.
            if (!IsDisposed)
            {
                // BeginInvoke queues the screen updates behind any progress updates already
                // posted.
                base.BeginInvoke((Action)delegate ()
                {
                    // Unlocks the screen before any error dialog, so the form is usable once the
                    // dialog is closed.
                    AnalysisInProgress(false);
                    if (e.Error != null)
                    {
                        var pbCanceled = false;
                        // The error is reported under the name RunAnalysis, where it was thrown.
                        modMiscellaneous.SystemErrorHandler(e.Error, "RunAnalysis", this.Name, false, ref pbCanceled);
                        // On error the status text is cleared rather than left with a stale count.
                        AnalysisStatusLabel.Text = string.Empty;
                    }
                    else
                    {
                        // Overwrites the last progress or total text shown during the run.
                        AnalysisStatusLabel.Text = TorroTec_Resources.Resources.AnalysisFinished;
                    }
                    // Same title format as ApplyTranslations.
                    Text = $"{TorroTec_Resources.Resources.DataAnalysis}: {Globals.Laboratory.LaboratoryName}";
                });
            }
        }

        /// <summary>
        /// Rebuilds the data file list from s_analysisFiles and shows the separate-analyses label
        /// when that option is on.
        /// </summary>
        private void DisplayDataFileSelections()
        {
            // Cleared first, so the list always matches the array exactly.
            lstAnalysisFiles.Items.Clear();
            // Each item is a pair with the file name as both key and value; the list shows the
            // key.
            lstAnalysisFiles.DisplayMember = "Key";

            // Starts at 1 because element 0 is unused; an upper bound of 0 leaves the list empty.
            for (var i = 1; i <= Information.UBound(Globals.s_analysisFiles, 1); i += 1)
            {
                // Name and value are the same file name; only the key is displayed.
                var fileInfo = new KeyValuePair<string, string>(Globals.s_analysisFiles[i].FileName, Globals.s_analysisFiles[i].FileName);
                lstAnalysisFiles.Items.Add(fileInfo);
            }

            // The label follows the flag returned by the file dialog.
            lblSeparateAnalyses.Visible = Globals.Analysis.SeparateFileUser;
        }

        /// <summary>
        /// Lists field criteria first and drug criteria after, each as "name:   text", with a
        /// translated Exclude tag on criteria that exclude isolates.
        /// </summary>
        private void DisplayIsolateSelections()
        {
            lstIsolatesCriteria.Items.Clear();
            // Element 0 is unused, so the loop starts at 1.
            for (var i = 1; i <= Information.UBound(Globals.s_criteria, 1); i += 1)
            {
                string lsText;
                // -1 marks the hospital-day criterion, which has no entry in s_labDataFields.
                if (Globals.s_criteria[i].VariableFieldNumber == -1)
                {
                    // The hospital-day criterion uses its own resource label instead of a data
                    // field.
                    lsText = TorroTec_Resources.Resources.HospitalDay + ":   ";
                }
                else
                {
                    // VariableFieldNumber indexes s_labDataFields; the description is translated
                    // through DynamicTranslator.
                    lsText = DynamicTranslator.DataField(Globals.s_labDataFields[Globals.s_criteria[i].VariableFieldNumber].Description) + ":   ";
                }

                // The criterion's own display text follows the name and colon.
                lsText += Globals.s_criteria[i].DisplayText;
                if (Globals.s_criteria[i].ExcludeIsolate == true)
                    lsText += $"  ({TorroTec_Resources.Resources.Exclude})";

                // Each criterion is one line of the list.
                lstIsolatesCriteria.Items.Add(lsText);
            }

            // Reads the full drug criteria, not the abridged copy rebuilt before this method is
            // called.
            for (var i = 1; i <= Information.UBound(Globals.s_drugCriteria, 1); i += 1)
            {
                // AntibioticNumber indexes s_labDrugs.
                string lsText = Globals.s_labDrugs[Globals.s_drugCriteria[i].AntibioticNumber].DrugCodeComplete + ":   ";
                // The drug line uses the complete drug code followed by the criterion text.
                lsText += Globals.s_drugCriteria[i].DisplayText;

                if (Globals.s_drugCriteria[i].ExcludeIsolate == true)
                    lsText += $"  ({TorroTec_Resources.Resources.Exclude})";

                lstIsolatesCriteria.Items.Add(lsText);
            }
        }

        /// <summary>
        /// Rebuilds the organism list from s_analysisOrganisms and shows the grouping label when
        /// that option is on.
        /// </summary>
        private void DisplayOrganismSelections()
        {
            lstAnalysisOrganisms.Items.Clear();
            // Starts at element 1; an empty selection leaves the list empty.
            for (var f = 1; f <= Information.UBound(Globals.s_analysisOrganisms, 1); f += 1)
            {
                // Code and translated name are separated by a tab.
                lstAnalysisOrganisms.Items.Add(Globals.s_analysisOrganisms[f].Code + "\t" + DynamicTranslator.Organism(Globals.s_analysisOrganisms[f].Name));
            }
            // The label follows the grouping flag kept with the organism choice.
            lblGroupOrganismsUser.Visible = Globals.Analysis.GroupOrganismsUser;
        }

        /// <summary>
        /// Sets the combo from the stored output mode and format, used after a macro load. Each
        /// assignment can raise SelectedIndexChanged, which sets the mode and format again and
        /// resizes the file boxes.
        /// </summary>
        private void DisplayOutputDestination()
        {
            var outputFormatFound = false;

            // ---    first the type .. Screen or file
            switch (Globals.Analysis.OutputMode)
            {
                case OutputModes.File:
                    {
                        // Searches from element 1 for the stored format name.
                        for (var f = 1; f <= Information.UBound(Globals.s_outputFormats, 1); f += 1)
                        {
                            if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (Globals.s_outputFormats[f].Name ?? ""))
                            {
                                outputFormatFound = true;
                                // --- if outputting directly to PDF -- we don't allow it so will make 'Screen' the default
                                if ((Globals.s_outputFormats[f].Name ?? "") == (DataFileFormats.PDF ?? ""))
                                {
                                    // The index is the position of the Screen format among the
                                    // entries from element 1; if Screen is element 1, index 0 is
                                    // chosen.
                                    OutputFormatsComboBox.SelectedIndex = Globals.s_outputFormats.Skip(1).ToList().IndexOf(Globals.s_outputFormats.Skip(1).First(format => format.Name == DataFileFormats.Screen));
                                }
                                else
                                {
                                    // Combo index f - 1 lines up with array element f, the same
                                    // rule as in AdjustExportFileBoxes.
                                    OutputFormatsComboBox.SelectedIndex = f - 1;
                                }

                                break;
                            }
                        }

                        // A format not found in the list falls back to combo index 1, the first
                        // file format. A NotSet mode leaves the combo unchanged.
                        if (!outputFormatFound)
                        {
                            // Setting index 1 makes the handler store that entry's format name in
                            // place of the unknown one.
                            OutputFormatsComboBox.SelectedIndex = 1; // --  default to something in the combo box
                        }

                        break;
                    }

                case OutputModes.Screen:
                    {
                        // Screen mode always selects the first combo entry.
                        OutputFormatsComboBox.SelectedIndex = 0;
                        break;
                    }
            }
        }

        /// <summary>
        /// Applies what a newly chosen study needs: BacTrack gets a fixed organism, no criteria and
        /// a fixed output file; leaving BacTrack resets to screen output. Then the file boxes are
        /// refilled from the globals and the type display and export area rebuilt.
        /// </summary>
        private void FinishAnalysisTypeSetup(AnalysisStudyTypes thePreviousAnalysis)
        {
            // Only BacTrack forces its own settings; every other study keeps the user's choices.
            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
            {
                //    this is a very specific Analysis
                //- it requires there to be only 1 organism

                Globals.s_analysisOrganisms = new Organism[2];

                {
                    // The ref local writes straight into the array element. Element 0 stays unused
                    // and [1] holds the single "ALL" entry.
                    ref var refWithBlock = ref Globals.s_analysisOrganisms[1];
                    // The single organism is the "ALL" entry, so the cluster alert organism count
                    // check also lets it through.
                    refWithBlock.Code = "ALL";
                    refWithBlock.Name = TorroTec_Resources.Resources.AllOrganisms;
                    refWithBlock.GenusCode = string.Empty;
                    // An empty group set means the entry belongs to no organism group.
                    refWithBlock.SetGroups(new HashSet<string>());
                    refWithBlock.TypeValue = -1;
                }

                // Written directly instead of through DisplayOrganismSelections, which would also
                // update the grouping label.
                lstAnalysisOrganisms.Items.Clear();
                lstAnalysisOrganisms.Items.Add(Globals.s_analysisOrganisms[1].Code + "\t" + DynamicTranslator.Organism(Globals.s_analysisOrganisms[1].Name));

                //- it requires there to be no special filters that decide which isolates get used
                Globals.s_criteria = new Criteria[1];
                Globals.s_drugCriteria = new Criteria[1];
                Globals.s_drugCriteriaAbridged = new Criteria[1];
                // Cleared here since DisplayIsolateSelections is not called in this method.
                lstIsolatesCriteria.Items.Clear();
                // BacTrack always excludes quality control and screening isolates.
                Globals.Analysis.ExcludeQC = true;
                Globals.Analysis.ExcludeScreening = true;

                //- it requires there only be 1 output file
                Globals.Analysis.OutputMode = OutputModes.File;
                {
                    ref var outputFiles = ref Globals.s_analysisExportFiles;
                    // One file, so AdjustExportFileBoxes shows only the first box.
                    outputFiles.NumExportFiles = 1;
                    // The file goes to the application folder, not the current output path.
                    outputFiles.FirstExportFilePath = Globals.ApplicationPath;
                    // The output name is fixed, e.g. a laboratory code of ABC gives "BacTrack.abc"
                    // in the application folder.
                    outputFiles.FirstExportFileName = "BacTrack." + Globals.Laboratory.LaboratoryCode.NullSafeLowerInvariant();

                    // The second path and name are cleared so no stale second file is checked.
                    outputFiles.SecondExportFilePath = string.Empty;
                    outputFiles.SecondExportFileName = string.Empty;
                }
                // The format combo is hidden because BacTrack's output cannot be changed.
                OutputFormatsComboBox.Visible = false;
                OutputTypesLabel.Visible = false;
            }
            else
            {
                // Every other study can choose its output again.
                OutputFormatsComboBox.Visible = true;
                OutputTypesLabel.Visible = true;

                // Leaving BacTrack clears its fixed file names and returns to screen output.
                if (thePreviousAnalysis == AnalysisStudyTypes.BacTrack)
                {
                    // Raises SelectedIndexChanged when the index changes, which sets screen mode
                    // and hides the file boxes.
                    OutputFormatsComboBox.SelectedIndex = 0;
                    // Set explicitly as well, since no event fires when the combo was already at
                    // 0.
                    Globals.Analysis.OutputMode = OutputModes.Screen;
                    ref var outputFiles = ref Globals.s_analysisExportFiles;
                    // The boxes and stored names are cleared together so neither shows the
                    // BacTrack file.
                    FirstExportFileTextBox.Text = string.Empty;
                    outputFiles.FirstExportFileName = string.Empty;
                    outputFiles.FirstExportFilePath = string.Empty;


                    SecondExportFileTextBox.Text = string.Empty;
                    outputFiles.SecondExportFileName = string.Empty;
                    outputFiles.SecondExportFilePath = string.Empty;
                }
            }

            {
                // Read only, so a copy of the export settings is enough here.
                var outputFiles = Globals.s_analysisExportFiles;

                // this is necessary to display as a folder -- would be better to set this when they pick the folder
                if ((outputFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
                {
                    // Folder output shows only the folder path.
                    FirstExportFileTextBox.Text = outputFiles.FirstExportFilePath;
                }
                else
                {
                    // The first box is filled only when a file name is stored.
                    if (!string.IsNullOrEmpty(outputFiles.FirstExportFileName))
                    {
                        // A file in the current output folder shows as its name alone; any other
                        // folder is shown in full. The paths are compared case-insensitively.
                        FirstExportFileTextBox.Text = Interaction.IIf((outputFiles.FirstExportFilePath.NullSafeUpperInvariant() ?? "") == (Globals.s_applicationOutputPathCurrent.NullSafeUpperInvariant() ?? ""), 
                            string.Empty, 
                            outputFiles.FirstExportFilePath) + outputFiles.FirstExportFileName;
                    }
                    else
                    {
                        // With no stored name the box is blanked.
                        FirstExportFileTextBox.Text = string.Empty;
                    }

                    // The second box is filled when a second path is stored; the name is appended
                    // as it stands.
                    if (!string.IsNullOrEmpty(outputFiles.SecondExportFilePath))
                    {
                        SecondExportFileTextBox.Text = Interaction.IIf((outputFiles.SecondExportFilePath.NullSafeUpperInvariant() ?? "") == (Globals.s_applicationOutputPathCurrent.NullSafeUpperInvariant() ?? ""), 
                            string.Empty, 
                            outputFiles.SecondExportFilePath) + outputFiles.SecondExportFileName;
                    }
                    else
                    {
                        // With no stored path the second box is blanked.
                        SecondExportFileTextBox.Text = string.Empty;

                    }
                }

            }

            // The study must be settled first, since AdjustExportFileBoxes reads it to decide how
            // many file boxes to show.
            DisplayAnalysisSelection();
            // Runs last, so the box visibility reflects the study and output set above.
            AdjustExportFileBoxes();
        }

        /// <summary>
        /// Writes a summary of the chosen study into the type list: a study line, then details that
        /// depend on the study type, such as antibiotics, axes, profiles or row and column
        /// variables.
        /// </summary>
        private void DisplayAnalysisSelection()
        {
            // A second reference to the same list box.
            var analysisTypeListbox = lstAnalysisType;
            analysisTypeListbox.Items.Clear();

            // With no study chosen the list stays empty.
            if (Globals.Analysis.Study != AnalysisStudyTypes.NotSet)
            {
                // This study cannot be run from this screen, so it is switched to RIS. The change
                // is made in Globals.Analysis, not only in the display.
                if (Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing)
                {
                    // The message is shown before the switch, so the study line below already
                    // names RIS.
                    MessageBox.Show(TorroTec_Resources.Resources.TheNosocomialListingAnalysisIsNotAvailableInteractively);
                    Globals.Analysis.Study = AnalysisStudyTypes.RIS;
                }
                // The first line always names the study, whatever its type.
                analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.Study} = {modAnalysisRoutines.GetAnalysisDescription(true)}");

                // Studies not listed here show only the study line.
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.SusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // When all antibiotics are chosen one line says so instead of listing
                            // them.
                            if (Globals.Analysis.AllAntibiotics)
                            {
                                analysisTypeListbox.Items.Add(TorroTec_Resources.Resources.AllAntibiotics);
                            }
                            else
                            {
                                var theText = TorroTec_Resources.Resources.Antibiotics + " = ";
                                // Element 0 is unused. The selected drugs are joined with ", " and
                                // no trailing comma, e.g. two drugs give "A, B".
                                for (int x = 1, loopTo = Information.UBound(Globals.Analysis.HistogramAntibiotics, 1); x <= loopTo; x += 1)
                                {
                                    // Each entry of HistogramAntibiotics indexes s_labDrugs and
                                    // adds that drug's display code.
                                    theText += Globals.s_labDrugs[Globals.Analysis.HistogramAntibiotics[x]].DrugCodeDisplay;
                                    if (x != Information.UBound(Globals.Analysis.HistogramAntibiotics, 1))
                                    {
                                        theText += ", ";
                                    }
                                }

                                // The joined list is one line, however many drugs are chosen.
                                analysisTypeListbox.Items.Add(theText);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        {
                            // Each axis line shows the drug name with the short test method text,
                            // found by the drug's test method cast to an index.
                            analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.XAxis} = {Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum].TestMethod]})");
                            analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.YAxis} = {Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].DrugName} ({Globals.s_testMethodTextShort[(int)Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum].TestMethod]})");
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            // 0 means the profile antibiotics are chosen automatically; any other
                            // value indexes s_profileNames.
                            if (Globals.Analysis.ProfileSelectionNumber == 0)
                            {
                                // The same automatic-or-named rule is used for cluster alerts
                                // below.
                                analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.ProfileAntibiotics} = {TorroTec_Resources.Resources.Automatic}");
                            }
                            else
                            {
                                // The profile name is translated with DynamicTranslator.Organism.
                                analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.ProfileAntibiotics} = {DynamicTranslator.Organism(Globals.s_profileNames[Globals.Analysis.ProfileSelectionNumber])}");
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            // A plain isolate listing shows only the study line.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingAndSummary == false)
                            {
                                // Returning is safe because this case is the last thing the method
                                // does for this study.
                                return;
                            }

                            // this is the IsolateListingSummary Analysis
                            var rowString = TorroTec_Resources.Resources.Rows + " = ";
                            // The first row variable is always shown and indexes s_labDataFields.
                            rowString += DynamicTranslator.DataField(Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable1].Description);

                            // Values of 0 or below mean no second or third row variable.
                            if (Globals.Analysis.ListingSummaryRowVariable2 > 0)
                            {
                                rowString += " + " + DynamicTranslator.DataField(Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable2].Description);
                            }

                            if (Globals.Analysis.ListingSummaryRowVariable3 > 0)
                            {
                                rowString += " + " + DynamicTranslator.DataField(Globals.s_labDataFields[Globals.Analysis.ListingSummaryRowVariable3].Description);
                            }

                            analysisTypeListbox.Items.Add(rowString);

                            // NoneOptionValue marks a summary without a column variable.
                            if (Globals.Analysis.ListingSummaryColumnVariable == modAnalysisRoutines.NoneOptionValue)
                            {
                                analysisTypeListbox.Items.Add(TorroTec_Resources.Resources.Columns + " = (" + TorroTec_Resources.Resources.None + ")");
                            }
                            else
                            {
                                // Otherwise the column variable indexes s_labDataFields like the
                                // row variables.
                                analysisTypeListbox.Items.Add(TorroTec_Resources.Resources.Columns + " = " + DynamicTranslator.DataField(Globals.s_labDataFields[Globals.Analysis.ListingSummaryColumnVariable].Description));
                            }

                            break;
                        }

                    case AnalysisStudyTypes.ClusterAlerts:
                        {
                            // 0 means the profile antibiotics are chosen automatically; any other
                            // value indexes s_profileNames.
                            if (Globals.Analysis.ClusterAlertsProfileSelectionNumber == 0)
                            {
                                analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.ProfileAntibiotics} = {TorroTec_Resources.Resources.Automatic}");
                            }
                            else
                            {
                                analysisTypeListbox.Items.Add($"{TorroTec_Resources.Resources.ProfileAntibiotics} = {DynamicTranslator.Organism(Globals.s_profileNames[Globals.Analysis.ClusterAlertsProfileSelectionNumber])}");
                            }

                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Switches the screen between idle and running; called with true when a run starts and
        /// with false on load and when the worker completes.
        /// </summary>
        public void AnalysisInProgress(bool analysisIsRunning)
        {
            // The setting groups are locked so no global changes while the worker reads them.
            AnalysisTypeGroupBox.Enabled = !analysisIsRunning;
            OrganismSelectionGroupBox.Enabled = !analysisIsRunning;
            IsolateCriteriaGroupBox.Enabled = !analysisIsRunning;
            DataFileSelectionGroupBox.Enabled = !analysisIsRunning;
            OutputGroupBox.Enabled = !analysisIsRunning;

            // Begin and Stop swap visibility; Stop's enabled state is set by the callers and by
            // AskCancel.
            BeginAnalysisButton.Visible = !analysisIsRunning;
            // The stop button takes the begin button's place while a run is busy.
            StopAnalysisButton.Left = BeginAnalysisButton.Left;
            StopAnalysisButton.Visible = analysisIsRunning;
            // Exit is disabled, so closing during a run goes only through the window's close box
            // and FormClosingHandler.
            CloseFormButton.Enabled = !analysisIsRunning;
            // Macros would rewrite the globals, so it is locked during a run.
            MacrosButton.Enabled = !analysisIsRunning;
            // The status label shows only during a run; BackgroundWorkCompleted sets its final
            // text.
            AnalysisStatusLabel.Visible = analysisIsRunning;

            if (analysisIsRunning == true)
            {
                // The wait cursor stays until AnalysisInProgress(false) runs again.
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            }
            else
            {
                // The arrow is set explicitly rather than the default cursor.
                this.Cursor = System.Windows.Forms.Cursors.Arrow;
            }
        }


        /// <summary>
        /// Splits the typed text into the path and name globals and writes the normalised form back
        /// to the box. It runs only when the box loses focus; text set by the Browse buttons
        /// reaches the globals through this path.
        /// </summary>
        private void AdjustOutputFilename(ref TextBox theTextBox, ref string theFilePath, ref string theFileName)
        {

            // For folder output the path always ends in a separator and the file name is cleared.
            // For example, "out" becomes "out" plus the separator. A blank box leaves the stored
            // path and name as they were.
            if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == DataFileFormats.Folder)
            {
                //--- this is the format where its a folder - there is no file name, so we do nothing totally different
                var te = theTextBox.Text.Trim();
                // Whitespace-only text is treated as blank.
                if (!string.IsNullOrWhiteSpace(te))
                {
                    // The separator is appended once; text already ending in one is kept.
                    if (te.EndsWith(Path.DirectorySeparatorChar.ToString()) == false)
                    {
                        te += Path.DirectorySeparatorChar;
                    }
                    // The box, the path global and the name global are updated together.
                    theTextBox.Text = te;
                    theFilePath = te;
                    theFileName = string.Empty;
                }
            }
            else
            {
                //-- separate the filename and path from the user input
                var te = theTextBox.Text.Trim();
                // The mapping below repeats GetDefaultExtension; change both together.
                var ls_extension = string.Empty; // this is regardless of any user specified -- we will use the same extension so their analysis program can read the files
                // A name typed without a folder takes the current output path as its folder.
                modDatabaseTools.ExtractFileNamePath(te, ref theFilePath, ref theFileName, Globals.s_applicationOutputPathCurrent);

                // If no file name comes out of the text, the box keeps what the user typed.
                if (!string.IsNullOrWhiteSpace(theFileName))
                {
                    // A dot anywhere in the name counts as an extension and suppresses this step.
                    // With Excel, "ris" becomes "ris.xlsx", while "ris.v2" is kept as typed.
                    if (Strings.InStr(theFileName, ".", CompareMethod.Binary) == 0)
                    {
                        // --  no extension given add the lab code with the correct syntax
                        // these are stored in files and checked in DB file creation.  Don't change without paying attention that the strings match there too.
                        var outputFileFormat = Globals.s_analysisExportFiles.OutputFileFormat ?? "";
                        // Both SQLite formats give a name ending in ".sqlite".
                        if (outputFileFormat == DataFileFormats.SQLite || outputFileFormat == DataFileFormats.CALNEVIO_SQLite)
                        {
                            ls_extension = "sqlite";
                        }
                        else if (outputFileFormat == DataFileFormats.dBASE || outputFileFormat == DataFileFormats.dBASEIII)
                        {
                            // The laboratory code becomes the extension, e.g. "ris" with code ABC
                            // gives "ris.ABC".
                            ls_extension = Globals.Laboratory.LaboratoryCode;
                        }
                        else if (outputFileFormat == DataFileFormats.Excel)
                        {
                            // Excel names get ".xlsx".
                            ls_extension = "xlsx";
                        }
                        else if (outputFileFormat == DataFileFormats.Text)
                        {
                            // Text names get ".txt", e.g. "ris" becomes "ris.txt".
                            ls_extension = "txt";
                        }
                        else if (outputFileFormat == DataFileFormats.Access)
                        {
                            // Access names get ".accdb".
                            ls_extension = "accdb";
                        }
                        else if (outputFileFormat == DataFileFormats.SaTScan)
                        {
                            // SaTScan names get ".cas".
                            ls_extension = "cas";
                        }

                        // The dot and extension are added only to the name global; the path global
                        // is left as ExtractFileNamePath set it.
                        theFileName = theFileName + "." + ls_extension;
                    }

                    //--- display for use
                    theTextBox.Text = theFilePath + theFileName;
                }
            }
        }
    }
}
