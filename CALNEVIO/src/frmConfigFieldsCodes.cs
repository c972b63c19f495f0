/*
 * Lets the user choose how entries for one lab data field are checked against a code list, and
 * writes that choice back to the shared field array. LoadForm reads the field's stored list
 * settings and the codes returned by RetrieveUserCodes, fills the grid, and then sets the
 * structure dropdown and radio options. Their change handlers run CheckCodeFile, which names or
 * inspects the code file and fills the column dropdowns. Every handler edits the settings held in
 * _codeFileInfo, and OkButton_Click copies them into Globals.s_labDataFields and saves the grid
 * rows. _currentFieldNumber must be set through LoadFormDataFieldCodes before Load fires, because
 * many methods index the global field array with it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources.Resources;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO
{
	/// <summary>
	/// Dialog that sets how one lab data field's entries are checked against a code list: no check,
	/// codes typed into the grid, or codes read from a comma text, tab text, SQLite or dBASE file.
	/// LoadFormDataFieldCodes must be called before the form is shown, because LoadForm indexes
	/// Globals.s_labDataFields with _currentFieldNumber.
	/// </summary>
	internal class frmConfigFieldsCodes : FormTemplate
	{
		private System.ComponentModel.IContainer components;
		public ToolTip ToolTip1;
		public Button Cancel_Button;
		/// <summary>
		/// Has no DialogResult of its own; OkButton_Click closes the form itself after saving.
		/// </summary>
		public Button OkButton;
		public ComboBox SecondDescriptionDropDown;
		public Button ViewCodesButton;
		public ComboBox FileStructureDropDown;
		public TextBox CodeFileNameTextBox;
		public RadioButton UseCodesFromTheTableOption;
		public RadioButton UseCodesFromAFileOption;
		public RadioButton NoCodeValidationOption;
		public Button DeleteTableRowButton;
		public Button BrowseForCodeFileButton;
		public ComboBox DescriptionDropDown;
		public ComboBox CodesDropDown;
		public Label SecondDescriptionLabel;
		public Label FileStructureLabel;
		public Label DescriptionLabel;
		public Label CodesLabel;
		public Label FileNameLabel;
		public GroupBox MainContentFrame;
		public Label IndicateTheRelationInstruction;
		public Label DescriptionsNotRequiredLabel;
		public Label IndicateTheCodesInstruction;
		/// <summary>
		/// Holds the codes as unbound rows, with the description in column 0 and the code in column
		/// 1 as LoadForm adds them.
		/// </summary>
		internal DoubleBufferedDataGridView CodeGridView;
		/// <summary>
		/// Enabled only while the table option is checked; it holds the grid and its Delete button.
		/// </summary>
		internal Panel CodesTableContainer;
		/// <summary>
		/// Enabled only while the file option is checked; it holds the file name box, the structure
		/// dropdown and the column dropdowns.
		/// </summary>
		internal Panel FileInfoPanel;

		/// <summary>
		/// Builds the controls only; the field number arrives later through LoadFormDataFieldCodes.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
		public frmConfigFieldsCodes()
		{
			this.InitializeComponent();
		}

		/// <summary>
		/// Creates the controls, lays them out and wires every handler, including Load to LoadForm.
		/// The three column dropdowns start disabled until CheckCodeFile enables them, and all
		/// three share cmbFileDetails_Leave. The "codefile.txt" default in the name box is always
		/// overwritten by LoadForm.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new global::System.ComponentModel.Container();
			this.ToolTip1 = new global::System.Windows.Forms.ToolTip(this.components);
			this.Cancel_Button = new global::System.Windows.Forms.Button();
			this.OkButton = new global::System.Windows.Forms.Button();
			this.MainContentFrame = new global::System.Windows.Forms.GroupBox();
			this.FileInfoPanel = new global::System.Windows.Forms.Panel();
			this.FileNameLabel = new global::System.Windows.Forms.Label();
			this.SecondDescriptionDropDown = new global::System.Windows.Forms.ComboBox();
			this.BrowseForCodeFileButton = new global::System.Windows.Forms.Button();
			this.FileStructureDropDown = new global::System.Windows.Forms.ComboBox();
			this.ViewCodesButton = new global::System.Windows.Forms.Button();
			this.CodeFileNameTextBox = new global::System.Windows.Forms.TextBox();
			this.DescriptionDropDown = new global::System.Windows.Forms.ComboBox();
			this.CodesLabel = new global::System.Windows.Forms.Label();
			this.CodesDropDown = new global::System.Windows.Forms.ComboBox();
			this.DescriptionLabel = new global::System.Windows.Forms.Label();
			this.SecondDescriptionLabel = new global::System.Windows.Forms.Label();
			this.FileStructureLabel = new global::System.Windows.Forms.Label();
			this.CodesTableContainer = new global::System.Windows.Forms.Panel();
			this.CodeGridView = new global::TorroTec.DoubleBufferedDataGridView();
			this.DeleteTableRowButton = new global::System.Windows.Forms.Button();
			this.UseCodesFromTheTableOption = new global::System.Windows.Forms.RadioButton();
			this.UseCodesFromAFileOption = new global::System.Windows.Forms.RadioButton();
			this.NoCodeValidationOption = new global::System.Windows.Forms.RadioButton();
			this.IndicateTheRelationInstruction = new global::System.Windows.Forms.Label();
			this.DescriptionsNotRequiredLabel = new global::System.Windows.Forms.Label();
			this.IndicateTheCodesInstruction = new global::System.Windows.Forms.Label();
			this.MainContentFrame.SuspendLayout();
			this.FileInfoPanel.SuspendLayout();
			this.CodesTableContainer.SuspendLayout();
			((global::System.ComponentModel.ISupportInitialize)this.CodeGridView).BeginInit();
			base.SuspendLayout();
			this.Cancel_Button.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
			this.Cancel_Button.BackColor = global::System.Drawing.SystemColors.Control;
			this.Cancel_Button.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.Cancel_Button.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
			this.Cancel_Button.Font = base.Font;
			this.Cancel_Button.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.Cancel_Button.Location = new global::System.Drawing.Point(520, 41);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.Cancel_Button.Size = new global::System.Drawing.Size(123, 23);
			this.Cancel_Button.TabIndex = 11;
			this.Cancel_Button.Text = "&Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			this.Cancel_Button.Visible = false;
			this.OkButton.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
			this.OkButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.OkButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.OkButton.Font = base.Font;
			this.OkButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.OkButton.Location = new global::System.Drawing.Point(520, 12);
			this.OkButton.Name = "OkButton";
			this.OkButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.OkButton.Size = new global::System.Drawing.Size(123, 23);
			this.OkButton.TabIndex = 10;
			this.OkButton.Text = "&OK";
			this.OkButton.UseVisualStyleBackColor = true;
			this.OkButton.Click += new global::System.EventHandler(this.OkButton_Click);
			this.MainContentFrame.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.MainContentFrame.BackColor = global::System.Drawing.SystemColors.Control;
			this.MainContentFrame.Controls.Add(this.FileInfoPanel);
			this.MainContentFrame.Controls.Add(this.CodesTableContainer);
			this.MainContentFrame.Controls.Add(this.UseCodesFromTheTableOption);
			this.MainContentFrame.Controls.Add(this.UseCodesFromAFileOption);
			this.MainContentFrame.Controls.Add(this.NoCodeValidationOption);
			this.MainContentFrame.Font = base.Font;
			this.MainContentFrame.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.MainContentFrame.Location = new global::System.Drawing.Point(12, 70);
			this.MainContentFrame.Name = "MainContentFrame";
			this.MainContentFrame.Padding = new global::System.Windows.Forms.Padding(0);
			this.MainContentFrame.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.MainContentFrame.Size = new global::System.Drawing.Size(631, 417);
			this.MainContentFrame.TabIndex = 1;
			this.MainContentFrame.TabStop = false;
			this.FileInfoPanel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.FileInfoPanel.Controls.Add(this.FileNameLabel);
			this.FileInfoPanel.Controls.Add(this.SecondDescriptionDropDown);
			this.FileInfoPanel.Controls.Add(this.BrowseForCodeFileButton);
			this.FileInfoPanel.Controls.Add(this.FileStructureDropDown);
			this.FileInfoPanel.Controls.Add(this.ViewCodesButton);
			this.FileInfoPanel.Controls.Add(this.CodeFileNameTextBox);
			this.FileInfoPanel.Controls.Add(this.DescriptionDropDown);
			this.FileInfoPanel.Controls.Add(this.CodesLabel);
			this.FileInfoPanel.Controls.Add(this.CodesDropDown);
			this.FileInfoPanel.Controls.Add(this.DescriptionLabel);
			this.FileInfoPanel.Controls.Add(this.SecondDescriptionLabel);
			this.FileInfoPanel.Controls.Add(this.FileStructureLabel);
			this.FileInfoPanel.Location = new global::System.Drawing.Point(3, 254);
			this.FileInfoPanel.Name = "FileInfoPanel";
			this.FileInfoPanel.Size = new global::System.Drawing.Size(625, 160);
			this.FileInfoPanel.TabIndex = 27;
			this.FileNameLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.FileNameLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.FileNameLabel.Font = base.Font;
			this.FileNameLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.FileNameLabel.Location = new global::System.Drawing.Point(3, 5);
			this.FileNameLabel.Name = "FileNameLabel";
			this.FileNameLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.FileNameLabel.Size = new global::System.Drawing.Size(118, 16);
			this.FileNameLabel.TabIndex = 14;
			this.FileNameLabel.Text = "File name";
			this.SecondDescriptionDropDown.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.SecondDescriptionDropDown.AutoCompleteMode = global::System.Windows.Forms.AutoCompleteMode.Suggest;
			this.SecondDescriptionDropDown.AutoCompleteSource = global::System.Windows.Forms.AutoCompleteSource.ListItems;
			this.SecondDescriptionDropDown.BackColor = global::System.Drawing.SystemColors.Window;
			this.SecondDescriptionDropDown.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.SecondDescriptionDropDown.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.SecondDescriptionDropDown.Enabled = false;
			this.SecondDescriptionDropDown.Font = base.Font;
			this.SecondDescriptionDropDown.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.SecondDescriptionDropDown.Location = new global::System.Drawing.Point(446, 133);
			this.SecondDescriptionDropDown.Name = "SecondDescriptionDropDown";
			this.SecondDescriptionDropDown.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.SecondDescriptionDropDown.Size = new global::System.Drawing.Size(176, 21);
			this.SecondDescriptionDropDown.TabIndex = 21;
			this.SecondDescriptionDropDown.Leave += new global::System.EventHandler(this.cmbFileDetails_Leave);
			this.BrowseForCodeFileButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.BrowseForCodeFileButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.BrowseForCodeFileButton.Font = base.Font;
			this.BrowseForCodeFileButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.BrowseForCodeFileButton.Location = new global::System.Drawing.Point(3, 50);
			this.BrowseForCodeFileButton.Name = "BrowseForCodeFileButton";
			this.BrowseForCodeFileButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.BrowseForCodeFileButton.Size = new global::System.Drawing.Size(96, 23);
			this.BrowseForCodeFileButton.TabIndex = 7;
			this.BrowseForCodeFileButton.Text = "Browse";
			this.BrowseForCodeFileButton.UseVisualStyleBackColor = true;
			this.BrowseForCodeFileButton.Click += new global::System.EventHandler(this.cmdFileBrowse_Click);
			this.FileStructureDropDown.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.FileStructureDropDown.AutoCompleteMode = global::System.Windows.Forms.AutoCompleteMode.Suggest;
			this.FileStructureDropDown.AutoCompleteSource = global::System.Windows.Forms.AutoCompleteSource.ListItems;
			this.FileStructureDropDown.BackColor = global::System.Drawing.SystemColors.Window;
			this.FileStructureDropDown.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.FileStructureDropDown.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.FileStructureDropDown.Font = base.Font;
			this.FileStructureDropDown.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.FileStructureDropDown.Location = new global::System.Drawing.Point(445, 52);
			this.FileStructureDropDown.Name = "FileStructureDropDown";
			this.FileStructureDropDown.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.FileStructureDropDown.Size = new global::System.Drawing.Size(177, 21);
			this.FileStructureDropDown.TabIndex = 17;
			this.FileStructureDropDown.SelectedIndexChanged += new global::System.EventHandler(this.FileStructureDropDown_Changed);
			this.FileStructureDropDown.Leave += new global::System.EventHandler(this.cmbFileDetails_Leave);
			this.ViewCodesButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.ViewCodesButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.ViewCodesButton.Font = base.Font;
			this.ViewCodesButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.ViewCodesButton.Location = new global::System.Drawing.Point(105, 50);
			this.ViewCodesButton.Name = "ViewCodesButton";
			this.ViewCodesButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.ViewCodesButton.Size = new global::System.Drawing.Size(96, 23);
			this.ViewCodesButton.TabIndex = 20;
			this.ViewCodesButton.Text = "&View codes";
			this.ViewCodesButton.UseVisualStyleBackColor = true;
			this.ViewCodesButton.Click += new global::System.EventHandler(this.cmdEditDictionary_Click);
			this.CodeFileNameTextBox.AcceptsReturn = true;
			this.CodeFileNameTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.CodeFileNameTextBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.CodeFileNameTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.CodeFileNameTextBox.Font = base.Font;
			this.CodeFileNameTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.CodeFileNameTextBox.Location = new global::System.Drawing.Point(3, 24);
			this.CodeFileNameTextBox.MaxLength = 0;
			this.CodeFileNameTextBox.Name = "CodeFileNameTextBox";
			this.CodeFileNameTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.CodeFileNameTextBox.Size = new global::System.Drawing.Size(619, 20);
			this.CodeFileNameTextBox.TabIndex = 6;
			this.CodeFileNameTextBox.Text = "codefile.txt";
			this.CodeFileNameTextBox.Leave += new global::System.EventHandler(this.CodeFileNameTextBox_Leave);
			this.DescriptionDropDown.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.DescriptionDropDown.AutoCompleteMode = global::System.Windows.Forms.AutoCompleteMode.Suggest;
			this.DescriptionDropDown.AutoCompleteSource = global::System.Windows.Forms.AutoCompleteSource.ListItems;
			this.DescriptionDropDown.BackColor = global::System.Drawing.SystemColors.Window;
			this.DescriptionDropDown.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DescriptionDropDown.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.DescriptionDropDown.Enabled = false;
			this.DescriptionDropDown.Font = base.Font;
			this.DescriptionDropDown.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.DescriptionDropDown.Location = new global::System.Drawing.Point(446, 106);
			this.DescriptionDropDown.Name = "DescriptionDropDown";
			this.DescriptionDropDown.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DescriptionDropDown.Size = new global::System.Drawing.Size(176, 21);
			this.DescriptionDropDown.TabIndex = 8;
			this.DescriptionDropDown.Leave += new global::System.EventHandler(this.cmbFileDetails_Leave);
			this.CodesLabel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.CodesLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.CodesLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.CodesLabel.Font = base.Font;
			this.CodesLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.CodesLabel.Location = new global::System.Drawing.Point(324, 82);
			this.CodesLabel.Name = "CodesLabel";
			this.CodesLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.CodesLabel.Size = new global::System.Drawing.Size(91, 16);
			this.CodesLabel.TabIndex = 15;
			this.CodesLabel.Text = "Codes";
			this.CodesDropDown.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.CodesDropDown.AutoCompleteMode = global::System.Windows.Forms.AutoCompleteMode.Suggest;
			this.CodesDropDown.AutoCompleteSource = global::System.Windows.Forms.AutoCompleteSource.ListItems;
			this.CodesDropDown.BackColor = global::System.Drawing.SystemColors.Window;
			this.CodesDropDown.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.CodesDropDown.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.CodesDropDown.Enabled = false;
			this.CodesDropDown.Font = base.Font;
			this.CodesDropDown.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.CodesDropDown.Location = new global::System.Drawing.Point(445, 79);
			this.CodesDropDown.Name = "CodesDropDown";
			this.CodesDropDown.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.CodesDropDown.Size = new global::System.Drawing.Size(177, 21);
			this.CodesDropDown.TabIndex = 9;
			this.CodesDropDown.Leave += new global::System.EventHandler(this.cmbFileDetails_Leave);
			this.DescriptionLabel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.DescriptionLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.DescriptionLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DescriptionLabel.Font = base.Font;
			this.DescriptionLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DescriptionLabel.Location = new global::System.Drawing.Point(324, 109);
			this.DescriptionLabel.Name = "DescriptionLabel";
			this.DescriptionLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DescriptionLabel.Size = new global::System.Drawing.Size(91, 16);
			this.DescriptionLabel.TabIndex = 16;
			this.DescriptionLabel.Text = "Description";
			this.SecondDescriptionLabel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.SecondDescriptionLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.SecondDescriptionLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.SecondDescriptionLabel.Font = base.Font;
			this.SecondDescriptionLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.SecondDescriptionLabel.Location = new global::System.Drawing.Point(324, 136);
			this.SecondDescriptionLabel.Name = "SecondDescriptionLabel";
			this.SecondDescriptionLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.SecondDescriptionLabel.Size = new global::System.Drawing.Size(91, 16);
			this.SecondDescriptionLabel.TabIndex = 22;
			this.SecondDescriptionLabel.Text = "Description";
			this.FileStructureLabel.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
			this.FileStructureLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.FileStructureLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.FileStructureLabel.Font = base.Font;
			this.FileStructureLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.FileStructureLabel.Location = new global::System.Drawing.Point(324, 55);
			this.FileStructureLabel.Name = "FileStructureLabel";
			this.FileStructureLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.FileStructureLabel.Size = new global::System.Drawing.Size(91, 16);
			this.FileStructureLabel.TabIndex = 13;
			this.FileStructureLabel.Text = "File structure";
			this.CodesTableContainer.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.CodesTableContainer.Controls.Add(this.CodeGridView);
			this.CodesTableContainer.Controls.Add(this.DeleteTableRowButton);
			this.CodesTableContainer.Location = new global::System.Drawing.Point(6, 67);
			this.CodesTableContainer.Name = "CodesTableContainer";
			this.CodesTableContainer.Size = new global::System.Drawing.Size(622, 156);
			this.CodesTableContainer.TabIndex = 26;
			this.CodeGridView.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.CodeGridView.ColumnHeadersHeightSizeMode = global::System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.CodeGridView.EditMode = global::System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this.CodeGridView.Location = new global::System.Drawing.Point(0, 0);
			this.CodeGridView.Name = "CodeGridView";
			this.CodeGridView.RowTemplate.Height = 24;
			this.CodeGridView.SelectionMode = global::System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
			this.CodeGridView.Size = new global::System.Drawing.Size(622, 124);
			this.CodeGridView.TabIndex = 25;
			this.CodeGridView.Resize += new global::System.EventHandler(this.CodeTableResized);
			this.DeleteTableRowButton.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
			this.DeleteTableRowButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.DeleteTableRowButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DeleteTableRowButton.Font = base.Font;
			this.DeleteTableRowButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DeleteTableRowButton.Location = new global::System.Drawing.Point(3, 130);
			this.DeleteTableRowButton.Name = "DeleteTableRowButton";
			this.DeleteTableRowButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DeleteTableRowButton.Size = new global::System.Drawing.Size(115, 23);
			this.DeleteTableRowButton.TabIndex = 4;
			this.DeleteTableRowButton.Text = "D&elete";
			this.DeleteTableRowButton.UseVisualStyleBackColor = true;
			this.DeleteTableRowButton.Click += new global::System.EventHandler(this.cmdDeleteRow_Click);
			this.UseCodesFromTheTableOption.BackColor = global::System.Drawing.SystemColors.Control;
			this.UseCodesFromTheTableOption.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.UseCodesFromTheTableOption.Font = base.Font;
			this.UseCodesFromTheTableOption.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.UseCodesFromTheTableOption.Location = new global::System.Drawing.Point(3, 45);
			this.UseCodesFromTheTableOption.Name = "UseCodesFromTheTableOption";
			this.UseCodesFromTheTableOption.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.UseCodesFromTheTableOption.Size = new global::System.Drawing.Size(353, 16);
			this.UseCodesFromTheTableOption.TabIndex = 3;
			this.UseCodesFromTheTableOption.TabStop = true;
			this.UseCodesFromTheTableOption.Text = "Use codes from the &table below";
			this.UseCodesFromTheTableOption.UseVisualStyleBackColor = true;
			this.UseCodesFromTheTableOption.CheckedChanged += new global::System.EventHandler(this.UseCodesFromTheTableOption_Changed);
			this.UseCodesFromAFileOption.Anchor = (global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
			this.UseCodesFromAFileOption.BackColor = global::System.Drawing.SystemColors.Control;
			this.UseCodesFromAFileOption.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.UseCodesFromAFileOption.Font = base.Font;
			this.UseCodesFromAFileOption.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.UseCodesFromAFileOption.Location = new global::System.Drawing.Point(3, 237);
			this.UseCodesFromAFileOption.Name = "UseCodesFromAFileOption";
			this.UseCodesFromAFileOption.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.UseCodesFromAFileOption.Size = new global::System.Drawing.Size(285, 19);
			this.UseCodesFromAFileOption.TabIndex = 5;
			this.UseCodesFromAFileOption.TabStop = true;
			this.UseCodesFromAFileOption.Text = "Use codes from a &file";
			this.UseCodesFromAFileOption.UseVisualStyleBackColor = true;
			this.UseCodesFromAFileOption.CheckedChanged += new global::System.EventHandler(this.UseCodesFromAFileOption_Changed);
			this.NoCodeValidationOption.BackColor = global::System.Drawing.SystemColors.Control;
			this.NoCodeValidationOption.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.NoCodeValidationOption.Font = base.Font;
			this.NoCodeValidationOption.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.NoCodeValidationOption.Location = new global::System.Drawing.Point(3, 16);
			this.NoCodeValidationOption.Name = "NoCodeValidationOption";
			this.NoCodeValidationOption.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.NoCodeValidationOption.Size = new global::System.Drawing.Size(353, 16);
			this.NoCodeValidationOption.TabIndex = 2;
			this.NoCodeValidationOption.TabStop = true;
			this.NoCodeValidationOption.Text = "&No code validation";
			this.NoCodeValidationOption.UseVisualStyleBackColor = true;
			this.NoCodeValidationOption.CheckedChanged += new global::System.EventHandler(this.NoCodeValidationOption_Changed);
			this.IndicateTheRelationInstruction.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.IndicateTheRelationInstruction.BackColor = global::System.Drawing.SystemColors.Control;
			this.IndicateTheRelationInstruction.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.IndicateTheRelationInstruction.Font = base.Font;
			this.IndicateTheRelationInstruction.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.IndicateTheRelationInstruction.Location = new global::System.Drawing.Point(12, 25);
			this.IndicateTheRelationInstruction.Name = "IndicateTheRelationInstruction";
			this.IndicateTheRelationInstruction.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.IndicateTheRelationInstruction.Size = new global::System.Drawing.Size(502, 16);
			this.IndicateTheRelationInstruction.TabIndex = 23;
			this.IndicateTheRelationInstruction.Text = "Indicate the relation between the original codes and the codes to use in the new data file.";
			this.DescriptionsNotRequiredLabel.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.DescriptionsNotRequiredLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.DescriptionsNotRequiredLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DescriptionsNotRequiredLabel.Font = base.Font;
			this.DescriptionsNotRequiredLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DescriptionsNotRequiredLabel.Location = new global::System.Drawing.Point(12, 41);
			this.DescriptionsNotRequiredLabel.Name = "DescriptionsNotRequiredLabel";
			this.DescriptionsNotRequiredLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DescriptionsNotRequiredLabel.Size = new global::System.Drawing.Size(502, 16);
			this.DescriptionsNotRequiredLabel.TabIndex = 12;
			this.DescriptionsNotRequiredLabel.Text = "Descriptions are not required.";
			this.IndicateTheCodesInstruction.Anchor = (global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
			this.IndicateTheCodesInstruction.BackColor = global::System.Drawing.SystemColors.Control;
			this.IndicateTheCodesInstruction.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.IndicateTheCodesInstruction.Font = base.Font;
			this.IndicateTheCodesInstruction.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.IndicateTheCodesInstruction.Location = new global::System.Drawing.Point(12, 9);
			this.IndicateTheCodesInstruction.Name = "IndicateTheCodesInstruction";
			this.IndicateTheCodesInstruction.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.IndicateTheCodesInstruction.Size = new global::System.Drawing.Size(502, 16);
			this.IndicateTheCodesInstruction.TabIndex = 0;
			this.IndicateTheCodesInstruction.Text = "Indicate the codes to use in the new file.";
			base.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			base.AutoSizeMode = global::System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.BackColor = global::System.Drawing.SystemColors.Control;
			base.CancelButton = this.Cancel_Button;
			base.ClientSize = new global::System.Drawing.Size(655, 499);
			base.Controls.Add(this.Cancel_Button);
			base.Controls.Add(this.OkButton);
			base.Controls.Add(this.MainContentFrame);
			base.Controls.Add(this.IndicateTheRelationInstruction);
			base.Controls.Add(this.DescriptionsNotRequiredLabel);
			base.Controls.Add(this.IndicateTheCodesInstruction);
			this.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.Font = base.Font;
			base.Location = new global::System.Drawing.Point(106, 56);
			this.MinimumSize = new global::System.Drawing.Size(671, 538);
			base.Name = "frmConfigFieldsCodes";
			base.ShowInTaskbar = false;
			base.StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Data codes";
			this.MainContentFrame.ResumeLayout(false);
			this.FileInfoPanel.ResumeLayout(false);
			this.FileInfoPanel.PerformLayout();
			this.CodesTableContainer.ResumeLayout(false);
			((global::System.ComponentModel.ISupportInitialize)this.CodeGridView).EndInit();
			base.Load += new global::System.EventHandler(this.LoadForm);
			base.ResumeLayout(false);
		}

		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			// components owns only the tooltip here; the base form disposes the child controls.
			if (Disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(Disposing);
		}

		/// <summary>
		/// These texts replace the designer's English texts with the current language.
		/// </summary>
		protected override void ApplyTranslations()
		{
			this.Cancel_Button.Text = TorroTec_Resources.Cancel1;
			this.OkButton.Text = TorroTec_Resources.OK1;
			this.ViewCodesButton.Text = TorroTec_Resources.ViewCodes1;
			this.UseCodesFromTheTableOption.Text = TorroTec_Resources.UseCodesFromTheTableBelow1;
			this.UseCodesFromAFileOption.Text = TorroTec_Resources.UseCodesFromAFile1;
			this.NoCodeValidationOption.Text = TorroTec_Resources.NoCodeValidation1;
			this.DeleteTableRowButton.Text = TorroTec_Resources.Delete2;
			this.BrowseForCodeFileButton.Text = TorroTec_Resources.Browse;
			this.SecondDescriptionLabel.Text = TorroTec_Resources.Description;
			this.CodesLabel.Text = TorroTec_Resources.Codes;
			this.FileNameLabel.Text = TorroTec_Resources.FileName;
			this.DescriptionsNotRequiredLabel.Text = TorroTec_Resources.DescriptionsAreNotRequired;
			this.IndicateTheRelationInstruction.Text = TorroTec_Resources.IndicateTheRelationBetweenTheOriginalCodesAndTheCodesToUseInTheNewDataFile;
			this.IndicateTheCodesInstruction.Text = TorroTec_Resources.IndicateTheCodesToUseInTheNewFile;
			this.Text = TorroTec_Resources.DataCodes;
		}

		private void LoadForm(object eventSender, EventArgs eventArgs)
		{
			// Filled by RetrieveUserCodes; if it stays empty, Skip(1) yields nothing and the grid
			// starts with no rows.
			DictionaryEntry[] FullTextSearchList = new DictionaryEntry[0];
			// The items go in the order comma text, tab text, SQLite, dBASE. The indexes 0 to 3
			// used in LoadForm, FileStructureDropDown_Changed, OkButton_Click and
			// CodeFileNameTextBox_Leave all depend on this order.
			this.FileStructureDropDown.Items.Add(TorroTec_Resources.Text + "   (" + TorroTec_Resources.CommaDelimited + ")");
			this.FileStructureDropDown.Items.Add(TorroTec_Resources.Text + "   (" + TorroTec_Resources.TabDelimited + ")");
			this.FileStructureDropDown.Items.Add(TorroTec.Properties.Resources.NonTranslatedResources.SQLite);
			this.FileStructureDropDown.Items.Add(TorroTec.Properties.Resources.NonTranslatedResources.dBASE);
			// Only the codes instruction shows; the second description column and the relation
			// instruction stay hidden.
			this.SecondDescriptionLabel.Visible = false;
			this.SecondDescriptionDropDown.Visible = false;
			this.IndicateTheCodesInstruction.Visible = true;
			this.IndicateTheRelationInstruction.Visible = false;
			// In LoadForm this table only sets the row layout for the grid; OkButton_Click later
			// fills it from the grid so it can be filtered.
			this._codeDataTable = new DataTable();
			// The column order matters: the switch below and CodeTableResized treat column 0 as
			// the description and column 1 as the code.
			this._codeDataTable.Columns.Add(new DataColumn("DESCRIPT", typeof(string)));
			this._codeDataTable.Columns.Add(new DataColumn("CODE", typeof(string)));
			// The grid holds the rows itself: under Mono a grid bound to the table showed only the first code loaded
			// and wrote what was typed in its new row over another code.
			this.CodeGridView.Columns.Add("DESCRIPT", string.Empty);
			this.CodeGridView.Columns.Add("CODE", string.Empty);
			this.CodeGridView.Visible = true;
			int gridWidth = this.CodeGridView.GetUsableGridWidth();
			// A usable width of 600 gives 400 to the description and 200 to the code, the same
			// split CodeTableResized keeps.
			int descriptionColumnWidth = gridWidth * 2 / 3;
			int codeColumnWidth = gridWidth - descriptionColumnWidth;
			int lastColumnIndex = this.CodeGridView.Columns.Count - 1;
			for (int i = 0; i <= lastColumnIndex; i++)
			{
				DataGridViewColumn thisColumn = this.CodeGridView.Columns[i];
				switch (i)
				{
				case 0:
					thisColumn.HeaderText = TorroTec_Resources.Description;
					thisColumn.Width = descriptionColumnWidth;
					((DataGridViewTextBoxColumn)this.CodeGridView.Columns[i]).MaxInputLength = 100;
					break;
				case 1:
					thisColumn.HeaderText = TorroTec_Resources.Code;
					thisColumn.Width = codeColumnWidth;
					((DataGridViewTextBoxColumn)this.CodeGridView.Columns[i]).MaxInputLength = Globals.s_labDataFields[this._currentFieldNumber].dbLength;
					break;
				}
				thisColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
				thisColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			}
			this.Text = TorroTec_Resources.DataCodes + ":  " + DynamicTranslator.DataField(Globals.s_labDataFields[this._currentFieldNumber].Description);
			// The handlers below change these settings in place as the user works.
			this._codeFileInfo = Globals.s_labDataFields[this._currentFieldNumber].CodeList;
			string folderName = Globals.TemporaryFilesPath;
			string fileName = Globals.TempFileValidEntriesSession;
			bool isTempCopy = true;
			bool isBuiltInCopy = true;
			// Every argument goes by reference; FullTextSearchList comes back with the field's
			// codes, looked up with the session file name and the temporary folder given here.
			modConfigurationRoutines.RetrieveUserCodes(ref this._currentFieldNumber, ref Globals.s_labDataFields, ref folderName, ref fileName, ref FullTextSearchList, ref isTempCopy, ref isBuiltInCopy);
			// The code list is 1-based, so slot 0 is skipped here. OkButton_Click builds it the
			// same way, with slot 0 left at its default.
			foreach (DictionaryEntry thisEntry in FullTextSearchList.Skip(1))
			{
				DataRow thisRow = this._codeDataTable.NewRow();
				// Both values are cut to the grid's MaxInputLength limits, so a loaded row never
				// holds more than the user could type.
				thisRow["DESCRIPT"] = String_Ext.Truncate(thisEntry.DictFullText, 100);
				thisRow["CODE"] = String_Ext.Truncate(thisEntry.DictCalnevioCode, Globals.s_labDataFields[this._currentFieldNumber].dbLength);
				this.CodeGridView.Rows.Add(thisRow.ItemArray);
			}
			// Mono starts editing the first cell before the row gets its values; the edit box takes them now.
			this.CodeGridView.RefreshEdit();
			// For a FILE list the file is checked before the name box is set; when the path or
			// name is missing, CheckCodeFile also generates them here.
			if (this._codeFileInfo.DictListType == "FILE")
			{
				this.CheckCodeFile();
			}
			if (!string.IsNullOrEmpty(this._codeFileInfo.DictFileName))
			{
				// The path is joined to the name with no separator added, so DictFilePath must
				// already end with one.
				this.CodeFileNameTextBox.Text = this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName;
			}
			else
			{
				this.CodeFileNameTextBox.Text = string.Empty;
			}
			string dictFileFormat = this._codeFileInfo.DictFileFormat;
			// These assignments raise FileStructureDropDown_Changed. Because the index matches the
			// stored format, the handler sees no change and keeps the file name. An unknown format
			// leaves the index at -1.
			if (dictFileFormat == "TEXT-COMMA")
			{
				this.FileStructureDropDown.SelectedIndex = 0;
			}
			else if (dictFileFormat == "TEXT-TAB")
			{
				this.FileStructureDropDown.SelectedIndex = 1;
			}
			else if (dictFileFormat == DataFileFormats.SQLite)
			{
				this.FileStructureDropDown.SelectedIndex = 2;
			}
			else if (dictFileFormat == DataFileFormats.dBASE)
			{
				this.FileStructureDropDown.SelectedIndex = 3;
			}
			string dictListType = this._codeFileInfo.DictListType;
			// Setting Checked also runs the matching _Changed handler. For FILE with no structure
			// chosen, that handler selects index 0, which can reset the file name and the column
			// names.
			if (string.IsNullOrEmpty(dictListType))
			{
				this.NoCodeValidationOption.Checked = true;
			}
			else if (dictListType == "TABLE")
			{
				this.UseCodesFromTheTableOption.Checked = true;
			}
			else if (dictListType == "FILE")
			{
				this.UseCodesFromAFileOption.Checked = true;
			}
			// These lines repeat the panel states in case no option was checked above.
			if (this.NoCodeValidationOption.Checked)
			{
				this.CodesTableContainer.Enabled = false;
				this.FileInfoPanel.Enabled = false;
				return;
			}
			if (this.UseCodesFromTheTableOption.Checked)
			{
				this.CodesTableContainer.Enabled = true;
				this.FileInfoPanel.Enabled = false;
				return;
			}
			if (this.UseCodesFromAFileOption.Checked)
			{
				this.CodesTableContainer.Enabled = false;
				this.FileInfoPanel.Enabled = true;
			}
		}

		public void LoadFormDataFieldCodes(ref int TheFieldNumber)
		{
			this._currentFieldNumber = TheFieldNumber;
		}

		private void FileStructureDropDown_Changed(object s, EventArgs e)
		{
			// An index outside 0 to 3, such as -1, leaves the format empty, which differs from any
			// stored format and so counts as a change.
			string listFileFormat = string.Empty;
			ComboBox ThisComboBox = (ComboBox)s;
			switch (ThisComboBox.SelectedIndex)
			{
			case 0:
				listFileFormat = "TEXT-COMMA";
				break;
			case 1:
				listFileFormat = "TEXT-TAB";
				break;
			case 2:
				listFileFormat = DataFileFormats.SQLite;
				break;
			case 3:
				listFileFormat = DataFileFormats.dBASE;
				break;
			}
			// Only a real format change clears the shown name and resets the column names to the
			// new format's defaults. This stops the load-time selection from wiping the stored
			// choices.
			if ((listFileFormat ?? string.Empty) != (this._codeFileInfo.DictFileFormat ?? string.Empty))
			{
				// CheckCodeFile writes DictFilePath plus DictFileName back into this box unless
				// the list type is empty, so the cleared text lasts only in that case.
				this.CodeFileNameTextBox.Text = string.Empty;
				this._codeFileInfo.DictFileFormat = listFileFormat;
				string dictFileFormat = this._codeFileInfo.DictFileFormat;
				if (dictFileFormat == "TEXT-COMMA" || dictFileFormat == "TEXT-TAB" || dictFileFormat == DataFileFormats.SQLite)
				{
					this._codeFileInfo.DictFieldNameCalnevioCode = "CALNEVIO code";
					this._codeFileInfo.DictFieldNameDescription = "Description";
				}
				else if (dictFileFormat == DataFileFormats.dBASE)
				{
					this._codeFileInfo.DictFieldNameCalnevioCode = "WHONETCODE";
					this._codeFileInfo.DictFieldNameDescription = "DESCRIPT1";
				}
				// For example, switching from comma text to dBASE stores WHONETCODE and DESCRIPT1,
				// then CheckCodeFile reads the named file's columns with the new format.
				this.CheckCodeFile();
			}
		}

		private void cmbFileDetails_Leave(object eventSender, EventArgs eventArgs)
		{
			// Index 0 is the "<None>" item that CheckCodeFile adds, so it means no column.
			if (this.CodesDropDown.SelectedIndex == 0)
			{
				this._codeFileInfo.DictFieldNameCalnevioCode = string.Empty;
			}
			else
			{
				// In a DropDownList box, Text is the selected item, so this stores the chosen
				// column name.
				this._codeFileInfo.DictFieldNameCalnevioCode = this.CodesDropDown.Text;
			}
			if (this.DescriptionDropDown.SelectedIndex == 0)
			{
				this._codeFileInfo.DictFieldNameDescription = string.Empty;
				return;
			}
			this._codeFileInfo.DictFieldNameDescription = this.DescriptionDropDown.Text;
		}

		private void OkButton_Click(object s, EventArgs e)
		{
			DictionaryEntry[] FullTextSearchList = new DictionaryEntry[0];
			string TheList = string.Empty;
			// Table and no-validation modes clear the format and column names, but the file path
			// and name stay in _codeFileInfo.
			if (this.NoCodeValidationOption.Checked)
			{
				TheList = string.Empty;
				this._codeFileInfo.DictFileFormat = string.Empty;
				this._codeFileInfo.DictFieldNameCalnevioCode = string.Empty;
				this._codeFileInfo.DictFieldNameDescription = string.Empty;
			}
			else if (this.UseCodesFromTheTableOption.Checked)
			{
				TheList = "TABLE";
				this._codeFileInfo.DictFileFormat = string.Empty;
				this._codeFileInfo.DictFieldNameCalnevioCode = string.Empty;
				this._codeFileInfo.DictFieldNameDescription = string.Empty;
			}
			else if (this.UseCodesFromAFileOption.Checked)
			{
				// The file choices are read again from the controls here, so an OK without leaving
				// a dropdown still stores its selection.
				TheList = "FILE";
				// An unselected structure (index -1) keeps the format already stored.
				switch (this.FileStructureDropDown.SelectedIndex)
				{
				case 0:
					this._codeFileInfo.DictFileFormat = "TEXT-COMMA";
					break;
				case 1:
					this._codeFileInfo.DictFileFormat = "TEXT-TAB";
					break;
				case 2:
					this._codeFileInfo.DictFileFormat = DataFileFormats.SQLite;
					break;
				case 3:
					this._codeFileInfo.DictFileFormat = DataFileFormats.dBASE;
					break;
				}
				if (this.CodesDropDown.SelectedIndex == 0)
				{
					this._codeFileInfo.DictFieldNameCalnevioCode = string.Empty;
				}
				else
				{
					this._codeFileInfo.DictFieldNameCalnevioCode = this.CodesDropDown.Text;
				}
				if (this.DescriptionDropDown.SelectedIndex == 0)
				{
					this._codeFileInfo.DictFieldNameDescription = string.Empty;
				}
				else
				{
					this._codeFileInfo.DictFieldNameDescription = this.DescriptionDropDown.Text;
				}
			}
			this._codeFileInfo.DictListType = TheList;
			// Grid rows are copied into _codeDataTable so that a DataView filter can drop blank
			// rows; the uncommitted new row is skipped.
			foreach (DataGridViewRow gridRow in this.CodeGridView.Rows)
			{
				if (!gridRow.IsNewRow)
				{
					this._codeDataTable.Rows.Add(gridRow.Cells[0].Value, gridRow.Cells[1].Value);
				}
			}
			DataView FormViewData = new DataView(this._codeDataTable);
			// Rows are dropped only when both cells are null or empty. A row with only a
			// description is still saved, with an empty code.
			FormViewData.RowFilter = string.Format("([{0}] IS NOT NULL AND [{0}] <> '') OR ([{1}] IS NOT NULL AND [{1}] <> '')", "DESCRIPT", "CODE");
			// If the filter leaves no rows, the empty array from the start of the method is what
			// gets saved.
			if (FormViewData.Count > 0)
			{
				// There is one extra slot so entries run from 1 to Count, which matches the
				// Skip(1) in LoadForm.
				FullTextSearchList = new DictionaryEntry[FormViewData.Count + 1];
				for (int i = 1; i <= FormViewData.Count; i++)
				{
					DataRowView checkRow = FormViewData[i - 1];
					// Both values are trimmed, so a code typed as " A1 " is saved as "A1"; the
					// local code is always empty here.
					FullTextSearchList[i].DictCalnevioCode = DatabaseHelper.NullSafeString(checkRow["CODE"]).Trim();
					FullTextSearchList[i].DictLocalCode = string.Empty;
					FullTextSearchList[i].DictFullText = DatabaseHelper.NullSafeString(checkRow["DESCRIPT"]).Trim();
				}
			}
			// The settings are stored before the codes are saved, and the form closes without
			// setting a DialogResult.
			Globals.s_labDataFields[this._currentFieldNumber].CodeList = this._codeFileInfo;
			// The grid rows are saved whichever option is checked, so typed codes are kept even
			// when validation is off or uses a file.
			modConfigurationRoutines.SaveNewCodesToTempFile(ref this._currentFieldNumber, ref FullTextSearchList);
			base.Close();
		}

		private void cmdDeleteRow_Click(object eventSender, EventArgs eventArgs)
		{
			// With no selected cell the click does nothing.
			if (this.CodeGridView.GetCellCount(DataGridViewElementStates.Selected) > 0)
			{
				// Only the row of the first selected cell is removed. The grid's uncommitted new
				// row is never removed.
				int thisRow = this.CodeGridView.SelectedCells[0].RowIndex;
				if (!this.CodeGridView.Rows[thisRow].IsNewRow)
				{
					this.CodeGridView.Rows.RemoveAt(thisRow);
				}
			}
		}

		/// <summary>
		/// Returned as an IDisposable so each caller releases the lock at the end of its using
		/// block; Acquire is given SharedFileTimeout.
		/// </summary>
		private static IDisposable LockCodeFolder(string folderPath)
		{
			// The lock is taken on the folder, not the file. An empty path locks the application
			// folder, where CheckCodeFile puts generated files.
			return SharedResourceLock.Acquire("folder", SharedResourceLock.NormalizePath(string.IsNullOrWhiteSpace(folderPath) ? Globals.ApplicationPath : folderPath), SharedResourceLock.SharedFileTimeout);
		}

		private void cmdEditDictionary_Click(object eventSender, EventArgs eventArgs)
		{
			// The editor reads the field's settings from the global array, so choices not yet
			// confirmed with OK are pushed there first.
			Globals.s_labDataFields[this._currentFieldNumber].CodeList = this._codeFileInfo;
			int codePage;
			DictionaryInfo thisLookupList = this._codeFileInfo;
			// The existence check and the creation share one lock, so two processes cannot both
			// create the file.
			using (frmConfigFieldsCodes.LockCodeFolder(thisLookupList.DictFilePath))
			{
				bool doesCodeFileExist = false;
				// The decision rests on the return value; when FileExists returns false, a new
				// code file is made from the current settings before the editor opens.
				if (!modDatabaseTools.FileExists(thisLookupList.DictFilePath, thisLookupList.DictFileName, false, ref doesCodeFileExist))
				{
					modConfigurationRoutines.CreateUserCodeFile(thisLookupList);
				}
			}
			// These three files are always read as UTF-8, matched without regard to case. Every
			// other file uses the laboratory's code-list code page.
			if (new string[]
			{
				"SEROTYPE.TXT",
				"ARGCODES.TXT",
				"FOOD.TXT"
			}.Contains(thisLookupList.DictFileName.ToUpperInvariant()))
			{
				codePage = Encoding.UTF8.CodePage;
			}
			else
			{
				codePage = Globals.Laboratory.CodeListCodePage;
			}
			// The editor gets the current settings, the shared temp-file table, the temporary and
			// application code folders, the code and description column names, and an OEM encoding
			// chosen by the laboratory's country code.
			DictionaryInfo thisCodeSet = thisLookupList;
			Dictionary<string, bool> tempFiles = Globals.s_tempFiles;
			string tempFolderPath = Globals.TemporaryFilesPath;
			string appFolderPath = Globals.s_applicationCodePath;
			string[] lookupListFields = new string[]
			{
				thisLookupList.DictFieldNameCalnevioCode,
				thisLookupList.DictFieldNameDescription
			};
			Encoding fileEncoding = CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode);
			// The code page chosen above reaches the editor only through this configuration
			// object.
			Type_BacLinkConfiguration bacLinkConfig = new Type_BacLinkConfiguration
			{
				DictionaryFileCodePage = codePage
			};
			using (CodeDictionaryEditor F = new CodeDictionaryEditor(thisCodeSet, tempFiles, tempFolderPath, appFolderPath, lookupListFields, fileEncoding, bacLinkConfig, null, null, default(Type_StandardFields), null, null, null, null))
			{
				// The editor is shown modally over this form and disposed when it closes.
				FormHelper.ShowModalChild(this, F, false, FormStartPosition.CenterParent);
			}
		}

		private void cmdFileBrowse_Click(object eventSender, EventArgs eventArgs)
		{
			string thePath = string.Empty;
			string theFileName = string.Empty;
			string fileFilter = string.Empty;
			try
			{
				// The wait cursor stays up while the dialog is open and is reset in the finally
				// block on every path.
				this.Cursor = Cursors.WaitCursor;
				using (OpenFileDialog CommonDlg = new OpenFileDialog())
				{
					// The dialog reopens after a rejected dBASE or SQLite file. Cancel returns at
					// once, so CheckCodeFile does not run, and the finally block still restores
					// the cursor.
					while (true)
					{
						// The filter is rebuilt on each pass from the stored format and always
						// ends with an all-files entry.
						string dictFileFormat = this._codeFileInfo.DictFileFormat;
						if (dictFileFormat == "TEXT-COMMA" || dictFileFormat == "TEXT-TAB")
						{
							fileFilter = TorroTec_Resources.TextFiles + " (*.txt, *.csv)|*.txt;*.csv";
							CommonDlg.DefaultExt = "txt";
						}
						else if (dictFileFormat == DataFileFormats.SQLite)
						{
							fileFilter = TorroTec.Properties.Resources.NonTranslatedResources.SQLite + " (*.sqlite)|*.sqlite";
							CommonDlg.DefaultExt = "sqlite";
						}
						else if (dictFileFormat == DataFileFormats.dBASE)
						{
							fileFilter = TorroTec_Resources.dBASEFiles + " (*.dbf)|*.dbf";
							CommonDlg.DefaultExt = "dbf";
						}
						fileFilter = fileFilter + "|" + TorroTec_Resources.AllFiles + "(*.*)|*.*";
						CommonDlg.Filter = fileFilter;
						// The name is reset on each pass and then set to the stored name, so a
						// rejected file is offered again.
						CommonDlg.FileName = string.Empty;
						if (!string.IsNullOrEmpty(this._codeFileInfo.DictFilePath) && Directory.Exists(this._codeFileInfo.DictFilePath))
						{
							CommonDlg.InitialDirectory = this._codeFileInfo.DictFilePath;
						}
						if (!string.IsNullOrEmpty(this._codeFileInfo.DictFileName))
						{
							CommonDlg.FileName = this._codeFileInfo.DictFileName;
						}
						// A file that does not exist yet can be named. CheckCodeFile then treats
						// it as new and offers the default column names.
						CommonDlg.CheckFileExists = false;
						CommonDlg.CheckPathExists = true;
						if (CommonDlg.ShowDialog() != DialogResult.OK)
						{
							return;
						}
						string FileName = CommonDlg.FileName;
						// This splits at the last separator; for example "C:\codes\list.txt" gives
						// "C:\codes\" and "list.txt". ExtractFileNamePath below then sets both
						// again.
						thePath = FileName.Substring(0, FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1);
						theFileName = FileName.Substring(FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1, FileName.Length - (FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1));
						// A blank name leaves the loop without storing a path or name.
						if (string.IsNullOrWhiteSpace(FileName))
						{
							break;
						}
						// Names are resolved here against Globals.ApplicationPath;
						// CodeFileNameTextBox_Leave gives Globals.s_applicationCodePath instead.
						modDatabaseTools.ExtractFileNamePath(FileName, ref thePath, ref theFileName, Globals.ApplicationPath);
						// These are stored before validation, so after a rejection the dialog
						// reopens on the rejected file.
						this._codeFileInfo.DictFilePath = thePath;
						this._codeFileInfo.DictFileName = theFileName;
						// Only the dBASE_Valid status accepts the file; any other status shows a
						// message and the loop opens the dialog again.
						if (this._codeFileInfo.DictFileFormat == DataFileFormats.dBASE)
						{
							DataField[] TheSchema = new DataField[0];
							dBASE_Library.dBASE_FileStatus FileStatus = dBASE_Library.IsValid_dBASE(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName, ref TheSchema, false);
							if (FileStatus == dBASE_Library.dBASE_FileStatus.dBASE_Valid)
							{
								this.CodeFileNameTextBox.Text = FileName;
								break;
							}
							MessageBox.Show(TorroTec_Resources.FileName + " = " + FileName + "\r\n\r\n" + TorroTec_Resources.ThisIsNotaValidDbaseFile + "\r\n" + TorroTec_Resources.PleaseReEnter);
						}
						else if (this._codeFileInfo.DictFileFormat == DataFileFormats.SQLite)
						{
							try
							{
								// The schema is asked for the table named by DictFieldName, while
								// CheckCodeFile asks for the field's dbName.
								using (SQLiteConnection DBLink = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName, false)))
								{
									DBLink.Open();
									// The schema is read only to prove the file opens as SQLite.
									// Any exception reopens the dialog.
									using (DataTable argTable = SQLite_Database.Get_SQLiteSchemaDataTable(DBLink, this._codeFileInfo.DictFieldName))
									{
										this.CodeFileNameTextBox.Text = FileName;
									}
								}
								break;
							}
							catch (Exception)
							{
								Interaction.MsgBox(TorroTec_Resources.FileName + " = " + FileName + "\r\n\r\n" + TorroTec_Resources.ThisIsNotAValidCodeFile + "\r\n" + TorroTec_Resources.PleaseReEnter, MsgBoxStyle.OkOnly, null);
							}
						}
						else
						{
							// Text files and an empty format are accepted without opening the
							// file.
							this.CodeFileNameTextBox.Text = FileName;
							break;
						}
					}
				}
				// Runs after every accepted or blank choice, so the column dropdowns are refilled
				// from the newly named file.
				this.CheckCodeFile();
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}
		}

		private void CodeTableResized(object s, EventArgs e)
		{
			DoubleBufferedDataGridView ThisGridView = (DoubleBufferedDataGridView)s;
			// The check skips resizes that come before LoadForm adds the two columns.
			if (ThisGridView.ColumnCount > 0)
			{
				int gridWidth = ThisGridView.GetUsableGridWidth();
				// Two thirds of the width goes to the description column and the rest to the code
				// column. Integer division puts any remainder in the code column; for example 601
				// gives 400 and 201.
				ThisGridView.Columns[0].Width = gridWidth * 2 / 3;
				ThisGridView.Columns[1].Width = gridWidth - ThisGridView.Columns[0].Width;
			}
		}

		private void NoCodeValidationOption_Changed(object s, EventArgs e)
		{
			RadioButton ThisRadioButton = (RadioButton)s;
			// CheckedChanged fires both for the button losing the check and for the one gaining
			// it, so each option handler acts only for the newly checked button.
			if (ThisRadioButton.Checked)
			{
				this.CodesTableContainer.Enabled = false;
				this.FileInfoPanel.Enabled = false;
				// The list type is set at once because CheckCodeFile returns early while it is
				// empty.
				this._codeFileInfo.DictListType = string.Empty;
			}
		}

		private void UseCodesFromTheTableOption_Changed(object s, EventArgs e)
		{
			RadioButton ThisRadioButton = (RadioButton)s;
			if (ThisRadioButton.Checked)
			{
				this.CodesTableContainer.Enabled = true;
				this.FileInfoPanel.Enabled = false;
				// No file check runs here, so the column dropdowns keep what the last
				// CheckCodeFile put in them.
				this._codeFileInfo.DictListType = "TABLE";
			}
		}

		private void UseCodesFromAFileOption_Changed(object s, EventArgs e)
		{
			RadioButton ThisRadioButton = (RadioButton)s;
			if (ThisRadioButton.Checked)
			{
				this.CodesTableContainer.Enabled = false;
				this.FileInfoPanel.Enabled = true;
				// The list type is set before the structure is chosen, so the CheckCodeFile
				// reached through FileStructureDropDown_Changed does not return early.
				this._codeFileInfo.DictListType = "FILE";
				// When a structure is already selected, nothing here refreshes the column
				// dropdowns.
				if (this.FileStructureDropDown.SelectedIndex == -1)
				{
					// Choosing the first structure raises FileStructureDropDown_Changed, which
					// fills the column dropdowns.
					this.FileStructureDropDown.SelectedIndex = 0;
				}
			}
		}

		private void CodeFileNameTextBox_Leave(object eventSender, EventArgs eventArgs)
		{
			string fileNamePath = ((TextBox)eventSender).Text;
			// A blank box clears both path and name, so the following CheckCodeFile generates a
			// new file name in the application folder.
			if (string.IsNullOrWhiteSpace(fileNamePath))
			{
				this._codeFileInfo.DictFilePath = string.Empty;
				this._codeFileInfo.DictFileName = string.Empty;
			}
			else
			{
				string thisFileName = string.Empty;
				string thePath = string.Empty;
				modDatabaseTools.ExtractFileNamePath(fileNamePath, ref thePath, ref thisFileName, Globals.s_applicationCodePath);
				this._codeFileInfo.DictFilePath = thePath;
				this._codeFileInfo.DictFileName = thisFileName;
			}
			// The check runs with the format in effect before the dBASE test below; if that test
			// changes the format, FileStructureDropDown_Changed runs CheckCodeFile again.
			this.CheckCodeFile();
			// A dBASE name selects the dBASE structure. If the format changes, the handler clears
			// the shown name and switches to the dBASE default column names.
			if (String_Ext.Is_dBASE(this.CodeFileNameTextBox.Text))
			{
				this.FileStructureDropDown.SelectedIndex = 3;
			}
		}

		private void CheckCodeFile()
		{
			// With no list type, nothing is generated and the dropdowns keep their earlier items.
			if (string.IsNullOrEmpty(this._codeFileInfo.DictListType))
			{
				return;
			}
			// isValid turns false only in the SQLite and dBASE branches, when reading the file
			// throws.
			bool isValid = true;
			string[] fieldNames = new string[0];
			int fieldCount = 0;
			bool createNew = false;
			string defaultCodeField = string.Empty;
			string defaultDescriptionField = string.Empty;
			string newFileExtension = string.Empty;
			// All three dropdowns are emptied before anything is read, so their items always come
			// from this run.
			this.CodesDropDown.Items.Clear();
			this.DescriptionDropDown.Items.Clear();
			this.SecondDescriptionDropDown.Items.Clear();
			// A missing path or name gets a generated file in the application folder. For example,
			// field "F1", lab "L" and comma text give "CodeList_F1_L.txt", then
			// "CodeList_F1_L1.txt", and so on, until an unused name is found.
			if (string.IsNullOrEmpty(this._codeFileInfo.DictFilePath) | string.IsNullOrEmpty(this._codeFileInfo.DictFileName))
			{
				string baseFileName = "CodeList";
				if (string.IsNullOrEmpty(this._codeFileInfo.DictFileFormat))
				{
					// An empty format becomes comma text, so a generated file gets the .txt
					// extension.
					this._codeFileInfo.DictFileFormat = "TEXT-COMMA";
				}
				string dictFileFormat = this._codeFileInfo.DictFileFormat;
				if (dictFileFormat == "TEXT-COMMA" || dictFileFormat == "TEXT-TAB")
				{
					newFileExtension = "txt";
				}
				else if (dictFileFormat == DataFileFormats.SQLite)
				{
					newFileExtension = "sqlite";
				}
				else if (dictFileFormat == DataFileFormats.dBASE || dictFileFormat == DataFileFormats.dBASEIII)
				{
					newFileExtension = "dbf";
				}
				this._codeFileInfo.DictFilePath = Globals.ApplicationPath;
				// The suffix starts at 0, which adds nothing, so the first name tried has no
				// number.
				int fileSuffixNumber = 0;
				do
				{
					if (!string.IsNullOrEmpty(Globals.Laboratory.LaboratoryCode))
					{
						this._codeFileInfo.DictFileName = string.Format("{0}_{1}_{2}", baseFileName, Globals.s_labDataFields[this._currentFieldNumber].dbName, Globals.Laboratory.LaboratoryCode);
						if (fileSuffixNumber > 0)
						{
							this._codeFileInfo.DictFileName += fileSuffixNumber.ToString();
						}
						this._codeFileInfo.DictFileName += string.Format(".{0}", newFileExtension);
					}
					else
					{
						this._codeFileInfo.DictFileName = string.Format("{0}_{1}", baseFileName, Globals.s_labDataFields[this._currentFieldNumber].dbName);
						if (fileSuffixNumber > 0)
						{
							this._codeFileInfo.DictFileName += fileSuffixNumber.ToString();
						}
						this._codeFileInfo.DictFileName += string.Format(".{0}", newFileExtension);
					}
					fileSuffixNumber++;
				}
				while (File.Exists(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName));
			}
			// The box is rewritten here for stored and generated names alike, so from this point
			// it matches _codeFileInfo.
			this.CodeFileNameTextBox.Text = this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName;
			// A zero-length file is treated as absent. It is deleted and then offered with the
			// default columns.
			if (!File.Exists(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName))
			{
				createNew = true;
			}
			else if (new FileInfo(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName).Length == 0L)
			{
				using (frmConfigFieldsCodes.LockCodeFolder(this._codeFileInfo.DictFilePath))
				{
					// The file is checked again inside the lock, because another process may have
					// written it after the first check.
					if (File.Exists(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName) && new FileInfo(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName).Length == 0L)
					{
						File.Delete(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName);
					}
				}
				createNew = true;
			}
			if (createNew)
			{
				// Any other format, such as dBASEIII, leaves both default column names empty.
				string dictFileFormat2 = this._codeFileInfo.DictFileFormat;
				if (dictFileFormat2 == "TEXT-COMMA" || dictFileFormat2 == "TEXT-TAB" || dictFileFormat2 == DataFileFormats.SQLite)
				{
					defaultCodeField = "CALNEVIO code";
					defaultDescriptionField = "Description";
				}
				else if (dictFileFormat2 == DataFileFormats.dBASE)
				{
					defaultCodeField = "WHONETCODE";
					defaultDescriptionField = "DESCRIPT1";
				}
				// Slot 0 stays empty so that dropdown item j matches fieldNames[j] after the
				// "<None>" item.
				fieldNames = new string[]
				{
					string.Empty,
					defaultCodeField,
					defaultDescriptionField
				};
				// A new file is tied to this field's number and database name.
				this._codeFileInfo.DictFieldNumber = this._currentFieldNumber;
				this._codeFileInfo.DictFieldName = Globals.s_labDataFields[this._currentFieldNumber].dbName;
				this._codeFileInfo.DictFieldNameCalnevioCode = defaultCodeField;
				this._codeFileInfo.DictFieldNameDescription = defaultDescriptionField;
			}
			else
			{
				// A file that exists and is not empty is read with the stored format; a format
				// none of these branches handles leaves fieldNames as the empty array.
				string dictFileFormat3 = this._codeFileInfo.DictFileFormat;
				if (dictFileFormat3 == "TEXT-COMMA" || dictFileFormat3 == "TEXT-TAB")
				{
					string thisDelimiter;
					if (this._codeFileInfo.DictFileFormat == "TEXT-COMMA")
					{
						thisDelimiter = ",";
					}
					else
					{
						thisDelimiter = "\t";
					}
					using (StreamReader Reader = new StreamReader(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName))
					{
						// Only the first line is read, as the header of column names.
						Misc.ParseDelimitedLine(Reader.ReadLine(), thisDelimiter, true, ref fieldCount, ref fieldNames, 0, true);
					}
				}
				else if (dictFileFormat3 == DataFileFormats.SQLite)
				{
					try
					{
					using (SQLiteConnection DBLink = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName, false)))
					{
						DBLink.Open();
						// Columns come from the table named after the field's dbName and are
						// stored from index 1.
						using (DataTable argDataTable = SQLite_Database.Get_SQLiteSchemaDataTable(DBLink, Globals.s_labDataFields[this._currentFieldNumber].dbName))
						{
							// For a table with three columns this makes four slots, with names in
							// slots 1 to 3; a table with no columns gives one slot, and the
							// dropdowns show only "<None>".
							fieldNames = new string[argDataTable.Rows.Count + 1];
							for (int i = 1; i <= argDataTable.Rows.Count; i++)
							{
								fieldNames[i] = DatabaseHelper.NullSafeString(argDataTable.Rows[i - 1]["COLUMN_NAME"]);
							}
						}
					}
					}
					catch (Exception)
					{
						isValid = false;
					}
				}
				else if (dictFileFormat3 == DataFileFormats.dBASE)
				{
					try
					{
					int recordCount = 0;
					ushort fieldCountTemp = 0;
					DataField[] schema = dBASE_Library.GetSchema(this._codeFileInfo.DictFilePath + this._codeFileInfo.DictFileName, ref recordCount, ref fieldCountTemp);
					// A schema of four entries gives four slots, with the names of entries 1 to 3
					// listed.
					fieldNames = new string[schema.Length];
					// Schema entry 0 is skipped, which keeps the same 1-based layout as the other
					// formats.
					for (int j = 1; j <= schema.Length - 1; j++)
					{
						fieldNames[j] = schema[j].dbName;
					}
					}
					catch (Exception)
					{
						isValid = false;
					}
				}
			}
			if (isValid)
			{
				// The stored column names, which may be the defaults set just above, are matched
				// against the file's columns.
				defaultCodeField = this._codeFileInfo.DictFieldNameCalnevioCode;
				defaultDescriptionField = this._codeFileInfo.DictFieldNameDescription;
				ComboBox[] array = new ComboBox[]
				{
					this.CodesDropDown,
					this.DescriptionDropDown,
					this.SecondDescriptionDropDown
				};
				for (int k = 0; k < array.Length; k++)
				{
					ComboBox FieldDropDown = array[k];
					// "<None>" takes index 0, so each column name lands at the same index it has
					// in fieldNames.
					FieldDropDown.Items.Add("<" + TorroTec_Resources.None + ">");
					// For the empty array UBound is -1, so the loop does not run; with only
					// "<None>" listed, every dropdown then falls back to index 0.
					int lastFieldIndex = Information.UBound(fieldNames, 1);
					for (int j = 1; j <= lastFieldIndex; j++)
					{
						FieldDropDown.Items.Add(fieldNames[j]);
						bool checkFound = false;
						if (FieldDropDown == this.CodesDropDown)
						{
							// Matching ignores case. If several columns match, the last one stays
							// selected.
							if ((String_Ext.NullSafeUpperInvariant(defaultCodeField) ?? string.Empty) == (String_Ext.NullSafeUpperInvariant(fieldNames[j]) ?? string.Empty))
							{
								checkFound = true;
							}
						}
						else if (FieldDropDown == this.DescriptionDropDown)
						{
							if ((String_Ext.NullSafeUpperInvariant(defaultDescriptionField) ?? string.Empty) == (String_Ext.NullSafeUpperInvariant(fieldNames[j]) ?? string.Empty))
							{
								checkFound = true;
							}
						}
						if (checkFound)
						{
							FieldDropDown.SelectedIndex = j;
						}
					}
					// When nothing matches, the description falls back to "<None>" because
					// descriptions are optional. The other dropdowns fall back to the first
					// column, or to "<None>" when the file has no columns. The second description
					// never matches, so it always falls back.
					if (FieldDropDown.SelectedIndex == -1)
					{
						if (FieldDropDown == this.DescriptionDropDown)
						{
							this.DescriptionDropDown.SelectedIndex = 0;
						}
						else if (Information.UBound(fieldNames, 1) >= 1)
						{
							FieldDropDown.SelectedIndex = 1;
						}
						else
						{
							FieldDropDown.SelectedIndex = 0;
						}
					}
				}
			}
			// The dropdowns can be used only when the file could be read.
			this.CodesDropDown.Enabled = isValid;
			this.DescriptionDropDown.Enabled = isValid;
			this.SecondDescriptionDropDown.Enabled = isValid;
			if (!isValid)
			{
				Interaction.MsgBox(this._codeFileInfo.DictFileName + "\r\r" + TorroTec_Resources.ThisIsNotAValidCodeFile + "\r\n" + TorroTec_Resources.PleaseReEnter, MsgBoxStyle.OkOnly, null);
				this.CodeFileNameTextBox.SelectionStart = 0;
				// The whole name is selected so the user can type a new one at once.
				this.CodeFileNameTextBox.SelectionLength = Strings.Len(this.CodeFileNameTextBox.Text);
				ComboBox[] array = new ComboBox[]
				{
					this.CodesDropDown,
					this.DescriptionDropDown,
					this.SecondDescriptionDropDown
				};
				// Cleared and disabled dropdowns have no selection, so cmbFileDetails_Leave and
				// OkButton_Click then store their empty Text as the column name.
				for (int l = 0; l < array.Length; l++)
				{
					array[l].Items.Clear();
				}
				// CheckCodeFile also runs from LoadForm before the form is visible, when Focus
				// would have no effect.
				if (base.Visible)
				{
					this.CodeFileNameTextBox.Focus();
				}
			}
		}

		/// <summary>
		/// Index into Globals.s_labDataFields, set by LoadFormDataFieldCodes; it is also passed by
		/// reference to RetrieveUserCodes and SaveNewCodesToTempFile.
		/// </summary>
		private int _currentFieldNumber;

		/// <summary>
		/// The code-list settings being edited, loaded in LoadForm and stored into the field by
		/// OkButton_Click and cmdEditDictionary_Click.
		/// </summary>
		private DictionaryInfo _codeFileInfo;

		/// <summary>
		/// Has DESCRIPT and CODE columns; OkButton_Click filters its rows into the saved list.
		/// </summary>
		private DataTable _codeDataTable;

		private const string DataTableDescriptionColumnHeader = "DESCRIPT";

		private const string DataTableCodeColumnName = "CODE";

		private const string DefaultDBASEDescriptionHeader = "DESCRIPT1";

		private const string DefaultDBASECodeHeader = "WHONETCODE";

		private const string DefaultTextFileDescriptionHeader = "Description";

		private const string DefaultTextFileCodeHeader = "CALNEVIO code";

		private const int MaxTableDescriptionLength = 100;
	}
}
