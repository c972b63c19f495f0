using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.Properties;


namespace BacLink
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	partial class BacLinkMainForm : FormTemplate
	{
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.MainFormTooltip = new System.Windows.Forms.ToolTip(this.components);
			this.IfTheFormatOfYourDataLabel = new System.Windows.Forms.Label();
			this.EnterANameAndFormatLabel = new System.Windows.Forms.Label();
			this.ChooseTheNameAndFormatLabel = new System.Windows.Forms.Label();
			this.BeginConversionButton = new System.Windows.Forms.Button();
			this.BeginConversionButton.Click += new System.EventHandler(this.BeginConversionButton_Click);
			this.ExitButton = new System.Windows.Forms.Button();
			this.ExitButton.Click += new System.EventHandler(this.ExitApplication_Click);
			this.NewDataFileGroupBox = new System.Windows.Forms.GroupBox();
			this.BrowseForOutputFileButton = new System.Windows.Forms.Button();
			this.BrowseForOutputFileButton.Click += new System.EventHandler(this.BrowseForOutputFileButton_Click);
			this.OutputFileNameTextBox = new System.Windows.Forms.TextBox();
			this.OutputFileNameTextBox.Leave += new System.EventHandler(this.OutputFileFormatComboBox_SelectedIndexChanged);
			this.OutputFileNameTextBox.Enter += new System.EventHandler(this.Entering_OutputFileNameTextBox);
			this.OutputFileNameTextBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Entering_OutputFileNameTextBox);
			this.OutputFileNameLabel = new System.Windows.Forms.Label();
			this.ConfigAndInputGroupBox = new System.Windows.Forms.GroupBox();
			this.ConfigFileNameLabel = new System.Windows.Forms.TextBox();
			this.ConfigFilePathLabel = new System.Windows.Forms.TextBox();
			this.ConfigurationsListView = new System.Windows.Forms.ListView();
			this.ConfigurationsListView.Resize += new System.EventHandler(this.LabColumnResize);
			this.ConfigurationsListView.SelectedIndexChanged += new System.EventHandler(this.ConfigurationsListViewExt_SelectedIndexChanged);
			this.Column1 = new System.Windows.Forms.ColumnHeader();
			this.SelectDatesButton = new System.Windows.Forms.Button();
			this.SelectDatesButton.Click += new System.EventHandler(this.SelectDatesButton_Click);
			this.cmbTableName = new System.Windows.Forms.ComboBox();
			this.DeleteFormatButton = new System.Windows.Forms.Button();
			this.DeleteFormatButton.Click += new System.EventHandler(this.DeleteFormatButton_Click);
			this.EditFormatButton = new System.Windows.Forms.Button();
			this.EditFormatButton.Click += new System.EventHandler(this.EditFormatButton_Click);
			this.InputFileNameTextBox = new System.Windows.Forms.TextBox();
			this.InputFileNameTextBox.Enter += new System.EventHandler(this.Entering_InputFileNameTextBox);
			this.InputFileNameTextBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Entering_InputFileNameTextBox);
			this.BrowseForInputFileButton = new System.Windows.Forms.Button();
			this.BrowseForInputFileButton.Click += new System.EventHandler(this.BrowseForInputFileButton_Click);
			this.NewFormatButton = new System.Windows.Forms.Button();
			this.NewFormatButton.Click += new System.EventHandler(this.NewFormatButton_Click);
			this.InputTableNameLabel = new System.Windows.Forms.Label();
			this.FileFormatLabel = new System.Windows.Forms.Label();
			this.InputFileNameLabel = new System.Windows.Forms.Label();
			this.BacLinkMainMenuStrip = new System.Windows.Forms.MenuStrip();
			this.FileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.BrowseForOtherconfigurationsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.BrowseForOtherconfigurationsToolStripMenuItem.Click += new System.EventHandler(this.BrowseForOtherconfigurationsToolStripMenuItem_Click_1);
			this.ExitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ExitToolStripMenuItem.Click += new System.EventHandler(this.ExitApplication_Click);
			this.SelectLanguageToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.SelectLanguageToolStripMenuItem.Click += new System.EventHandler(this.SelectLanguageToolStripMenuItem_Click);
			this.HelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.DocumentationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.DocumentationToolStripMenuItem.Click += new System.EventHandler(this.DocumentationToolStripMenuItem_Click);
			this.CheckForUpdatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.CheckForUpdatesToolStripMenuItem.Click += new System.EventHandler(this.CheckForUpdatesToolStripMenuItem_Click);
			this.AboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.AboutToolStripMenuItem.Click += new System.EventHandler(this.AboutToolStripMenuItem_Click);
			this.NewDataFileGroupBox.SuspendLayout();
			this.ConfigAndInputGroupBox.SuspendLayout();
			this.BacLinkMainMenuStrip.SuspendLayout();
			this.SuspendLayout();
			//
			//IfTheFormatOfYourDataLabel
			//
			this.IfTheFormatOfYourDataLabel.AutoSize = true;
			this.IfTheFormatOfYourDataLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.IfTheFormatOfYourDataLabel.ForeColor = Color.Black;
			this.IfTheFormatOfYourDataLabel.Location = new Point(12, 60);
			this.IfTheFormatOfYourDataLabel.Name = "IfTheFormatOfYourDataLabel";
			this.IfTheFormatOfYourDataLabel.Size = new Size(495, 16);
			this.IfTheFormatOfYourDataLabel.TabIndex = 34;
			this.IfTheFormatOfYourDataLabel.Text = "If the format of your data file does not appear on the list, choose \'New format\'.";
			//
			//EnterANameAndFormatLabel
			//
			this.EnterANameAndFormatLabel.AutoSize = true;
			this.EnterANameAndFormatLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.EnterANameAndFormatLabel.ForeColor = Color.Black;
			this.EnterANameAndFormatLabel.Location = new Point(12, 46);
			this.EnterANameAndFormatLabel.Name = "EnterANameAndFormatLabel";
			this.EnterANameAndFormatLabel.Size = new Size(477, 16);
			this.EnterANameAndFormatLabel.TabIndex = 33;
			this.EnterANameAndFormatLabel.Text = "Enter a name and format for the new data file.  Click on \'Begin conversion\'.";
			//
			//ChooseTheNameAndFormatLabel
			//
			this.ChooseTheNameAndFormatLabel.AutoSize = true;
			this.ChooseTheNameAndFormatLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.ChooseTheNameAndFormatLabel.ForeColor = Color.Black;
			this.ChooseTheNameAndFormatLabel.Location = new Point(12, 32);
			this.ChooseTheNameAndFormatLabel.Name = "ChooseTheNameAndFormatLabel";
			this.ChooseTheNameAndFormatLabel.Size = new Size(339, 16);
			this.ChooseTheNameAndFormatLabel.TabIndex = 32;
			this.ChooseTheNameAndFormatLabel.Text = "Choose the name and format of the original data file.";
			//
			//BeginConversionButton
			//
			this.BeginConversionButton.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			this.BeginConversionButton.BackColor = SystemColors.Control;
			this.BeginConversionButton.Cursor = Cursors.Default;
			this.BeginConversionButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.BeginConversionButton.ForeColor = SystemColors.ControlText;
			this.BeginConversionButton.Location = new Point(472, 345);
			this.BeginConversionButton.Name = "BeginConversionButton";
			this.BeginConversionButton.RightToLeft = RightToLeft.No;
			this.BeginConversionButton.Size = new Size(205, 22);
			this.BeginConversionButton.TabIndex = 24;
			this.BeginConversionButton.Text = "&Begin conversion";
			this.BeginConversionButton.UseVisualStyleBackColor = true;
			//
			//ExitButton
			//
			this.ExitButton.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			this.ExitButton.BackColor = SystemColors.Control;
			this.ExitButton.Cursor = Cursors.Default;
			this.ExitButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.ExitButton.ForeColor = SystemColors.ControlText;
			this.ExitButton.Location = new Point(683, 345);
			this.ExitButton.Name = "ExitButton";
			this.ExitButton.RightToLeft = RightToLeft.No;
			this.ExitButton.Size = new Size(140, 22);
			this.ExitButton.TabIndex = 25;
			this.ExitButton.Text = "E&xit";
			this.ExitButton.UseVisualStyleBackColor = true;
			//
			//NewDataFileGroupBox
			//
			this.NewDataFileGroupBox.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.NewDataFileGroupBox.BackColor = SystemColors.Control;
			this.NewDataFileGroupBox.Controls.Add(this.BrowseForOutputFileButton);
			this.NewDataFileGroupBox.Controls.Add(this.OutputFileNameTextBox);
			this.NewDataFileGroupBox.Controls.Add(this.OutputFileNameLabel);
			this.NewDataFileGroupBox.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.NewDataFileGroupBox.ForeColor = SystemColors.ControlText;
			this.NewDataFileGroupBox.Location = new Point(12, 273);
			this.NewDataFileGroupBox.Name = "NewDataFileGroupBox";
			this.NewDataFileGroupBox.Padding = new System.Windows.Forms.Padding(0);
			this.NewDataFileGroupBox.RightToLeft = RightToLeft.No;
			this.NewDataFileGroupBox.Size = new Size(811, 51);
			this.NewDataFileGroupBox.TabIndex = 14;
			this.NewDataFileGroupBox.TabStop = false;
			this.NewDataFileGroupBox.Text = "New data file";
			//
			//BrowseForOutputFileButton
			//
			this.BrowseForOutputFileButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.BrowseForOutputFileButton.BackColor = SystemColors.Control;
			this.BrowseForOutputFileButton.Cursor = Cursors.Default;
			this.BrowseForOutputFileButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.BrowseForOutputFileButton.ForeColor = SystemColors.ControlText;
			this.BrowseForOutputFileButton.Location = new Point(672, 18);
			this.BrowseForOutputFileButton.Name = "BrowseForOutputFileButton";
			this.BrowseForOutputFileButton.RightToLeft = RightToLeft.No;
			this.BrowseForOutputFileButton.Size = new Size(135, 22);
			this.BrowseForOutputFileButton.TabIndex = 19;
			this.BrowseForOutputFileButton.Text = "Browse";
			this.BrowseForOutputFileButton.UseVisualStyleBackColor = true;
			//
			//OutputFileNameTextBox
			//
			this.OutputFileNameTextBox.AcceptsReturn = true;
			this.OutputFileNameTextBox.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.OutputFileNameTextBox.BackColor = Color.White;
			this.OutputFileNameTextBox.Cursor = Cursors.IBeam;
			this.OutputFileNameTextBox.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.OutputFileNameTextBox.ForeColor = Color.Black;
			this.OutputFileNameTextBox.Location = new Point(201, 19);
			this.OutputFileNameTextBox.MaxLength = 0;
			this.OutputFileNameTextBox.Name = "OutputFileNameTextBox";
			this.OutputFileNameTextBox.RightToLeft = RightToLeft.No;
			this.OutputFileNameTextBox.Size = new Size(465, 23);
			this.OutputFileNameTextBox.TabIndex = 18;
			//
			//OutputFileNameLabel
			//
			this.OutputFileNameLabel.BackColor = SystemColors.Control;
			this.OutputFileNameLabel.Cursor = Cursors.Default;
			this.OutputFileNameLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.OutputFileNameLabel.ForeColor = SystemColors.ControlText;
			this.OutputFileNameLabel.Location = new Point(3, 22);
			this.OutputFileNameLabel.Name = "OutputFileNameLabel";
			this.OutputFileNameLabel.RightToLeft = RightToLeft.No;
			this.OutputFileNameLabel.Size = new Size(192, 20);
			this.OutputFileNameLabel.TabIndex = 17;
			this.OutputFileNameLabel.Text = "File name";
			//
			//ConfigAndInputGroupBox
			//
			this.ConfigAndInputGroupBox.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.ConfigAndInputGroupBox.BackColor = SystemColors.Control;
			this.ConfigAndInputGroupBox.Controls.Add(this.ConfigFileNameLabel);
			this.ConfigAndInputGroupBox.Controls.Add(this.ConfigFilePathLabel);
			this.ConfigAndInputGroupBox.Controls.Add(this.ConfigurationsListView);
			this.ConfigAndInputGroupBox.Controls.Add(this.SelectDatesButton);
			this.ConfigAndInputGroupBox.Controls.Add(this.cmbTableName);
			this.ConfigAndInputGroupBox.Controls.Add(this.DeleteFormatButton);
			this.ConfigAndInputGroupBox.Controls.Add(this.EditFormatButton);
			this.ConfigAndInputGroupBox.Controls.Add(this.InputFileNameTextBox);
			this.ConfigAndInputGroupBox.Controls.Add(this.BrowseForInputFileButton);
			this.ConfigAndInputGroupBox.Controls.Add(this.NewFormatButton);
			this.ConfigAndInputGroupBox.Controls.Add(this.InputTableNameLabel);
			this.ConfigAndInputGroupBox.Controls.Add(this.FileFormatLabel);
			this.ConfigAndInputGroupBox.Controls.Add(this.InputFileNameLabel);
			this.ConfigAndInputGroupBox.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.ConfigAndInputGroupBox.ForeColor = SystemColors.ControlText;
			this.ConfigAndInputGroupBox.Location = new Point(12, 77);
			this.ConfigAndInputGroupBox.Name = "ConfigAndInputGroupBox";
			this.ConfigAndInputGroupBox.Padding = new System.Windows.Forms.Padding(0);
			this.ConfigAndInputGroupBox.RightToLeft = RightToLeft.No;
			this.ConfigAndInputGroupBox.Size = new Size(811, 190);
			this.ConfigAndInputGroupBox.TabIndex = 3;
			this.ConfigAndInputGroupBox.TabStop = false;
			//
			//ConfigFileNameLabel
			//
			this.ConfigFileNameLabel.BorderStyle = BorderStyle.None;
			this.ConfigFileNameLabel.Location = new Point(3, 73);
			this.ConfigFileNameLabel.Multiline = true;
			this.ConfigFileNameLabel.Name = "ConfigFileNameLabel";
			this.ConfigFileNameLabel.ReadOnly = true;
			this.ConfigFileNameLabel.Size = new Size(192, 32);
			this.ConfigFileNameLabel.TabIndex = 39;
			this.ConfigFileNameLabel.Text = "TST.cfg";
			//
			//ConfigFilePathLabel
			//
			this.ConfigFilePathLabel.BorderStyle = BorderStyle.None;
			this.ConfigFilePathLabel.Location = new Point(3, 35);
			this.ConfigFilePathLabel.Multiline = true;
			this.ConfigFilePathLabel.Name = "ConfigFilePathLabel";
			this.ConfigFilePathLabel.ReadOnly = true;
			this.ConfigFilePathLabel.Size = new Size(192, 32);
			this.ConfigFilePathLabel.TabIndex = 38;
			this.ConfigFilePathLabel.Text = "C:\\CALNEVIO\\";
			//
			//ConfigurationsListView
			//
			this.ConfigurationsListView.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.ConfigurationsListView.Columns.AddRange(new ColumnHeader[] { this.Column1 });
			this.ConfigurationsListView.HeaderStyle = ColumnHeaderStyle.None;
			this.ConfigurationsListView.HideSelection = false;
			this.ConfigurationsListView.ImeMode = ImeMode.NoControl;
			this.ConfigurationsListView.Location = new Point(201, 18);
			this.ConfigurationsListView.MultiSelect = false;
			this.ConfigurationsListView.Name = "ConfigurationsListView";
			this.ConfigurationsListView.Size = new Size(465, 112);
			this.ConfigurationsListView.TabIndex = 5;
			this.ConfigurationsListView.UseCompatibleStateImageBehavior = false;
			this.ConfigurationsListView.View = View.Details;
			//
			//Column1
			//
			this.Column1.Name = "Column1";
			this.Column1.Text = "";
			this.Column1.Width = 288;
			//
			//SelectDatesButton
			//
			this.SelectDatesButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.SelectDatesButton.BackColor = SystemColors.Control;
			this.SelectDatesButton.Cursor = Cursors.Default;
			this.SelectDatesButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.SelectDatesButton.ForeColor = SystemColors.ControlText;
			this.SelectDatesButton.Location = new Point(672, 160);
			this.SelectDatesButton.Name = "SelectDatesButton";
			this.SelectDatesButton.RightToLeft = RightToLeft.No;
			this.SelectDatesButton.Size = new Size(135, 22);
			this.SelectDatesButton.TabIndex = 35;
			this.SelectDatesButton.Text = "&Dates";
			this.SelectDatesButton.UseVisualStyleBackColor = true;
			//
			//cmbTableName
			//
			this.cmbTableName.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.cmbTableName.BackColor = SystemColors.Window;
			this.cmbTableName.Cursor = Cursors.Default;
			this.cmbTableName.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.cmbTableName.ForeColor = SystemColors.WindowText;
			this.cmbTableName.Location = new Point(201, 160);
			this.cmbTableName.Name = "cmbTableName";
			this.cmbTableName.RightToLeft = RightToLeft.No;
			this.cmbTableName.Size = new Size(465, 24);
			this.cmbTableName.TabIndex = 16;
			this.cmbTableName.Text = "For Access files only";
			//
			//DeleteFormatButton
			//
			this.DeleteFormatButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.DeleteFormatButton.BackColor = SystemColors.Control;
			this.DeleteFormatButton.Cursor = Cursors.Default;
			this.DeleteFormatButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.DeleteFormatButton.ForeColor = SystemColors.ControlText;
			this.DeleteFormatButton.Location = new Point(672, 73);
			this.DeleteFormatButton.Name = "DeleteFormatButton";
			this.DeleteFormatButton.RightToLeft = RightToLeft.No;
			this.DeleteFormatButton.Size = new Size(135, 22);
			this.DeleteFormatButton.TabIndex = 10;
			this.DeleteFormatButton.Text = "&Delete format";
			this.DeleteFormatButton.UseVisualStyleBackColor = true;
			//
			//EditFormatButton
			//
			this.EditFormatButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.EditFormatButton.BackColor = SystemColors.Control;
			this.EditFormatButton.Cursor = Cursors.Default;
			this.EditFormatButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.EditFormatButton.ForeColor = SystemColors.ControlText;
			this.EditFormatButton.Location = new Point(672, 45);
			this.EditFormatButton.Name = "EditFormatButton";
			this.EditFormatButton.RightToLeft = RightToLeft.No;
			this.EditFormatButton.Size = new Size(135, 22);
			this.EditFormatButton.TabIndex = 9;
			this.EditFormatButton.Text = "&Edit format";
			this.EditFormatButton.UseVisualStyleBackColor = true;
			//
			//InputFileNameTextBox
			//
			this.InputFileNameTextBox.AcceptsReturn = true;
			this.InputFileNameTextBox.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
			this.InputFileNameTextBox.BackColor = Color.White;
			this.InputFileNameTextBox.Cursor = Cursors.IBeam;
			this.InputFileNameTextBox.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.InputFileNameTextBox.ForeColor = Color.Black;
			this.InputFileNameTextBox.Location = new Point(201, 135);
			this.InputFileNameTextBox.MaxLength = 0;
			this.InputFileNameTextBox.Name = "InputFileNameTextBox";
			this.InputFileNameTextBox.RightToLeft = RightToLeft.No;
			this.InputFileNameTextBox.Size = new Size(465, 23);
			this.InputFileNameTextBox.TabIndex = 12;
			//
			//BrowseForInputFileButton
			//
			this.BrowseForInputFileButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.BrowseForInputFileButton.BackColor = SystemColors.Control;
			this.BrowseForInputFileButton.Cursor = Cursors.Default;
			this.BrowseForInputFileButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.BrowseForInputFileButton.ForeColor = SystemColors.ControlText;
			this.BrowseForInputFileButton.Location = new Point(672, 135);
			this.BrowseForInputFileButton.Name = "BrowseForInputFileButton";
			this.BrowseForInputFileButton.RightToLeft = RightToLeft.No;
			this.BrowseForInputFileButton.Size = new Size(135, 22);
			this.BrowseForInputFileButton.TabIndex = 13;
			this.BrowseForInputFileButton.Text = "Browse";
			this.BrowseForInputFileButton.UseVisualStyleBackColor = true;
			//
			//NewFormatButton
			//
			this.NewFormatButton.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right));
			this.NewFormatButton.BackColor = SystemColors.Control;
			this.NewFormatButton.Cursor = Cursors.Default;
			this.NewFormatButton.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.NewFormatButton.ForeColor = SystemColors.ControlText;
			this.NewFormatButton.Location = new Point(672, 17);
			this.NewFormatButton.Name = "NewFormatButton";
			this.NewFormatButton.RightToLeft = RightToLeft.No;
			this.NewFormatButton.Size = new Size(135, 22);
			this.NewFormatButton.TabIndex = 8;
			this.NewFormatButton.Text = "&New format";
			this.NewFormatButton.UseVisualStyleBackColor = true;
			//
			//InputTableNameLabel
			//
			this.InputTableNameLabel.BackColor = SystemColors.Control;
			this.InputTableNameLabel.Cursor = Cursors.Default;
			this.InputTableNameLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.InputTableNameLabel.ForeColor = SystemColors.ControlText;
			this.InputTableNameLabel.Location = new Point(3, 164);
			this.InputTableNameLabel.Name = "InputTableNameLabel";
			this.InputTableNameLabel.RightToLeft = RightToLeft.No;
			this.InputTableNameLabel.Size = new Size(192, 18);
			this.InputTableNameLabel.TabIndex = 15;
			this.InputTableNameLabel.Text = "Table name";
			//
			//FileFormatLabel
			//
			this.FileFormatLabel.BackColor = SystemColors.Control;
			this.FileFormatLabel.Cursor = Cursors.Default;
			this.FileFormatLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.FileFormatLabel.ForeColor = SystemColors.ControlText;
			this.FileFormatLabel.Location = new Point(3, 12);
			this.FileFormatLabel.Name = "FileFormatLabel";
			this.FileFormatLabel.RightToLeft = RightToLeft.No;
			this.FileFormatLabel.Size = new Size(120, 20);
			this.FileFormatLabel.TabIndex = 4;
			this.FileFormatLabel.Text = "File format";
			//
			//InputFileNameLabel
			//
			this.InputFileNameLabel.BackColor = SystemColors.Control;
			this.InputFileNameLabel.Cursor = Cursors.Default;
			this.InputFileNameLabel.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.InputFileNameLabel.ForeColor = SystemColors.ControlText;
			this.InputFileNameLabel.Location = new Point(3, 138);
			this.InputFileNameLabel.Name = "InputFileNameLabel";
			this.InputFileNameLabel.RightToLeft = RightToLeft.No;
			this.InputFileNameLabel.Size = new Size(192, 20);
			this.InputFileNameLabel.TabIndex = 11;
			this.InputFileNameLabel.Text = "File name";
			//
			//BacLinkMainMenuStrip
			//
			this.BacLinkMainMenuStrip.BackColor = SystemColors.Control;
			this.BacLinkMainMenuStrip.ImageScalingSize = new Size(20, 20);
			this.BacLinkMainMenuStrip.Items.AddRange(new ToolStripItem[] { this.FileToolStripMenuItem, this.SelectLanguageToolStripMenuItem, this.HelpToolStripMenuItem });
			this.BacLinkMainMenuStrip.Location = new Point(0, 0);
			this.BacLinkMainMenuStrip.Name = "BacLinkMainMenuStrip";
			this.BacLinkMainMenuStrip.Size = new Size(835, 28);
			this.BacLinkMainMenuStrip.TabIndex = 35;
			this.BacLinkMainMenuStrip.Text = "MenuStrip1";
			//
			//FileToolStripMenuItem
			//
			this.FileToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.BrowseForOtherconfigurationsToolStripMenuItem, this.ExitToolStripMenuItem });
			this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
			this.FileToolStripMenuItem.Size = new Size(46, 24);
			this.FileToolStripMenuItem.Text = "&File";
			//
			//BrowseForOtherconfigurationsToolStripMenuItem
			//
			this.BrowseForOtherconfigurationsToolStripMenuItem.Name = "BrowseForOtherconfigurationsToolStripMenuItem";
			this.BrowseForOtherconfigurationsToolStripMenuItem.Size = new Size(301, 26);
			this.BrowseForOtherconfigurationsToolStripMenuItem.Text = "Browse for other &configurations";
			//
			//ExitToolStripMenuItem
			//
			this.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem";
			this.ExitToolStripMenuItem.Size = new Size(301, 26);
			this.ExitToolStripMenuItem.Text = "E&xit";
			//
			//SelectLanguageToolStripMenuItem
			//
			this.SelectLanguageToolStripMenuItem.Name = "SelectLanguageToolStripMenuItem";
			this.SelectLanguageToolStripMenuItem.Size = new Size(129, 24);
			this.SelectLanguageToolStripMenuItem.Text = "Select &language";
			//
			//HelpToolStripMenuItem
			//
			this.HelpToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.DocumentationToolStripMenuItem, this.CheckForUpdatesToolStripMenuItem, this.AboutToolStripMenuItem });
			this.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
			this.HelpToolStripMenuItem.Size = new Size(55, 24);
			this.HelpToolStripMenuItem.Text = "&Help";
			//
			//DocumentationToolStripMenuItem
			//
			this.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem";
			this.DocumentationToolStripMenuItem.Size = new Size(211, 26);
			this.DocumentationToolStripMenuItem.Text = "Documentation";
			//
			//CheckForUpdatesToolStripMenuItem
			//
			this.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem";
			this.CheckForUpdatesToolStripMenuItem.Size = new Size(211, 26);
			this.CheckForUpdatesToolStripMenuItem.Text = "Check for updates";
			//
			//AboutToolStripMenuItem
			//
			this.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem";
			this.AboutToolStripMenuItem.Size = new Size(211, 26);
			this.AboutToolStripMenuItem.Text = "&About";
			//
			//MainBacLinkForm
			//
			this.AutoScaleDimensions = new SizeF(8.0f, 16.0f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = SystemColors.Control;
			this.ClientSize = new Size(835, 379);
			this.Controls.Add(this.IfTheFormatOfYourDataLabel);
			this.Controls.Add(this.EnterANameAndFormatLabel);
			this.Controls.Add(this.ChooseTheNameAndFormatLabel);
			this.Controls.Add(this.BeginConversionButton);
			this.Controls.Add(this.ExitButton);
			this.Controls.Add(this.NewDataFileGroupBox);
			this.Controls.Add(this.ConfigAndInputGroupBox);
			this.Controls.Add(this.BacLinkMainMenuStrip);
			this.Cursor = Cursors.Default;
			this.Font = new Font("Arial", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
			this.ForeColor = Color.White;
			this.Location = new Point(9, 67);
			this.MainMenuStrip = this.BacLinkMainMenuStrip;
			this.MinimumSize = new Size(678, 426);
			this.Name = ModuleName;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "BacLink";
			this.NewDataFileGroupBox.ResumeLayout(false);
			this.NewDataFileGroupBox.PerformLayout();
			this.ConfigAndInputGroupBox.ResumeLayout(false);
			this.ConfigAndInputGroupBox.PerformLayout();
			this.BacLinkMainMenuStrip.ResumeLayout(false);
			this.BacLinkMainMenuStrip.PerformLayout();
			this.Load += new System.EventHandler(this.MainBacLinkForm_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public System.Windows.Forms.Button SelectDatesButton;
		internal System.Windows.Forms.ColumnHeader Column1;
		internal System.Windows.Forms.Label ChooseTheNameAndFormatLabel;
		internal System.Windows.Forms.Label EnterANameAndFormatLabel;
		internal System.Windows.Forms.Label IfTheFormatOfYourDataLabel;
		internal System.Windows.Forms.MenuStrip BacLinkMainMenuStrip;
		internal System.Windows.Forms.ToolStripMenuItem SelectLanguageToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem HelpToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem DocumentationToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem FileToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem BrowseForOtherconfigurationsToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem AboutToolStripMenuItem;
		internal System.Windows.Forms.ToolStripMenuItem ExitToolStripMenuItem;
		internal System.Windows.Forms.TextBox ConfigFilePathLabel;
		internal System.Windows.Forms.TextBox ConfigFileNameLabel;
		internal System.Windows.Forms.ToolStripMenuItem CheckForUpdatesToolStripMenuItem;
		public System.Windows.Forms.ToolTip MainFormTooltip;
		public System.Windows.Forms.Button BeginConversionButton;
		public System.Windows.Forms.Button ExitButton;
		public System.Windows.Forms.Button BrowseForOutputFileButton;
		public System.Windows.Forms.TextBox OutputFileNameTextBox;
		public System.Windows.Forms.Label OutputFileNameLabel;
		public System.Windows.Forms.GroupBox NewDataFileGroupBox;
		public System.Windows.Forms.ComboBox cmbTableName;
		public System.Windows.Forms.Button DeleteFormatButton;
		public System.Windows.Forms.Button EditFormatButton;
		public System.Windows.Forms.TextBox InputFileNameTextBox;
		public System.Windows.Forms.Button BrowseForInputFileButton;
		public System.Windows.Forms.Button NewFormatButton;
		public System.Windows.Forms.Label InputTableNameLabel;
		public System.Windows.Forms.Label FileFormatLabel;
		public System.Windows.Forms.Label InputFileNameLabel;
		public System.Windows.Forms.GroupBox ConfigAndInputGroupBox;
		internal System.Windows.Forms.ListView ConfigurationsListView;
		// Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
	}
}
