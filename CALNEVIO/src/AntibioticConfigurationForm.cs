/*
 * Lets the user build the laboratory's antibiotic list in `Globals.s_labDrugs`, a 1-based array
 * whose slot 0 is never used, from a searchable grid of reference antibiotics for a chosen
 * guideline and test method. On load the form fills the local list from the existing drugs.
 * `LoadGlobalBreakpoints` then fills a hidden sorted list and parallel `_calnevioList` arrays from
 * `Globals.s_antibioticsTable`, and `CreateSearchView` copies that list into the grid. Adding a
 * drug appends one entry to `s_labDrugs` and widens the panel and profile matrices. Removing or
 * moving a drug shifts the array and renumbers every structure that refers to a drug by its
 * 1-based number: panels, selective panels, profiles, species-specific breakpoints and expert
 * rules. Row i of `LocalAbxList` always describes `s_labDrugs[i + 1]`, and every handler relies on
 * that pairing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using Conversion = Microsoft.VisualBasic.Conversion;

namespace CALNEVIO
{
	/// <summary>
	/// All edits go straight into shared `Globals` arrays, not into a copy, so there is no cancel.
	/// Closing the form only copies the first drug's guideline and method back to the laboratory
	/// record.
	/// </summary>
	internal class AntibioticConfigurationForm : FormTemplate
	{
		[DebuggerNonUserCode()]
		public AntibioticConfigurationForm()
		{
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
            // `components` holds only the tooltip, and it is disposed only on an explicit dispose,
            // not from a finalizer.
            if (Disposing && components != null)
                components.Dispose();
			base.Dispose(Disposing);
		}

		//Required by the Windows Form Designer
		 private System.ComponentModel.IContainer components;
		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.Button PrintBreakpointsButton;
		/// <summary>
		/// Grid of reference antibiotics. It is built by `CreateSearchView` and filtered by the
		/// search box, and its hidden "code" column holds each row's data position.
		/// </summary>
		internal DoubleBufferedDataGridView SearchableDataGridView;
		public Button EditAntibioticButton;
		public Button MoveUpButton;
		public Button MoveDownButton;
		/// <summary>
		/// One line per lab drug, with row i paired to `s_labDrugs[i + 1]`. Its multi-select mode
		/// lets the move buttons shift a block of rows at once.
		/// </summary>
		public ListBox LocalAbxList;
		public Label NumberOfAntibioticsLabel;
		public Label AbxNameLabel;
		public Label AbxCodeLabel;
		public Label LocalAntibioticLabel;
		public GroupBox LocalAbxListFrame;
		/// <summary>
		/// Hidden and unsorted. It is filled in data order with English names, so data position p
		/// sits at index p - 1.
		/// </summary>
		public ListBox lstCalnevioAbxListEnglish;
		public ComboBox AbxGuidelinesTextComboBox;
		/// <summary>
		/// Hidden and sorted. Each item is a `Tuple&lt;string, int&gt;` of display text and data
		/// position, and the user-defined entry carries -1.
		/// </summary>
		public ListBox CalnevioAbxList;
		public RadioButton DiskOptionRadioButton;
		public RadioButton MicOptionRadioButton;
		public RadioButton EtestOptionRadioButton;
		public TextBox AntibioticSearchTextBox;
		public Label AntibioticSearchLabel;
		public Label GuidelinesLabel;
		public Label TestMethodLabel;
		public GroupBox AbxSourceListFrame;
		public Button OkButton;
		public Button BreakpointsButton;
		public Button MoveLeftButton;
		public Button MoveRightButton;
		public Button PanelsButton;
		public Button ProfilesButton;
		public Label IncidateTheGuidelinesLabel;
		public Label NumberThreeAbbreviationLabel;
		public Label NumberTwoAbbreviationLabel;
		public Label NumberOneAbbreviationLabel;
		public Label DefineAbxPanelsForDataEntryLabel;
		public Label PrintAndReivewTheAbxLabel;
		public Label ChooseTheAbxLabel;
		internal Button ExpertRulesButton;

		/// <summary>
		/// Besides layout, this wires every event handler, including `Load` and `FormClosed` at the
		/// end. The three method radio buttons share one `CheckedChanged` handler. The `Name`
		/// strings differ from some field names, which matters only to code that looks controls up
		/// by name.
		/// </summary>
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.PrintBreakpointsButton = new System.Windows.Forms.Button();
            this.PrintBreakpointsButton.Click += new System.EventHandler(this.PrintBreakpointsButton_Click);
            this.LocalAbxListFrame = new System.Windows.Forms.GroupBox();
            this.EditAntibioticButton = new System.Windows.Forms.Button();
            this.EditAntibioticButton.Click += new System.EventHandler(this.EditAntibioticButton_Click);
            this.MoveUpButton = new System.Windows.Forms.Button();
            this.MoveUpButton.Click += new System.EventHandler(this.MoveUpButton_Click);
            this.MoveDownButton = new System.Windows.Forms.Button();
            this.MoveDownButton.Click += new System.EventHandler(this.MoveDownButton_Click);
            this.LocalAbxList = new System.Windows.Forms.ListBox();
            this.LocalAbxList.KeyDown += new System.Windows.Forms.KeyEventHandler(this.RemoveAntibioticViaDeleteKey);
            this.LocalAbxList.DoubleClick += new System.EventHandler(this.LocalAbxList_DoubleClick);
            this.LocalAbxList.SelectedIndexChanged += new System.EventHandler(this.LocalAbxList_SelectedIndexChanged);
            this.NumberOfAntibioticsLabel = new System.Windows.Forms.Label();
            this.AbxNameLabel = new System.Windows.Forms.Label();
            this.AbxCodeLabel = new System.Windows.Forms.Label();
            this.LocalAntibioticLabel = new System.Windows.Forms.Label();
            this.AbxSourceListFrame = new System.Windows.Forms.GroupBox();
            this.SearchableDataGridView = new DoubleBufferedDataGridView();
            this.SearchableDataGridView.KeyDown += new System.Windows.Forms.KeyEventHandler(this.AddAntibioticViaEnterKey);
            this.SearchableDataGridView.DoubleClick += new System.EventHandler(this.SearchableDataGridView_DoubleClick);
            this.AbxGuidelinesTextComboBox = new System.Windows.Forms.ComboBox();
            this.AbxGuidelinesTextComboBox.Leave += new System.EventHandler(this.AbxGuidelinesTextCombobox_Leave);
            this.DiskOptionRadioButton = new System.Windows.Forms.RadioButton();
            this.DiskOptionRadioButton.CheckedChanged += new System.EventHandler(this.MethodRadioButtons_CheckedChanged);
            this.MicOptionRadioButton = new System.Windows.Forms.RadioButton();
            this.MicOptionRadioButton.CheckedChanged += new System.EventHandler(this.MethodRadioButtons_CheckedChanged);
            this.EtestOptionRadioButton = new System.Windows.Forms.RadioButton();
            this.EtestOptionRadioButton.CheckedChanged += new System.EventHandler(this.MethodRadioButtons_CheckedChanged);
            this.AntibioticSearchTextBox = new System.Windows.Forms.TextBox();
            this.AntibioticSearchTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.AntibioticSearchTextBox_KeyUp);
            this.AntibioticSearchLabel = new System.Windows.Forms.Label();
            this.GuidelinesLabel = new System.Windows.Forms.Label();
            this.TestMethodLabel = new System.Windows.Forms.Label();
            this.lstCalnevioAbxListEnglish = new System.Windows.Forms.ListBox();
            this.CalnevioAbxList = new System.Windows.Forms.ListBox();
            this.CalnevioAbxList.DoubleClick += new System.EventHandler(this.CalnevioAbxList_DoubleClick);
            this.OkButton = new System.Windows.Forms.Button();
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            this.BreakpointsButton = new System.Windows.Forms.Button();
            this.BreakpointsButton.Click += new System.EventHandler(this.BreakpointsButton_Click);
            this.MoveLeftButton = new System.Windows.Forms.Button();
            this.MoveLeftButton.Click += new System.EventHandler(this.MoveLeftButton_Click);
            this.MoveRightButton = new System.Windows.Forms.Button();
            this.MoveRightButton.Click += new System.EventHandler(this.MoveRightButton_Click);
            this.PanelsButton = new System.Windows.Forms.Button();
            this.PanelsButton.Click += new System.EventHandler(this.PanelsButton_Click);
            this.ProfilesButton = new System.Windows.Forms.Button();
            this.ProfilesButton.Click += new System.EventHandler(this.ProfilesButton_Click);
            this.IncidateTheGuidelinesLabel = new System.Windows.Forms.Label();
            this.NumberThreeAbbreviationLabel = new System.Windows.Forms.Label();
            this.NumberTwoAbbreviationLabel = new System.Windows.Forms.Label();
            this.NumberOneAbbreviationLabel = new System.Windows.Forms.Label();
            this.DefineAbxPanelsForDataEntryLabel = new System.Windows.Forms.Label();
            this.PrintAndReivewTheAbxLabel = new System.Windows.Forms.Label();
            this.ChooseTheAbxLabel = new System.Windows.Forms.Label();
            this.ExpertRulesButton = new System.Windows.Forms.Button();
            this.ExpertRulesButton.Click += new System.EventHandler(this.ExpertRulesButton_Click);
            this.LocalAbxListFrame.SuspendLayout();
            this.AbxSourceListFrame.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SearchableDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // PrintBreakpointsButton
            // 
            this.PrintBreakpointsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.PrintBreakpointsButton.BackColor = System.Drawing.SystemColors.Control;
            this.PrintBreakpointsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.PrintBreakpointsButton.Font = this.Font;
            this.PrintBreakpointsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrintBreakpointsButton.Location = new System.Drawing.Point(612, 362);
            this.PrintBreakpointsButton.Name = "PrintBreakpointsButton";
            this.PrintBreakpointsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.PrintBreakpointsButton.Size = new System.Drawing.Size(117, 23);
            this.PrintBreakpointsButton.TabIndex = 26;
            this.PrintBreakpointsButton.Text = "&Print";
            this.PrintBreakpointsButton.UseVisualStyleBackColor = true;
            // 
            // LocalAbxListFrame
            // 
            this.LocalAbxListFrame.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.LocalAbxListFrame.BackColor = System.Drawing.SystemColors.Control;
            this.LocalAbxListFrame.Controls.Add(this.EditAntibioticButton);
            this.LocalAbxListFrame.Controls.Add(this.MoveUpButton);
            this.LocalAbxListFrame.Controls.Add(this.MoveDownButton);
            this.LocalAbxListFrame.Controls.Add(this.LocalAbxList);
            this.LocalAbxListFrame.Controls.Add(this.NumberOfAntibioticsLabel);
            this.LocalAbxListFrame.Controls.Add(this.AbxNameLabel);
            this.LocalAbxListFrame.Controls.Add(this.AbxCodeLabel);
            this.LocalAbxListFrame.Controls.Add(this.LocalAntibioticLabel);
            this.LocalAbxListFrame.Font = this.Font;
            this.LocalAbxListFrame.ForeColor = System.Drawing.SystemColors.ControlText;
            this.LocalAbxListFrame.Location = new System.Drawing.Point(482, 89);
            this.LocalAbxListFrame.Name = "LocalAbxListFrame";
            this.LocalAbxListFrame.Padding = new System.Windows.Forms.Padding(0);
            this.LocalAbxListFrame.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.LocalAbxListFrame.Size = new System.Drawing.Size(366, 267);
            this.LocalAbxListFrame.TabIndex = 15;
            this.LocalAbxListFrame.TabStop = false;
            this.LocalAbxListFrame.Text = "Local antibiotic list";
            // 
            // EditAntibioticButton
            // 
            this.EditAntibioticButton.BackColor = System.Drawing.SystemColors.Control;
            this.EditAntibioticButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EditAntibioticButton.Enabled = false;
            this.EditAntibioticButton.Font = this.Font;
            this.EditAntibioticButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EditAntibioticButton.Location = new System.Drawing.Point(199, 20);
            this.EditAntibioticButton.Name = "EditAntibioticButton";
            this.EditAntibioticButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EditAntibioticButton.Size = new System.Drawing.Size(94, 23);
            this.EditAntibioticButton.TabIndex = 18;
            this.EditAntibioticButton.Text = "E&dit";
            this.EditAntibioticButton.UseVisualStyleBackColor = true;
            // 
            // MoveUpButton
            // 
            this.MoveUpButton.BackColor = System.Drawing.SystemColors.Control;
            this.MoveUpButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MoveUpButton.Font = this.Font;
            this.MoveUpButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MoveUpButton.Location = new System.Drawing.Point(7, 20);
            this.MoveUpButton.Name = "MoveUpButton";
            this.MoveUpButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MoveUpButton.Size = new System.Drawing.Size(94, 23);
            this.MoveUpButton.TabIndex = 16;
            this.MoveUpButton.Text = "Move &up";
            this.MoveUpButton.UseVisualStyleBackColor = true;
            // 
            // MoveDownButton
            // 
            this.MoveDownButton.BackColor = System.Drawing.SystemColors.Control;
            this.MoveDownButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MoveDownButton.Font = this.Font;
            this.MoveDownButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MoveDownButton.Location = new System.Drawing.Point(103, 20);
            this.MoveDownButton.Name = "MoveDownButton";
            this.MoveDownButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MoveDownButton.Size = new System.Drawing.Size(94, 23);
            this.MoveDownButton.TabIndex = 17;
            this.MoveDownButton.Text = "Move do&wn";
            this.MoveDownButton.UseVisualStyleBackColor = true;
            // 
            // LocalAbxList
            // 
            this.LocalAbxList.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right);
            this.LocalAbxList.BackColor = System.Drawing.SystemColors.Window;
            this.LocalAbxList.Cursor = System.Windows.Forms.Cursors.Default;
            this.LocalAbxList.Font = this.Font;
            this.LocalAbxList.ForeColor = System.Drawing.SystemColors.WindowText;
            this.LocalAbxList.Location = new System.Drawing.Point(7, 71);
            this.LocalAbxList.Name = "lstLocalAbxList";
            this.LocalAbxList.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.LocalAbxList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.LocalAbxList.Size = new System.Drawing.Size(355, 147);
            this.LocalAbxList.TabIndex = 21;
            // 
            // NumberOfAntibioticsLabel
            // 
            this.NumberOfAntibioticsLabel.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right);
            this.NumberOfAntibioticsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.NumberOfAntibioticsLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.NumberOfAntibioticsLabel.Font = this.Font;
            this.NumberOfAntibioticsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.NumberOfAntibioticsLabel.Location = new System.Drawing.Point(8, 230);
            this.NumberOfAntibioticsLabel.Name = "NumberOfAntibioticsLabel";
            this.NumberOfAntibioticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NumberOfAntibioticsLabel.Size = new System.Drawing.Size(355, 14);
            this.NumberOfAntibioticsLabel.TabIndex = 30;
            this.NumberOfAntibioticsLabel.Text = "Number of antibiotics";
            // 
            // AbxNameLabel
            // 
            this.AbxNameLabel.BackColor = System.Drawing.SystemColors.Control;
            this.AbxNameLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.AbxNameLabel.Font = this.Font;
            this.AbxNameLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AbxNameLabel.Location = new System.Drawing.Point(104, 52);
            this.AbxNameLabel.Name = "AbxNameLabel";
            this.AbxNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AbxNameLabel.Size = new System.Drawing.Size(153, 16);
            this.AbxNameLabel.TabIndex = 20;
            this.AbxNameLabel.Text = "Antibiotic name";
            // 
            // AbxCodeLabel
            // 
            this.AbxCodeLabel.BackColor = System.Drawing.SystemColors.Control;
            this.AbxCodeLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.AbxCodeLabel.Font = this.Font;
            this.AbxCodeLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AbxCodeLabel.Location = new System.Drawing.Point(16, 52);
            this.AbxCodeLabel.Name = "AbxCodeLabel";
            this.AbxCodeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AbxCodeLabel.Size = new System.Drawing.Size(65, 16);
            this.AbxCodeLabel.TabIndex = 19;
            this.AbxCodeLabel.Text = "Code";
            // 
            // LocalAntibioticLabel
            // 
            this.LocalAntibioticLabel.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right);
            this.LocalAntibioticLabel.BackColor = System.Drawing.SystemColors.Control;
            this.LocalAntibioticLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.LocalAntibioticLabel.Font = this.Font;
            this.LocalAntibioticLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.LocalAntibioticLabel.Location = new System.Drawing.Point(8, 247);
            this.LocalAntibioticLabel.Name = "lblLocalAntibiotic";
            this.LocalAntibioticLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.LocalAntibioticLabel.Size = new System.Drawing.Size(355, 17);
            this.LocalAntibioticLabel.TabIndex = 22;
            this.LocalAntibioticLabel.Text = "lblLocalAntibiotic";
            // 
            // AbxSourceListFrame
            // 
            this.AbxSourceListFrame.BackColor = System.Drawing.SystemColors.Control;
            this.AbxSourceListFrame.Controls.Add(this.SearchableDataGridView);
            this.AbxSourceListFrame.Controls.Add(this.AbxGuidelinesTextComboBox);
            this.AbxSourceListFrame.Controls.Add(this.DiskOptionRadioButton);
            this.AbxSourceListFrame.Controls.Add(this.MicOptionRadioButton);
            this.AbxSourceListFrame.Controls.Add(this.EtestOptionRadioButton);
            this.AbxSourceListFrame.Controls.Add(this.AntibioticSearchTextBox);
            this.AbxSourceListFrame.Controls.Add(this.AntibioticSearchLabel);
            this.AbxSourceListFrame.Controls.Add(this.GuidelinesLabel);
            this.AbxSourceListFrame.Controls.Add(this.TestMethodLabel);
            this.AbxSourceListFrame.Font = this.Font;
            this.AbxSourceListFrame.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AbxSourceListFrame.Location = new System.Drawing.Point(9, 89);
            this.AbxSourceListFrame.Name = "AbxSourceListFrame";
            this.AbxSourceListFrame.Padding = new System.Windows.Forms.Padding(0);
            this.AbxSourceListFrame.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AbxSourceListFrame.Size = new System.Drawing.Size(420, 267);
            this.AbxSourceListFrame.TabIndex = 6;
            this.AbxSourceListFrame.TabStop = false;
            this.AbxSourceListFrame.Text = "CALNEVIO antibiotic list";
            // 
            // SearchableDataGridView
            // 
            this.SearchableDataGridView.AllowUserToAddRows = false;
            this.SearchableDataGridView.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right);
            this.SearchableDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.SearchableDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.SearchableDataGridView.Location = new System.Drawing.Point(3, 67);
            this.SearchableDataGridView.MultiSelect = false;
            this.SearchableDataGridView.Name = "SearchableDataGridView";
            this.SearchableDataGridView.RowTemplate.Height = 24;
            this.SearchableDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.SearchableDataGridView.Size = new System.Drawing.Size(414, 167);
            this.SearchableDataGridView.TabIndex = 34;
            this.SearchableDataGridView.Visible = false;
            // 
            // AbxGuidelinesTextComboBox
            // 
            this.AbxGuidelinesTextComboBox.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right);
            this.AbxGuidelinesTextComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.AbxGuidelinesTextComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.AbxGuidelinesTextComboBox.BackColor = System.Drawing.SystemColors.Window;
            this.AbxGuidelinesTextComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.AbxGuidelinesTextComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.AbxGuidelinesTextComboBox.Font = this.Font;
            this.AbxGuidelinesTextComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.AbxGuidelinesTextComboBox.Location = new System.Drawing.Point(105, 20);
            this.AbxGuidelinesTextComboBox.Name = "cmbAbxGuidelinesText";
            this.AbxGuidelinesTextComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AbxGuidelinesTextComboBox.Size = new System.Drawing.Size(312, 21);
            this.AbxGuidelinesTextComboBox.TabIndex = 29;
            // 
            // DiskOptionRadioButton
            // 
            this.DiskOptionRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.DiskOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DiskOptionRadioButton.Font = this.Font;
            this.DiskOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DiskOptionRadioButton.Location = new System.Drawing.Point(105, 45);
            this.DiskOptionRadioButton.Name = "DiskOptionRadioButton";
            this.DiskOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DiskOptionRadioButton.Size = new System.Drawing.Size(56, 16);
            this.DiskOptionRadioButton.TabIndex = 31;
            this.DiskOptionRadioButton.TabStop = true;
            this.DiskOptionRadioButton.Text = "&Disk";
            this.DiskOptionRadioButton.UseVisualStyleBackColor = true;
            // 
            // MicOptionRadioButton
            // 
            this.MicOptionRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.MicOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MicOptionRadioButton.Font = this.Font;
            this.MicOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MicOptionRadioButton.Location = new System.Drawing.Point(202, 45);
            this.MicOptionRadioButton.Name = "MicOptionRadioButton";
            this.MicOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MicOptionRadioButton.Size = new System.Drawing.Size(55, 16);
            this.MicOptionRadioButton.TabIndex = 32;
            this.MicOptionRadioButton.TabStop = true;
            this.MicOptionRadioButton.Text = "&MIC";
            this.MicOptionRadioButton.UseVisualStyleBackColor = true;
            // 
            // EtestOptionRadioButton
            // 
            this.EtestOptionRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.EtestOptionRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EtestOptionRadioButton.Font = this.Font;
            this.EtestOptionRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EtestOptionRadioButton.Location = new System.Drawing.Point(299, 45);
            this.EtestOptionRadioButton.Name = "EtestOptionRadioButton";
            this.EtestOptionRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EtestOptionRadioButton.Size = new System.Drawing.Size(69, 16);
            this.EtestOptionRadioButton.TabIndex = 33;
            this.EtestOptionRadioButton.TabStop = true;
            this.EtestOptionRadioButton.Text = "&Etest";
            this.EtestOptionRadioButton.UseVisualStyleBackColor = true;
            // 
            // AntibioticSearchTextBox
            // 
            this.AntibioticSearchTextBox.AcceptsReturn = true;
            this.AntibioticSearchTextBox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.AntibioticSearchTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.AntibioticSearchTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.AntibioticSearchTextBox.Font = this.Font;
            this.AntibioticSearchTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.AntibioticSearchTextBox.Location = new System.Drawing.Point(92, 244);
            this.AntibioticSearchTextBox.MaxLength = 0;
            this.AntibioticSearchTextBox.Name = "AntibioticSearchTextBox";
            this.AntibioticSearchTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticSearchTextBox.Size = new System.Drawing.Size(325, 20);
            this.AntibioticSearchTextBox.TabIndex = 12;
            // 
            // AntibioticSearchLabel
            // 
            this.AntibioticSearchLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.AntibioticSearchLabel.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticSearchLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticSearchLabel.Font = this.Font;
            this.AntibioticSearchLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticSearchLabel.Location = new System.Drawing.Point(3, 247);
            this.AntibioticSearchLabel.Name = "AntibioticSearchLabel";
            this.AntibioticSearchLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticSearchLabel.Size = new System.Drawing.Size(83, 16);
            this.AntibioticSearchLabel.TabIndex = 11;
            this.AntibioticSearchLabel.Text = "&Search";
            // 
            // GuidelinesLabel
            // 
            this.GuidelinesLabel.BackColor = System.Drawing.SystemColors.Control;
            this.GuidelinesLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.GuidelinesLabel.Font = this.Font;
            this.GuidelinesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.GuidelinesLabel.Location = new System.Drawing.Point(8, 20);
            this.GuidelinesLabel.Name = "GuidelinesLabel";
            this.GuidelinesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.GuidelinesLabel.Size = new System.Drawing.Size(97, 16);
            this.GuidelinesLabel.TabIndex = 7;
            this.GuidelinesLabel.Text = "&Guidelines";
            // 
            // TestMethodLabel
            // 
            this.TestMethodLabel.BackColor = System.Drawing.SystemColors.Control;
            this.TestMethodLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.TestMethodLabel.Font = this.Font;
            this.TestMethodLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.TestMethodLabel.Location = new System.Drawing.Point(8, 45);
            this.TestMethodLabel.Name = "TestMethodLabel";
            this.TestMethodLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.TestMethodLabel.Size = new System.Drawing.Size(86, 16);
            this.TestMethodLabel.TabIndex = 8;
            this.TestMethodLabel.Text = "&Test method";
            // 
            // lstCalnevioAbxListEnglish
            // 
            this.lstCalnevioAbxListEnglish.BackColor = System.Drawing.SystemColors.Window;
            this.lstCalnevioAbxListEnglish.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstCalnevioAbxListEnglish.Font = this.Font;
            this.lstCalnevioAbxListEnglish.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstCalnevioAbxListEnglish.Location = new System.Drawing.Point(590, 12);
            this.lstCalnevioAbxListEnglish.Name = "lstCalnevioAbxListEnglish";
            this.lstCalnevioAbxListEnglish.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstCalnevioAbxListEnglish.Size = new System.Drawing.Size(133, 17);
            this.lstCalnevioAbxListEnglish.TabIndex = 10;
            this.lstCalnevioAbxListEnglish.Visible = false;
            // 
            // CalnevioAbxList
            // 
            this.CalnevioAbxList.BackColor = System.Drawing.SystemColors.Window;
            this.CalnevioAbxList.Cursor = System.Windows.Forms.Cursors.Default;
            this.CalnevioAbxList.Font = this.Font;
            this.CalnevioAbxList.ForeColor = System.Drawing.SystemColors.WindowText;
            this.CalnevioAbxList.Location = new System.Drawing.Point(590, 35);
            this.CalnevioAbxList.Name = "lstCalnevioAbxList";
            this.CalnevioAbxList.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CalnevioAbxList.Size = new System.Drawing.Size(97, 17);
            this.CalnevioAbxList.Sorted = true;
            this.CalnevioAbxList.TabIndex = 9;
            this.CalnevioAbxList.Visible = false;
            // 
            // OkButton
            // 
            this.OkButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.OkButton.BackColor = System.Drawing.SystemColors.Control;
            this.OkButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.OkButton.Font = this.Font;
            this.OkButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OkButton.Location = new System.Drawing.Point(735, 362);
            this.OkButton.Name = "OkButton";
            this.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OkButton.Size = new System.Drawing.Size(113, 23);
            this.OkButton.TabIndex = 27;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            // 
            // BreakpointsButton
            // 
            this.BreakpointsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.BreakpointsButton.BackColor = System.Drawing.SystemColors.Control;
            this.BreakpointsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.BreakpointsButton.Font = this.Font;
            this.BreakpointsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.BreakpointsButton.Location = new System.Drawing.Point(12, 362);
            this.BreakpointsButton.Name = "BreakpointsButton";
            this.BreakpointsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.BreakpointsButton.Size = new System.Drawing.Size(131, 23);
            this.BreakpointsButton.TabIndex = 23;
            this.BreakpointsButton.Text = "&Breakpoints";
            this.BreakpointsButton.UseVisualStyleBackColor = true;
            // 
            // MoveLeftButton
            // 
            this.MoveLeftButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left);
            this.MoveLeftButton.BackColor = System.Drawing.SystemColors.Control;
            this.MoveLeftButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MoveLeftButton.Font = this.Font;
            this.MoveLeftButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MoveLeftButton.Location = new System.Drawing.Point(435, 244);
            this.MoveLeftButton.Name = "cmdMoveLeft";
            this.MoveLeftButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MoveLeftButton.Size = new System.Drawing.Size(41, 23);
            this.MoveLeftButton.TabIndex = 14;
            this.MoveLeftButton.Text = "<--";
            this.MoveLeftButton.UseVisualStyleBackColor = true;
            // 
            // MoveRightButton
            // 
            this.MoveRightButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left);
            this.MoveRightButton.BackColor = System.Drawing.SystemColors.Control;
            this.MoveRightButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MoveRightButton.Font = this.Font;
            this.MoveRightButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MoveRightButton.Location = new System.Drawing.Point(435, 177);
            this.MoveRightButton.Name = "cmdMoveRight";
            this.MoveRightButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MoveRightButton.Size = new System.Drawing.Size(41, 23);
            this.MoveRightButton.TabIndex = 13;
            this.MoveRightButton.Text = "-->";
            this.MoveRightButton.UseVisualStyleBackColor = true;
            // 
            // PanelsButton
            // 
            this.PanelsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.PanelsButton.BackColor = System.Drawing.SystemColors.Control;
            this.PanelsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.PanelsButton.Font = this.Font;
            this.PanelsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PanelsButton.Location = new System.Drawing.Point(343, 362);
            this.PanelsButton.Name = "PanelsButton";
            this.PanelsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.PanelsButton.Size = new System.Drawing.Size(117, 23);
            this.PanelsButton.TabIndex = 24;
            this.PanelsButton.Text = "&Panels";
            this.PanelsButton.UseVisualStyleBackColor = true;
            // 
            // ProfilesButton
            // 
            this.ProfilesButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.ProfilesButton.BackColor = System.Drawing.SystemColors.Control;
            this.ProfilesButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ProfilesButton.Font = this.Font;
            this.ProfilesButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ProfilesButton.Location = new System.Drawing.Point(466, 362);
            this.ProfilesButton.Name = "ProfilesButton";
            this.ProfilesButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ProfilesButton.Size = new System.Drawing.Size(117, 23);
            this.ProfilesButton.TabIndex = 25;
            this.ProfilesButton.Text = "Pro&files";
            this.ProfilesButton.UseVisualStyleBackColor = true;
            // 
            // IncidateTheGuidelinesLabel
            // 
            this.IncidateTheGuidelinesLabel.BackColor = System.Drawing.SystemColors.Control;
            this.IncidateTheGuidelinesLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.IncidateTheGuidelinesLabel.Font = this.Font;
            this.IncidateTheGuidelinesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IncidateTheGuidelinesLabel.Location = new System.Drawing.Point(32, 17);
            this.IncidateTheGuidelinesLabel.Name = "IncidateTheGuidelinesLabel";
            this.IncidateTheGuidelinesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.IncidateTheGuidelinesLabel.Size = new System.Drawing.Size(691, 16);
            this.IncidateTheGuidelinesLabel.TabIndex = 28;
            this.IncidateTheGuidelinesLabel.Text = "Indicate the guidelines, the test method, and the antibiotic name.";
            // 
            // NumberThreeAbbreviationLabel
            // 
            this.NumberThreeAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control;
            this.NumberThreeAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.NumberThreeAbbreviationLabel.Font = this.Font;
            this.NumberThreeAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.NumberThreeAbbreviationLabel.Location = new System.Drawing.Point(8, 58);
            this.NumberThreeAbbreviationLabel.Name = "NumberThreeAbbreviationLabel";
            this.NumberThreeAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NumberThreeAbbreviationLabel.Size = new System.Drawing.Size(17, 16);
            this.NumberThreeAbbreviationLabel.TabIndex = 4;
            this.NumberThreeAbbreviationLabel.Text = "3.";
            // 
            // NumberTwoAbbreviationLabel
            // 
            this.NumberTwoAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control;
            this.NumberTwoAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.NumberTwoAbbreviationLabel.Font = this.Font;
            this.NumberTwoAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.NumberTwoAbbreviationLabel.Location = new System.Drawing.Point(8, 36);
            this.NumberTwoAbbreviationLabel.Name = "NumberTwoAbbreviationLabel";
            this.NumberTwoAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NumberTwoAbbreviationLabel.Size = new System.Drawing.Size(17, 16);
            this.NumberTwoAbbreviationLabel.TabIndex = 2;
            this.NumberTwoAbbreviationLabel.Text = "2.";
            // 
            // NumberOneAbbreviationLabel
            // 
            this.NumberOneAbbreviationLabel.BackColor = System.Drawing.SystemColors.Control;
            this.NumberOneAbbreviationLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.NumberOneAbbreviationLabel.Font = this.Font;
            this.NumberOneAbbreviationLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.NumberOneAbbreviationLabel.Location = new System.Drawing.Point(9, 5);
            this.NumberOneAbbreviationLabel.Name = "NumberOneAbbreviationLabel";
            this.NumberOneAbbreviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NumberOneAbbreviationLabel.Size = new System.Drawing.Size(17, 16);
            this.NumberOneAbbreviationLabel.TabIndex = 0;
            this.NumberOneAbbreviationLabel.Text = "1.";
            // 
            // DefineAbxPanelsForDataEntryLabel
            // 
            this.DefineAbxPanelsForDataEntryLabel.BackColor = System.Drawing.SystemColors.Control;
            this.DefineAbxPanelsForDataEntryLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.DefineAbxPanelsForDataEntryLabel.Font = this.Font;
            this.DefineAbxPanelsForDataEntryLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DefineAbxPanelsForDataEntryLabel.Location = new System.Drawing.Point(32, 58);
            this.DefineAbxPanelsForDataEntryLabel.Name = "DefineAbxPanelsForDataEntryLabel";
            this.DefineAbxPanelsForDataEntryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DefineAbxPanelsForDataEntryLabel.Size = new System.Drawing.Size(691, 23);
            this.DefineAbxPanelsForDataEntryLabel.TabIndex = 5;
            this.DefineAbxPanelsForDataEntryLabel.Text = "Define antibiotic panels (for data entry) and antibiotic profiles (for data analysis" +
").";
            // 
            // PrintAndReivewTheAbxLabel
            // 
            this.PrintAndReivewTheAbxLabel.BackColor = System.Drawing.SystemColors.Control;
            this.PrintAndReivewTheAbxLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.PrintAndReivewTheAbxLabel.Font = this.Font;
            this.PrintAndReivewTheAbxLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrintAndReivewTheAbxLabel.Location = new System.Drawing.Point(32, 36);
            this.PrintAndReivewTheAbxLabel.Name = "PrintAndReivewTheAbxLabel";
            this.PrintAndReivewTheAbxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.PrintAndReivewTheAbxLabel.Size = new System.Drawing.Size(691, 23);
            this.PrintAndReivewTheAbxLabel.TabIndex = 3;
            this.PrintAndReivewTheAbxLabel.Text = "Print and review the antibiotic breakpoints.";
            // 
            // ChooseTheAbxLabel
            // 
            this.ChooseTheAbxLabel.BackColor = System.Drawing.SystemColors.Control;
            this.ChooseTheAbxLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.ChooseTheAbxLabel.Font = this.Font;
            this.ChooseTheAbxLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ChooseTheAbxLabel.Location = new System.Drawing.Point(32, 3);
            this.ChooseTheAbxLabel.Name = "ChooseTheAbxLabel";
            this.ChooseTheAbxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ChooseTheAbxLabel.Size = new System.Drawing.Size(691, 14);
            this.ChooseTheAbxLabel.TabIndex = 1;
            this.ChooseTheAbxLabel.Text = "Choose the antibiotics which you test in your laboratory.";
            // 
            // ExpertRulesButton
            // 
            this.ExpertRulesButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.ExpertRulesButton.Location = new System.Drawing.Point(149, 362);
            this.ExpertRulesButton.Name = "ExpertRulesButton";
            this.ExpertRulesButton.Size = new System.Drawing.Size(188, 23);
            this.ExpertRulesButton.TabIndex = 29;
            this.ExpertRulesButton.Text = "Expert rules";
            this.ExpertRulesButton.UseVisualStyleBackColor = true;
            // 
            // AntibioticConfigurationForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(860, 392);
            this.Controls.Add(this.ExpertRulesButton);
            this.Controls.Add(this.PrintBreakpointsButton);
            this.Controls.Add(this.lstCalnevioAbxListEnglish);
            this.Controls.Add(this.CalnevioAbxList);
            this.Controls.Add(this.LocalAbxListFrame);
            this.Controls.Add(this.AbxSourceListFrame);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.BreakpointsButton);
            this.Controls.Add(this.MoveLeftButton);
            this.Controls.Add(this.MoveRightButton);
            this.Controls.Add(this.PanelsButton);
            this.Controls.Add(this.ProfilesButton);
            this.Controls.Add(this.IncidateTheGuidelinesLabel);
            this.Controls.Add(this.NumberThreeAbbreviationLabel);
            this.Controls.Add(this.NumberTwoAbbreviationLabel);
            this.Controls.Add(this.NumberOneAbbreviationLabel);
            this.Controls.Add(this.DefineAbxPanelsForDataEntryLabel);
            this.Controls.Add(this.PrintAndReivewTheAbxLabel);
            this.Controls.Add(this.ChooseTheAbxLabel);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.Location = new System.Drawing.Point(21, 34);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAbxList";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Antibiotic configuration";
            this.LocalAbxListFrame.ResumeLayout(false);
            this.AbxSourceListFrame.ResumeLayout(false);
            this.AbxSourceListFrame.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SearchableDataGridView)).EndInit();
            this.Load += new System.EventHandler(this.LoadHandler);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormClosedHandler);
            this.ResumeLayout(false);

        }

		/// <summary>
		/// Replaces each designer caption with its resource string so the form shows the current
		/// language. The literal `Text` values in `InitializeComponent` are only fallbacks.
		/// </summary>
		protected override void ApplyTranslations()
		{
			PrintBreakpointsButton.Text = TorroTec.TorroTec_Resources.Resources.Print1;
			LocalAbxListFrame.Text = TorroTec.TorroTec_Resources.Resources.LocalAntibioticlist;
			EditAntibioticButton.Text = TorroTec.TorroTec_Resources.Resources.Edit2;
			MoveUpButton.Text = TorroTec.TorroTec_Resources.Resources.MoveUp1;
			MoveDownButton.Text = TorroTec.TorroTec_Resources.Resources.MoveDown1;
			NumberOfAntibioticsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics;
			AbxNameLabel.Text = TorroTec.TorroTec_Resources.Resources.AntibioticName;
			AbxCodeLabel.Text = TorroTec.TorroTec_Resources.Resources.Code;
			AbxSourceListFrame.Text = TorroTec.TorroTec_Resources.Resources.CALNEVIOAntibioticList;
			DiskOptionRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Disk1;
			MicOptionRadioButton.Text = TorroTec.TorroTec_Resources.Resources.MIC1;
			EtestOptionRadioButton.Text = TorroTec.TorroTec_Resources.Resources.Etest1;
			AntibioticSearchLabel.Text = TorroTec.TorroTec_Resources.Resources.Search1;
			GuidelinesLabel.Text = TorroTec.TorroTec_Resources.Resources.Guidelines1;
			TestMethodLabel.Text = TorroTec.TorroTec_Resources.Resources.TestMethod1;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			BreakpointsButton.Text = TorroTec.TorroTec_Resources.Resources.Breakpoints1;
			PanelsButton.Text = TorroTec.TorroTec_Resources.Resources.Panels1;
			ProfilesButton.Text = TorroTec.TorroTec_Resources.Resources.Profiles1;
			ExpertRulesButton.Text = TorroTec.TorroTec_Resources.Resources.ExpertRules;
			IncidateTheGuidelinesLabel.Text = TorroTec.TorroTec_Resources.Resources.IndicateTheGuidelinesTheTestMethodAndTheAntibioticName;
			NumberOneAbbreviationLabel.Text = TorroTec.TorroTec_Resources.Resources.Txt1;
			NumberTwoAbbreviationLabel.Text = TorroTec.TorroTec_Resources.Resources.Txt2;
			NumberThreeAbbreviationLabel.Text = TorroTec.TorroTec_Resources.Resources.Txt3;
			DefineAbxPanelsForDataEntryLabel.Text = TorroTec.TorroTec_Resources.Resources.DefineAntibioticPanelsforDataEntryAndAntibioticProfilesforDataAnalysis;
			PrintAndReivewTheAbxLabel.Text = TorroTec.TorroTec_Resources.Resources.PrintAndReviewTheAntibioticBreakpoints;
			ChooseTheAbxLabel.Text = TorroTec.TorroTec_Resources.Resources.ChooseTheAntibioticsWhichYouTestInYourLaboratory;
			Text = TorroTec.TorroTec_Resources.Resources.AntibioticConfiguration;
		}

		/// <summary>
		/// Indexed by data position (1-based, slot 0 unused). Holds the integer part of each row's
		/// ABX_NUMBER, which becomes `OldNcclsNumber` on the lab drug.
		/// </summary>
		private int[] _calnevioListNcclsNum;
		/// <summary>
		/// Dimensions are data position, method row and bound. Method row 0 holds disk low/high and
		/// row 1 holds MIC low/high. The 1x1x1 array is a placeholder until `LoadGlobalBreakpoints`
		/// re-creates it.
		/// </summary>
		private float[,,] _calnevioListBreakpoints = new float[1, 1, 1];
		/// <summary>
		/// The official code per data position. `AddAntibioticToList` copies it into `DrugCode` and
		/// uses it to look up the display code.
		/// </summary>
		private string[] _calnevioListDrugCode;
		private string[] _calnevioListDrugCodeCalnevio4;
		/// <summary>
		/// The code in the system chosen by `Globals.s_antibioticCodes`. It stays null when that
		/// setting matches none of the five handled values.
		/// </summary>
		private string[] _calnevioListDrugCodeUser;
		private string[] _calnevioListDrugPotency;
		private string[] _calnevioListDrugClass;
		/// <summary>
		/// Backing table for the grid, with columns "code" and "desc". It is created once and only
		/// cleared afterwards, so its columns survive each rebuild.
		/// </summary>
		private readonly DataTable _abxDataTable = new DataTable();

		/// <summary>
		/// Takes the grid's current row and maps it through `CalnevioAbxList` to a data position.
		/// It then builds the drug's names and codes, rejects a duplicate, grows `s_labDrugs` and
		/// the matrices by one, fills the new last entry, copies its species-specific breakpoints,
		/// and finally appends and selects a list line.
		/// </summary>
		private void AddAntibioticToList()
		{
			int i;
			int where;

			Drug.TestCodes method = default(Drug.TestCodes);
			int selectedIndex;
			string newDrugCode = string.Empty;
			string newDrugCodeCalnevio4 = string.Empty;
			string newDrugCodeUser = string.Empty;
			string newComboBoxName = string.Empty;
			string abxName;
			string newPotency = string.Empty;
			int OldNcclsNumber;
			bool Found;
			int newRow;
			string newDrugClass = string.Empty;
			// `CreateSearchView` and the search handler clear `CurrentCell`, so a row must be
			// clicked or navigated to before anything can be added.
			if (SearchableDataGridView.CurrentRow == null || SearchableDataGridView.CurrentRow.Index < 0)
				return; // user has not chosen an antiobiotic via the selection grid

			// Enabled before the checks below, so it stays enabled even when the add is later
			// abandoned.
			MoveLeftButton.Enabled = true;

			// If no radio button is checked, `method` keeps its default enum value.
			if (DiskOptionRadioButton.Checked)
			{
				method = Drug.TestCodes.Disk;
			}
			else if (MicOptionRadioButton.Checked)
			{
				method = Drug.TestCodes.Micro;
			}
			else if (EtestOptionRadioButton.Checked)
			{
				method = Drug.TestCodes.ETest;
			}

			string referenceString1 = AbxGuidelinesTextComboBox.Text;

			// The result is the guideline code. It is stored in `DrugGuideline`, put into the
			// complete name and code, and used as a column name in the display-code filter below.
			string referenceString = Drug.GetGuidelines(ref referenceString1);

			// `FindString` returns the first item whose text starts with the given text, ignoring
			// case. With MIC or Etest the grid holds names cut before "(", so e.g. "Amikacin "
			// picks the first sorted "Amikacin (...)" entry.
			int whoIndex = CalnevioAbxList.FindString(SearchableDataGridView.CurrentRow.Cells[1].Value.ToString());
			CalnevioAbxList.SelectedIndex = whoIndex;

			// selectedIndex comes from the tuple's Item2, not from the list position.
			// CalnevioAbxList is Sorted, so its positions do not follow the data order. Item2 keeps
			// the 1-based data position that every _calnevioList array uses, and the user-defined
			// row carries -1.
			selectedIndex = ((System.Tuple<string, int>)CalnevioAbxList.SelectedItem).Item2;
			// Cuts the text one character before "(" to drop the separating space: "Amikacin (30)"
			// gives "Amikacin". The `> 0` test leaves text that starts with "(" untouched.
			string abxItem = SearchableDataGridView.CurrentRow.Cells[1].Value.ToString();
			if (!string.IsNullOrEmpty(abxItem) && abxItem.IndexOf("(") > 0)
			{
				abxItem = abxItem.Substring(0, abxItem.IndexOf("(") - 1);
			}

			// -1 is the data position stored on the user-defined tuple, so this branch asks for a
			// new drug instead of reading the arrays.
			if (selectedIndex == -1)
			{
// user defined antibiotic -- user will be asked for ID
				OldNcclsNumber = -1;

				// Finds the first code not yet used by a lab drug. Numbers 1-9 give "X_1".."X_9"
				// and 10-99 give "X10".."X99". With X_1 and X_2 taken the result is "X_3"; only
				// when all 99 exist does where reach 100, which shows the limit message and
				// returns.
				for (where = 1; where <= 100; where++)
				{
					switch (where)
					{
						case int _ when where < 10:
							{
								newDrugCode = "X_" + where;
								break;
							}

						case int _ when 10 <= where && where <= 99:
							{
								newDrugCode = "X" + where;
								break;
							}

						default:
							{
								Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveExceededTheMaximumNumberOfUserDefinedDrugs, MsgBoxStyle.OkOnly);
								return;
							}
					}

					Found = false;

					// Compares the candidate to every lab drug from slot 1. A null code on either
					// side counts as an empty string.
					for (i = 1; i <= Information.UBound(Globals.s_labDrugs, 1); i++)
					{
						if ((newDrugCode ?? "") == (Globals.s_labDrugs[i].DrugCode ?? ""))
						{
							Found = true;
							break;
						}
					}

					if (!Found)
						break;
				}

				// `EditAntibiotic` seeds the dialog with the proposed code, empty name and
				// potency, and the current method. After the modal dialog closes,
				// `RetrieveFormOptions` writes the typed name and potency back into the locals.
				using (frmUserDefinedAntibiotic userDefinedAntibioticForm = new frmUserDefinedAntibiotic())
				{
					userDefinedAntibioticForm.EditAntibiotic(ref newDrugCode, ref newComboBoxName, ref newPotency, ref method);
					TorroTec.FormHelper.ShowModalChild(this, userDefinedAntibioticForm);
					userDefinedAntibioticForm.RetrieveFormOptions(ref newComboBoxName, ref newPotency);
				}

				abxName = newComboBoxName;
				// An empty name means the dialog gave nothing back, so nothing is added and no
				// global state has changed yet.
				if (string.IsNullOrEmpty(newComboBoxName))
					return;
			}
			else
			{
// official CALNEVIO antibiotic
				OldNcclsNumber = _calnevioListNcclsNum[selectedIndex];
				newDrugCode = _calnevioListDrugCode[selectedIndex];
				newDrugCodeUser = _calnevioListDrugCodeUser[selectedIndex];
				newDrugCodeCalnevio4 = _calnevioListDrugCodeCalnevio4[selectedIndex];

				// lstCalnevioAbxListEnglish is unsorted and is filled in data order from index 0, so
				// data position p sits at list index p - 1.
				string tmpLstBoxIndex = lstCalnevioAbxListEnglish.Items[selectedIndex - 1].ToString();
				// The English name, without parentheses, becomes `abxName`, while
				// `newComboBoxName` is the localized grid text after `StripParenth`.
				abxName = modConfigurationRoutines.StripParenth(ref tmpLstBoxIndex);

				newComboBoxName = modConfigurationRoutines.StripParenth(ref abxItem);
				newPotency = _calnevioListDrugPotency[selectedIndex];

				newDrugClass = _calnevioListDrugClass[selectedIndex];
			}

			// When the chosen code system has no code for this drug, the CALNEVIO code is used for
			// display.
			if (string.IsNullOrEmpty(newDrugCodeUser))
			{
				newDrugCodeUser = newDrugCode;
			}

			// The same helper is called twice: once with the English name for
			// `DrugNameCompleteEnglish`, and once with the localized name for `DrugNameComplete`.
			string completeAbxName = modConfigurationRoutines.MakeDrugNameComplete(ref abxName, ref referenceString, ref method, ref newPotency);
			string newComboBoxItem = modConfigurationRoutines.MakeDrugNameComplete(ref newComboBoxName, ref referenceString, ref method, ref newPotency);

			//Drug code without code or guidelines
			bool PadCodes = true;
			// The stored complete code is built from the official code with padding on. The
			// display version at 902 uses the display code without padding, and only that version
			// is checked for duplicates.
			string CompleteAbxItem = modConfigurationRoutines.MakeDrugCodeComplete(newDrugCode, referenceString, method, newPotency, PadCodes);

			//Drug code without code or guidelines
			PadCodes = false;
			string PadCompleteAbxItem = modConfigurationRoutines.MakeDrugCodeComplete(newDrugCodeUser, referenceString, method, newPotency, PadCodes);
			Found = false;

			//check to see if the antibiotic was already assigned

			for (int rw = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); rw <= loopTo; rw++)
			{
				string argexpression = LocalAbxList.Items[rw - 1].ToString().Trim();
				string name1 = Strings.Left(argexpression, Strings.InStr(argexpression, "\t") - 1).Trim();
				if ((PadCompleteAbxItem ?? "") == (name1 ?? ""))
				{
					Found = true;
					break;
				}
				if ((PadCompleteAbxItem ?? "") == (name1.Replace(".", "_") ?? ""))
				{
					Found = true;
					break;
				}
			}

			// The duplicate test runs before any array is resized, so a rejected drug leaves all
			// globals as they were.
			if (Found)
			{
				// Antibiotic has already been selected. The newly selected antibiotic is ignored
				Interaction.MsgBox(completeAbxName + "\r\r" + TorroTec.TorroTec_Resources.Resources.ThisAntibioticHasAlreadyBeenSelected, MsgBoxStyle.OkOnly);
				return;
			}

			// add new antibiotic at insertion point

			newRow = Information.UBound(Globals.s_labDrugs, 1) + 1;
			Array.Resize(ref Globals.s_labDrugs, newRow + 1);

			// resize matrix to add new row/column; preserve values in old elements

			var tempR = Globals.s_drugPanels;
			Globals.s_drugPanels = new int[21, newRow + 1];

			if (tempR != null)
			{
				for (int n1 = 0, loopTo1 = (tempR.Length / tempR.GetLength(1) - 1); n1 <= loopTo1; n1++)
					Array.Copy(tempR, n1 * tempR.GetLength(1), Globals.s_drugPanels, n1 * Globals.s_drugPanels.GetLength(1), Math.Min(tempR.GetLength(1), Globals.s_drugPanels.GetLength(1)));

			}

			var tempC = Globals.s_drugPanelsSelective;
			Globals.s_drugPanelsSelective = new int[21, newRow + 1];

			if (tempC != null)
			{
				for (int n1 = 0, loopTo2 = (tempC.Length / tempC.GetLength(1) - 1); n1 <= loopTo2; n1++)
					Array.Copy(tempC, n1 * tempC.GetLength(1), Globals.s_drugPanelsSelective, n1 * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempC.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));

			}

			// s_expertRulePanelsSelective
			Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);

			// Profiles use the same row-by-row copy as the panel matrices, but with 31 rows.
			var tempD = Globals.s_profileDrugs;
			Globals.s_profileDrugs = new int[31, newRow + 1];

			if (tempD != null)
			{
				for (int n1 = 0, loopTo3 = (tempD.Length / tempD.GetLength(1) - 1); n1 <= loopTo3; n1++)
					Array.Copy(tempD, n1 * tempD.GetLength(1), Globals.s_profileDrugs, n1 * Globals.s_profileDrugs.GetLength(1), Math.Min(tempD.GetLength(1), Globals.s_profileDrugs.GetLength(1)));

			}

			//Insert the new antibiotic...
			//define s_labDrugs()

			ref Drug labDrug = ref Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)];

			labDrug.Initialize();
			
			labDrug.DrugNameEnglish = string.Empty;
			labDrug.DrugName = newComboBoxName;
			labDrug.DrugNameCompleteEnglish = completeAbxName;
			labDrug.DrugNameComplete = newComboBoxItem;
			labDrug.DrugCode = newDrugCode;

			// Set up display code
			using (var dv = new DataView(Globals.s_antibioticsTable))
			{
				// For "Other" the filter "1 = 0" matches no row, so the display code falls back to
				// the CALNEVIO code. Otherwise the guideline name is used as a column that holds 1
				// for rows listed under it. Code and potency are escaped for the filter syntax.
				if(referenceString == "Other")
                    dv.RowFilter = "1 = 0";
				else
				    dv.RowFilter = string.Format(@"[CALNEVIO_ABX_CODE] = '{0}' AND [{1}] = 1 AND [POTENCY] = '{2}'", newDrugCode.Trim().EscapeRowFilterTerm(), 
						referenceString, (newPotency ?? string.Empty).EscapeRowFilterTerm());
				if (dv.Count > 0)
				{
					var dataRow = dv[0];
					switch (Globals.s_antibioticCodes ?? "")
					{
						case "CALNEVIO":
							{
								labDrug.DrugCodeDisplay = labDrug.DrugCode;
								break;
							}

						case "WHO":
							{
								labDrug.DrugCodeDisplay = DatabaseHelper.NullSafeString(dataRow["WHO_CODE"]);
								break;
							}

						case "DIN":
							{
								labDrug.DrugCodeDisplay = DatabaseHelper.NullSafeString(dataRow["DIN_CODE"]);
								break;
							}

						case "JSC":
							{
								labDrug.DrugCodeDisplay = DatabaseHelper.NullSafeString(dataRow["JAC_CODE"]);
								break;
							}

						case "USER":
							{
								labDrug.DrugCodeDisplay = DatabaseHelper.NullSafeString(dataRow["USER_CODE"]);
								break;
							}
					}
				}
				else
				{
					labDrug.DrugCodeDisplay = labDrug.DrugCode;
				}
			}

			labDrug.DrugCodeCalnevio4 = newDrugCodeCalnevio4;
			labDrug.DrugCodeComplete = CompleteAbxItem;
			labDrug.DrugCodeCompleteDisplay = PadCompleteAbxItem;
			labDrug.DrugGuideline = referenceString;
			// Stores the data position, so -1 marks a user-defined drug.
			labDrug.WhoListPosition = selectedIndex;
			labDrug.OldNcclsNumber = OldNcclsNumber;
			labDrug.TestMethod = method;

			// `Globals.s_mic` maps the test method to the middle index, which must be 0 (disk) or
			// 1 (MIC) because `LoadGlobalBreakpoints` fills only those two rows. User-defined
			// drugs get no default breakpoints.
			if (selectedIndex != -1)
			{
				labDrug.LowBreakpointDefault = _calnevioListBreakpoints[selectedIndex, Globals.s_mic[(int)method], 0];
				labDrug.HighBreakpointDefault = _calnevioListBreakpoints[selectedIndex, Globals.s_mic[(int)method], 1];
			}

			// Only disk drugs keep a potency. MIC and Etest entries get an empty string even when
			// the reference row had one.
			if (labDrug.TestMethod == Drug.TestCodes.Disk)
			{
				labDrug.DiskPotency = newPotency;
			}
			else
			{
				labDrug.DiskPotency = string.Empty;
			}
			
			labDrug.DrugClass = DatabaseHelper.NullSafeString(newDrugClass);

			// Must come after the entry is complete, because `AddSpeciesSpecificBreakpoints` reads
			// the guideline, method and complete code of the last `s_labDrugs` slot.
			if (selectedIndex != -1)
			{
				AddSpeciesSpecificBreakpoints();
			}

			// Display code padded or cut to 15 characters, then a tab and the name. Code that
			// reads these lines splits at the tab and trims, so the width only affects layout.
			LocalAbxList.Items.Add(Strings.Left(Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugCodeCompleteDisplay + Strings.Space(15), 15) + "\t" + Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugName);


			LocalAbxList.Refresh();

			// make a newly entered antibiotic the selected antibiotic 

			ListBox withEventsField_LocalAbxList = LocalAbxList;
			int loopTo4 = withEventsField_LocalAbxList.Items.Count - 1;
			for (i = 0; i <= loopTo4; i++)
			{
				if (i != withEventsField_LocalAbxList.Items.Count - 1)
				{
					withEventsField_LocalAbxList.SetSelected(i, false);
				}
				else
				{
					withEventsField_LocalAbxList.SetSelected(i, true);
				}
			}

			withEventsField_LocalAbxList.SelectedIndex = withEventsField_LocalAbxList.Items.Count - 1;
			NumberOfAntibioticsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics + " = " + Information.UBound(Globals.s_labDrugs, 1);
		}

		/// <summary>
		/// Copies the reference table's organism-specific breakpoints for the most recently added
		/// lab drug into `Globals.s_configFileSpeciesSpecificBreakpoints`. Each copied entry is
		/// tagged with that drug's number.
		/// </summary>
		private void AddSpeciesSpecificBreakpoints()
		{
			string nclsOrganism = string.Empty;
			// Turns the drug's guideline code into the key used by the lookup. If no reference
			// matches, the key stays empty and the lookup below finds nothing.
			for (int i = 1, loopTo = Information.UBound(Globals.s_breakpointReferences, 1); i <= loopTo; i++)
			{
				if ((Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugGuideline ?? "") == (Globals.s_breakpointReferences[i].GuidelinesCode ?? ""))
				{
					nclsOrganism = Globals.s_breakpointReferences[i].GuidelinesVariable;
					break;
				}
			}

			string whoOrganism = Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugCodeComplete;
			if (Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].TestMethod == Drug.TestCodes.ETest)
			{
				// `MidStmtStr` is 1-based, so the sixth character of the complete code becomes
				// "M". Etest drugs then look up the entries stored under the MIC form of their
				// code.
				StringType.MidStmtStr(ref whoOrganism, 6, 1, "M");
			}

			// The nested lookup is keyed first by guideline and then by drug code. Both keys must
			// exist, or the drug gets no species-specific breakpoints.
			if (Globals.s_speciesSpecificBreakpointLookup.ContainsKey(nclsOrganism) && Globals.s_speciesSpecificBreakpointLookup[nclsOrganism].ContainsKey(whoOrganism))
			{
				float value1 = 0f, value2 = 0f;

				foreach (var breakpoint in modConfigurationRoutines.GetSortedBreakpointList(nclsOrganism, whoOrganism))
				{
					var host = DatabaseHelper.NullSafeString(breakpoint["HOST"]);

					// For human only labs - skip veterinary / food breakpoints
					if (Globals.Laboratory.HumanLab && host != "Human")
						continue;

					var code = DatabaseHelper.NullSafeString(breakpoint["Org_Code"]);
					var method = DatabaseHelper.NullSafeString(breakpoint["TestMethod"]);
					var siteOfInfection = DatabaseHelper.NullSafeString(breakpoint["Site_Inf"]);
					var bpType = DatabaseHelper.NullSafeString(breakpoint["BREAKPOINT_TYPE"]);
					var intermRange = DatabaseHelper.NullSafeString(breakpoint[CodeLookup.BreakpointColumns.IntermediateRange]);
					var sddRange = DatabaseHelper.NullSafeString(breakpoint[CodeLookup.BreakpointColumns.SDD_Range]);

					// Calculate breakpoints
					bool foundSpecialBreakpoint = false;
					switch(Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].TestMethod)
					{
						// Disk values follow `LoadGlobalBreakpoints`: low = DISK_R + 1 and high =
						// DISK_S - 1, so 14 and 17 give 15 and 16. A null column leaves 1 or -1,
						// which is reset to 0, as is a stored 0.
						case Drug.TestCodes.Disk:
							value1 = 1f;
							value2 = -1f;
							// A row is copied only when its own TestMethod, upper-cased, matches
							// the drug's method. Rows for the other method still pass through the
							// switch but are dropped.
							if(method.NullSafeUpperInvariant() == "DISK")
								foundSpecialBreakpoint = true;
                            
							if (breakpoint["DISK_R"] != DBNull.Value)
								value1 = value1 + Convert.ToSingle(breakpoint["DISK_R"]);
							if(value1 == 1f) value1 = 0f;

							if (breakpoint["DISK_S"] != DBNull.Value)
								value2 = value2 + Convert.ToSingle(breakpoint["DISK_S"]);
							if(value2 == -1f) value2 = 0f;
							break;
						// Etest drugs share the MIC branch. MIC_S becomes the low value and MIC_R
						// the high value, and a null column gives 0.
						case Drug.TestCodes.Micro:
						case Drug.TestCodes.ETest:
							value1 = 0f;
							value2 = 0f;
							if (method.NullSafeUpperInvariant() == "MIC")
								foundSpecialBreakpoint = true;

							if (breakpoint["MIC_S"] != DBNull.Value)
								value1 = Convert.ToSingle(breakpoint["MIC_S"]);
                            
							if (breakpoint["MIC_R"] != DBNull.Value)
								value2 = Convert.ToSingle(breakpoint["MIC_R"]);
							break;
					}

					if(foundSpecialBreakpoint)
					{ 
						// `UBound` is also the count, since slot 0 is unused. At 10000 entries the
						// message is shown (not in batch mode) and `break` leaves the foreach, so
						// the remaining rows for this drug are dropped.
						int OutputIndex = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1);
                        
						if (OutputIndex >= 10000)
						{
							if(!Globals.s_batchMode)
							MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouHaveExceededTheMaximumNumberOfSpeciesSpecificBreakpoints + " (" + 10000.ToString() + ").\r\n" + TorroTec.TorroTec_Resources.Resources.AdditionalBreakpointsNotAdded);
							break; // Exit Function
						}

						OutputIndex = OutputIndex + 1;

						// Grows the array by one and fills the new last slot through a ref local.
						Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, OutputIndex + 1);
						ref SpecialBreakpoint breakpoint1 = ref Globals.s_configFileSpeciesSpecificBreakpoints[OutputIndex];
						
						breakpoint1.OrganismCode = code;
						breakpoint1.DrugNumber = Information.UBound(Globals.s_labDrugs, 1);
						breakpoint1.DrugCodeComplete = Globals.s_labDrugs[breakpoint1.DrugNumber].DrugCodeComplete;
						breakpoint1.LowSpecial = value1;
						breakpoint1.HighSpecial = value2;
						breakpoint1.IntermediateRange = intermRange;
						breakpoint1.SDD_Range = sddRange; 
						breakpoint1.SiteOfInfection = siteOfInfection;
					    breakpoint1.Host = host;
					    breakpoint1.BreakpointType = bpType;
					}
				}
			}
		}

		/// <summary>
		/// Fills the _calnevioList arrays for the guideline whose column prefix is passed in. Prefix
		/// P reads columns P_DR, P_DS, P_MS and P_MR. The arrays are re-created on every call, so
		/// nothing carries over from an earlier guideline and an empty MIC column stays 0.
		/// </summary>
		private void LoadGlobalBreakpoints(ref string locBreakpointReferenceAndYear)
		{
			string lexercontent;
			// Arrays are sized for every table row plus the unused slot 0. Rows with a blank name
			// are filtered out below, so the last slots can stay at default values.
			int NumAntibioticsMDB = Globals.s_antibioticsTable.Rows.Count;
			_calnevioListNcclsNum = new int[NumAntibioticsMDB + 1];
			_calnevioListBreakpoints = new float[NumAntibioticsMDB + 1, 2, 2];
			_calnevioListDrugCode = new string[NumAntibioticsMDB + 1];
			_calnevioListDrugCodeCalnevio4 = new string[NumAntibioticsMDB + 1];
			_calnevioListDrugCodeUser = new string[NumAntibioticsMDB + 1];
			_calnevioListDrugPotency = new string[NumAntibioticsMDB + 1];
			_calnevioListDrugClass = new string[NumAntibioticsMDB + 1];
			string lexername, localantibioticname;


			bool blnSetup = false;

			ListBox withEventsField_CalnevioAbxList = CalnevioAbxList;

			// Only do setup for lists if they are empty
			if (withEventsField_CalnevioAbxList.Items.Count == 0)
			{
				blnSetup = true;

				withEventsField_CalnevioAbxList.Items.Clear();
				// The user-defined entry carries -1 instead of a data position.
				// `AddAntibioticToList` uses that -1 to branch to the dialog.
				var userDefinedDrugRow =
					new System.Tuple<string, int>("(" + TorroTec.TorroTec_Resources.Resources.UserDefined + "...)", -1);
				withEventsField_CalnevioAbxList.DisplayMember = "Item1";
				withEventsField_CalnevioAbxList.ValueMember = "Item2";
				withEventsField_CalnevioAbxList.Items.Add(userDefinedDrugRow);
			}

			using (var dataView = new DataView(Globals.s_antibioticsTable))
			{
				// The filter decides the data positions: i counts only kept rows, and the lists
				// and every array use the same i + 1.
				dataView.RowFilter = string.Format("TRIM([ANTIBIOTIC]) <> ''");

				int i = 0;
				foreach (DataRowView dataRow in dataView)
				{
					lexername = DatabaseHelper.NullSafeString(dataRow.Row["ANTIBIOTIC"]); // antibiotic name
					localantibioticname = TorroTec.DynamicTranslator.Antibiotic(lexername);  // antibiotic name in current language
					// `lexerguideline` holds the POTENCY column. It ends up in the names and in
					// `_calnevioListDrugPotency`.
					string lexerguideline = DatabaseHelper.NullSafeString(dataRow.Row["POTENCY"]);
					
					// If necessary, populate lists
					if (blnSetup)
					{
						lexercontent = DatabaseHelper.NullSafeString(dataRow.Row["GUIDELINES"]);
						lstCalnevioAbxListEnglish.Items.Add(modConfigurationRoutines.MakeFullAntibioticName(ref lexername, ref lexercontent, ref lexerguideline)); // select in English
						// Item2 = i + 1 is the data position. It is stored in the tuple because
						// CalnevioAbxList sorts its items and the display index changes.
						var newItem = new System.Tuple<string, int>(modConfigurationRoutines.MakeFullAntibioticName(ref localantibioticname, ref lexercontent, ref lexerguideline), i+1);
						CalnevioAbxList.Items.Add(newItem); // display in current language
					}

					_calnevioListDrugCode[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["CALNEVIO_ABX_CODE"]);

					// Chooses which code column becomes the displayed code, by
					// `Globals.s_antibioticCodes`. An unlisted value leaves the slot null, and
					// `AddAntibioticToList` then falls back to the official code.
					switch (Globals.s_antibioticCodes ?? "")
					{
						case "CALNEVIO":
							{
								_calnevioListDrugCodeUser[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["CALNEVIO_ABX_CODE"]);
								break;
							}

						case "WHO":
							{
								_calnevioListDrugCodeUser[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["WHO_CODE"]);
								break;
							}

						case "DIN":
							{
								_calnevioListDrugCodeUser[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["DIN_CODE"]);
								break;
							}

						case "JSC":
							{
								_calnevioListDrugCodeUser[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["JAC_CODE"]);
								break;
							}

						case "USER":
							{
								_calnevioListDrugCodeUser[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["USER_CODE"]);
								break;
							}
					}

					// `Conversion.Val` reads the leading number and ignores the rest. Text such as
					// "12a" gives 12, and text without a leading number gives 0.
					_calnevioListNcclsNum[i + 1] = Convert.ToInt32(Conversion.Val(string.Format("{0}", dataRow.Row["ABX_NUMBER"])));
					_calnevioListDrugPotency[i + 1] = lexerguideline;

					// The column name is the guideline prefix plus "_DR". The disk low bound is
					// the stored value + 1, so "14" gives 15. A result of exactly 1 (stored 0) is
					// reset to 0, and blank gives 0.
					string lexerQuery = DatabaseHelper.NullSafeString(dataRow.Row[locBreakpointReferenceAndYear + "_DR"]);
					if (!string.IsNullOrWhiteSpace(lexerQuery))
					{
						_calnevioListBreakpoints[i + 1, 0, 0] = lexerQuery.ToInvariantSingle() + 1f;
						if (_calnevioListBreakpoints[i + 1, 0, 0] == 1f)
						{
							_calnevioListBreakpoints[i + 1, 0, 0] = 0f;
						}
					}
					else
					{
						_calnevioListBreakpoints[i + 1, 0, 0] = 0f;
					}

					// Despite its name, `dr` holds the "_DS" value. The disk high bound is value -
					// 1, so "17" gives 16, and a result of -1 (stored 0) becomes 0.
					string dr = DatabaseHelper.NullSafeString(dataRow.Row[locBreakpointReferenceAndYear + "_DS"]);
					if (!string.IsNullOrWhiteSpace(dr))
					{
						_calnevioListBreakpoints[i + 1, 0, 1] = dr.ToInvariantSingle() - 1f;
						if (_calnevioListBreakpoints[i + 1, 0, 1] == -1f) _calnevioListBreakpoints[i + 1, 0, 1] = 0f;
					}
					else
					{
						_calnevioListBreakpoints[i + 1, 0, 1] = 0f;
					}

					// MIC bounds are stored as read. A blank value leaves 0 because the array was
					// just re-created.
					string ms = DatabaseHelper.NullSafeString(dataRow.Row[locBreakpointReferenceAndYear + "_MS"]);
					if (!string.IsNullOrWhiteSpace(ms))
					{
						_calnevioListBreakpoints[i + 1, 1, 0] = ms.ToInvariantSingle();
					}

					string mr = DatabaseHelper.NullSafeString(dataRow.Row[locBreakpointReferenceAndYear + "_MR"]);
					if (!string.IsNullOrWhiteSpace(mr))
					{
						_calnevioListBreakpoints[i + 1, 1, 1] = mr.ToInvariantSingle();
					}

					_calnevioListDrugClass[i + 1] = DatabaseHelper.NullSafeString(dataRow.Row["CLASS"]);
					
					i++;
				}
			}

			if (blnSetup)
			{
				// Selects the first sorted entry once, on the call that filled the lists.
				CalnevioAbxList.SelectedIndex = 0;
			}
		}

		/// <summary>
		/// Moving drug n down swaps it with n + 1, so every rule reference is swapped too. For n =
		/// 3, each 3 becomes 4, each 4 becomes 3, and all others stay. Each value matches at most
		/// one case, so nothing is swapped twice. All four arrays are walked from index 1.
		/// </summary>
		private void MoveAntibioticInRulesDown(ref ExpertRule[] theRules, ref int theMoveDrugNumber)
		{
			int i;
			int j;
			int k;
			for (k = 1; k <= Information.UBound(theRules, 1); k++)
			{
				for (i = 1; i <= Information.UBound(theRules[k].DrugCriteriaSets, 1); i++)
				{
					for (j = 1; j <= Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1); j++)
					{
						switch(theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber)
						{
							case var @case when @case == theMoveDrugNumber:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber = theMoveDrugNumber + 1;
									break;
								}

							case var case1 when case1 == theMoveDrugNumber + 1:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber = theMoveDrugNumber;
									break;
								}
						}
					}

					for (j = 1; j <= Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1); j++)
					{
						switch(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber)
						{
							case var case2 when case2 == theMoveDrugNumber:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber = theMoveDrugNumber + 1;
									break;
								}

							case var case3 when case3 == theMoveDrugNumber + 1:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber = theMoveDrugNumber;
									break;
								}
						}
					}
				}

				for (i = 1; i <= Information.UBound(theRules[k].AbxSelectiveReporting, 1); i++)
				{
					switch(theRules[k].AbxSelectiveReporting[i])
					{
						case var case4 when case4 == theMoveDrugNumber:
							{
								theRules[k].AbxSelectiveReporting[i] = theMoveDrugNumber + 1;
								break;
							}

						case var case5 when case5 == theMoveDrugNumber + 1:
							{
								theRules[k].AbxSelectiveReporting[i] = theMoveDrugNumber;
								break;
							}
					}
				}


				for (i = 1; i <= Information.UBound(theRules[k].AbxChangeInterpretation, 1); i++)
				{
					switch(theRules[k].AbxChangeInterpretation[i])
					{
						case var case6 when case6 == theMoveDrugNumber:
							{
								theRules[k].AbxChangeInterpretation[i] = theMoveDrugNumber + 1;
								break;
							}

						case var case7 when case7 == theMoveDrugNumber + 1:
							{
								theRules[k].AbxChangeInterpretation[i] = theMoveDrugNumber;
								break;
							}
					}
				}
			}
		}

		/// <summary>
		/// Mirror of `MoveAntibioticInRulesDown` for a move up. For n = 5, each 5 becomes 4 and
		/// each 4 becomes 5, in criteria, abridged criteria, selective reporting and
		/// change-interpretation lists.
		/// </summary>
		private void MoveAntibioticsInRulesUp(ref ExpertRule[] theRules, ref int theMoveDrugNumber)
		{
			int i;
			int j;
			int k;
			for (k = 1; k <= Information.UBound(theRules, 1); k++)
			{
				for (i = 1; i <= Information.UBound(theRules[k].DrugCriteriaSets, 1); i++)
				{
					for (j = 1; j <= Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1); j++)
					{
						switch(theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber)
						{
							case var @case when @case == theMoveDrugNumber:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber = theMoveDrugNumber - 1;
									break;
								}

							case var case1 when case1 == theMoveDrugNumber - 1:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber = theMoveDrugNumber;
									break;
								}
						}
					}

					for (j = 1; j <= Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1); j++)
					{
						switch(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber)
						{
							case var case2 when case2 == theMoveDrugNumber:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber = theMoveDrugNumber - 1;
									break;
								}

							case var case3 when case3 == theMoveDrugNumber - 1:
								{
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber = theMoveDrugNumber;
									break;
								}
						}
					}
				}

				for (i = 1; i <= Information.UBound(theRules[k].AbxSelectiveReporting, 1); i++)
				{
					switch(theRules[k].AbxSelectiveReporting[i])
					{
						case var case4 when case4 == theMoveDrugNumber:
							{
								theRules[k].AbxSelectiveReporting[i] = theMoveDrugNumber - 1;
								break;
							}

						case var case5 when case5 == theMoveDrugNumber - 1:
							{
								theRules[k].AbxSelectiveReporting[i] = theMoveDrugNumber;
								break;
							}
					}
				}


				for (i = 1; i <= Information.UBound(theRules[k].AbxChangeInterpretation, 1); i++)
				{
					switch(theRules[k].AbxChangeInterpretation[i])
					{
						case var case6 when case6 == theMoveDrugNumber:
							{
								theRules[k].AbxChangeInterpretation[i] = theMoveDrugNumber - 1;
								break;
							}

						case var case7 when case7 == theMoveDrugNumber - 1:
							{
								theRules[k].AbxChangeInterpretation[i] = theMoveDrugNumber;
								break;
							}
					}
				}
			}
		}

		/// <summary>
		/// Deletes the one drug at `SelectedIndex`, even when several rows are selected. It then
		/// closes the gap in `s_labDrugs`, the panels, the species breakpoints and the profiles,
		/// shrinks the matrices by one column, and drops or renumbers expert-rule references.
		/// </summary>
		private void RemoveAntibioticFromList()
		{
			int i;
			int j;
			int k;
			if (LocalAbxList.SelectedIndex == -1)
				return;

			ref ListBox withEventsField_LocalAbxList = ref LocalAbxList;
			int removeRow = withEventsField_LocalAbxList.SelectedIndex;
			// List index + 1 is the drug's slot in `s_labDrugs` and the number other structures
			// use to refer to it.
			int moveDrugNumber = withEventsField_LocalAbxList.SelectedIndex + 1;

			// Move succeeding antibiotics up by 1 element

			int linecount = Information.UBound(Globals.s_labDrugs, 1) - 1;
			for (j = moveDrugNumber; j <= linecount; j++)
			{
				Globals.s_labDrugs[j] = Globals.s_labDrugs[j + 1];
				k = Globals.s_numPanels;
				for (i = 1; i <= k; i++)
				{
					Globals.s_drugPanels[i, j] = Globals.s_drugPanels[i, j + 1];
					Globals.s_drugPanelsSelective[i, j] = Globals.s_drugPanelsSelective[i, j + 1];
				}
			}

			// Clears the duplicated last slot before the array is shrunk.
			ref Drug labDrug = ref Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)];
			labDrug.TestMethod = Drug.TestCodes.Disk;
			labDrug.DiskPotency = string.Empty;
			labDrug.DrugGuideline = string.Empty;
			labDrug.DrugNameEnglish = string.Empty;
			labDrug.DrugName = string.Empty;
			labDrug.DrugCode = string.Empty;
			labDrug.DrugCodeCalnevio4 = string.Empty;
			labDrug.DrugCodeDisplay = string.Empty;
			labDrug.DrugNameCompleteEnglish = string.Empty;
			labDrug.DrugNameComplete = string.Empty;
			labDrug.DrugCodeComplete = string.Empty;
			labDrug.DrugCodeCompleteDisplay = string.Empty;
			labDrug.OldNcclsNumber = 0;
			labDrug.WhoListPosition = 0;
			labDrug.LowBreakpointDefault = 0f;
			labDrug.HighBreakpointDefault = 0f;

			k = Globals.s_numPanels;
			for (i = 1; i <= k; i++)
			{
				Globals.s_drugPanels[i, Information.UBound(Globals.s_labDrugs, 1)] = 0;
				Globals.s_drugPanelsSelective[i, Information.UBound(Globals.s_labDrugs, 1)] = 0;
			}

			// Remove the species-specific breakpoints of the removed antibiotic and renumber the others
			int lastBreakpoint = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1);
			for (j = lastBreakpoint; j >= 1; j--)
			{
				ref SpecialBreakpoint speciesBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[j];
				int breakpointDrugNumber = speciesBreakpoint.DrugNumber;
				if (breakpointDrugNumber > moveDrugNumber)
				{
					speciesBreakpoint.DrugNumber--;
				}
				else if (breakpointDrugNumber == moveDrugNumber)
				{
					for (int n = j, loopTo0 = lastBreakpoint - 1; n <= loopTo0; n++)
						Globals.s_configFileSpeciesSpecificBreakpoints[n] = Globals.s_configFileSpeciesSpecificBreakpoints[n + 1];

					ref SpecialBreakpoint lastSpeciesBreakpoint = ref Globals.s_configFileSpeciesSpecificBreakpoints[lastBreakpoint];
					lastSpeciesBreakpoint.OrganismCode = string.Empty;
					lastSpeciesBreakpoint.DrugNumber = 0;
					lastSpeciesBreakpoint.DrugCodeComplete = string.Empty;
					lastSpeciesBreakpoint.LowSpecial = 0f;
					lastSpeciesBreakpoint.HighSpecial = 0f;
					lastBreakpoint--;
				}
			}

			Array.Resize(ref Globals.s_configFileSpeciesSpecificBreakpoints, lastBreakpoint + 1);

			// Check whether we need to change any entries for profiles
			k = Information.UBound(Globals.s_profileNames, 1);
			for (i = 1; i <= k; i++)
			{
				// check if the drug has been selected in the profile and adjust if necessary
				int drugCount = Globals.s_numProfileDrugsTotal[i];
				for (j = 1; j <= drugCount; j++)
				{
					int profileDrugNumber = Globals.s_profileDrugs[i, j];

					switch (profileDrugNumber)
					{
						case var _ when profileDrugNumber < moveDrugNumber:
							{
								// okay "as is"
								break;
							}

						case var case1 when case1 == moveDrugNumber:
							{
								// move all subsequent drugs up by one position
								for (int n = j, loopTo = Globals.s_numProfileDrugsTotal[i] - 1; n <= loopTo; n++)
									Globals.s_profileDrugs[i, n] = Globals.s_profileDrugs[i, n + 1];
								// After the shift the last used slot is a duplicate, so it is set
								// to 0.
								Globals.s_profileDrugs[i, Globals.s_numProfileDrugsTotal[i]] = 0;

								// reduce primary/secondary drug count
								if (j <= Globals.s_numProfileDrugsPrimary[i])
									Globals.s_numProfileDrugsPrimary[i] = Globals.s_numProfileDrugsPrimary[i] - 1;

								// reduce primary+tertiary drug count
								Globals.s_numProfileDrugsTotal[i] = Globals.s_numProfileDrugsTotal[i] - 1;

								// back j so that the element after the one we removed will be proceeded; 
								// previous element has been resized out of existence
								j = j - 1;
								break;
							}

						case var _ when profileDrugNumber > moveDrugNumber:
							{
								Globals.s_profileDrugs[i, j] = Globals.s_profileDrugs[i, j] - 1;
								break;
							}

					}
				}
			}

			// redimension the matrices accordingly
			Array.Resize(ref Globals.s_labDrugs, Information.UBound(Globals.s_labDrugs, 1));

			// Slot 0 of `s_numProfileDrugsTotal` holds the total number of lab drugs.
			Globals.s_numProfileDrugsTotal[0] = Information.UBound(Globals.s_labDrugs, 1);

			// Re-created with one column fewer. Copying `Math.Min` of the two widths per row drops
			// the last column, which was zeroed above.
			var tempt = Globals.s_drugPanels;
			Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
			if (tempt != null)
			{
				for (int n = 0, loopTo1 = (tempt.Length / tempt.GetLength(1) - 1); n <= loopTo1; n++)
					Array.Copy(tempt, n * tempt.GetLength(1), Globals.s_drugPanels, n * Globals.s_drugPanels.GetLength(1), Math.Min(tempt.GetLength(1), Globals.s_drugPanels.GetLength(1)));
			}

			var tempa = Globals.s_profileDrugs;
			Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
			if (tempa != null)
			{
				for (int n = 0, loopTo2 = (tempa.Length / tempa.GetLength(1) - 1); n <= loopTo2; n++)
					Array.Copy(tempa, n * tempa.GetLength(1), Globals.s_profileDrugs, n * Globals.s_profileDrugs.GetLength(1), Math.Min(tempa.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
			}


			var tempk = Globals.s_drugPanelsSelective;
			Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
			if (tempk != null)
			{
				for (int n = 0, loopTo3 = (tempk.Length / tempk.GetLength(1) - 1); n <= loopTo3; n++)
					Array.Copy(tempk, n * tempk.GetLength(1), Globals.s_drugPanelsSelective, n * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(tempk.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
			}

			var templ = Globals.s_profileDrugs;
			Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
			if (templ != null)
			{
				for (int n = 0, loopTo4 = (templ.Length / templ.GetLength(1) - 1); n <= loopTo4; n++)
					Array.Copy(templ, n * templ.GetLength(1), Globals.s_profileDrugs, n * Globals.s_profileDrugs.GetLength(1), Math.Min(templ.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
			}

			// s_expertRulePanelsSelective
			Array.Resize(ref Globals.s_expertRulesAbxPanels, 21);

			// Update any rules that refer to the newly deleted / moved antibiotics
			RemoveAntibioticFromRules(ref Globals.s_expertRulesAlertCombined, ref moveDrugNumber);
			RemoveAntibioticFromRules(ref Globals.s_expertRulesAbxReporting, ref moveDrugNumber);

			// move the bar one up to the next drug that was selected
			LocalAbxList.Items.RemoveAt(removeRow);
			if (LocalAbxList.Items.Count == 0)
			{
				MoveLeftButton.Enabled = false;
			}
			else
			{
				if (removeRow <= LocalAbxList.Items.Count - 1)
				{
					LocalAbxList.SelectedIndex = removeRow;
				}
				else
				{
					LocalAbxList.SelectedIndex = LocalAbxList.Items.Count - 1;
				}

				LocalAbxList.SetSelected(LocalAbxList.SelectedIndex, true);
			}

			NumberOfAntibioticsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics + " = " + Information.UBound(Globals.s_labDrugs, 1);
		}
		
		/// <summary>
		/// Applies a drug removal to one rule array. In each number list of each rule, higher
		/// numbers drop by one and a match is removed: later entries move one left, entries equal
		/// to the removed number are not copied forward, the last slot is zeroed, j steps back to
		/// re-check, and the list shrinks by one.
		/// </summary>
		private void RemoveAntibioticFromRules(ref ExpertRule[] theRules, ref int theRuleDrugNumber)
		{
			bool OK;
			bool ruleConfigured;
			int loopTo = Information.UBound(theRules, 1);
			for (int k = 1; k <= loopTo; k++)
			{
				// `loopTo` was fixed at the start but rules can be deleted below, so k is checked
				// against the current size.
				if (k > Information.UBound(theRules, 1))
				{
					break;
				}

				// Recorded before any change, so a rule that was already empty is never deleted
				// here. Only a rule emptied by this removal is deleted.
				ruleConfigured = Information.UBound(theRules[k].DrugCriteriaSets, 1) > 0 || Information.UBound(theRules[k].AbxSelectiveReporting, 1) > 0 || Information.UBound(theRules[k].AbxChangeInterpretation, 1) > 0;

				int loopTo1 = Information.UBound(theRules[k].DrugCriteriaSets, 1);
				for (int i = 1; i <= loopTo1; i++)
				{
					OK = false;
					for (int j = 1, loopTo2 = Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1); j <= loopTo2; j++)
					{
						int abxNumberValue = theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber;
						if (abxNumberValue > theRuleDrugNumber)
						{
							theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteria[j].AntibioticNumber - 1;
						}
						else if (abxNumberValue == theRuleDrugNumber)
						{
							for (int n = j, loopTo3 = Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1) - 1; n <= loopTo3; n++)
							{
								int nextValue = theRules[k].DrugCriteriaSets[i].DrugCriteria[n + 1].AntibioticNumber;
								if (nextValue < theRuleDrugNumber)
									theRules[k].DrugCriteriaSets[i].DrugCriteria[n].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteria[n + 1].AntibioticNumber;
								else if (nextValue > theRuleDrugNumber)
									theRules[k].DrugCriteriaSets[i].DrugCriteria[n].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteria[n + 1].AntibioticNumber;
							}

							theRules[k].DrugCriteriaSets[i].DrugCriteria[Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1)].AntibioticNumber = 0;
							j--;
							OK = true;
						}
					}

					if (OK)
						Array.Resize(ref theRules[k].DrugCriteriaSets[i].DrugCriteria, Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteria, 1));

					OK = false;
					for (int j = 1, loopTo4 = Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1); j <= loopTo4; j++)
					{
						int abxNumberValue = theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber;
						if (abxNumberValue > theRuleDrugNumber)
						{
							theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[j].AntibioticNumber - 1;
						}
						else if (abxNumberValue == theRuleDrugNumber)
						{
							for (int n = j, loopTo5 = Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1) - 1; n <= loopTo5; n++)
							{
								int nextValue = theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[n + 1].AntibioticNumber;
								if (nextValue < theRuleDrugNumber)
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[n].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[n + 1].AntibioticNumber;
								else if (nextValue > theRuleDrugNumber)
									theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[n].AntibioticNumber = theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[n + 1].AntibioticNumber;
							}

							theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged[Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1)].AntibioticNumber = 0;
							j--;
							OK = true;
						}
					}

					if (OK)
						Array.Resize(ref theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, Information.UBound(theRules[k].DrugCriteriaSets[i].DrugCriteriaAbridged, 1));
				}

				OK = false;
				for (int j = 1, loopTo6 = Information.UBound(theRules[k].AbxSelectiveReporting, 1); j <= loopTo6; j++)
				{
					int abxNumberValue = theRules[k].AbxSelectiveReporting[j];
					if (abxNumberValue > theRuleDrugNumber)
					{
						theRules[k].AbxSelectiveReporting[j] = theRules[k].AbxSelectiveReporting[j] - 1;
					}
					else if (abxNumberValue == theRuleDrugNumber)
					{
						for (int n = j, loopTo7 = Information.UBound(theRules[k].AbxSelectiveReporting, 1) - 1; n <= loopTo7; n++)
						{
							int nextValue = theRules[k].AbxSelectiveReporting[n + 1];
							if (nextValue < theRuleDrugNumber)
								theRules[k].AbxSelectiveReporting[n] = theRules[k].AbxSelectiveReporting[n + 1];
							else if (nextValue > theRuleDrugNumber)
								theRules[k].AbxSelectiveReporting[n] = theRules[k].AbxSelectiveReporting[n + 1];
						}

						theRules[k].AbxSelectiveReporting[Information.UBound(theRules[k].AbxSelectiveReporting, 1)] = 0;
						j--;
						OK = true;
					}
				}

				if (OK)
					Array.Resize(ref theRules[k].AbxSelectiveReporting, Information.UBound(theRules[k].AbxSelectiveReporting, 1));

				OK = false;
				for (int j = 1, loopTo8 = Information.UBound(theRules[k].AbxChangeInterpretation, 1); j <= loopTo8; j++)
				{
					int abxNumberValue = theRules[k].AbxChangeInterpretation[j];
					if (abxNumberValue > theRuleDrugNumber)
					{
						theRules[k].AbxChangeInterpretation[j] = theRules[k].AbxChangeInterpretation[j] - 1;
					}
					else if (abxNumberValue == theRuleDrugNumber)
					{
						for (int n = j, loopTo9 = Information.UBound(theRules[k].AbxChangeInterpretation, 1) - 1; n <= loopTo9; n++)
						{
							int nextValue = theRules[k].AbxChangeInterpretation[n + 1];
							if (nextValue < theRuleDrugNumber)
								theRules[k].AbxChangeInterpretation[n] = theRules[k].AbxChangeInterpretation[n + 1];
							else if (nextValue > theRuleDrugNumber)
								theRules[k].AbxChangeInterpretation[n] = theRules[k].AbxChangeInterpretation[n + 1];
						}

						theRules[k].AbxChangeInterpretation[Information.UBound(theRules[k].AbxChangeInterpretation, 1)] = 0;
						j--;
						OK = true;
					}
				}

				if (OK)
					Array.Resize(ref theRules[k].AbxChangeInterpretation, Information.UBound(theRules[k].AbxChangeInterpretation, 1));

				// The rule counts as empty when it has no criteria sets or its first set has no
				// criteria, and both the selective-reporting and change-interpretation lists are
				// empty.
				if (Information.UBound(theRules[k].DrugCriteriaSets, 1) == 0)
				{
					OK = true;
				}
				else
				{
					OK = Information.UBound(theRules[k].DrugCriteriaSets[1].DrugCriteria, 1) == 0;
				}

				// Deleting shifts the later rules up, steps k back so the rule moved into slot k
				// is checked next, and shrinks the array by one.
				if (ruleConfigured && OK && Information.UBound(theRules[k].AbxSelectiveReporting, 1) == 0 && Information.UBound(theRules[k].AbxChangeInterpretation, 1) == 0)
				{
					// if there is no operations to perform then delete row, move up succeeding rows by 1 line
					for (int i = k, loopTo10 = Information.UBound(theRules, 1) - 1; i <= loopTo10; i++)
						theRules[i] = theRules[i + 1];
					// set (k) back 1 row since it will no have the value of the next row
					k = k - 1;
					// decrement by 1 the matrix size since one row has been deleted
					Array.Resize(ref theRules, Information.UBound(theRules, 1));
				}
			}
		}
				
		/// <summary>
		/// Combo item i is read as `s_breakpointReferences[i + 1]`, because that array is 1-based.
		/// Only the breakpoint arrays are reloaded; the lists and grid keep their items.
		/// </summary>
		private void AbxGuidelinesTextCombobox_Leave(object eventSender, EventArgs eventArgs)
		{
			var combo = (ComboBox)eventSender;
			int ipos = combo.SelectedIndex;
			string lexerbreakpoint = Globals.s_breakpointReferences[ipos+1].GuidelinesVariable;
			LoadGlobalBreakpoints(ref lexerbreakpoint);
		}

		private void BreakpointsButton_Click(object eventSender, EventArgs eventArgs)
		{
			using (var breakpointForm = new LaboratoryBreakpointConfiguration())
				TorroTec.FormHelper.ShowModalChild(this, breakpointForm);
		}

		private void OkButton_Click(object eventSender, EventArgs eventArgs)
		{
			Close();
		}

		/// <summary>
		/// Edits a user-defined drug in place; the button is enabled only for such codes, see
		/// `LocalAbxList_SelectedIndexChanged`. The fields are passed by ref to the dialog, so the
		/// code and method it is given are the drug's own. Name and potency are read back after it
		/// closes.
		/// </summary>
		private void EditAntibioticButton_Click(object eventSender, EventArgs eventArgs)
		{
			int LocalAbxIndex = LocalAbxList.SelectedIndex + 1;

			if (!(LocalAbxIndex == 0))
			{
				if (LocalAbxList.Items.Count == 0)
				{
				}
				else
				{
					ref Drug labDrug = ref Globals.s_labDrugs[LocalAbxIndex];

					using (frmUserDefinedAntibiotic form = new frmUserDefinedAntibiotic())
					{
						form.EditAntibiotic(ref labDrug.DrugCode, ref labDrug.DrugName, ref labDrug.DiskPotency, ref labDrug.TestMethod);
						TorroTec.FormHelper.ShowModalChild(this, form);
						form.RetrieveFormOptions(ref labDrug.DrugName, ref labDrug.DiskPotency);
					}

					// For an edited drug the English name is replaced by the edited name. The
					// display code is set to the padded complete code, not to a separate display
					// code.
					labDrug.DrugNameEnglish = labDrug.DrugName;
					bool PadCodes = true;
					labDrug.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(labDrug.DrugCode, labDrug.DrugGuideline, labDrug.TestMethod, labDrug.DiskPotency, PadCodes);
					labDrug.DrugCodeCompleteDisplay = labDrug.DrugCodeComplete;
					labDrug.DrugNameCompleteEnglish = modConfigurationRoutines.MakeDrugNameComplete(ref labDrug.DrugNameEnglish, ref labDrug.DrugGuideline, ref labDrug.TestMethod, ref labDrug.DiskPotency);
					labDrug.DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref labDrug.DrugName, ref labDrug.DrugGuideline, ref labDrug.TestMethod, ref labDrug.DiskPotency);
					// Rebuilds the list line with a 12-character code field so the row shows the
					// edited values.
					string replacementString = Strings.Left(labDrug.DrugCodeComplete + Strings.Space(12), 12) + "\t" + labDrug.DrugName;
					LocalAbxList.Items[LocalAbxList.SelectedIndex] = replacementString;
					LocalAntibioticLabel.Text = Globals.s_labDrugs[LocalAbxIndex].DrugNameComplete;
				}
			}
		}

		/// <summary>
		/// Moves every selected row one place down, together with its lab drug, panel columns,
		/// species breakpoints, profile entries and rule references. Rows are handled from the
		/// bottom up, so a selected block moves as one unit: with rows 1 and 2 selected of 0..4,
		/// row 2 swaps with 3 first, then row 1 with 2.
		/// </summary>
		private void MoveDownButton_Click(object eventSender, EventArgs eventArgs)
		{
			int j;
			int k;
			string TempString;
			bool goodRowCount;
			int minSel;
			int panNum;

			#region Determine which antibiotics can be moved based on step size
			//Determine how many items the user can move the selected indices
			int moveRow = 0;
			ref ListBox withEventsField_LocalAbxList = ref LocalAbxList;
			int BottomSelectedRow = withEventsField_LocalAbxList.Items.Count - 1;
			
			// TopRow ends at the lowest unselected row. Selected rows below it are already packed
			// at the bottom and cannot move, so they are skipped. If every row is selected, nothing moves.
			int TopRow = -1;
			for (int i = withEventsField_LocalAbxList.Items.Count - 1; i >= 0; i--)
			{
				if (!withEventsField_LocalAbxList.GetSelected(i))
				{
					TopRow = i;
					break;
				}
			}

			// Starts `BottomSelectedRow` at the last row, so when nothing moves the selection
			// falls to the last row.
			for (int i = withEventsField_LocalAbxList.Items.Count - 1; i >= 0; i--)
			{
				if (withEventsField_LocalAbxList.GetSelected(i) && i < TopRow)
				{
					if (moveRow == 0)
					{
						// Records the lowest movable selected row, which is the first one met
						// going upward.
						BottomSelectedRow = i;
						moveRow = 1;
					}
					// only move the selected item if it isn't already at the top of the list
					// and it isn't already after a selected item
					// move the antibiotic and profiles arrays
					// first locate where it currently is
					//Insert
					int ind = i + 1;
					Drug temp = Globals.s_labDrugs[ind];
					Globals.s_labDrugs[ind] = Globals.s_labDrugs[ind + 1];
					Globals.s_labDrugs[ind + 1] = temp;

					int numPan = Globals.s_numPanels;
					// For each panel, the positive entries give the order of drugs in that panel.
					// `goodRowCount` turns true when that order is not ascending in list order.
					for (j = 1; j <= numPan; j++)
					{
						goodRowCount = false;
						minSel = 0;
						
						int lastInd = Information.UBound(Globals.s_labDrugs, 1);
						for (k = 1; k <= lastInd; k++)
						{
							if (Globals.s_drugPanels[j, k] > 0)
							{
								if (Globals.s_drugPanels[j, k] < minSel)
								{
									goodRowCount = true;
									break;
								}
								else
								{
									minSel = Globals.s_drugPanels[j, k];
								}
							}
						}

						modConfigurationRoutines.SwapValues(ref Globals.s_drugPanels[j, ind], ref Globals.s_drugPanels[j, ind + 1]);

						modConfigurationRoutines.SwapValues(ref Globals.s_drugPanelsSelective[j, ind], ref Globals.s_drugPanelsSelective[j, ind + 1]);

						// When the panel order followed list order, the positive entries are
						// renumbered 1, 2, 3 after the swap so they keep following it. Values
						// [1,2,0] with drug 1 moved down become [2,1,0] and then [1,2,0]. A
						// custom, non-ascending order is left as swapped.
						if (!goodRowCount)
						{
							panNum = 0;
							lastInd = Information.UBound(Globals.s_labDrugs, 1);
							for (k = 1; k <= lastInd; k++)
							{
								if (Globals.s_drugPanels[j, k] > 0)
								{
									panNum = panNum + 1;
									if (Globals.s_drugPanels[j, k] > 0)
									{
										Globals.s_drugPanels[j, k] = panNum;
									}
								}
							}
						}
					}

					// remap special breakpoints
					int lastIdx = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1);
					// Species-specific breakpoints swap drug numbers `ind` and `ind + 1` so they
					// stay with their drugs.
					for (j = 1; j <= lastIdx; j++)
					{
						int abxNumberValue = Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber;
						
						if (abxNumberValue == ind)
						{
							Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber = ind + 1;
						}
						else if (abxNumberValue == ind + 1)
						{
							Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber = ind;
						}
					}

					// profiles
					int numProfiles = Information.UBound(Globals.s_profileNames, 1);
					// Profile entries swap the two drug numbers the same way, within each
					// profile's used slots.
					for (j = 1; j <= numProfiles; j++)
					{
						int drugs = Globals.s_numProfileDrugsTotal[j];
						for (k = 1; k <= drugs; k++)
						{
							int prof = Globals.s_profileDrugs[j, k];

							if(prof == ind)
							{
								Globals.s_profileDrugs[j, k] = ind + 1;
							}
							else if(prof == ind+1)
							{
								Globals.s_profileDrugs[j, k] = ind;
							}
						}
					}

					// rules
					MoveAntibioticInRulesDown(ref Globals.s_expertRulesAlertCombined, ref ind);
					MoveAntibioticInRulesDown(ref Globals.s_expertRulesAbxReporting, ref ind);

					// local antibiotics list
					TempString = LocalAbxList.Items[i].ToString();
					LocalAbxList.Items[i] = LocalAbxList.Items[i + 1];
					LocalAbxList.Items[i + 1] = TempString;

					LocalAbxList.SetSelected(i + 1, true);
					LocalAbxList.SetSelected(i, false);
				}
			}
			#endregion
			
			// set the label to the drug user last moved
			if (BottomSelectedRow < LocalAbxList.Items.Count - 2)
			{
				LocalAbxList.SelectedIndex = BottomSelectedRow + 1;
			}
			else
			{
				if (LocalAbxList.Items.Count > 0)
				{
					LocalAbxList.SelectedIndex = LocalAbxList.Items.Count - 1;
				}
			}
		}

		private void RemoveAntibioticViaDeleteKey(object s, KeyEventArgs e)
		{
			// Delete and Backspace both remove the drug. The key press is suppressed so the list
			// does not act on the key as well.
			if (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)
			{
			    e.SuppressKeyPress = true;
			    e.Handled = true;

				RemoveAntibioticFromList();
			}
		}

		private void MoveLeftButton_Click(object eventSender, EventArgs eventArgs)
		{
			RemoveAntibioticFromList();
		}

		/// <summary>
		/// Enter in the grid goes through the right-move button, so it adds the current row the
		/// same way a click does.
		/// </summary>
		private void AddAntibioticViaEnterKey(object s, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				e.SuppressKeyPress = true;
				e.Handled = true;

				MoveRightButton.PerformClick();
			}
		}

		private void MoveRightButton_Click(object eventSender, EventArgs eventArgs)
		{
			AddAntibioticToList();
		}

		/// <summary>
		/// Mirror of `MoveDownButton_Click`. `TopRow` is the first unselected row from the top, and
		/// selected rows below it move up one place, handled top-down so a selected block moves as
		/// one unit. When all rows are selected `TopRow` is the last row and nothing moves.
		/// </summary>
		private void MoveUpButton_Click(object eventSender, EventArgs eventArgs)
		{
			int k;
			string TempString;
			int putAssign = 0;
			bool goodRowCount;

			int moveRow = 0, TopRow;

			TopRow = LocalAbxList.Items.Count - 1;
			for (int n = 0; n <= LocalAbxList.Items.Count - 1; n++)
			{
				if (!LocalAbxList.GetSelected(n))
				{
					TopRow = n;
					break;
				}
			}

			for (int minSel, n = 0; n <= LocalAbxList.Items.Count - 1; n++)
			{
				if (LocalAbxList.GetSelected(n) && n > TopRow)
				{
					if (moveRow == 0)
					{
						// Records the first moved row. Since `n > TopRow >= 0`, a moved row is
						// never row 0, so `putAssign - 1` is its new index.
						putAssign = n;
						moveRow = 1;
					}

					int lastInd, ind;
					// only move the selected item if it isn't already at the top of the list
					// and it isn't already after a selected item
					// move the antibiotic and profiles arrays
					// first locate where it currently is
					//Insert
					ind = n + 1;
					Drug temp = Globals.s_labDrugs[ind];
					Globals.s_labDrugs[ind] = Globals.s_labDrugs[ind - 1];
					Globals.s_labDrugs[ind - 1] = temp;

					// Uses the same panel rule as moving down: an ascending panel order is
					// renumbered after the swap, and a custom order is kept.
					for (int panNum, numPan = Globals.s_numPanels, m = 1; m <= numPan; m++)
					{
						goodRowCount = false;
						minSel = 0;
						lastInd = Information.UBound(Globals.s_labDrugs, 1);
						for (k = 1; k <= lastInd; k++)
						{
							if (Globals.s_drugPanels[m, k] > 0)
							{
								if (Globals.s_drugPanels[m, k] < minSel)
								{
									goodRowCount = true;
									break;
								}
								else
								{
									minSel = Globals.s_drugPanels[m, k];
								}
							}
						}

						modConfigurationRoutines.SwapValues(ref Globals.s_drugPanels[m, ind], ref Globals.s_drugPanels[m, ind - 1]);

						modConfigurationRoutines.SwapValues(ref Globals.s_drugPanelsSelective[m, ind], ref Globals.s_drugPanelsSelective[m, ind - 1]);

						if (!goodRowCount)
						{
							panNum = 0;
							lastInd = Information.UBound(Globals.s_labDrugs, 1);
							for (k = 1; k <= lastInd; k++)
							{
								if (Globals.s_drugPanels[m, k] > 0)
								{
									panNum = panNum + 1;
									if (Globals.s_drugPanels[m, k] > 0)
									{
										Globals.s_drugPanels[m, k] = panNum;
									}
								}
							}
						}
					}

					// remap special breakpoints
					int upperOutputIndex = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1);
					for (int j = 1, loopTo = upperOutputIndex; j <= loopTo; j++)
					{
						int abxNumberValue = Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber;
						if (abxNumberValue == ind)
						{
							Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber = ind - 1;
						}
						else if (abxNumberValue == ind - 1)
						{
							Globals.s_configFileSpeciesSpecificBreakpoints[j].DrugNumber = ind;
						}
					}

					// profiles
					int alteredProf;
					int lastIdx = Information.UBound(Globals.s_profileNames, 1);
					for (int j = 1, lastDrugNum; j <= lastIdx; j++)
					{
						lastDrugNum = Globals.s_numProfileDrugsTotal[j];
						
						for (alteredProf = 1; alteredProf <= lastDrugNum; alteredProf++)
						{
							int prof = Globals.s_profileDrugs[j, alteredProf];
							if (prof == ind)
							{
								Globals.s_profileDrugs[j, alteredProf] = ind - 1;
							}
							else if(prof == ind-1)
							{
								Globals.s_profileDrugs[j, alteredProf] = ind;
							}
						}
					}

					// rules
					MoveAntibioticsInRulesUp(ref Globals.s_expertRulesAlertCombined, ref ind);
					MoveAntibioticsInRulesUp(ref Globals.s_expertRulesAbxReporting, ref ind);
					TempString = LocalAbxList.Items[n].ToString();
					LocalAbxList.Items[n] = LocalAbxList.Items[n - 1];
					LocalAbxList.Items[n - 1] = TempString;

					LocalAbxList.SetSelected(n - 1, true);
					LocalAbxList.SetSelected(n, false);
				}
			}

			// When nothing moved `putAssign` is still 0, and the first row is selected instead.
			if (putAssign >= 1)
			{
				LocalAbxList.SelectedIndex = putAssign - 1;
			}
			else
			{
				if (LocalAbxList.Items.Count > 0)
				{
					LocalAbxList.SelectedIndex = 0;
				}
			}
		}

		/// <summary>
		/// The dialog gets the current panel and rule arrays. Only on OK does `RetrieveFormOptions`
		/// write new arrays back into the globals by ref; cancel leaves them unchanged. Any
		/// exception goes to `SystemErrorHandler` instead of closing the form.
		/// </summary>
		private void PanelsButton_Click(object eventSender, EventArgs eventArgs)
		{

			try
			{
				using (var drugPanelForm = new AntibioticPanels(Globals.s_drugPanels, Globals.s_drugPanelsSelective, Globals.s_expertRulesAbxPanels, Globals.s_expertRulesAbxReporting))
				{
					// show modal
					if (TorroTec.FormHelper.ShowModalChild(this, drugPanelForm) == DialogResult.OK)
					{
						drugPanelForm.RetrieveFormOptions(ref Globals.s_drugPanels, ref Globals.s_drugPanelsSelective, ref Globals.s_expertRulesAbxPanels, ref Globals.s_expertRulesAbxReporting);
					}
				}
			}
			catch (Exception ex)
			{
				bool bError = false;
				modMiscellaneous.SystemErrorHandler(ex, "PanelsButton_Click", "AntibioticConfigurationForm", false, ref bError);
			}
		}

		/// <summary>
		/// Prints the lab drugs' default breakpoints and the species-specific breakpoints, in
		/// separate disk and MIC/Etest sections. The user confirms page setup and printer first,
		/// and the print goes through `PrintDataContainer` and `PrintHelperXY`.
		/// </summary>
		private void PrintBreakpointsButton_Click(object eventSender, EventArgs eventArgs)
		{
			// Break if there is nothing to print

			if(Information.UBound(Globals.s_labDrugs, 1) == 0) return;

			try
			{
				using (var font1 = Globals.s_clinicalReportFormat.DataFieldsFont.Font)
				{
					using (var doc1 = new System.Drawing.Printing.PrintDocument())
					{
						// initialize the print document
						doc1.DocumentName = DateTime.Now.ToString("d-MMM-yyyy");
						doc1.DefaultPageSettings.Landscape = false;
						var PrintSetup1 = new PageSetupDialog();
						try
						{
							PrintSetup1.Document = doc1;
							// `Margins` values are in hundredths of an inch, so 50 is half an inch
							// on each side before the page setup dialog opens.
							Margins m = PrintSetup1.PageSettings.Margins;
							m.Top = 50;
							m.Bottom = 50;
							m.Left = 50;
							m.Right = 50;
							// show the dialog box
							if (PrintSetup1.ShowDialog() == DialogResult.OK)
							{
								doc1.DefaultPageSettings = PrintSetup1.PageSettings;
								using (PrintDialog printDialog = new PrintDialog())
								{
									printDialog.UseEXDialog = false;
									printDialog.Document = doc1;
									// show the dialog box
									if (printDialog.ShowDialog() == DialogResult.OK)
									{
										// assign the chosen printer
										doc1.PrinterSettings = printDialog.PrinterSettings;
										float fontYAdvance = font1.Height;
										// Used by `PrintDataContainer` for measuring text. The
										// page unit is set to inches, and the graphics is disposed
										// after `Print`.
										System.Drawing.Graphics measurementGraphics = doc1.PrinterSettings.CreateMeasurementGraphics();
										measurementGraphics.PageUnit = System.Drawing.GraphicsUnit.Inch;
										System.Drawing.StringFormat stringFormat1 = System.Drawing.StringFormat.GenericTypographic;
										stringFormat1.FormatFlags |= System.Drawing.StringFormatFlags.MeasureTrailingSpaces;
										var printData = new PrintDataContainer(measurementGraphics, (RectangleF)doc1.DefaultPageSettings.Bounds, font1, stringFormat1,
											doc1.DefaultPageSettings.Margins.Top, doc1.DefaultPageSettings.Margins.Bottom, doc1.DefaultPageSettings.Margins.Left, doc1.DefaultPageSettings.Margins.Right, Globals.s_clinicalReportFormat.LogoFile);
										bool defDrugs = default;
										bool whoDrugs = default;
										bool exitEarly = false;
										bool displayed = false;
										// `whoDrugs` enables the disk sections and `defDrugs` the
										// MIC/Etest sections.
										modConfigurationRoutines.GetTestMethods(ref whoDrugs, ref defDrugs, ref exitEarly);

										printData.AddString(TorroTec.TorroTec_Resources.Resources.Laboratory + " = " + Globals.Laboratory.LaboratoryName, PrintDataContainer.Justification.Center, new Font(font1, FontStyle.Bold));
										printData.NewLine();

										printData.AddString(DateTime.Now.ToInvarientString("d-MMM-yyyy   HH:mm"), PrintDataContainer.Justification.Center, new Font(font1, FontStyle.Bold));
										printData.NewLine();
										printData.NewLine();

										// Column Placement settings
										float maxLength = doc1.DefaultPageSettings.Bounds.Width - doc1.DefaultPageSettings.Margins.Left - doc1.DefaultPageSettings.Margins.Right;
										// Column widths are fractions of the printable width,
										// taken as page width minus the left and right margins. For a
										// width of 850 with margins of 50, maxLength 750 gives
										// 125, 187.5 and 250, and the name column gets 250 + 187.5
										// - 125 = 312.5.
										float quarterLength = maxLength / 6f;
										float halfLengthLarge = maxLength / 4f;
										float halfLengthSmall = maxLength / 3f;
										float halfLengthParenthetical = maxLength / 3f + halfLengthLarge - halfLengthSmall / 2;

										if (whoDrugs == true)
										{
											// `Skip(1)` drops the unused slot 0. Disk drugs are
											// printed in order of their complete name.
											Drug[] diskDrugs = (from d in Globals.s_labDrugs.Skip(1) where d.TestMethod == Drug.TestCodes.Disk orderby d.DrugNameComplete select d).ToArray();
											#region Gen-Printing Disk diffusion breakpoints
											for (int rw = 0, loopTo = diskDrugs.Count() - 1; rw <= loopTo; rw++)
											{
												// The section heading and column titles are written
												// only before the first row, so an empty section
												// prints nothing.
												if (rw == 0)
												{
													displayed = true;
													printData.AddString(TorroTec.TorroTec_Resources.Resources.DiskDiffusionBreakpoints, PrintDataContainer.Justification.Left, new Font(font1, FontStyle.Bold));
													printData.NewLine();
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Code, PrintDataContainer.Justification.Left, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.AntibioticName, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthParenthetical);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Breakpoints, PrintDataContainer.Justification.ThreeFourths_LeftJustified, null, halfLengthLarge);
													printData.NewLine();
													printData.AddPageBreak();
												}

												Drug targetDrug = diskDrugs[rw];

												printData.AddString(targetDrug.DrugCodeComplete, PrintDataContainer.Justification.Left, null, halfLengthSmall);
												printData.AddString(targetDrug.DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthParenthetical);
												printData.AddString(modConfigurationRoutines.FormatBreakpoints(targetDrug.LowBreakpointDefault, targetDrug.HighBreakpointDefault, targetDrug.TestMethod, "General", false), PrintDataContainer.Justification.ThreeFourths_LeftJustified, null, halfLengthLarge);
												if (rw < diskDrugs.Count() - 1)
													printData.NewLine();
											}

											// Each breakpoint's `DrugNumber` indexes `s_labDrugs`
											// to get its method and name. Rows are sorted by
											// translated organism name, then drug name, then site
											// of infection.
											SpecialBreakpoint[] sbpsDisks = (from s in Globals.s_configFileSpeciesSpecificBreakpoints.Skip(1)
																			 where Globals.s_labDrugs[s.DrugNumber].TestMethod == Drug.TestCodes.Disk
																			 orderby DynamicTranslator.Organism(modConfigurationRoutines.MatchOrganismCodeQuick(s.OrganismCode)), Globals.s_labDrugs[s.DrugNumber].DrugName, s.SiteOfInfection
																			 select s).ToArray();

											for (int rw = 0, loopTo1 = sbpsDisks.Count() - 1; rw <= loopTo1; rw++)
											{
												if (rw == 0)
												{
													// `displayed` records whether an earlier section
													// printed, so a new page starts only between
													// sections, never before the first one.
													if (displayed == true)
													{
														printData.NewPage();
													}
													displayed = true;
													printData.AddString(TorroTec.TorroTec_Resources.Resources.DiskDiffusionSpeciesSpecificBreakpoints, PrintDataContainer.Justification.Left, new Font(font1, FontStyle.Bold));
													printData.NewLine();
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Organism, PrintDataContainer.Justification.Left, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Antibiotic, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Breakpoints, PrintDataContainer.Justification.TwoThirds_LeftJustified, null, quarterLength);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.SiteOfInfection, PrintDataContainer.Justification.Right, null, quarterLength);
													printData.NewLine();
													printData.AddPageBreak();
												}

												SpecialBreakpoint sbp = sbpsDisks[rw];

												printData.AddString(DynamicTranslator.Organism(modConfigurationRoutines.MatchOrganismCodeQuick(sbp.OrganismCode)), PrintDataContainer.Justification.Left, null, halfLengthSmall);
												printData.AddString(Globals.s_labDrugs[sbp.DrugNumber].DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthSmall);
												printData.AddString(modConfigurationRoutines.FormatBreakpoints(sbp.LowSpecial, sbp.HighSpecial, Globals.s_labDrugs[sbp.DrugNumber].TestMethod, sbp.BreakpointType, !string.IsNullOrEmpty(sbp.SDD_Range)), PrintDataContainer.Justification.TwoThirds_LeftJustified, null, quarterLength);
												printData.AddString(sbp.SiteOfInfection, PrintDataContainer.Justification.Right, null, quarterLength);
												if (rw < sbpsDisks.Count() - 1)
													printData.NewLine();
											}
											#endregion
										}

										// MIC and Etest breakpoints 
										if (defDrugs == true)
										{
											// MIC and Etest drugs share one section, sorted by
											// complete name and then by method, so the two entries
											// for the same drug sit together.
											Drug[] micEtestDrugs = (from d in Globals.s_labDrugs.Skip(1) where d.TestMethod == Drug.TestCodes.Micro || d.TestMethod == Drug.TestCodes.ETest orderby d.DrugNameComplete, d.TestMethod select d).ToArray();
											#region Gen-Printing MIC / Etest breakpoints
											for (int rw = 0, loopTo2 = micEtestDrugs.Count() - 1; rw <= loopTo2; rw++)
											{
												if (rw == 0)
												{
													if (displayed == true)
													{
														printData.NewPage();
													}
													displayed = true;
													printData.AddString(TorroTec.TorroTec_Resources.Resources.MICBreakpoints, PrintDataContainer.Justification.Left, new Font(font1, FontStyle.Bold));
													printData.NewLine();
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Code, PrintDataContainer.Justification.Left, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.AntibioticName, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthParenthetical);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Breakpoints, PrintDataContainer.Justification.ThreeFourths_LeftJustified, null, halfLengthLarge);
													printData.NewLine();
													printData.AddPageBreak();
												}

												Drug targetDrug = micEtestDrugs[rw];

												printData.AddString(targetDrug.DrugCodeComplete, PrintDataContainer.Justification.Left, null, halfLengthSmall);
												printData.AddString(targetDrug.DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthParenthetical);
												printData.AddString(modConfigurationRoutines.FormatBreakpoints(targetDrug.LowBreakpointDefault, targetDrug.HighBreakpointDefault, targetDrug.TestMethod, "General", false), PrintDataContainer.Justification.ThreeFourths_LeftJustified, null, halfLengthLarge);
												if (rw < micEtestDrugs.Count() - 1)
													printData.NewLine();
											}

											SpecialBreakpoint[] sbpsMicEtest = (from s in Globals.s_configFileSpeciesSpecificBreakpoints.Skip(1)
																				where Globals.s_labDrugs[s.DrugNumber].TestMethod == Drug.TestCodes.Micro || Globals.s_labDrugs[s.DrugNumber].TestMethod == Drug.TestCodes.ETest
																				orderby DynamicTranslator.Organism(modConfigurationRoutines.MatchOrganismCodeQuick(s.OrganismCode)), Globals.s_labDrugs[s.DrugNumber].DrugName, Globals.s_labDrugs[s.DrugNumber].TestMethod, s.SiteOfInfection
																				select s).ToArray();

											for (int rw = 0, loopTo3 = sbpsMicEtest.Count() - 1; rw <= loopTo3; rw++)
											{
												if (rw == 0)
												{
													if (displayed == true)
													{
														printData.NewPage();
													}
													displayed = true;
													printData.AddString(TorroTec.TorroTec_Resources.Resources.MICspeciesSpecificBreakpoints, PrintDataContainer.Justification.Left, new Font(font1, FontStyle.Bold));
													printData.NewLine();
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Organism, PrintDataContainer.Justification.Left, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Antibiotic, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthSmall);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.Breakpoints, PrintDataContainer.Justification.TwoThirds_LeftJustified, null, quarterLength);
													printData.AddString(TorroTec.TorroTec_Resources.Resources.SiteOfInfection, PrintDataContainer.Justification.Right, null, quarterLength);
													printData.NewLine();
													printData.AddPageBreak();
												}

												SpecialBreakpoint sbp = sbpsMicEtest[rw];
												string testMethod = Globals.s_labDrugs[sbp.DrugNumber].TestMethod == Drug.TestCodes.Micro
													? $" {TorroTec.TorroTec_Resources.Resources.MIC}"
													: $" {TorroTec.TorroTec_Resources.Resources.Etest}";
												printData.AddString(DynamicTranslator.Organism(modConfigurationRoutines.MatchOrganismCodeQuick(sbp.OrganismCode)), PrintDataContainer.Justification.Left, null, halfLengthSmall);
												printData.AddString(Globals.s_labDrugs[sbp.DrugNumber].DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, null, halfLengthSmall);
												printData.AddString(modConfigurationRoutines.FormatBreakpoints(sbp.LowSpecial, sbp.HighSpecial, Globals.s_labDrugs[sbp.DrugNumber].TestMethod, sbp.BreakpointType, !string.IsNullOrEmpty(sbp.SDD_Range)), PrintDataContainer.Justification.TwoThirds_LeftJustified, null, quarterLength);
												printData.AddString(sbp.SiteOfInfection, PrintDataContainer.Justification.Right, null, quarterLength);
												if (rw < sbpsMicEtest.Count() - 1)
													printData.NewLine();
											}
											#endregion
										}

										// `PrintHelperXY` draws the prepared content page by page
										// from `PrintPage`. The completion handler is attached
										// only outside batch mode.
										var pd = new PrintHelperXY(printData);
										doc1.PrintPage += pd.Print_This_Page;
										if (!Globals.s_batchMode)
											doc1.EndPrint += TorroTec.PrintLibrary.PrintCompleted_EventHandler;
										doc1.Print();
										measurementGraphics.Dispose();
									}
								}
							}
						}
						finally
						{
							PrintSetup1?.Dispose();
						}
					}
				}
			}
			catch (Exception ex)
			{
				bool bError = false;
				modMiscellaneous.SystemErrorHandler(ex, "PrintBreakpointsButton_Click", "AntibioticConfigurationForm", false, ref bError);
			}
			finally
			{
				// Runs on every exit path, including errors and cancelled dialogs, so the cursor
				// is always reset.
				Cursor = Cursors.Arrow;
			}
		}

		private void ProfilesButton_Click(object eventSender, EventArgs eventArgs)
		{
			using (ProfileConfiguration form = new ProfileConfiguration())
				TorroTec.FormHelper.ShowModalChild(this, form);
        }

		/// <summary>
		/// Order matters here. Setting a radio button raises CheckedChanged, which calls
		/// CreateSearchView while CalnevioAbxList is still empty, so that call returns at once. The
		/// call at the end, after LoadGlobalBreakpoints has filled the list, builds the grid.
		/// </summary>
		private void LoadHandler(object eventSender, EventArgs eventArgs)
		{

			WindowState = FormWindowState.Normal;

			// Fills the visible list from the existing lab drugs, one row per slot from 1, with a
			// 14-character code field.
			ListBox withEventsField_LocalAbxList = LocalAbxList;
			int linecount = Information.UBound(Globals.s_labDrugs, 1);
			for (int j = 1; j <= linecount; j++)
			{
				withEventsField_LocalAbxList.Items.Add(Strings.Left(Globals.s_labDrugs[j].DrugCodeCompleteDisplay + Strings.Space(14), 14) + "\t" + Globals.s_labDrugs[j].DrugName);
			}

			NumberOfAntibioticsLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfAntibiotics + " = " + Information.UBound(Globals.s_labDrugs, 1);
			AntibioticSearchTextBox.Text = string.Empty;
			LocalAntibioticLabel.Text = string.Empty;
			var guidelineBox = AbxGuidelinesTextComboBox;
			// The helper takes the combo by ref, so the field is reassigned from the local
			// afterwards.
			modConfigurationRoutines.FillAntibioticGuidelines(ref guidelineBox);
			AbxGuidelinesTextComboBox = guidelineBox;
			// `Count()` includes slot 0, so more than 1 means at least one lab drug. The first
			// drug's method picks the starting radio button, and an empty list starts on disk.
			if (Globals.s_labDrugs.Count() > 1)
			{
				switch (Globals.s_labDrugs[1].TestMethod)
				{

					case Drug.TestCodes.Disk:
						{
							DiskOptionRadioButton.Checked = true;
							break;
						}

					case Drug.TestCodes.Micro:
						{
							MicOptionRadioButton.Checked = true;
							break;
						}

					case Drug.TestCodes.ETest:
						{
							EtestOptionRadioButton.Checked = true;
							break;
						}
				}
			}
			else
			{
				DiskOptionRadioButton.Checked = true;
			}

			// The combo index is shifted by one to match the 1-based reference array, the same way
			// as in the `Leave` handler.
			string lexerbreakpoint = Globals.s_breakpointReferences[AbxGuidelinesTextComboBox.SelectedIndex + 1].GuidelinesVariable;
			LoadGlobalBreakpoints(ref lexerbreakpoint);

			CreateSearchView(DiskOptionRadioButton.Checked);
			SearchableDataGridView.Select();
		}

		/// <summary>
		/// Saves the guidelines and test method of the first drug as the laboratory defaults. The
		/// ref local writes straight into `Globals.Laboratory`. With no drugs the literal guideline
		/// code and method 0 are stored instead.
		/// </summary>
		private void FormClosedHandler(object eventSender, FormClosedEventArgs eventArgs)
		{
			// Save the guidelines and test method of the first antibiotic as the laboratory defaults

            ref var lab = ref Globals.Laboratory;
            if (Information.UBound(Globals.s_labDrugs, 1) >= 1)
			{
				lab.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
				lab.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
			}
			else
			{
				lab.BreakpointReference = "CLSI";
				lab.DefaultTestMethod = 0;
			}


		}


		private void LocalAbxList_DoubleClick(object sender, EventArgs e)
		{
			RemoveAntibioticFromList();
		}

		/// <summary>
		/// With no selection, `SelectedIndex` is -1 and the index lands on slot 0.
		/// </summary>
		private void LocalAbxList_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			int index = LocalAbxList.SelectedIndex + 1;
			LocalAntibioticLabel.Text = Globals.s_labDrugs[index].DrugNameComplete;
			// Editing is allowed only for codes from the user-defined scheme: "X" then "_" or a
			// digit of 1 or more. "X_3" and "X12" qualify, while "X0..." or "XA..." give `Val` 0
			// and disable the button.
			if (Strings.Left(Globals.s_labDrugs[index].DrugCode, 1) == "X")
			{
				if (Strings.Mid(Globals.s_labDrugs[index].DrugCode, 2, 1) == "_" || Conversion.Val(Strings.Mid(Globals.s_labDrugs[index].DrugCode, 2, 1)) >= 1)
				{
					EditAntibioticButton.Enabled = true;
				}
				else
				{
					EditAntibioticButton.Enabled = false;
				}
			}
			else
			{
				EditAntibioticButton.Enabled = false;
			}
		}

		/// <summary>
		/// A double-click on the hidden list goes through the same add path as the right-move
		/// button.
		/// </summary>
		private void CalnevioAbxList_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			MoveRightButton_Click(MoveRightButton, new EventArgs());
		}

		/// <summary>
		/// Rebuilds the grid's table from CalnevioAbxList. Column "code" holds the tuple's Item2 and
		/// "desc" the display text. With potencies (disk), each entry becomes a row. Without them,
		/// names are cut at "(" and each name is kept once, case-insensitive, at its first
		/// occurrence in sorted order.
		/// </summary>
		private void CreateSearchView(bool includePotencies)
		{
			// Columns are added on the first call only. Later calls clear the rows but keep the
			// schema.
			if (_abxDataTable.Columns.Count == 0)
			{
				_abxDataTable.Columns.Add("code");
				_abxDataTable.Columns.Add("desc");
			}
			else
			{
				_abxDataTable.Clear();
			}

			try
			{
				// During load, `CheckedChanged` arrives before the list is filled; returning here
				// leaves the grid empty until the later call.
				if (CalnevioAbxList.Items.Count < 1) return;

				var distinctAbxLabels = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
				for (int n = 0, loopTo = CalnevioAbxList.Items.Count - 1; n <= loopTo; n++)
				{
					var n1 = (Tuple<string, int>)CalnevioAbxList.Items[n];
					// Item 0 is always copied unchanged, so it is never cut at "(" or merged with
					// a later name.
					if (n == 0 || includePotencies)
					{
						var dr1 = _abxDataTable.NewRow();
						dr1["desc"] = n1.Item1;
						dr1["code"] = n1.Item2;
						_abxDataTable.Rows.Add(dr1);
					}
					else
					{
						string cleanLabel = n1.Item1;
						// strip off potency
						if (cleanLabel.Contains("("))
						{
							// The cut keeps the text before "(", including any space, so "Amikacin
							// (30)" and "Amikacin (10)" both become "Amikacin ". The second is
							// skipped because the set already holds that name.
							cleanLabel = cleanLabel.Substring(0, cleanLabel.IndexOf("("));
						}

						if (!distinctAbxLabels.Contains(cleanLabel))
						{
							distinctAbxLabels.Add(cleanLabel);
							var dr1 = _abxDataTable.NewRow();
							dr1["desc"] = cleanLabel;
							dr1["code"] = n1.Item2;
							_abxDataTable.Rows.Add(dr1);
						}
					}
				}

				var dgv = SearchableDataGridView;

				// The grid is filled from the table, not bound to it: the search hides rows, and a bound grid
				// refuses to hide the row its currency manager holds
				if (dgv.Columns.Count == 0)
                {
					dgv.Columns.Add("code", "code");
					dgv.Columns.Add("desc", "desc");
					dgv.RowTemplate.Height = 20;
					dgv.Visible = true;
					dgv.Columns[0].Visible = false;
					// The header "code" has 4 characters, so the name column is 40 pixels narrower
					// than the grid; a grid width of 414 gives 374.
					dgv.Columns[1].Width = SearchableDataGridView.Width - SearchableDataGridView.Columns[0].HeaderText.Length * 10;
					dgv.ScrollBars = ScrollBars.Vertical;
					dgv.RowHeadersVisible = false;
					dgv.ColumnHeadersVisible = false;
					dgv.ReadOnly = true;
					dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
					dgv.AllowUserToAddRows = false;
					dgv.AllowUserToOrderColumns = false;
					dgv.AllowUserToDeleteRows = false;
					dgv.AllowUserToResizeRows = false;
					dgv.MultiSelect = false;
					SearchableDataGridView.CellBorderStyle = DataGridViewCellBorderStyle.None;
				}
				dgv.Rows.Clear();
				foreach (DataRow row in _abxDataTable.Rows) dgv.Rows.Add(row.ItemArray);

				// Leaves no current row, so nothing can be added until the user picks a row.
				dgv.ClearSelection();
				dgv.CurrentCell = null;
				// Reapplies any search text to the rebuilt rows. The handler does not read its
				// `KeyEventArgs`, so null is passed.
				AntibioticSearchTextBox_KeyUp(AntibioticSearchTextBox, null);
			}
			catch (Exception ex)
			{
				bool bError = false;
				modMiscellaneous.SystemErrorHandler(ex, "CreateSearchView", "AntibioticConfigurationForm", false, ref bError);
			}
		}

		/// <summary>
		/// Filters the grid as the user types. Each grid row stays visible only when every typed
		/// word is the start of some word in its description.
		/// </summary>
		private void AntibioticSearchTextBox_KeyUp(object sender, KeyEventArgs e)
		{
			// Terms are split on single spaces with blanks and repeats dropped. No terms makes
			// every row visible.
			var terms = AntibioticSearchTextBox.Text.Split(' ').Where(term => !string.IsNullOrWhiteSpace(term)).Distinct().ToArray();
			SearchableDataGridView.ClearSelection();
			SearchableDataGridView.CurrentCell = null;
			int firstSearchTermRow = -1;
			foreach (DataGridViewRow dr in SearchableDataGridView.Rows)
			{
				// Parentheses are removed and "-" and "/" become spaces. "Amoxicillin/Clavulanic
				// acid" yields "Amoxicillin", "Clavulanic" and "acid", so "amo cla" matches it.
				var lbl = DatabaseHelper.NullSafeString(dr.Cells["desc"].Value)
							.Replace("(", string.Empty).Replace(")", string.Empty)
							.Replace("-", " ").Replace("/", " ");
				var descComponents = lbl.Split(' ').Distinct().ToList();

				dr.Visible = terms.Count() == 0 || terms.All(searchTerm => descComponents.Any(rowComponent =>
				{
					if (searchTerm.Length <= rowComponent.Length)
					{
						string substring = rowComponent.Substring(0, searchTerm.Length);
						// Compares the term with the start of the word in the current culture,
						// ignoring case and non-spacing marks, so accented and plain letters
						// compare equal.
						var comparerResult = string.Compare(substring, searchTerm, CultureInfo.CurrentCulture, (CompareOptions.IgnoreCase | CompareOptions.IgnoreNonSpace));
						return comparerResult == 0;
					}
					return false;
				}));

				if (firstSearchTermRow == -1 && dr.Visible)
				{
					firstSearchTermRow = dr.Index;
				}
			}

			if (firstSearchTermRow != -1)
			{
				// Scrolls to the first visible row. Selection was cleared above, so the user must
				// still pick a row to add it.
				SearchableDataGridView.FirstDisplayedScrollingRowIndex = firstSearchTermRow;
			}

		}

		private void SearchableDataGridView_DoubleClick(object sender, EventArgs e)
		{
			MoveRightButton_Click(MoveRightButton, new EventArgs());
		}

		private void ExpertRulesButton_Click(object sender, EventArgs e)
		{
			// The dialog edits the laboratory's engine configuration. On OK the returned
			// configuration is stored through `SetLaboratoryConfiguration`.
			using (var form = new ExpertRulesConfiguration(Globals.Laboratory.AMR_EngineConfig, false))
			{
				if (TorroTec.FormHelper.ShowModalChild(this, form) == DialogResult.OK)
				{
					ExpertRulesConfiguration.SetLaboratoryConfiguration(form.RetrieveFormOptions());
				}
			}
		}

		/// <summary>
		/// `CheckedChanged` fires for the button being unchecked and for the one being checked, so
		/// only the checked one rebuilds the grid. Disk keeps potencies; MIC and Etest show each
		/// name once.
		/// </summary>
		private void MethodRadioButtons_CheckedChanged(object sender, EventArgs e)
		{
			var rb = (RadioButton)sender;
			if (rb.Checked)
				CreateSearchView(rb == DiskOptionRadioButton);
		}
	}
} // End Namespace
