/*
 * Drives the whole conversion from one window. A refresh reads every configuration file in the
 * chosen folder into the shared Globals.BaclinkConfig to build sorted list rows, and selecting a
 * row re-reads that one file and fills the input, table and output boxes from it. Begin conversion
 * copies the box values into an AnalysisLaunchOptions, disables the form and starts
 * ImportRoutines.BeginImport on a new worker. Messages are buffered until
 * ShowConversionProgressForm creates the progress dialog and moves the progress handlers onto it.
 * WorkerCompleted runs back on the UI thread, detaches those handlers, reports an error or a
 * summary, offers a review of unknown codes and re-enables the form. Globals flags such as
 * UserCancelConversion and UserHasDefinedCode carry state between the dialogs, the import and that
 * summary.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BacLink.My;
using Microsoft.VisualBasic;
using TorroTec;
using static TorroTec.TorroTec_Resources;
using Resources = TorroTec.TorroTec_Resources;

namespace BacLink
{
    /// <summary>
    /// This is the main window. It lists the .cfg configurations in a folder, keeps
    /// Globals.BaclinkConfig in step with the selected row, and runs the import on a
    /// BackgroundWorker. The import routines report back through static events.
    /// </summary>
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
    internal class MainBacLinkForm : FormTemplate
    {
        /// <summary>
        /// Owns the tooltip created in InitializeComponent. Dispose releases it together with
        /// anything else added to the container.
        /// </summary>
        private IContainer components;
        public ToolTip MainFormTooltip;
        public Button BeginConversionButton;
        public Button ExitButton;
        public Button BrowseForOutputFileButton;
        public TextBox OutputFileNameTextBox;
        public Label OutputFileNameLabel;
        public GroupBox NewDataFileGroupBox;
        public Button SelectDatesButton;
        /// <summary>
        /// Normally lists the tables of the input file. SelectDatesButton_Click also reuses it to
        /// show the date range as its only item.
        /// </summary>
        public ComboBox cmbTableName;
        public Button DeleteFormatButton;
        public Button EditFormatButton;
        public TextBox InputFileNameTextBox;
        public Button BrowseForInputFileButton;
        public Button NewFormatButton;
        public Label InputTableNameLabel;
        public Label FileFormatLabel;
        public Label InputFileNameLabel;
        public GroupBox ConfigAndInputGroupBox;
        /// <summary>
        /// Each row's Tag holds the bare .cfg file name. Its Text holds the laboratory name or the
        /// file name, and OnChange and EditFormatButton_Click read the file back from the Tag.
        /// </summary>
        internal ListView ConfigurationsListView;
        internal ColumnHeader Column1;
        internal Label ChooseTheNameAndFormatLabel;
        internal Label EnterANameAndFormatLabel;
        internal Label IfTheFormatOfYourDataLabel;
        internal MenuStrip BacLinkMainMenuStrip;
        internal ToolStripMenuItem SelectLanguageToolStripMenuItem;
        internal ToolStripMenuItem HelpToolStripMenuItem;
        internal ToolStripMenuItem DocumentationToolStripMenuItem;
        internal ToolStripMenuItem FileToolStripMenuItem;
        internal ToolStripMenuItem BrowseForOtherconfigurationsToolStripMenuItem;
        internal ToolStripMenuItem AboutToolStripMenuItem;
        internal ToolStripMenuItem ExitToolStripMenuItem;
        /// <summary>
        /// Despite the name, a borderless read-only text box, so the configuration folder can be
        /// selected and copied but not edited.
        /// </summary>
        internal TextBox ConfigFilePathLabel;
        internal TextBox ConfigFileNameLabel;
        internal ToolStripMenuItem CheckForUpdatesToolStripMenuItem;

        /// <summary>
        /// Restarted when a run begins and stopped first thing in WorkerCompleted. Its Elapsed
        /// value feeds the completion banner.
        /// </summary>
        private readonly Stopwatch ConversionTimer = new();

        /// <summary>
        /// This buffers conversion messages until the progress dialog exists. It is guarded by
        /// SyncObject.
        /// </summary>
        private readonly System.Text.StringBuilder PrevisibleMessages = new();
        /// <summary>
        /// The lock target used by HandlePrevisibleMessages. Being readonly and assigned here, it
        /// is the same object for every run.
        /// </summary>
        private readonly object? SyncObject = new();

        private string[]? CONFIGFILES;
        /// <summary>
        /// Null until the first Begin click. A new worker replaces it on every run, and IsBusy on
        /// the current one blocks a second start.
        /// </summary>
        private BackgroundWorker? ConversionWorker;
        /// <summary>
        /// Created on the UI thread by ShowConversionProgressForm for each run, and closed and
        /// disposed by WorkerCompleted.
        /// </summary>
        private ConversionProgress? ConversionProgressInstance;

        /// <summary>
        /// Passed to SystemErrorHandler with the method name, so a reported error shows which form
        /// raised it.
        /// </summary>
        private const string MODULE_NAME = "MainBacLinkForm";

        // ---------------------------------------------------------------------
        //  DESIGNER
        // ---------------------------------------------------------------------
        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            // Components are released only on an explicit dispose. A finalizer call, with
            // disposing false, skips them and goes straight to the base class.
            if (disposing && components != null)
                components.Dispose();
            // The base form still has to release its own window resources, so this runs in both
            // cases.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds every control, wires each event handler, and sets the design-time captions and
        /// placeholders. Two unusual wirings matter: the output box's Leave event runs the
        /// SQLite-extension handler, and both Enter and MouseDown on the file boxes run the
        /// wildcard-selection handlers. Load is attached last, after layout resumes.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            MainFormTooltip = new ToolTip(components);
            IfTheFormatOfYourDataLabel = new Label();
            EnterANameAndFormatLabel = new Label();
            ChooseTheNameAndFormatLabel = new Label();
            BeginConversionButton = new Button();
            BeginConversionButton.Click += BeginConversionButton_Click;
            ExitButton = new Button();
            ExitButton.Click += ExitApplication_Click;
            NewDataFileGroupBox = new GroupBox();
            BrowseForOutputFileButton = new Button();
            BrowseForOutputFileButton.Click += BrowseForOutputFileButton_Click;
            OutputFileNameTextBox = new TextBox();
            OutputFileNameTextBox.Leave += OutputFileFormatComboBox_SelectedIndexChanged;
            OutputFileNameTextBox.Enter += Entering_OutputFileNameTextBox;
            OutputFileNameTextBox.MouseDown += Entering_OutputFileNameTextBox;
            OutputFileNameLabel = new Label();
            ConfigAndInputGroupBox = new GroupBox();
            ConfigFileNameLabel = new TextBox();
            ConfigFilePathLabel = new TextBox();
            ConfigurationsListView = new ListView();
            ConfigurationsListView.Resize += LabColumnResize;
            ConfigurationsListView.SelectedIndexChanged += ConfigurationsListViewExt_SelectedIndexChanged;
            Column1 = new ColumnHeader();
            SelectDatesButton = new Button();
            SelectDatesButton.Click += SelectDatesButton_Click;
            cmbTableName = new ComboBox();
            DeleteFormatButton = new Button();
            DeleteFormatButton.Click += DeleteFormatButton_Click;
            EditFormatButton = new Button();
            EditFormatButton.Click += EditFormatButton_Click;
            InputFileNameTextBox = new TextBox();
            InputFileNameTextBox.Enter += Entering_InputFileNameTextBox;
            InputFileNameTextBox.MouseDown += Entering_InputFileNameTextBox;
            BrowseForInputFileButton = new Button();
            BrowseForInputFileButton.Click += BrowseForInputFileButton_Click;
            NewFormatButton = new Button();
            NewFormatButton.Click += NewFormatButton_Click;
            InputTableNameLabel = new Label();
            FileFormatLabel = new Label();
            InputFileNameLabel = new Label();
            BacLinkMainMenuStrip = new MenuStrip();
            FileToolStripMenuItem = new ToolStripMenuItem();
            BrowseForOtherconfigurationsToolStripMenuItem = new ToolStripMenuItem();
            BrowseForOtherconfigurationsToolStripMenuItem.Click += BrowseForOtherconfigurationsToolStripMenuItem_Click_1;
            ExitToolStripMenuItem = new ToolStripMenuItem();
            ExitToolStripMenuItem.Click += ExitApplication_Click;
            SelectLanguageToolStripMenuItem = new ToolStripMenuItem();
            SelectLanguageToolStripMenuItem.Click += SelectLanguageToolStripMenuItem_Click;
            HelpToolStripMenuItem = new ToolStripMenuItem();
            DocumentationToolStripMenuItem = new ToolStripMenuItem();
            DocumentationToolStripMenuItem.Click += DocumentationToolStripMenuItem_Click;
            CheckForUpdatesToolStripMenuItem = new ToolStripMenuItem();
            CheckForUpdatesToolStripMenuItem.Click += CheckForUpdatesToolStripMenuItem_Click;
            AboutToolStripMenuItem = new ToolStripMenuItem();
            AboutToolStripMenuItem.Click += AboutToolStripMenuItem_Click;
            NewDataFileGroupBox.SuspendLayout();
            ConfigAndInputGroupBox.SuspendLayout();
            BacLinkMainMenuStrip.SuspendLayout();
            SuspendLayout();
            //
            // IfTheFormatOfYourDataLabel
            //
            IfTheFormatOfYourDataLabel.AutoSize = true;
            IfTheFormatOfYourDataLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            IfTheFormatOfYourDataLabel.ForeColor = Color.Black;
            IfTheFormatOfYourDataLabel.Location = new Point(12, 60);
            IfTheFormatOfYourDataLabel.Name = "IfTheFormatOfYourDataLabel";
            IfTheFormatOfYourDataLabel.Size = new Size(495, 16);
            IfTheFormatOfYourDataLabel.TabIndex = 34;
            IfTheFormatOfYourDataLabel.Text = "If the format of your data file does not appear on the list, choose 'New format'.";
            //
            // EnterANameAndFormatLabel
            //
            EnterANameAndFormatLabel.AutoSize = true;
            EnterANameAndFormatLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            EnterANameAndFormatLabel.ForeColor = Color.Black;
            EnterANameAndFormatLabel.Location = new Point(12, 46);
            EnterANameAndFormatLabel.Name = "EnterANameAndFormatLabel";
            EnterANameAndFormatLabel.Size = new Size(477, 16);
            EnterANameAndFormatLabel.TabIndex = 33;
            EnterANameAndFormatLabel.Text = "Enter a name and format for the new data file.  Click on 'Begin conversion'.";
            //
            // ChooseTheNameAndFormatLabel
            //
            ChooseTheNameAndFormatLabel.AutoSize = true;
            ChooseTheNameAndFormatLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ChooseTheNameAndFormatLabel.ForeColor = Color.Black;
            ChooseTheNameAndFormatLabel.Location = new Point(12, 32);
            ChooseTheNameAndFormatLabel.Name = "ChooseTheNameAndFormatLabel";
            ChooseTheNameAndFormatLabel.Size = new Size(339, 16);
            ChooseTheNameAndFormatLabel.TabIndex = 32;
            ChooseTheNameAndFormatLabel.Text = "Choose the name and format of the original data file.";
            //
            // BeginConversionButton
            //
            BeginConversionButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            BeginConversionButton.BackColor = SystemColors.Control;
            BeginConversionButton.Cursor = Cursors.Default;
            BeginConversionButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            BeginConversionButton.ForeColor = SystemColors.ControlText;
            BeginConversionButton.Location = new Point(472, 345);
            BeginConversionButton.Name = "BeginConversionButton";
            BeginConversionButton.RightToLeft = RightToLeft.No;
            BeginConversionButton.Size = new Size(205, 22);
            BeginConversionButton.TabIndex = 24;
            BeginConversionButton.Text = "&Begin conversion";
            BeginConversionButton.UseVisualStyleBackColor = true;
            //
            // ExitButton
            //
            ExitButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            ExitButton.BackColor = SystemColors.Control;
            ExitButton.Cursor = Cursors.Default;
            ExitButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ExitButton.ForeColor = SystemColors.ControlText;
            ExitButton.Location = new Point(683, 345);
            ExitButton.Name = "ExitButton";
            ExitButton.RightToLeft = RightToLeft.No;
            ExitButton.Size = new Size(140, 22);
            ExitButton.TabIndex = 25;
            ExitButton.Text = "E&xit";
            ExitButton.UseVisualStyleBackColor = true;
            //
            // NewDataFileGroupBox
            //
            NewDataFileGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            NewDataFileGroupBox.BackColor = SystemColors.Control;
            NewDataFileGroupBox.Controls.Add(BrowseForOutputFileButton);
            NewDataFileGroupBox.Controls.Add(OutputFileNameTextBox);
            NewDataFileGroupBox.Controls.Add(OutputFileNameLabel);
            NewDataFileGroupBox.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            NewDataFileGroupBox.ForeColor = SystemColors.ControlText;
            NewDataFileGroupBox.Location = new Point(12, 273);
            NewDataFileGroupBox.Name = "NewDataFileGroupBox";
            NewDataFileGroupBox.Padding = new Padding(0);
            NewDataFileGroupBox.RightToLeft = RightToLeft.No;
            NewDataFileGroupBox.Size = new Size(811, 51);
            NewDataFileGroupBox.TabIndex = 14;
            NewDataFileGroupBox.TabStop = false;
            NewDataFileGroupBox.Text = "New data file";
            //
            // BrowseForOutputFileButton
            //
            BrowseForOutputFileButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            BrowseForOutputFileButton.BackColor = SystemColors.Control;
            BrowseForOutputFileButton.Cursor = Cursors.Default;
            BrowseForOutputFileButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            BrowseForOutputFileButton.ForeColor = SystemColors.ControlText;
            BrowseForOutputFileButton.Location = new Point(672, 18);
            BrowseForOutputFileButton.Name = "BrowseForOutputFileButton";
            BrowseForOutputFileButton.RightToLeft = RightToLeft.No;
            BrowseForOutputFileButton.Size = new Size(135, 22);
            BrowseForOutputFileButton.TabIndex = 19;
            BrowseForOutputFileButton.Text = "Browse";
            BrowseForOutputFileButton.UseVisualStyleBackColor = true;
            //
            // OutputFileNameTextBox
            //
            OutputFileNameTextBox.AcceptsReturn = true;
            OutputFileNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            OutputFileNameTextBox.BackColor = Color.White;
            OutputFileNameTextBox.Cursor = Cursors.IBeam;
            OutputFileNameTextBox.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            OutputFileNameTextBox.ForeColor = Color.Black;
            OutputFileNameTextBox.Location = new Point(201, 19);
            OutputFileNameTextBox.MaxLength = 0;
            OutputFileNameTextBox.Name = "OutputFileNameTextBox";
            OutputFileNameTextBox.RightToLeft = RightToLeft.No;
            OutputFileNameTextBox.Size = new Size(465, 23);
            OutputFileNameTextBox.TabIndex = 18;
            //
            // OutputFileNameLabel
            //
            OutputFileNameLabel.BackColor = SystemColors.Control;
            OutputFileNameLabel.Cursor = Cursors.Default;
            OutputFileNameLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            OutputFileNameLabel.ForeColor = SystemColors.ControlText;
            OutputFileNameLabel.Location = new Point(3, 22);
            OutputFileNameLabel.Name = "OutputFileNameLabel";
            OutputFileNameLabel.RightToLeft = RightToLeft.No;
            OutputFileNameLabel.Size = new Size(192, 20);
            OutputFileNameLabel.TabIndex = 17;
            OutputFileNameLabel.Text = "File name";
            //
            // ConfigAndInputGroupBox
            //
            ConfigAndInputGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ConfigAndInputGroupBox.BackColor = SystemColors.Control;
            ConfigAndInputGroupBox.Controls.Add(ConfigFileNameLabel);
            ConfigAndInputGroupBox.Controls.Add(ConfigFilePathLabel);
            ConfigAndInputGroupBox.Controls.Add(ConfigurationsListView);
            ConfigAndInputGroupBox.Controls.Add(SelectDatesButton);
            ConfigAndInputGroupBox.Controls.Add(cmbTableName);
            ConfigAndInputGroupBox.Controls.Add(DeleteFormatButton);
            ConfigAndInputGroupBox.Controls.Add(EditFormatButton);
            ConfigAndInputGroupBox.Controls.Add(InputFileNameTextBox);
            ConfigAndInputGroupBox.Controls.Add(BrowseForInputFileButton);
            ConfigAndInputGroupBox.Controls.Add(NewFormatButton);
            ConfigAndInputGroupBox.Controls.Add(InputTableNameLabel);
            ConfigAndInputGroupBox.Controls.Add(FileFormatLabel);
            ConfigAndInputGroupBox.Controls.Add(InputFileNameLabel);
            ConfigAndInputGroupBox.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ConfigAndInputGroupBox.ForeColor = SystemColors.ControlText;
            ConfigAndInputGroupBox.Location = new Point(12, 77);
            ConfigAndInputGroupBox.Name = "ConfigAndInputGroupBox";
            ConfigAndInputGroupBox.Padding = new Padding(0);
            ConfigAndInputGroupBox.RightToLeft = RightToLeft.No;
            ConfigAndInputGroupBox.Size = new Size(811, 190);
            ConfigAndInputGroupBox.TabIndex = 3;
            ConfigAndInputGroupBox.TabStop = false;
            //
            // ConfigFileNameLabel
            //
            ConfigFileNameLabel.BorderStyle = BorderStyle.None;
            ConfigFileNameLabel.Location = new Point(3, 73);
            ConfigFileNameLabel.Multiline = true;
            ConfigFileNameLabel.Name = "ConfigFileNameLabel";
            ConfigFileNameLabel.ReadOnly = true;
            ConfigFileNameLabel.Size = new Size(192, 32);
            ConfigFileNameLabel.TabIndex = 39;
            ConfigFileNameLabel.Text = "TST.cfg";
            //
            // ConfigFilePathLabel
            //
            ConfigFilePathLabel.BorderStyle = BorderStyle.None;
            ConfigFilePathLabel.Location = new Point(3, 35);
            ConfigFilePathLabel.Multiline = true;
            ConfigFilePathLabel.Name = "ConfigFilePathLabel";
            ConfigFilePathLabel.ReadOnly = true;
            ConfigFilePathLabel.Size = new Size(192, 32);
            ConfigFilePathLabel.TabIndex = 38;
            ConfigFilePathLabel.Text = "C:\\CALNEVIO\\";
            //
            // ConfigurationsListView
            //
            ConfigurationsListView.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ConfigurationsListView.Columns.AddRange(new ColumnHeader[] { Column1 });
            ConfigurationsListView.HeaderStyle = ColumnHeaderStyle.None;
            ConfigurationsListView.HideSelection = false;
            ConfigurationsListView.ImeMode = ImeMode.NoControl;
            ConfigurationsListView.Location = new Point(201, 18);
            ConfigurationsListView.MultiSelect = false;
            ConfigurationsListView.Name = "ConfigurationsListView";
            ConfigurationsListView.Size = new Size(465, 112);
            ConfigurationsListView.TabIndex = 5;
            ConfigurationsListView.UseCompatibleStateImageBehavior = false;
            ConfigurationsListView.View = View.Details;
            //
            // Column1
            //
            Column1.Name = "Column1";
            Column1.Text = "";
            Column1.Width = 288;
            //
            // SelectDatesButton
            //
            SelectDatesButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            SelectDatesButton.BackColor = SystemColors.Control;
            SelectDatesButton.Cursor = Cursors.Default;
            SelectDatesButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            SelectDatesButton.ForeColor = SystemColors.ControlText;
            SelectDatesButton.Location = new Point(672, 160);
            SelectDatesButton.Name = "SelectDatesButton";
            SelectDatesButton.RightToLeft = RightToLeft.No;
            SelectDatesButton.Size = new Size(135, 22);
            SelectDatesButton.TabIndex = 35;
            SelectDatesButton.Text = "&Dates";
            SelectDatesButton.UseVisualStyleBackColor = true;
            //
            // cmbTableName
            //
            cmbTableName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            cmbTableName.BackColor = SystemColors.Window;
            cmbTableName.Cursor = Cursors.Default;
            cmbTableName.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmbTableName.ForeColor = SystemColors.WindowText;
            cmbTableName.Location = new Point(201, 160);
            cmbTableName.Name = "cmbTableName";
            cmbTableName.RightToLeft = RightToLeft.No;
            cmbTableName.Size = new Size(465, 24);
            cmbTableName.TabIndex = 16;
            cmbTableName.Text = "For Access files only";
            //
            // DeleteFormatButton
            //
            DeleteFormatButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            DeleteFormatButton.BackColor = SystemColors.Control;
            DeleteFormatButton.Cursor = Cursors.Default;
            DeleteFormatButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            DeleteFormatButton.ForeColor = SystemColors.ControlText;
            DeleteFormatButton.Location = new Point(672, 73);
            DeleteFormatButton.Name = "DeleteFormatButton";
            DeleteFormatButton.RightToLeft = RightToLeft.No;
            DeleteFormatButton.Size = new Size(135, 22);
            DeleteFormatButton.TabIndex = 10;
            DeleteFormatButton.Text = "&Delete format";
            DeleteFormatButton.UseVisualStyleBackColor = true;
            //
            // EditFormatButton
            //
            EditFormatButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            EditFormatButton.BackColor = SystemColors.Control;
            EditFormatButton.Cursor = Cursors.Default;
            EditFormatButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            EditFormatButton.ForeColor = SystemColors.ControlText;
            EditFormatButton.Location = new Point(672, 45);
            EditFormatButton.Name = "EditFormatButton";
            EditFormatButton.RightToLeft = RightToLeft.No;
            EditFormatButton.Size = new Size(135, 22);
            EditFormatButton.TabIndex = 9;
            EditFormatButton.Text = "&Edit format";
            EditFormatButton.UseVisualStyleBackColor = true;
            //
            // InputFileNameTextBox
            //
            InputFileNameTextBox.AcceptsReturn = true;
            InputFileNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            InputFileNameTextBox.BackColor = Color.White;
            InputFileNameTextBox.Cursor = Cursors.IBeam;
            InputFileNameTextBox.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            InputFileNameTextBox.ForeColor = Color.Black;
            InputFileNameTextBox.Location = new Point(201, 135);
            InputFileNameTextBox.MaxLength = 0;
            InputFileNameTextBox.Name = "InputFileNameTextBox";
            InputFileNameTextBox.RightToLeft = RightToLeft.No;
            InputFileNameTextBox.Size = new Size(465, 23);
            InputFileNameTextBox.TabIndex = 12;
            //
            // BrowseForInputFileButton
            //
            BrowseForInputFileButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            BrowseForInputFileButton.BackColor = SystemColors.Control;
            BrowseForInputFileButton.Cursor = Cursors.Default;
            BrowseForInputFileButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            BrowseForInputFileButton.ForeColor = SystemColors.ControlText;
            BrowseForInputFileButton.Location = new Point(672, 135);
            BrowseForInputFileButton.Name = "BrowseForInputFileButton";
            BrowseForInputFileButton.RightToLeft = RightToLeft.No;
            BrowseForInputFileButton.Size = new Size(135, 22);
            BrowseForInputFileButton.TabIndex = 13;
            BrowseForInputFileButton.Text = "Browse";
            BrowseForInputFileButton.UseVisualStyleBackColor = true;
            //
            // NewFormatButton
            //
            NewFormatButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            NewFormatButton.BackColor = SystemColors.Control;
            NewFormatButton.Cursor = Cursors.Default;
            NewFormatButton.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            NewFormatButton.ForeColor = SystemColors.ControlText;
            NewFormatButton.Location = new Point(672, 17);
            NewFormatButton.Name = "NewFormatButton";
            NewFormatButton.RightToLeft = RightToLeft.No;
            NewFormatButton.Size = new Size(135, 22);
            NewFormatButton.TabIndex = 8;
            NewFormatButton.Text = "&New format";
            NewFormatButton.UseVisualStyleBackColor = true;
            //
            // InputTableNameLabel
            //
            InputTableNameLabel.BackColor = SystemColors.Control;
            InputTableNameLabel.Cursor = Cursors.Default;
            InputTableNameLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            InputTableNameLabel.ForeColor = SystemColors.ControlText;
            InputTableNameLabel.Location = new Point(3, 164);
            InputTableNameLabel.Name = "InputTableNameLabel";
            InputTableNameLabel.RightToLeft = RightToLeft.No;
            InputTableNameLabel.Size = new Size(192, 18);
            InputTableNameLabel.TabIndex = 15;
            InputTableNameLabel.Text = "Table name";
            //
            // FileFormatLabel
            //
            FileFormatLabel.BackColor = SystemColors.Control;
            FileFormatLabel.Cursor = Cursors.Default;
            FileFormatLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            FileFormatLabel.ForeColor = SystemColors.ControlText;
            FileFormatLabel.Location = new Point(3, 12);
            FileFormatLabel.Name = "FileFormatLabel";
            FileFormatLabel.RightToLeft = RightToLeft.No;
            FileFormatLabel.Size = new Size(120, 20);
            FileFormatLabel.TabIndex = 4;
            FileFormatLabel.Text = "File format";
            //
            // InputFileNameLabel
            //
            InputFileNameLabel.BackColor = SystemColors.Control;
            InputFileNameLabel.Cursor = Cursors.Default;
            InputFileNameLabel.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            InputFileNameLabel.ForeColor = SystemColors.ControlText;
            InputFileNameLabel.Location = new Point(3, 138);
            InputFileNameLabel.Name = "InputFileNameLabel";
            InputFileNameLabel.RightToLeft = RightToLeft.No;
            InputFileNameLabel.Size = new Size(192, 20);
            InputFileNameLabel.TabIndex = 11;
            InputFileNameLabel.Text = "File name";
            //
            // BacLinkMainMenuStrip
            //
            BacLinkMainMenuStrip.BackColor = SystemColors.Control;
            BacLinkMainMenuStrip.ImageScalingSize = new Size(20, 20);
            BacLinkMainMenuStrip.Items.AddRange(new ToolStripItem[] { FileToolStripMenuItem, SelectLanguageToolStripMenuItem, HelpToolStripMenuItem });
            BacLinkMainMenuStrip.Location = new Point(0, 0);
            BacLinkMainMenuStrip.Name = "BacLinkMainMenuStrip";
            BacLinkMainMenuStrip.Size = new Size(835, 28);
            BacLinkMainMenuStrip.TabIndex = 35;
            BacLinkMainMenuStrip.Text = "MenuStrip1";
            //
            // FileToolStripMenuItem
            //
            FileToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { BrowseForOtherconfigurationsToolStripMenuItem, ExitToolStripMenuItem });
            FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            FileToolStripMenuItem.Size = new Size(46, 24);
            FileToolStripMenuItem.Text = "&File";
            //
            // BrowseForOtherconfigurationsToolStripMenuItem
            //
            BrowseForOtherconfigurationsToolStripMenuItem.Name = "BrowseForOtherconfigurationsToolStripMenuItem";
            BrowseForOtherconfigurationsToolStripMenuItem.Size = new Size(301, 26);
            BrowseForOtherconfigurationsToolStripMenuItem.Text = "Browse for other &configurations";
            //
            // ExitToolStripMenuItem
            //
            ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
            ExitToolStripMenuItem.Size = new Size(301, 26);
            ExitToolStripMenuItem.Text = "E&xit";
            //
            // SelectLanguageToolStripMenuItem
            //
            SelectLanguageToolStripMenuItem.Name = "SelectLanguageToolStripMenuItem";
            SelectLanguageToolStripMenuItem.Size = new Size(129, 24);
            SelectLanguageToolStripMenuItem.Text = "Select &language";
            //
            // HelpToolStripMenuItem
            //
            HelpToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { DocumentationToolStripMenuItem, CheckForUpdatesToolStripMenuItem, AboutToolStripMenuItem });
            HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
            HelpToolStripMenuItem.Size = new Size(55, 24);
            HelpToolStripMenuItem.Text = "&Help";
            //
            // DocumentationToolStripMenuItem
            //
            DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem";
            DocumentationToolStripMenuItem.Size = new Size(211, 26);
            DocumentationToolStripMenuItem.Text = "Documentation";
            //
            // CheckForUpdatesToolStripMenuItem
            //
            CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem";
            CheckForUpdatesToolStripMenuItem.Size = new Size(211, 26);
            CheckForUpdatesToolStripMenuItem.Text = "Check for updates";
            //
            // AboutToolStripMenuItem
            //
            AboutToolStripMenuItem.Name = "AboutToolStripMenuItem";
            AboutToolStripMenuItem.Size = new Size(211, 26);
            AboutToolStripMenuItem.Text = "&About";
            //
            // MainBacLinkForm
            //
            AutoScaleDimensions = new SizeF(8F, 16F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(835, 379);
            Controls.Add(IfTheFormatOfYourDataLabel);
            Controls.Add(EnterANameAndFormatLabel);
            Controls.Add(ChooseTheNameAndFormatLabel);
            Controls.Add(BeginConversionButton);
            Controls.Add(ExitButton);
            Controls.Add(NewDataFileGroupBox);
            Controls.Add(ConfigAndInputGroupBox);
            Controls.Add(BacLinkMainMenuStrip);
            Cursor = Cursors.Default;
            Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            ForeColor = Color.White;
            Location = new Point(9, 67);
            MainMenuStrip = BacLinkMainMenuStrip;
            MinimumSize = new Size(678, 426);
            Name = "MainBacLinkForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "BacLink";
            NewDataFileGroupBox.ResumeLayout(false);
            NewDataFileGroupBox.PerformLayout();
            ConfigAndInputGroupBox.ResumeLayout(false);
            ConfigAndInputGroupBox.PerformLayout();
            BacLinkMainMenuStrip.ResumeLayout(false);
            BacLinkMainMenuStrip.PerformLayout();
            Load += MainBacLinkForm_Load;
            ResumeLayout(false);
            PerformLayout();
        }

        // ---------------------------------------------------------------------
        //  CONSTRUCTOR
        // ---------------------------------------------------------------------
        public MainBacLinkForm()
        {
            // Controls must exist before the static events below can fire, because both handlers
            // post their work through BeginConversionButton.BeginInvoke.
            InitializeComponent();

            // These static events keep a reference to this form. Nothing shown here removes them.
            ImportRoutines.ShowConversionProgressFormEvent += ShowConversionProgressForm;
            // The import raises this with the imported count and two sample tables.
            // ShowSampleIsolateForm shows them for the user to accept or cancel.
            ImportRoutines.ConversionInitialIsolateDisplay += ShowSampleIsolateForm;
        }

        // ---------------------------------------------------------------------
        //  TRANSLATIONS
        // ---------------------------------------------------------------------
        protected override void ApplyTranslations()
        {
            // Captions are reassigned from the translated resources.
            // SelectLanguageToolStripMenuItem_Click calls this again after a language change, so
            // the new language shows without reopening the form.
            NewDataFileGroupBox.Text = TorroTec.TorroTec_Resources.Resources.NewDataFile;
            SelectLanguageToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.SelectLanguage1;
            BeginConversionButton.Text = TorroTec.TorroTec_Resources.Resources.BeginConversion1;
            // One resource string serves both the Exit button and the Exit menu item, so they
            // always match.
            ExitButton.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
            // Both Browse buttons share one caption, as the two File name labels do below.
            BrowseForOutputFileButton.Text = TorroTec.TorroTec_Resources.Resources.Browse;
            BrowseForInputFileButton.Text = TorroTec.TorroTec_Resources.Resources.Browse;
            InputTableNameLabel.Text = TorroTec.TorroTec_Resources.Resources.TableName;
            FileFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.FileFormat;
            OutputFileNameLabel.Text = TorroTec.TorroTec_Resources.Resources.FileName;
            SelectDatesButton.Text = TorroTec.TorroTec_Resources.Resources.Dates1;
            DeleteFormatButton.Text = TorroTec.TorroTec_Resources.Resources.DeleteFormat1;
            EditFormatButton.Text = TorroTec.TorroTec_Resources.Resources.EditFormat1;
            NewFormatButton.Text = TorroTec.TorroTec_Resources.Resources.NewFormat1;
            InputFileNameLabel.Text = TorroTec.TorroTec_Resources.Resources.FileName;
            ChooseTheNameAndFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.ChooseTheNameAndFormatOfTheOriginalDataFile;
            EnterANameAndFormatLabel.Text = TorroTec.TorroTec_Resources.Resources.EnterANameAndFormatForTheNewDataFileClickOnBeginConversion;
            IfTheFormatOfYourDataLabel.Text = TorroTec.TorroTec_Resources.Resources.IfTheFormatOfYourDataFileDoesNotAppearOnTheListChooseNewFormat;
            BrowseForOtherconfigurationsToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.BrowseForOtherConfigurations2;
            HelpToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Help1;
            DocumentationToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Documentation;
            FileToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.File1;
            ExitToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
            CheckForUpdatesToolStripMenuItem.Text = TorroTec.TorroTec_Resources.Resources.CheckForUpdates;
            // The window title comes from untranslated resources and stays the same in every
            // language.
            Text = NonTranslatedResources.BacLink_SoftwareTitle;
        }

        // ---------------------------------------------------------------------
        //  FORM EVENTS
        // ---------------------------------------------------------------------
        private void MainBacLinkForm_Load(object eventSender, EventArgs eventArgs)
        {
            // Any failure while setting up defaults or reading the configuration folder goes to
            // SystemErrorHandler, and the form still opens.
            try
            {
                // Defaults are set before anything below reads Globals, including the
                // configuration folder that UpdateConfigList falls back on.
                MainModule.SetupDefaults();
                // These clear the placeholder texts left by InitializeComponent, so no design-time
                // path, file or table name is shown as if it were loaded.
                ConfigFilePathLabel.Text = string.Empty;
                ConfigFileNameLabel.Text = string.Empty;
                InputFileNameTextBox.Text = string.Empty;
                InputFileNameTextBox.Text = string.Empty;
                OutputFileNameTextBox.Text = string.Empty;
                OutputFileNameTextBox.Text = string.Empty;
                cmbTableName.Text = string.Empty;

                // In batch mode the list is never filled, so the buttons below end up disabled.
                if (!Globals.BatchMode)
                {
                    // Builds the rows, and by default selects the previously chosen file or the
                    // first row.
                    UpdateConfigList();
                    if (ConfigurationsListView.Items.Count > 0)
                    {
                        ActiveControl = ConfigurationsListView;
                        // Selecting a row can raise SelectedIndexChanged, the route by which
                        // OnChange loads that configuration into the boxes.
                        ConfigurationsListView.Items[0].Selected = true;
                    }
                }

                // The three buttons follow the selection. An empty folder or batch mode leaves all
                // three off.
                EditFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
                DeleteFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
                BeginConversionButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
            }
            catch (Exception ex)
            {
                // SystemErrorHandler takes this flag by reference. Nothing here reads it
                // afterwards.
                bool argReset = false;
                MainModule.SystemErrorHandler(ex, nameof(MainBacLinkForm_Load), MODULE_NAME, false, ref argReset);
            }
        }

        /// <summary>
        /// This keeps the single column filling the list, 10 pixels narrower than the client area.
        /// </summary>
        private void LabColumnResize(object? s, EventArgs e) =>
            ConfigurationsListView.Columns[0].Width = ConfigurationsListView.ClientSize.Width - 10;

        /// <summary>
        /// Shared by the Exit button and the File &gt; Exit menu item. The application-level close
        /// runs before the form itself closes.
        /// </summary>
        private void ExitApplication_Click(object sender, EventArgs e)
        {
            // An empty string is passed as the argument.
            MainModule.CloseApplication(string.Empty);
            Close();
        }

        // ---------------------------------------------------------------------
        //  BEGIN CONVERSION
        // ---------------------------------------------------------------------
        private void BeginConversionButton_Click(object sender, EventArgs e)
        {
            // While a conversion is running, a click does nothing. The whole form is disabled
            // until WorkerCompleted enables it again.
            if (ConversionWorker is null || !ConversionWorker.IsBusy)
            {
                // Disabling the whole form, not just the button, stops the user from changing the
                // selection or the file boxes while the worker reads the configuration.
                Enabled = false;
                // Cleared per run, so the notice at the end of WorkerCompleted reflects only codes
                // defined during this conversion.
                Globals.UserHasDefinedCode = false;
                // An empty buffer keeps the previous run's messages out of the new progress
                // dialog.
                PrevisibleMessages.Clear();
                // Messages raised before the progress dialog exists are collected in
                // PrevisibleMessages. ShowConversionProgressForm removes this handler and hands
                // the collected text to the dialog.
                ImportRoutines.ConversionMessage += HandlePrevisibleMessages;

                // The old worker's handlers are detached before it is replaced, so it holds no
                // references into this form.
                if (ConversionWorker is not null)
                {
                    ConversionWorker.DoWork -= ImportRoutines.BeginImport;
                    ConversionWorker.RunWorkerCompleted -= WorkerCompleted;
                }

                // The only cancel path shown, Cancel_Button_Click, sets
                // Globals.UserCancelConversion rather than calling CancelAsync.
                ConversionWorker = new BackgroundWorker { WorkerSupportsCancellation = true };
                // BeginImport runs on a thread-pool thread. WorkerCompleted casts its Result to
                // Tuple<bool, long>, so that is the shape the import must leave there.
                ConversionWorker.DoWork += ImportRoutines.BeginImport;
                ConversionWorker.RunWorkerCompleted += WorkerCompleted;
                // Trimmed so stray spaces around a typed path do not reach the import.
                string InputFileName = InputFileNameTextBox.Text.Trim();
                string inputTableName = string.Empty;
                // With no selected item the table name stays empty. After the Dates button has
                // run, the selected item is the date-range text, and that text is passed here.
                if (cmbTableName.SelectedItem is not null)
                    inputTableName = cmbTableName.SelectedItem.ToString()!.Trim();
                string outputFileName = OutputFileNameTextBox.Text.Trim();
                // Restart zeroes and starts the timer in one call, so an earlier run's time is
                // never added.
                ConversionTimer.Restart();
                // Control values are read here on the UI thread and passed in. The worker thread
                // must not touch the controls.
                ConversionWorker.RunWorkerAsync(new AnalysisLaunchOptions(InputFileName, inputTableName, outputFileName, this));
            }
        }

        /// <summary>
        /// Only raises the shared flag. WorkerCompleted reads it to suppress the success banner.
        /// </summary>
        private void Cancel_Button_Click(object sender, EventArgs e) => Globals.UserCancelConversion = true;

        // ---------------------------------------------------------------------
        //  CONVERSION PROGRESS / HANDLERS
        // ---------------------------------------------------------------------
        private void ShowConversionProgressForm()
        {
            // This is called from the import side, which may run on the worker thread. BeginInvoke
            // posts the work to the UI thread without blocking the caller.
            BeginConversionButton.BeginInvoke(new Action(() =>
            {
                // A new dialog is built for each run, because WorkerCompleted disposes the
                // previous one.
                ConversionProgressInstance = new ConversionProgress();
                ImportRoutines.ConversionMessage += ConversionProgressInstance.ConversionMessageHandler;
                // The dialog's handler is added before the buffer handler is removed, so no
                // message raised in between is dropped. The text buffered so far is then passed to
                // the dialog.
                ImportRoutines.ConversionMessage -= HandlePrevisibleMessages;
                ConversionProgressInstance.AcceptPrevisibleMessage(PrevisibleMessages.ToString());

                // Each subscription here has a matching removal in WorkerCompleted. An added event
                // needs both, or the next run's dialog would be joined by a disposed one.
                ImportRoutines.NewCode += ConversionProgressInstance.HandleNewCodeEvent;
                ImportRoutines.ConversionProgressUpdate += ConversionProgressInstance.HandleProgressUpdate;
                // Progress from ImportRoutines and from CodeLogging both feed the same dialog
                // handler.
                CodeLogging.ConversionProgressUpdate += ConversionProgressInstance.HandleProgressUpdate;

                ImportRoutines.ConversionRowCountUpdate += ConversionProgressInstance.HandleRowCountUpdate;
                ImportRoutines.ConversionShowWaitCursor += ConversionProgressInstance.HandleShowWaitCursor;

                // The dialog's result is not used. WorkerCompleted closes it when the worker
                // finishes.
                FormHelper.ShowModalChild(this, ConversionProgressInstance, false, FormStartPosition.CenterScreen);
            }));
        }

        /// <summary>
        /// Raised by the import with the count and sample data. Like ShowConversionProgressForm, it
        /// marshals to the UI thread with BeginInvoke.
        /// </summary>
        private void ShowSampleIsolateForm(long importedIsolateCount, DataTable ConversionSampleDataTable, DataTable ConversionSampleAntibioticDataTable)
        {
            BeginConversionButton.BeginInvoke(new Action(() =>
            {
                // Brings the main form forward so the sample dialog opens over it rather than
                // behind another window.
                BringToFront();
                using (var frmSampleIsolate = new SampleIsolateDisplay(importedIsolateCount, ConversionSampleDataTable, ConversionSampleAntibioticDataTable))
                {
                    // Cancel only raises the flag. The import decides what to do with it, and
                    // WorkerCompleted then skips the success banner.
                    if (FormHelper.ShowModalChild(this, frmSampleIsolate, false, FormStartPosition.CenterScreen) == DialogResult.Cancel)
                        Globals.UserCancelConversion = true;
                }

                // This is set after the sample dialog closes, whether it was accepted or
                // cancelled. Cancel only adds the UserCancelConversion flag.
                Globals.ConversionProgressLoadCompleted = true;
            }));
        }

        // --------------------------------------------------------------------- 
        //  WORKER COMPLETED 
        // --------------------------------------------------------------------- 
        private void WorkerCompleted(object s, RunWorkerCompletedEventArgs e)
        {
            // The timer stops before any dialog below is shown, so the elapsed time covers only
            // the conversion.
            ConversionTimer.Stop();

            // ------------------------------------------------------------- 
            //  Shut the progress dialog 
            // ------------------------------------------------------------- 
            if (ConversionProgressInstance is not null && ConversionProgressInstance.Visible)
            {
                // The progress dialog's handlers are detached before it is disposed. Otherwise the
                // static events would keep calling a closed form, and the next run's new dialog
                // would share them.
                ConversionProgressInstance.Invoke(new Action(() =>
                {
                    // The message log is produced while the dialog still holds every message,
                    // before its handlers are detached.
                    ConversionProgressInstance.GenerateMessageLog();
                    ConversionProgressInstance.ConversionCompleted = true;

                    // Exactly the six subscriptions made in ShowConversionProgressForm, the shared
                    // progress handler on both event sources included.
                    ImportRoutines.ConversionMessage -= ConversionProgressInstance.ConversionMessageHandler;
                    ImportRoutines.NewCode -= ConversionProgressInstance.HandleNewCodeEvent;
                    ImportRoutines.ConversionProgressUpdate -= ConversionProgressInstance.HandleProgressUpdate;
                    CodeLogging.ConversionProgressUpdate -= ConversionProgressInstance.HandleProgressUpdate;

                    ImportRoutines.ConversionRowCountUpdate -= ConversionProgressInstance.HandleRowCountUpdate;
                    ImportRoutines.ConversionShowWaitCursor -= ConversionProgressInstance.HandleShowWaitCursor;

                    // The dialog is closed first and then disposed. WorkerCompleted already runs
                    // on the UI thread, because the worker was started there, so this Invoke
                    // executes at once.
                    ConversionProgressInstance.Close();
                    ConversionProgressInstance.Dispose();
                }));
            }

            // ------------------------------------------------------------- 
            //  Grab the SystemInconsistentData flag from the worker 
            // ------------------------------------------------------------- 
            if (e.Error is not null)
            {
                // An exception from BeginImport arrives here. The success branch is skipped,
                // because reading e.Result when e.Error is set would throw.
                bool argResetError = false;
                MainModule.SystemErrorHandler(e.Error, nameof(WorkerCompleted), MODULE_NAME, false, ref argResetError);
            }
            else if (!e.Cancelled)
            {
                // The result is read as (inconsistent-data flag, isolate count). A null result
                // counts as (false, 0): no review is offered and the count shown is 0.
                Tuple<bool, long> worker = e.Result is not null
                                           ? (Tuple<bool, long>)e.Result
                                           : new Tuple<bool, long>(false, 0);

                // True when the import met codes it could not interpret. It triggers the review
                // offer below even after a cancelled run.
                bool systemInconsistent = worker.Item1;

                // ------------------------------------------------------------- 
                //  Success banner 
                // ------------------------------------------------------------- 
                if (!(Globals.SystemCancelConversion || Globals.UserCancelConversion))
                {
                    // The "t" format gives the current culture's short time, such as 14:05, after
                    // four spaces.
                    string doneText = Resources.Resources.TheConversionHasBeenCompleted + "    " +
                                      DateTime.Now.ToString("t");

                    // Always reassigned by one of the two branches below. The empty value is never
                    // shown.
                    string elapsed = "";
                    TimeSpan ts = ConversionTimer.Elapsed;
                    // ts.Hours holds only the 0–23 part, so whole days are shown separately. For
                    // example, 1 day 2 h 3 min 4 s gives "1 <Days>, 02:03:04", and 75 s gives
                    // "00:01:15".
                    if (ts.Days > 0)
                        elapsed = $"{ts.Days} {Resources.Resources.Days}, {ts.Hours:00}:{ts.Minutes:00}:{ts.Seconds:00}";
                    else
                        elapsed = $"{ts.Hours:00}:{ts.Minutes:00}:{ts.Seconds:00}";

                    // Each line is joined with CR LF, so the banner reads as three lines: done,
                    // elapsed and isolate count.
                    doneText += "\r\n" + Resources.Resources.TimeElapsed + "    " + elapsed;
                    // Item2 is the isolate count from the result, 0 when the worker left no
                    // result.
                    doneText += "\r\n" + Resources.Resources.NumberOfIsolates + " = " + worker.Item2;

                    // The form has been disabled since the run began, so the user could not have
                    // edited this box meanwhile.
                    string outFile = OutputFileNameTextBox.Text.Trim();
                    // The enclosing condition already excludes both cancel flags, so the choice
                    // here rests on whether the output file exists.
                    if (!(Globals.UserCancelConversion || Globals.SystemCancelConversion) && File.Exists(outFile))
                    {
                        // This dialog receives the output path as well as the text. When no file
                        // exists, only the plain message box below is shown.
                        using var completed = new ConversionCompletedForm(doneText, outFile);
                        FormHelper.ShowModalChild(this, completed, false, FormStartPosition.CenterParent);
                    }
                    else
                    {
                        MessageBox.Show(this, doneText);
                    }
                }

                // ------------------------------------------------------------- 
                //  Offer to review codes that were not understood 
                // ------------------------------------------------------------- 
                if (systemInconsistent)
                {
                    // Two line breaks separate the explanation from the question.
                    string warn = Resources.Resources.BacLinkDidNotUnderstandAllOfTheCodesInYourDataFile
                                  + "\r\n\r\n" + Resources.Resources.DoYouWantToReviewTheNewCodes;
                    // Only Yes opens NewCodeSummary. No, or closing the box, goes straight to
                    // clean-up.
                    if (MessageBox.Show(this, warn,
                                        Resources.Resources.DefineCodes,
                                        MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        using var summary = new NewCodeSummary(true, this);
                        FormHelper.ShowModalChild(this, summary, false, FormStartPosition.CenterParent);
                    }
                }
            }

            // ------------------------------------------------------------- 
            //  Post-run banner + UI cleanup 
            // ------------------------------------------------------------- 
            if (Globals.UserHasDefinedCode)
            {
                // Checked outside the error branch, so this notice also appears after a failed or
                // cancelled run if codes were defined.
                string defineCodesText = Resources.Resources.YouDefinedSomeNewCodes + "\r\r" +
                                         Resources.Resources.IfYouWantToIncludeTheseCodesInTheNewDataFileYouShouldConvertTheFileAgain;
                // The title is the assembly's product title rather than a translated string.
                MessageBox.Show(this, defineCodesText, MyProject.Application.Info.Title, MessageBoxButtons.OK);
            }
            // This undoes the Enabled = false from BeginConversionButton_Click and returns the
            // form to its idle state.
            Enabled = true;
            // Activate returns focus to the main window after the dialogs above have closed.
            Activate();
            _ = BeginConversionButton.Focus();
        }

        /// <summary>
        /// Subscribed in BeginConversionButton_Click and removed in ShowConversionProgressForm, so
        /// it only collects messages raised before the dialog exists.
        /// </summary>
        private void HandlePrevisibleMessages(string displayMessage)
        {
            // ConversionMessage can be raised on the worker thread, and StringBuilder has no
            // locking of its own, so each append is serialised on SyncObject.
            lock (SyncObject)
                PrevisibleMessages.AppendLine(displayMessage);
        }

        // ---------------------------------------------------------------------
        //  FILE FORMAT / DATE HANDLERS
        // ---------------------------------------------------------------------
        private void OutputFileFormatComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // This is wired to the output box's Leave event. It forces the SQLite extension:
            // "lab.txt" becomes "lab" plus FileExtensions.SQLite, and the folder part is kept.
            string fileName = OutputFileNameTextBox.Text;
            // A blank box is left blank rather than turned into a bare extension.
            if (!string.IsNullOrWhiteSpace(fileName))
            {
                // When the text ends with a separator, such as "C:\Data\", the file part is empty
                // and the box is left unchanged.
                string fileFromName = Path.GetFileName(fileName);
                // An entry that already ends in the SQLite extension is rebuilt to the same text,
                // so leaving the box twice changes nothing. A wildcard name keeps its star:
                // "*.txt" becomes "*" plus the extension.
                string fileFromExtension = Path.GetFileNameWithoutExtension(fileName) + FileExtensions.SQLite;
                if (fileFromName.Length > 0)
                    OutputFileNameTextBox.Text = fileName.Replace(fileFromName, fileFromExtension);
            }
        }

        private void SelectDatesButton_Click(object eventSender, EventArgs eventArgs)
        {
            // The table box is reused to show the date range as its only item. This happens
            // whether the dialog returned OK or not.
            using (var frmSelectDates = new SelectDatesForm(Globals.InputDatesDefineRange, Globals.InputDataStartDate, Globals.InputDataEndDate))
            {
                // RetrieveSettings writes the range flag, both dates and the display text back
                // into the globals only on OK. Cancel leaves the previous range in place.
                if (FormHelper.ShowModalChild(this, frmSelectDates, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    frmSelectDates.RetrieveSettings(ref Globals.InputDatesDefineRange, ref Globals.InputDataStartDate, ref Globals.InputDataEndDate, ref Globals.InputDatesRangeDisplay);
            }
            {
                var withBlock = cmbTableName;
                // Clearing the items discards the table list loaded by EnableTableName.
                // Reselecting a configuration row rebuilds it through OnChange.
                withBlock.Items.Clear();
                // The display text becomes the selected item, so BeginConversionButton_Click later
                // passes it as the table name.
                _ = withBlock.Items.Add(Globals.InputDatesRangeDisplay);
                withBlock.SelectedIndex = 0;
            }
        }

        private void ConfigurationsListViewExt_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With nothing selected, the current configuration and the Begin button are left as
            // they are. Only Edit and Delete are disabled.
            if (ConfigurationsListView.SelectedItems.Count == 0)
            {
                EditFormatButton.Enabled = false;
                DeleteFormatButton.Enabled = false;
                return;
            }

            // Reloads the configuration named in the selected row's Tag and refills every box from
            // it.
            OnChange();
        }

        /// <summary>
        /// Any wildcard is selected so that typing replaces it. For example, "C:\Data\*.*" selects
        /// "*.*". InStr is 1-based and returns 0 when there is no match, hence the -1. With no
        /// wildcard, the caret goes to the end.
        /// </summary>
        private void Entering_InputFileNameTextBox(object eventSender, EventArgs eventArgs)
        {
            string s;
            int i;
            int j;
            s = InputFileNameTextBox.Text;
            // "*.*" is tested before a lone "*", so "C:\*.*" selects all three characters rather
            // than just the first star.
            i = Strings.InStr(s, "*.*", CompareMethod.Binary);
            j = Strings.InStr(s, "*", CompareMethod.Binary);
            if (i != 0)
            {
                InputFileNameTextBox.SelectionStart = i - 1;
                InputFileNameTextBox.SelectionLength = 3;
            }
            else if (j != 0)
            {
                InputFileNameTextBox.SelectionStart = j - 1;
                InputFileNameTextBox.SelectionLength = 1;
            }
            else
            {
                // Strings.Len returns 0 for a null string, so an empty box puts the caret at 0.
                InputFileNameTextBox.SelectionStart = Strings.Len(InputFileNameTextBox.Text);
                InputFileNameTextBox.SelectionLength = 0;
            }
        }

        /// <summary>
        /// Applies the same selection rules as the input box handler to the output box, and is
        /// wired to the same two events.
        /// </summary>
        private void Entering_OutputFileNameTextBox(object eventSender, EventArgs eventArgs)
        {
            string s;
            int i;
            int j;
            s = OutputFileNameTextBox.Text;
            // For "C:\Out\*.*", InStr gives 8, so the selection starts at 7 and covers the three
            // characters "*.*".
            i = Strings.InStr(s, "*.*", CompareMethod.Binary);
            j = Strings.InStr(s, "*", CompareMethod.Binary);
            if (i != 0)
            {
                OutputFileNameTextBox.SelectionStart = i - 1;
                OutputFileNameTextBox.SelectionLength = 3;
            }
            else if (j != 0)
            {
                OutputFileNameTextBox.SelectionStart = j - 1;
                OutputFileNameTextBox.SelectionLength = 1;
            }
            else
            {
                // Unlike the input handler, this uses Text.Length. A TextBox returns an empty
                // string rather than null, so the result is the same.
                OutputFileNameTextBox.SelectionStart = OutputFileNameTextBox.Text.Length;
                OutputFileNameTextBox.SelectionLength = 0;
            }
        }

        // ---------------------------------------------------------------------
        //  CONFIGURATION BUTTONS
        // ---------------------------------------------------------------------
        private void NewFormatButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The name is cleared before the editor opens. If it is still empty afterwards,
                // UpdateConfigList has nothing to reselect, so the row selected before is restored
                // by index.
                Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
                // Index 0 is the fallback when nothing is selected, so the first row is restored.
                int configIndex = 0;
                if (ConfigurationsListView.SelectedItems.Count > 0)
                    configIndex = ConfigurationsListView.SelectedItems[0].Index;

                // When the editor leaves a file name in the global, UpdateConfigList treats it as
                // the previous selection and selects that row.
                using (var configurationMain = new ConfigurationMainScreen())
                {
                    FormHelper.ShowModalChild(this, configurationMain, false, FormStartPosition.CenterParent);
                }

                // The list is rebuilt from the folder, so a newly saved .cfg file appears in its
                // sorted place.
                UpdateConfigList();

                if (string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName) && ConfigurationsListView.Items.Count > 0)
                {
                    ActiveControl = ConfigurationsListView;
                    ConfigurationsListView.SelectedItems.Clear();
                    // Adding the index reselects the earlier row, which can raise
                    // SelectedIndexChanged and reload that configuration through OnChange.
                    ConfigurationsListView.SelectedIndices.Add(configIndex);
                }
            }
            catch (Exception ex)
            {
                bool argReset = false;
                MainModule.SystemErrorHandler(ex, nameof(NewFormatButton_Click), MODULE_NAME, false, ref argReset);
            }
        }

        private void DeleteFormatButton_Click(object sender, EventArgs e)
        {
            try
            {
                // With no configuration loaded, the button does nothing and asks nothing.
                if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ConfigurationFileName))
                {
                    // ConfigurationFilePath is joined to the file name directly, so it is expected
                    // to end with a separator.
                    string msg = Globals.BaclinkConfig.ConfigurationFilePath +
                                 Globals.BaclinkConfig.ConfigurationFileName + "\r\n\r\n" +
                                 Resources.Resources.DoYouWantToDeleteThisConfigurationFile;

                    // The confirmation is shown without an owner window. Anything other than Yes
                    // leaves the file in place.
                    if (MessageBox.Show(msg, Resources.Resources.Confirm, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        // The position is captured before deletion. Afterwards the same position
                        // is selected, or the last row if the list is now shorter.
                        int listItemIndex = ConfigurationsListView.Items.IndexOf(ConfigurationsListView.SelectedItems[0]);
                        // A failed delete, such as a read-only or locked file, throws into the
                        // catch below and the list is not refreshed.
                        File.Delete(Globals.BaclinkConfig.ConfigurationFilePath + Globals.BaclinkConfig.ConfigurationFileName);
                        // Both fields are cleared so UpdateConfigList has no name to reselect and
                        // no stale format remains in the global.
                        Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
                        Globals.BaclinkConfig.ImportFile.FileFormat = string.Empty;

                        // After the rebuild, UpdateConfigList selects row 0. The lines below then
                        // move the selection. MultiSelect is off, so selecting one row deselects
                        // the other.
                        UpdateConfigList();
                        var ctl = ConfigurationsListView;
                        // Example: deleting row 4 of 5 leaves 4 rows, 4 is past the last index 3,
                        // so row 3 is chosen. Deleting row 1 of 5 selects the new row 1, the file
                        // that followed the deleted one.
                        if (ctl.Items.Count > 0)
                        {
                            if (listItemIndex <= ctl.Items.Count - 1)
                                ctl.Items[listItemIndex].Selected = true;
                            else
                                ctl.Items[ctl.Items.Count - 1].Selected = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                bool argReset = false;
                // Reported under a fixed label rather than the method name.
                MainModule.SystemErrorHandler(ex, "DeleteConfiguration", MODULE_NAME, false, ref argReset);
            }
        }

        private void EditFormatButton_Click(object sender, EventArgs e)
        {
            // MainModule.UsePath takes its argument by reference, so a local copy is passed and
            // Globals.ApplicationDataPath itself is never handed over.
            string UsePath()
            {
                string applicationDataPath = Globals.ApplicationDataPath;
                return MainModule.UsePath(ref applicationDataPath);
            }

            int lIndex;
            string inputFullFilePath1 = string.Empty;
            string outputFullFilePath1 = string.Empty;
            string InputFileName1 = string.Empty;
            string PreviousTableName = string.Empty;
            string PreviousOutputFileName = string.Empty;
            string InputFileName = string.Empty;
            string TableName = string.Empty;
            string DataTableName = string.Empty;

            try
            {
                // Both flags go by reference into the first read. Neither is read afterwards.
                bool argReset = false;
                bool argCreateApplicationDataPath = false;

                // The first read, with no reset, captures the paths in effect before editing. The
                // second read, with reset, loads the selected file for the editor.
                if (ImportRoutines.ReadBaclinkConfigurationFile(ref argReset, ref argCreateApplicationDataPath))
                {
                    // These are the values the user may have typed or browsed to, which differ
                    // from the configuration. They are restored later if the edit did not touch
                    // the matching settings.
                    InputFileName1 = InputFileNameTextBox.Text;
                    PreviousTableName = cmbTableName.Text;
                    PreviousOutputFileName = OutputFileNameTextBox.Text;

                    // The ref points at the live global, so the pre-edit values are kept in the
                    // locals copied below, not in the ref.
                    ref readonly var import = ref Globals.BaclinkConfig.ImportFile;
                    // Location and name are joined by plain concatenation, the same way the
                    // comparison below rebuilds them.
                    inputFullFilePath1 = import.DataFileLocation + import.DataFileName;
                    DataTableName = import.DataTableName;

                    ref readonly var export1 = ref Globals.BaclinkConfig.ExportFile;
                    outputFullFilePath1 = export1.DataFileLocation + export1.DataFileName;

                    // The row is reselected by position after the list is rebuilt, not by file
                    // name. The list is sorted by laboratory name.
                    lIndex = ConfigurationsListView.SelectedIndices[0];
                    var selectedItem = ConfigurationsListView.SelectedItems[0];
                    // The Tag holds the bare file name written by UpdateConfigList. It makes the
                    // selected row the file that the next read loads.
                    Globals.BaclinkConfig.ConfigurationFileName = (string)selectedItem.Tag!;

                    bool resetBaclink = true;
                    bool createAppPath = false;
                    // If the selected file cannot be read, the editor is not opened and the boxes
                    // keep their current text.
                    if (!ImportRoutines.ReadBaclinkConfigurationFile(ref resetBaclink, ref createAppPath))
                        return;

                    using (var configurationMain = new ConfigurationMainScreen())
                    {
                        FormHelper.ShowModalChild(this, configurationMain, false, FormStartPosition.CenterParent);
                    }

                    // The rebuild re-reads every file in the folder, so the global afterwards
                    // depends on that loop rather than on the editor alone.
                    UpdateConfigList();
                    ActiveControl = ConfigurationsListView;
                    // Selecting the row can raise SelectedIndexChanged, and OnChange then refills
                    // the boxes from the configuration. The comparisons below therefore decide
                    // whether the user's earlier text is put back.
                    ConfigurationsListView.Items[lIndex].Selected = true;
                    ConfigurationsListView.Items[lIndex].Focused = true;
                    // TopItem scrolls the list so the edited row is the first one visible.
                    ConfigurationsListView.TopItem = ConfigurationsListView.Items[lIndex];

                    ref readonly var import2 = ref Globals.BaclinkConfig.ImportFile;
                    // The tab separator stops different splits from comparing equal. For example,
                    // "ab"+"c" and "a"+"bc" both give "abc", but "ab\tc" and "a\tbc" differ. If
                    // the input path and table survived the edit unchanged, the text the user had
                    // typed is put back.
                    if (inputFullFilePath1 + "\t" + DataTableName == import2.DataFileLocation + import2.DataFileName + "\t" + import2.DataTableName)
                    {
                        // The restored text goes through the same split and table loading as in
                        // OnChange, so the table list matches the restored file.
                        InputFileNameTextBox.Text = InputFileName1;
                        string DataFileLocation = InputFileNameTextBox.Text;
                        string usePath = UsePath();
                        // Splits the text into its folder, file name and table parts. The folder
                        // part is written back into the box below.
                        modDatabaseRoutines.ExtractFileNamePath(ref DataFileLocation, ref InputFileName, ref TableName, ref usePath);
                        InputFileNameTextBox.Text = DataFileLocation;
                        bool argmwResetRows = false;
                        bool enableIndexChanged = true;
                        // Fills and shows or hides the table box and its label for the file just
                        // extracted.
                        MainModule.EnableTableName(ref argmwResetRows, ref cmbTableName, ref InputTableNameLabel, ref InputFileName, ref TableName, ref enableIndexChanged);
                        // The Dates button shows only when the table box is visible and the input
                        // format is not an Excel format.
                        SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(import2.FileFormat);
                        var comboBoxTable = cmbTableName;

                        if (!string.IsNullOrEmpty(PreviousTableName))
                        {
                            // The earlier table is reselected only on an exact string match.
                            // Otherwise the choice made by EnableTableName stands.
                            for (int i = 0, loopTo = comboBoxTable.Items.Count - 1; i <= loopTo; i++)
                            {
                                // Items are compared as strings with ordinal equality, so a table
                                // name differing only in case is not matched.
                                if (((string)cmbTableName.Items[i] ?? "") == (PreviousTableName ?? ""))
                                {
                                    comboBoxTable.SelectedIndex = i;
                                    break;
                                }
                            }
                        }
                    }

                    ref readonly var export2 = ref Globals.BaclinkConfig.ExportFile;
                    // The earlier output name comes back only when the edit left the export folder
                    // and file unchanged. Otherwise the name set by OnChange stays.
                    if ((outputFullFilePath1 ?? "") == (export2.DataFileLocation + export2.DataFileName ?? ""))
                    {
                        OutputFileNameTextBox.Text = PreviousOutputFileName;
                    }
                }
            }
            catch (Exception ex)
            {
                bool argReset3 = false;
                MainModule.SystemErrorHandler(ex, nameof(EditFormatButton_Click), MODULE_NAME, false, ref argReset3);
            }
        }

        private void BrowseForInputFileButton_Click(object sender, EventArgs e)
        {
            bool cancelled = false;
            // These locals start as the configured values and are updated by reference from the
            // dialog.
            string Path = Globals.BaclinkConfig.ImportFile.DataFileLocation;
            string FileName = Globals.BaclinkConfig.ImportFile.DataFileName;
            // Snapshots of the configured folder and name, used at the end to tell whether the
            // user picked a different file.
            string pathInit = Path;
            if (string.IsNullOrEmpty(pathInit)) pathInit = string.Empty;
            string fileInit = FileName;
            if (string.IsNullOrEmpty(fileInit)) fileInit = string.Empty;
            string initialPath = Path;
            // With no configured folder, the dialog starts in the application data folder.
            if (string.IsNullOrEmpty(initialPath)) initialPath = Globals.ApplicationDataPath;
            string Filter = string.Empty;
            // A configured name with a wildcard becomes the first filter. For example, "*.txt"
            // gives "<Data files> (*.txt)|*.txt|<All files> (*.*)|*.*".
            if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ImportFile.DataFileName) && Globals.BaclinkConfig.ImportFile.DataFileName.Contains("*"))
                Filter = $"{Resources.Resources.DataFiles} ({Globals.BaclinkConfig.ImportFile.DataFileName.Trim()})|{Globals.BaclinkConfig.ImportFile.DataFileName.Trim()}|";
            // "All files" is always the last, or only, filter.
            Filter += $"{Resources.Resources.AllFiles} (*.*)|*.*";

            try
            {
                // The finally block restores the arrow cursor even if the dialog throws.
                Cursor = Cursors.WaitCursor;
                MainModule.FileOpenDialog(ref Path, ref FileName, ref initialPath, Filter, ref cancelled);
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
            ActiveControl = ConfigurationsListView;

            // The result is judged by FileName alone. The cancelled flag is not read, so an empty
            // name is what leaves the boxes untouched.
            if (!string.IsNullOrEmpty(FileName))
            {
                InputFileNameTextBox.Text = Path + FileName;
                bool argmwResetRows = false;
                bool enableIndexChanged = true;
                MainModule.EnableTableName(ref argmwResetRows, ref cmbTableName, ref InputTableNameLabel, ref FileName, ref Path, ref enableIndexChanged);
                SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);
                // Writes the chosen file into the in-memory import settings, so later reads of
                // ImportFile in this session see it.
                Globals.BaclinkConfig.ImportFile.DataFileName = FileName;
                Globals.BaclinkConfig.ImportFile.DataFileLocation = Path;

                // A default output name is generated only when the chosen input differs from the
                // configured one. A name the user entered for the same input is kept.
                if ((Path ?? "") != (pathInit ?? "") || (FileName ?? "") != (fileInit ?? ""))
                {
                    string ext = FileExtensions.SQLite;
                    string path2 = Globals.BaclinkConfig.ExportFile.DataFileLocation;
                    if (string.IsNullOrEmpty(path2)) path2 = Globals.ApplicationDataPath;
                    string table = string.Empty;
                    // For Excel input with more than one table, the selected sheet name becomes
                    // part of the default output name.
                    if (BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat) && cmbTableName.Items.Count > 1)
                        table = cmbTableName.SelectedItem.ToString();
                    // The default name is built from the country and laboratory codes, the input
                    // file name, the SQLite extension and the optional sheet name, placed in the
                    // export folder or else the application data folder.
                    path2 = path2 + MainModule.GenerateDefaultOutputFileName(Globals.BaclinkConfig.CountryCode, Globals.BaclinkConfig.LaboratoryCode, FileName, ext, table);
                    OutputFileNameTextBox.Text = path2;
                }
            }
        }

        private void BrowseForOutputFileButton_Click(object sender, EventArgs e)
        {
            string Filter;
            // A configured export name containing a wildcard, such as "*.db", becomes the first
            // filter. Otherwise "*.sqlite" is used.
            if (!string.IsNullOrEmpty(Globals.BaclinkConfig.ExportFile.DataFileName) && Globals.BaclinkConfig.ExportFile.DataFileName.Contains("*"))
                Filter = Globals.BaclinkConfig.ExportFile.DataFileName.Trim();
            else
                Filter = "*.sqlite";

            // Each filter is a description followed by its pattern, separated by "|", as the file
            // dialogs require.
            string fileFilter = $"{Resources.Resources.DataFiles} ({Filter})|{Filter}|{Resources.Resources.AllFiles} (*.*)|*.*";
            string initialPath;
            if (string.IsNullOrEmpty(Globals.BaclinkConfig.ExportFile.DataFileLocation) ||
                !Directory.Exists(Globals.BaclinkConfig.ExportFile.DataFileLocation))
            {
                // If the export folder is unset or missing, the dialog starts in the "Data" folder
                // under the configuration path.
                initialPath = Globals.BaclinkConfig.ConfigurationFilePath + "Data\\";
            }
            else
            {
                initialPath = Globals.BaclinkConfig.ExportFile.DataFileLocation;
            }
            string path = initialPath;
            string file = "";
            var userCanceled = false;
            try
            {
                Cursor = Cursors.WaitCursor;
                // The folder and file come back through the two references. userCanceled is the
                // only signal checked below.
                MainModule.FileSaveDialog(ref path, ref file, ref initialPath, fileFilter, ref userCanceled, false);
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
            if (!userCanceled)
            {
                ActiveControl = ConfigurationsListView;
                // An empty file name leaves the box as it was, but the two assignments below still
                // store it in the export settings.
                if (!string.IsNullOrEmpty(file))
                    OutputFileNameTextBox.Text = path + file;
                Globals.BaclinkConfig.ExportFile.DataFileName = file;
                Globals.BaclinkConfig.ExportFile.DataFileLocation = path;
            }
        }

        private void SelectLanguageToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (var frmLanguageSelection = new LanguageSelectionForm())
            {
                // Labels are re-translated only when the language dialog returns OK.
                if (FormHelper.ShowModalChild(this, frmLanguageSelection, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    ApplyTranslations();
            }
        }

        private void BrowseForOtherconfigurationsToolStripMenuItem_Click_1(object sender, EventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;

                // The dialog opens at the current configuration folder.
                using (var frmSelectFolder = new SelectFolderDialog(Globals.BaclinkConfig.ConfigurationFilePath, TorroTec_Resources.Resources.SelectTheConfigurationDirectory, true))
                {
                    if (FormHelper.ShowModalChild(this, frmSelectFolder, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    {
                        // The file name is cleared so the refreshed list has no previous selection
                        // to restore and selects its first row.
                        Globals.BaclinkConfig.ConfigurationFilePath = frmSelectFolder.SelectedPath;
                        Globals.BaclinkConfig.ConfigurationFileName = string.Empty;
                        ConfigFilePathLabel.Text = Globals.BaclinkConfig.ConfigurationFilePath;
                        ConfigFileNameLabel.Text = Globals.BaclinkConfig.ConfigurationFileName;
                        // Rebuilds the list from the new folder, which may be empty, in which case
                        // the three buttons are disabled.
                        UpdateConfigList();
                    }
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }

        private void DocumentationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // ApplicationPath is concatenated directly, so it is expected to end with a separator.
            string documentationDirectory = Globals.ApplicationPath + "Documents\\";
            // A missing folder shows no message, and the click simply does nothing.
            if (Directory.Exists(documentationDirectory))
                Process.Start(documentationDirectory);
        }

        private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The About dialog receives the untranslated product title, like the window caption.
            using (var frmSoftwareInformation = new TorroTec.SoftwareInformation(NonTranslatedResources.BacLink_SoftwareTitle))
            {
                FormHelper.ShowModalChild(this, frmSoftwareInformation, false, FormStartPosition.CenterParent);
            }
        }

        private void UpdateConfigList()
        {
            try
            {
                // Never incremented in the loop, so the resize at the end always leaves
                // CONFIGFILES with one element.
                int i = 0;
                // The previous selection is kept locally because each read in the loop overwrites
                // the global name. With no .cfg files, the name stays empty after the refresh.
                string selectedConfigFileName = Globals.BaclinkConfig.ConfigurationFileName;
                Globals.BaclinkConfig.ConfigurationFileName = string.Empty;

                // Only an empty or blank folder setting triggers the fallback. A folder that is
                // set but missing reaches GetFiles, which throws into the catch below.
                if (string.IsNullOrWhiteSpace(Globals.BaclinkConfig.ConfigurationFilePath))
                {
                    // The saved ConfigurationPath is used only if that folder still exists.
                    // Otherwise the application folder is used.
                    if (!string.IsNullOrEmpty(MySettingsProperty.Settings.ConfigurationPath) && Directory.Exists(MySettingsProperty.Settings.ConfigurationPath))
                        Globals.BaclinkConfig.ConfigurationFilePath = MySettingsProperty.Settings.ConfigurationPath;
                    else
                        Globals.BaclinkConfig.ConfigurationFilePath = Globals.ApplicationPath;
                }

                var di = new DirectoryInfo(Globals.BaclinkConfig.ConfigurationFilePath);
                // In .NET Framework a three-letter extension pattern also matches longer
                // extensions, such as ".cfgx".
                var fileList = di.GetFiles("*.cfg");
                ConfigurationsListView.Items.Clear();
                // Despite the name, a SortedList, keyed by the row text and ordered with the
                // default string comparer, which follows the current culture.
                var unsortedList = new System.Collections.Generic.SortedList<string, ListViewItem>();

                foreach (var fi in fileList)
                {
                    var lvi = new ListViewItem();
                    // Each read replaces the global configuration with that file's contents. After
                    // the loop it holds whichever file was read last.
                    Globals.BaclinkConfig.ConfigurationFileName = fi.Name;
                    bool resetBaclink = true;
                    bool createApplicationDataPath = true;
                    // Both flags are true here, unlike the single-file reads elsewhere.
                    if (ImportRoutines.ReadBaclinkConfigurationFile(ref resetBaclink, ref createApplicationDataPath))
                    {
                        // Only configuration versions "A" and "B" get a label. Other files, and
                        // files that fail to read, are still listed with an empty label and their
                        // file name as Tag.
                        if (Globals.BaclinkConfig.Version == "A" || Globals.BaclinkConfig.Version == "B")
                        {
                            if (!string.IsNullOrWhiteSpace(Globals.BaclinkConfig.LaboratoryName))
                                lvi.Text = Globals.BaclinkConfig.LaboratoryName;
                            else
                                lvi.Text = Globals.BaclinkConfig.ConfigurationFileName;
                        }
                    }
                    // The Tag is set whatever the read result, so every row can be reloaded by
                    // file name.
                    lvi.Tag = fi.Name;
                    // The row whose file was selected before the refresh is selected again. If
                    // none matches, the first row is selected below.
                    if ((selectedConfigFileName ?? "") == (fi.Name ?? ""))
                    {
                        Globals.BaclinkConfig.ConfigurationFileName = fi.Name;
                        // The row is marked selected before it is added to the list view.
                        // MultiSelect is off, so only one row can end up selected.
                        lvi.Selected = true;
                    }
                    // ensure unique key
                    int suffix = 0;
                    string key = lvi.Text;
                    // Example: three files labelled "Lab" get the keys "Lab", "Lab!1" and "Lab!2".
                    // Two rows with empty labels get "" and "!1".
                    while (unsortedList.ContainsKey(key))
                    {
                        suffix++;
                        key = lvi.Text + "!" + suffix.ToString();
                    }
                    unsortedList.Add(key, lvi);
                }

                // Add the configuration files to the list in ascending order.
                foreach (string key in unsortedList.Keys)
                {
                    var currentItem = unsortedList[key];
                    ConfigurationsListView.Items.Add(currentItem);
                }

                // Used when no file matched the previous selection, as after a delete or a folder
                // change.
                if (ConfigurationsListView.Items.Count > 0 && ConfigurationsListView.SelectedItems.Count == 0)
                    ConfigurationsListView.SelectedIndices.Add(0);

                Array.Resize(ref CONFIGFILES, i + 1);
                // With no rows, OnChange only disables the Edit, Delete and Begin buttons.
                if (ConfigurationsListView.Items.Count == 0)
                    OnChange();
            }
            catch (Exception ex)
            {
                bool argReset2 = false;
                MainModule.SystemErrorHandler(ex, nameof(UpdateConfigList), MODULE_NAME, false, ref argReset2);
            }
        }

        private void OnChange()
        {
            // A local copy of Globals.ApplicationDataPath is passed, so MainModule.UsePath never
            // receives the global by reference.
            string UsePath()
            {
                string applicationDataPath = Globals.ApplicationDataPath;
                return MainModule.UsePath(ref applicationDataPath);
            }

            string InputFileName = string.Empty;
            string TableName = string.Empty;

            EditFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
            DeleteFormatButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;
            BeginConversionButton.Enabled = ConfigurationsListView.SelectedItems.Count > 0;

            // Both shown callers reach this branch only with a row selected. The list handler
            // returns early when none is, and UpdateConfigList calls here only for an empty list.
            if (ConfigurationsListView.Items.Count != 0)
            {
                var lvi = ConfigurationsListView.SelectedItems[0];
                // The row's Tag file name is made current, and the read below loads that file into
                // Globals.BaclinkConfig.
                Globals.BaclinkConfig.ConfigurationFileName = (string)lvi.Tag;
                bool argReset = true;
                bool argCreateApplicationDataPath = false;
                // On a failed read the buttons stay enabled, but the boxes keep their previous
                // text.
                if (!ImportRoutines.ReadBaclinkConfigurationFile(ref argReset, ref argCreateApplicationDataPath))
                    return;

                // A ref alias, not a copy, so every read through f sees the configuration just
                // loaded.
                ref var f = ref Globals.BaclinkConfig;
                ConfigFilePathLabel.Text = f.ConfigurationFilePath;
                ConfigFileNameLabel.Text = f.ConfigurationFileName;

                InputFileNameTextBox.Text = f.ImportFile.DataFileLocation + f.ImportFile.DataFileName;
                string DataFileLocation = InputFileNameTextBox.Text;
                string usePath = UsePath();
                // Splits the combined path into folder, file name and table. Only the folder part
                // is put back into the box.
                modDatabaseRoutines.ExtractFileNamePath(ref DataFileLocation, ref InputFileName, ref TableName, ref usePath);
                InputFileNameTextBox.Text = DataFileLocation;
                bool argmwResetRows = false;
                bool enableIndexChanged = true;
                // Fills the table box and decides whether it and its label are visible for this
                // file.
                MainModule.EnableTableName(ref argmwResetRows, ref cmbTableName, ref InputTableNameLabel, ref InputFileName, ref TableName, ref enableIndexChanged);
                // For Access, the table named in the configuration is typed into the box. For
                // NARMS, the last table in the list is chosen.
                switch (f.ImportFile.FileFormat ?? "")
                {
                    // Both sides fall back to "" so a null format or constant compares as empty
                    // instead of failing to match.
                    case string leftAccess when leftAccess == (BacLinkInputFileFormats.Access ?? ""):
                        {
                            cmbTableName.Text = Globals.BaclinkConfig.ImportFile.DataTableName;
                            break;
                        }

                    case string left when left == (BacLinkInputFileFormats.NARMS ?? ""):
                        {
                            // With an empty table list, Count - 1 is -1, which clears the
                            // selection rather than throwing.
                            cmbTableName.SelectedIndex = cmbTableName.Items.Count - 1;
                            break;
                        }
                }
                SelectDatesButton.Visible = cmbTableName.Visible && !BacLinkInputFileFormats.ExcelFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);
                // The output folder falls back from the export location to the import location to
                // UsePath(). A missing output file name becomes "*.sqlite".
                string outputFileName = f.ExportFile.DataFileLocation;
                // Example: no export folder and an import folder of "D:\In\" gives "D:\In\". With
                // neither set, the UsePath result is used.
                if (string.IsNullOrEmpty(outputFileName))
                    outputFileName = f.ImportFile.DataFileLocation;
                if (string.IsNullOrEmpty(outputFileName))
                    outputFileName = UsePath();

                string outputFileName2 = f.ExportFile.DataFileName;
                // "*.sqlite" contains "*" but not "*.*", so on entry the star alone is selected.
                // For example, in "C:\Data\*.sqlite" InStr gives 9, so the selection starts at 8
                // with length 1.
                if (string.IsNullOrEmpty(outputFileName2))
                    outputFileName2 = "*.sqlite";

                // Folder and name are joined directly, so the folder is expected to end with a
                // separator.
                OutputFileNameTextBox.Text = outputFileName + outputFileName2;
            }
        }

        private void CheckForUpdatesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The update dialog receives MainModule.CloseApplication as a callback, along with the
            // temporary files folder.
            using (var frmCheckForUpdates = new TorroTec.CheckForUpdates(Globals.TemporaryFilesPath, MainModule.CloseApplication))
            {
                FormHelper.ShowModalChild(this, frmCheckForUpdates, false, FormStartPosition.CenterParent);
            }
        }
    }
}
