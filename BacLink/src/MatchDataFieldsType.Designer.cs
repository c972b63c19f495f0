using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using ExcelDataReader;

namespace BacLink
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	internal class MatchDataFieldsType : FormTemplate
	{
		private System.ComponentModel.IContainer components;
		public ToolTip ToolTip1;
		public Label _Label1_2;
		public Label _Label1_3;
		public Label _Label1_0;
		public Button cmdMatchFields;
		public ComboBox cmbDateFormats;
		public TextBox txtFixedValue;
		public Button _cmdSampleFile_0;
		public HScrollBar hscParseFixedLine;
		public PictureBox picParseFixedLine;
		public Panel picParseFixedLineContainer;
		public ListBox lstLocalFields;
		public Button _cmdSampleFile_1;
		public Button _cmdSampleFile_2;
		public Label lblDateFormat;
		public Label lblFixedValue;
		public GroupBox fraLocalFields;
		public Button _cmdModifyAntibioticList_3;
		public Button _cmdModifyAntibioticList_1;
		public Button DefineFieldButton;
		public Button _cmdModifyAntibioticList_0;
		public Label _Label2_1;
		public GroupBox fraCalnevioFields;
		public Button OkButton;
		internal ListView lvCalnevioFields;
		internal ColumnHeader ColumnHeader1;
		internal SplitContainer InstructionsSplitContainer;
		internal Button ModifyTheListOfDataFieldsButton;
		const string ModuleName = "frmConfigFields";
		private const int MaxRows = 10;

		private int CurrentRowIndex { get; set; } = -1;

		private List<Dictionary<string, object>> FirstFewRows { get; set; } = new List<Dictionary<string, object>>();

		private int _numNormalCalnevioFieldsDisplay;
		// Number of normal Calnevio fields to display as selectable
		// on the Calnevio fields select.
		private int _bacLinkFieldNumber;
		// Identification number of the corresponding
		// BacLink position fields
		private int _antibioticNumber;
		// Number of the selected antibiotic field
		private int _firstAntibioticField;
		// The position in the calnevio field listview where 
		// antibiotics start.
		private string _parseFixedLine;
		// First line of a fixed length data file, used to match
		// field positions.
		private Type_ImportNormalFields[] _configSampleFileFields;
		private bool[] _fixedPositionTaken;
		// For fixed length fields, used to find record length
		// and relative field positions.
		private Microsoft.VisualBasic.FileIO.TextFieldParser SampleTextFileReader;
		[DebuggerNonUserCode()]
		public MatchDataFieldsType() : base()
		{
			this.InitializeComponent();
		}

		// Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing)
			{
				if (components != null)
					components.Dispose();
				if (SampleTextFileReader is not null)
					SampleTextFileReader.Dispose();
			}
			base.Dispose(Disposing);
		} // Dispose

		// Required by the Windows Form Designer
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ToolTip1 = new ToolTip(this.components);
			this._Label1_2 = new Label();
			this._Label1_3 = new Label();
			this._Label1_0 = new Label();
			this.cmdMatchFields = new Button();
			this.cmdMatchFields.Click += new EventHandler(this.cmdMatchFields_Click);
			this.fraLocalFields = new GroupBox();
			this.cmbDateFormats = new ComboBox();
			this.cmbDateFormats.Leave += new EventHandler(this.cmbDateFormats_Leave);
			this.txtFixedValue = new TextBox();
			this.txtFixedValue.Enter += new EventHandler(this.txtFixedValue_Enter);
			this.txtFixedValue.KeyPress += new KeyPressEventHandler(this.txtFixedValue_KeyPress);
			this.txtFixedValue.TextChanged += new EventHandler(this.txtFixedValue_TextChanged);
			this._cmdSampleFile_0 = new Button();
			this._cmdSampleFile_0.Click += new EventHandler(this.CmdSampleFile_0_Click);
			this.picParseFixedLineContainer = new Panel();
			this.hscParseFixedLine = new HScrollBar();
			this.hscParseFixedLine.Scroll += new ScrollEventHandler(this.hscParseFixedLine_Scroll);
			this.picParseFixedLine = new PictureBox();
			this.picParseFixedLine.MouseDown += new MouseEventHandler(this.picParseFixedLine_MouseDown);
			this.lstLocalFields = new ListBox();
			this.lstLocalFields.SelectedIndexChanged += new EventHandler(this.lstLocalFields_SelectedIndexChanged);
			this.lstLocalFields.DoubleClick += new EventHandler(this.lstLocalFields_DoubleClick);
			this._cmdSampleFile_1 = new Button();
			this._cmdSampleFile_1.Click += new EventHandler(this.CmdSampleFile_1_Click);
			this._cmdSampleFile_2 = new Button();
			this._cmdSampleFile_2.Click += new EventHandler(this.CmdSampleFile_2_Click);
			this.lblDateFormat = new Label();
			this.lblFixedValue = new Label();
			this.fraCalnevioFields = new GroupBox();
			this.ModifyTheListOfDataFieldsButton = new Button();
			this.ModifyTheListOfDataFieldsButton.Click += new EventHandler(this.ModifyTheListOfDataFieldsButton_Click);
			this._cmdModifyAntibioticList_3 = new Button();
			this._cmdModifyAntibioticList_3.Click += new EventHandler(this.CmdModifyAntibioticList_3_Click);
			this.lvCalnevioFields = new ListView();
			this.lvCalnevioFields.DoubleClick += new EventHandler(this.lvCalnevioFields_DoubleClick);
			this.lvCalnevioFields.SelectedIndexChanged += new EventHandler(this.lvCalnevioFields_SelectedIndexChanged);
			this.ColumnHeader1 = new ColumnHeader();
			this._cmdModifyAntibioticList_1 = new Button();
			this._cmdModifyAntibioticList_1.Click += new EventHandler(this.CmdModifyAntibioticList_1_Click);
			this.DefineFieldButton = new Button();
			this.DefineFieldButton.Click += new EventHandler(this.CmdModifyAntibioticList_2_Click);
			this._Label2_1 = new Label();
			this._cmdModifyAntibioticList_0 = new Button();
			this._cmdModifyAntibioticList_0.Click += new EventHandler(this.CmdModifyAntibioticList_0_Click);
			this.OkButton = new Button();
			this.InstructionsSplitContainer = new SplitContainer();
			this.fraLocalFields.SuspendLayout();
			this.picParseFixedLineContainer.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.picParseFixedLine).BeginInit();
			this.fraCalnevioFields.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.InstructionsSplitContainer).BeginInit();
			this.InstructionsSplitContainer.Panel1.SuspendLayout();
			this.InstructionsSplitContainer.Panel2.SuspendLayout();
			this.InstructionsSplitContainer.SuspendLayout();
			this.SuspendLayout();
			// 
			// _Label1_2
			// 
			this._Label1_2.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Top);
			this._Label1_2.BackColor = SystemColors.Control;
			this._Label1_2.Cursor = Cursors.Default;
			this._Label1_2.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._Label1_2.ForeColor = SystemColors.ControlText;
			this._Label1_2.Location = new Point(3, 1);
			this._Label1_2.Name = "_Label1_2";
			this._Label1_2.RightToLeft = RightToLeft.No;
			this._Label1_2.Size = new Size(319, 20);
			this._Label1_2.TabIndex = 18;
			this._Label1_2.Text = "Click on a CALNEVIO data field and on the corresponding field from your data file.";
			// 
			// _Label1_3
			// 
			this._Label1_3.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Bottom);
			this._Label1_3.BackColor = SystemColors.Control;
			this._Label1_3.Cursor = Cursors.Default;
			this._Label1_3.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._Label1_3.ForeColor = SystemColors.ControlText;
			this._Label1_3.Location = new Point(3, 28);
			this._Label1_3.Name = "_Label1_3";
			this._Label1_3.RightToLeft = RightToLeft.No;
			this._Label1_3.Size = new Size(319, 20);
			this._Label1_3.TabIndex = 17;
			this._Label1_3.Text = "Click '=' to match the two fields.";
			// 
			// _Label1_0
			// 
			this._Label1_0.BackColor = SystemColors.Control;
			this._Label1_0.Cursor = Cursors.Default;
			this._Label1_0.Dock = DockStyle.Fill;
			this._Label1_0.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._Label1_0.ForeColor = SystemColors.ControlText;
			this._Label1_0.Location = new Point(0, 0);
			this._Label1_0.Name = "_Label1_0";
			this._Label1_0.RightToLeft = RightToLeft.No;
			this._Label1_0.Size = new Size(291, 49);
			this._Label1_0.TabIndex = 20;
			this._Label1_0.Text = "Select a sample data file";
			// 
			// cmdMatchFields
			// 
			this.cmdMatchFields.Anchor = AnchorStyles.Top;
			this.cmdMatchFields.BackColor = SystemColors.Control;
			this.cmdMatchFields.Cursor = Cursors.Default;
			this.cmdMatchFields.Font = new Font("Arial", 13.5f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.cmdMatchFields.ForeColor = SystemColors.ControlText;
			this.cmdMatchFields.Location = new Point(356, 218);
			this.cmdMatchFields.Name = "cmdMatchFields";
			this.cmdMatchFields.RightToLeft = RightToLeft.No;
			this.cmdMatchFields.Size = new Size(26, 32);
			this.cmdMatchFields.TabIndex = 1;
			this.cmdMatchFields.Text = "=";
			this.cmdMatchFields.UseVisualStyleBackColor = true;
			// 
			// fraLocalFields
			// 
			this.fraLocalFields.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Bottom | AnchorStyles.Top);
			this.fraLocalFields.BackColor = SystemColors.Control;
			this.fraLocalFields.Controls.Add(this.cmbDateFormats);
			this.fraLocalFields.Controls.Add(this.txtFixedValue);
			this.fraLocalFields.Controls.Add(this._cmdSampleFile_0);
			this.fraLocalFields.Controls.Add(this.picParseFixedLineContainer);
			this.fraLocalFields.Controls.Add(this.lstLocalFields);
			this.fraLocalFields.Controls.Add(this._cmdSampleFile_1);
			this.fraLocalFields.Controls.Add(this._cmdSampleFile_2);
			this.fraLocalFields.Controls.Add(this.lblDateFormat);
			this.fraLocalFields.Controls.Add(this.lblFixedValue);
			this.fraLocalFields.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.fraLocalFields.ForeColor = SystemColors.ControlText;
			this.fraLocalFields.Location = new Point(395, 67);
			this.fraLocalFields.Name = "fraLocalFields";
			this.fraLocalFields.Padding = new Padding(0);
			this.fraLocalFields.RightToLeft = RightToLeft.No;
			this.fraLocalFields.Size = new Size(358, 460);
			this.fraLocalFields.TabIndex = 2;
			this.fraLocalFields.TabStop = false;
			this.fraLocalFields.Text = "Data fields in the &original file";
			// 
			// cmbDateFormats
			// 
			this.cmbDateFormats.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			this.cmbDateFormats.BackColor = SystemColors.Window;
			this.cmbDateFormats.Cursor = Cursors.Default;
			this.cmbDateFormats.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.cmbDateFormats.ForeColor = SystemColors.WindowText;
			this.cmbDateFormats.Location = new Point(172, 393);
			this.cmbDateFormats.Name = "cmbDateFormats";
			this.cmbDateFormats.RightToLeft = RightToLeft.No;
			this.cmbDateFormats.Size = new Size(183, 22);
			this.cmbDateFormats.TabIndex = 4;
			this.cmbDateFormats.Text = "cmbDateFormats";
			this.cmbDateFormats.Visible = false;
			// 
			// txtFixedValue
			// 
			this.txtFixedValue.AcceptsReturn = true;
			this.txtFixedValue.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			this.txtFixedValue.BackColor = SystemColors.Window;
			this.txtFixedValue.Cursor = Cursors.IBeam;
			this.txtFixedValue.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.txtFixedValue.ForeColor = SystemColors.WindowText;
			this.txtFixedValue.Location = new Point(172, 367);
			this.txtFixedValue.MaxLength = 0;
			this.txtFixedValue.Name = "txtFixedValue";
			this.txtFixedValue.RightToLeft = RightToLeft.No;
			this.txtFixedValue.Size = new Size(183, 20);
			this.txtFixedValue.TabIndex = 3;
			this.txtFixedValue.Text = "txtFixedValue";
			// 
			// _cmdSampleFile_0
			// 
			this._cmdSampleFile_0.Anchor = AnchorStyles.Top;
			this._cmdSampleFile_0.BackColor = SystemColors.Control;
			this._cmdSampleFile_0.Cursor = Cursors.Default;
			this._cmdSampleFile_0.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdSampleFile_0.ForeColor = SystemColors.ControlText;
			this._cmdSampleFile_0.Location = new Point(3, 16);
			this._cmdSampleFile_0.Name = "_cmdSampleFile_0";
			this._cmdSampleFile_0.RightToLeft = RightToLeft.No;
			this._cmdSampleFile_0.Size = new Size(352, 23);
			this._cmdSampleFile_0.TabIndex = 2;
			this._cmdSampleFile_0.Text = "Select a sample data file";
			this._cmdSampleFile_0.UseVisualStyleBackColor = true;
			// 
			// picParseFixedLineContainer
			// 
			this.picParseFixedLineContainer.BackColor = SystemColors.Control;
			this.picParseFixedLineContainer.BorderStyle = BorderStyle.Fixed3D;
			this.picParseFixedLineContainer.Controls.Add(this.hscParseFixedLine);
			this.picParseFixedLineContainer.Controls.Add(this.picParseFixedLine);
			this.picParseFixedLineContainer.Cursor = Cursors.Default;
			this.picParseFixedLineContainer.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.picParseFixedLineContainer.ForeColor = SystemColors.ControlText;
			this.picParseFixedLineContainer.Location = new Point(20, 150);
			this.picParseFixedLineContainer.Name = "picParseFixedLineContainer";
			this.picParseFixedLineContainer.RightToLeft = RightToLeft.No;
			this.picParseFixedLineContainer.Size = new Size(322, 92);
			this.picParseFixedLineContainer.TabIndex = 2;
			this.picParseFixedLineContainer.TabStop = true;
			this.picParseFixedLineContainer.Visible = false;
			// 
			// hscParseFixedLine
			// 
			this.hscParseFixedLine.Cursor = Cursors.Default;
			this.hscParseFixedLine.LargeChange = 1;
			this.hscParseFixedLine.Location = new Point(0, 60);
			this.hscParseFixedLine.Maximum = 32767;
			this.hscParseFixedLine.Name = "hscParseFixedLine";
			this.hscParseFixedLine.RightToLeft = RightToLeft.No;
			this.hscParseFixedLine.Size = new Size(322, 22);
			this.hscParseFixedLine.TabIndex = 13;
			this.hscParseFixedLine.TabStop = true;
			// 
			// picParseFixedLine
			// 
			this.picParseFixedLine.BackColor = SystemColors.Control;
			this.picParseFixedLine.BorderStyle = BorderStyle.Fixed3D;
			this.picParseFixedLine.Cursor = Cursors.Default;
			this.picParseFixedLine.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.picParseFixedLine.ForeColor = SystemColors.ControlText;
			this.picParseFixedLine.Location = new Point(0, 0);
			this.picParseFixedLine.Name = "picParseFixedLine";
			this.picParseFixedLine.RightToLeft = RightToLeft.No;
			this.picParseFixedLine.Size = new Size(192, 52);
			this.picParseFixedLine.TabIndex = 12;
			this.picParseFixedLine.TabStop = false;
			// 
			// lstLocalFields
			// 
			this.lstLocalFields.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Top);
			this.lstLocalFields.BackColor = Color.White;
			this.lstLocalFields.BorderStyle = BorderStyle.FixedSingle;
			this.lstLocalFields.Cursor = Cursors.Default;
			this.lstLocalFields.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.lstLocalFields.ForeColor = Color.Black;
			this.lstLocalFields.ItemHeight = 14;
			this.lstLocalFields.Location = new Point(3, 16);
			this.lstLocalFields.Name = "lstLocalFields";
			this.lstLocalFields.RightToLeft = RightToLeft.No;
			this.lstLocalFields.Size = new Size(352, 338);
			this.lstLocalFields.TabIndex = 1;
			this.lstLocalFields.Visible = false;
			// 
			// _cmdSampleFile_1
			// 
			this._cmdSampleFile_1.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this._cmdSampleFile_1.BackColor = SystemColors.Control;
			this._cmdSampleFile_1.Cursor = Cursors.Default;
			this._cmdSampleFile_1.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdSampleFile_1.ForeColor = SystemColors.ControlText;
			this._cmdSampleFile_1.Location = new Point(3, 434);
			this._cmdSampleFile_1.Name = "_cmdSampleFile_1";
			this._cmdSampleFile_1.RightToLeft = RightToLeft.No;
			this._cmdSampleFile_1.Size = new Size(132, 23);
			this._cmdSampleFile_1.TabIndex = 5;
			this._cmdSampleFile_1.Text = "&Next";
			this._cmdSampleFile_1.UseVisualStyleBackColor = true;
			// 
			// _cmdSampleFile_2
			// 
			this._cmdSampleFile_2.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			this._cmdSampleFile_2.BackColor = SystemColors.Control;
			this._cmdSampleFile_2.Cursor = Cursors.Default;
			this._cmdSampleFile_2.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdSampleFile_2.ForeColor = SystemColors.ControlText;
			this._cmdSampleFile_2.Location = new Point(224, 434);
			this._cmdSampleFile_2.Name = "_cmdSampleFile_2";
			this._cmdSampleFile_2.RightToLeft = RightToLeft.No;
			this._cmdSampleFile_2.Size = new Size(131, 23);
			this._cmdSampleFile_2.TabIndex = 6;
			this._cmdSampleFile_2.Text = "&Close";
			this._cmdSampleFile_2.UseVisualStyleBackColor = true;
			this._cmdSampleFile_2.Visible = false;
			// 
			// lblDateFormat
			// 
			this.lblDateFormat.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.lblDateFormat.BackColor = SystemColors.Control;
			this.lblDateFormat.Cursor = Cursors.Default;
			this.lblDateFormat.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.lblDateFormat.ForeColor = SystemColors.ControlText;
			this.lblDateFormat.Location = new Point(3, 396);
			this.lblDateFormat.Name = "lblDateFormat";
			this.lblDateFormat.RightToLeft = RightToLeft.No;
			this.lblDateFormat.Size = new Size(152, 22);
			this.lblDateFormat.TabIndex = 26;
			this.lblDateFormat.Text = "Date format";
			this.lblDateFormat.Visible = false;
			// 
			// lblFixedValue
			// 
			this.lblFixedValue.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.lblFixedValue.BackColor = SystemColors.Control;
			this.lblFixedValue.Cursor = Cursors.Default;
			this.lblFixedValue.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.lblFixedValue.ForeColor = SystemColors.ControlText;
			this.lblFixedValue.Location = new Point(3, 370);
			this.lblFixedValue.Name = "lblFixedValue";
			this.lblFixedValue.RightToLeft = RightToLeft.No;
			this.lblFixedValue.Size = new Size(138, 22);
			this.lblFixedValue.TabIndex = 22;
			this.lblFixedValue.Text = "Fixed value";
			// 
			// fraCalnevioFields
			// 
			this.fraCalnevioFields.Anchor = (AnchorStyles)(AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Top);
			this.fraCalnevioFields.BackColor = SystemColors.Control;
			this.fraCalnevioFields.Controls.Add(this.ModifyTheListOfDataFieldsButton);
			this.fraCalnevioFields.Controls.Add(this._cmdModifyAntibioticList_3);
			this.fraCalnevioFields.Controls.Add(this.lvCalnevioFields);
			this.fraCalnevioFields.Controls.Add(this._cmdModifyAntibioticList_1);
			this.fraCalnevioFields.Controls.Add(this.DefineFieldButton);
			this.fraCalnevioFields.Controls.Add(this._Label2_1);
			this.fraCalnevioFields.Controls.Add(this._cmdModifyAntibioticList_0);
			this.fraCalnevioFields.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.fraCalnevioFields.ForeColor = SystemColors.ControlText;
			this.fraCalnevioFields.Location = new Point(12, 67);
			this.fraCalnevioFields.Name = "fraCalnevioFields";
			this.fraCalnevioFields.Padding = new Padding(0);
			this.fraCalnevioFields.RightToLeft = RightToLeft.No;
			this.fraCalnevioFields.Size = new Size(335, 460);
			this.fraCalnevioFields.TabIndex = 0;
			this.fraCalnevioFields.TabStop = false;
			this.fraCalnevioFields.Text = "Data fields in the &new file";
			// 
			// ModifyTheListOfDataFieldsButton
			// 
			this.ModifyTheListOfDataFieldsButton.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Top);
			this.ModifyTheListOfDataFieldsButton.Location = new Point(3, 347);
			this.ModifyTheListOfDataFieldsButton.Name = "ModifyTheListOfDataFieldsButton";
			this.ModifyTheListOfDataFieldsButton.Size = new Size(329, 23);
			this.ModifyTheListOfDataFieldsButton.TabIndex = 2;
			this.ModifyTheListOfDataFieldsButton.Text = "&Modify the list of data fields";
			this.ModifyTheListOfDataFieldsButton.UseVisualStyleBackColor = true;
			// 
			// _cmdModifyAntibioticList_3
			// 
			this._cmdModifyAntibioticList_3.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			this._cmdModifyAntibioticList_3.BackColor = SystemColors.Control;
			this._cmdModifyAntibioticList_3.Cursor = Cursors.Default;
			this._cmdModifyAntibioticList_3.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdModifyAntibioticList_3.ForeColor = SystemColors.ControlText;
			this._cmdModifyAntibioticList_3.Location = new Point(218, 434);
			this._cmdModifyAntibioticList_3.Name = "_cmdModifyAntibioticList_3";
			this._cmdModifyAntibioticList_3.RightToLeft = RightToLeft.No;
			this._cmdModifyAntibioticList_3.Size = new Size(114, 23);
			this._cmdModifyAntibioticList_3.TabIndex = 7;
			this._cmdModifyAntibioticList_3.Text = "&Insert";
			this._cmdModifyAntibioticList_3.UseVisualStyleBackColor = true;
			// 
			// lvCalnevioFields
			// 
			this.lvCalnevioFields.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Top);
			this.lvCalnevioFields.Columns.AddRange(new ColumnHeader[] { this.ColumnHeader1 });
			this.lvCalnevioFields.Cursor = Cursors.Arrow;
			this.lvCalnevioFields.HeaderStyle = ColumnHeaderStyle.None;
			this.lvCalnevioFields.HideSelection = false;
			this.lvCalnevioFields.Location = new Point(3, 16);
			this.lvCalnevioFields.MultiSelect = false;
			this.lvCalnevioFields.Name = "lvCalnevioFields";
			this.lvCalnevioFields.Size = new Size(329, 325);
			this.lvCalnevioFields.TabIndex = 1;
			this.lvCalnevioFields.UseCompatibleStateImageBehavior = false;
			this.lvCalnevioFields.View = View.Details;
			// 
			// ColumnHeader1
			// 
			this.ColumnHeader1.Name = "ColumnHeader1";
			this.ColumnHeader1.Text = "";
			this.ColumnHeader1.Width = 288;
			// 
			// _cmdModifyAntibioticList_1
			// 
			this._cmdModifyAntibioticList_1.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
			this._cmdModifyAntibioticList_1.BackColor = SystemColors.Control;
			this._cmdModifyAntibioticList_1.Cursor = Cursors.Default;
			this._cmdModifyAntibioticList_1.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdModifyAntibioticList_1.ForeColor = SystemColors.ControlText;
			this._cmdModifyAntibioticList_1.Location = new Point(218, 405);
			this._cmdModifyAntibioticList_1.Name = "_cmdModifyAntibioticList_1";
			this._cmdModifyAntibioticList_1.RightToLeft = RightToLeft.No;
			this._cmdModifyAntibioticList_1.Size = new Size(114, 23);
			this._cmdModifyAntibioticList_1.TabIndex = 5;
			this._cmdModifyAntibioticList_1.Text = "&Delete";
			this._cmdModifyAntibioticList_1.UseVisualStyleBackColor = true;
			// 
			// DefineFieldButton
			// 
			this.DefineFieldButton.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.DefineFieldButton.BackColor = SystemColors.Control;
			this.DefineFieldButton.Cursor = Cursors.Default;
			this.DefineFieldButton.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.DefineFieldButton.ForeColor = SystemColors.ControlText;
			this.DefineFieldButton.Location = new Point(3, 434);
			this.DefineFieldButton.Name = "DefineFieldButton";
			this.DefineFieldButton.RightToLeft = RightToLeft.No;
			this.DefineFieldButton.Size = new Size(114, 23);
			this.DefineFieldButton.TabIndex = 6;
			this.DefineFieldButton.Text = "De&fine";
			this.DefineFieldButton.UseVisualStyleBackColor = true;
			// 
			// _Label2_1
			// 
			this._Label2_1.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Left | AnchorStyles.Bottom);
			this._Label2_1.BackColor = SystemColors.Control;
			this._Label2_1.Cursor = Cursors.Default;
			this._Label2_1.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._Label2_1.ForeColor = SystemColors.ControlText;
			this._Label2_1.Location = new Point(3, 382);
			this._Label2_1.Name = "_Label2_1";
			this._Label2_1.RightToLeft = RightToLeft.No;
			this._Label2_1.Size = new Size(329, 20);
			this._Label2_1.TabIndex = 3;
			this._Label2_1.Text = "Antibiotics";
			// 
			// _cmdModifyAntibioticList_0
			// 
			this._cmdModifyAntibioticList_0.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this._cmdModifyAntibioticList_0.BackColor = SystemColors.Control;
			this._cmdModifyAntibioticList_0.Cursor = Cursors.Default;
			this._cmdModifyAntibioticList_0.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this._cmdModifyAntibioticList_0.ForeColor = SystemColors.ControlText;
			this._cmdModifyAntibioticList_0.Location = new Point(3, 405);
			this._cmdModifyAntibioticList_0.Name = "_cmdModifyAntibioticList_0";
			this._cmdModifyAntibioticList_0.RightToLeft = RightToLeft.No;
			this._cmdModifyAntibioticList_0.Size = new Size(114, 23);
			this._cmdModifyAntibioticList_0.TabIndex = 4;
			this._cmdModifyAntibioticList_0.Text = "&Add";
			this._cmdModifyAntibioticList_0.UseVisualStyleBackColor = true;
			// 
			// OkButton
			// 
			this.OkButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.OkButton.BackColor = SystemColors.Control;
			this.OkButton.Cursor = Cursors.Default;
			this.OkButton.DialogResult = DialogResult.Cancel;
			this.OkButton.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.OkButton.ForeColor = SystemColors.ControlText;
			this.OkButton.Location = new Point(620, 12);
			this.OkButton.Name = "OkButton";
			this.OkButton.RightToLeft = RightToLeft.No;
			this.OkButton.Size = new Size(128, 23);
			this.OkButton.TabIndex = 3;
			this.OkButton.Text = "&OK";
			this.OkButton.UseVisualStyleBackColor = true;
			// 
			// InstructionsSplitContainer
			// 
			this.InstructionsSplitContainer.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right | AnchorStyles.Left);
			this.InstructionsSplitContainer.Location = new Point(12, 12);
			this.InstructionsSplitContainer.Name = "InstructionsSplitContainer";
			// 
			// InstructionsSplitContainer.Panel1
			// 
			this.InstructionsSplitContainer.Panel1.Controls.Add(_Label1_0);
			this.InstructionsSplitContainer.Panel1MinSize = 20;
			// 
			// InstructionsSplitContainer.Panel2
			// 
			this.InstructionsSplitContainer.Panel2.Controls.Add(this._Label1_3);
			this.InstructionsSplitContainer.Panel2.Controls.Add(this._Label1_2);
			this.InstructionsSplitContainer.Panel2MinSize = 20;
			this.InstructionsSplitContainer.Size = new Size(602, 49);
			this.InstructionsSplitContainer.SplitterDistance = 291;
			this.InstructionsSplitContainer.SplitterWidth = 1;
			this.InstructionsSplitContainer.TabIndex = 29;
			// 
			// MatchDataFieldsType
			// 
			this.AutoScaleDimensions = new SizeF(6.0f, 14.0f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = SystemColors.Control;
			this.CancelButton = this.OkButton;
			this.ClientSize = new Size(760, 539);
			this.Controls.Add(this.InstructionsSplitContainer);
			this.Controls.Add(this.cmdMatchFields);
			this.Controls.Add(this.fraLocalFields);
			this.Controls.Add(this.fraCalnevioFields);
			this.Controls.Add(this.OkButton);
			this.Cursor = Cursors.Default;
			this.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.ForeColor = SystemColors.WindowText;
			this.FormBorderStyle = FormBorderStyle.Sizable;
			this.Location = new Point(5, 25);
			this.MaximizeBox = true;
			this.MinimizeBox = true;
			this.Name = ModuleName;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "DataFields";
			this.fraLocalFields.ResumeLayout(false);
			this.fraLocalFields.PerformLayout();
			this.picParseFixedLineContainer.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.picParseFixedLine).EndInit();
			this.fraCalnevioFields.ResumeLayout(false);
			this.InstructionsSplitContainer.Panel1.ResumeLayout(false);
			this.InstructionsSplitContainer.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this.InstructionsSplitContainer).EndInit();
			this.InstructionsSplitContainer.ResumeLayout(false);
			this.Load += frmConfigFields_Load;
			this.ResumeLayout(false);

		} // InitializeComponent

		#region Localized ApplyTranslations

		protected override void ApplyTranslations()
		{
			_Label1_2.Text = TorroTec.TorroTec_Resources.Resources.ClickOnAWHONETDataFieldAndOnTheCorrespondingFieldFromYourDataFile;
			_Label1_3.Text = TorroTec.TorroTec_Resources.Resources.ClickEqualToMatchTwoFields;
			_Label1_0.Text = TorroTec.TorroTec_Resources.Resources.SelectASampleDataFile;
			fraLocalFields.Text = TorroTec.TorroTec_Resources.Resources.DataFieldsInTheoriginalFile1;
			_cmdSampleFile_0.Text = TorroTec.TorroTec_Resources.Resources.SelectASampleDataFile;
			_cmdSampleFile_1.Text = TorroTec.TorroTec_Resources.Resources.Next1;
			_cmdSampleFile_2.Text = TorroTec.TorroTec_Resources.Resources.Close1;
			lblDateFormat.Text = TorroTec.TorroTec_Resources.Resources.DateFormat;
			lblFixedValue.Text = TorroTec.TorroTec_Resources.Resources.FixedValue;
			fraCalnevioFields.Text = TorroTec.TorroTec_Resources.Resources.DataFieldsNewFile1;
			_cmdModifyAntibioticList_3.Text = TorroTec.TorroTec_Resources.Resources.Insert1;
			_cmdModifyAntibioticList_1.Text = TorroTec.TorroTec_Resources.Resources.Delete1;
			DefineFieldButton.Text = TorroTec.TorroTec_Resources.Resources.Define1;
			_cmdModifyAntibioticList_0.Text = TorroTec.TorroTec_Resources.Resources.Add1;
			_Label2_1.Text = TorroTec.TorroTec_Resources.Resources.Antibiotics;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			ModifyTheListOfDataFieldsButton.Text = TorroTec.TorroTec_Resources.Resources.ModifyTheListOfDataFields;
			Text = TorroTec.TorroTec_Resources.Resources.DataFields;
		}
		#endregion

		private void AdjustLocalFrame(bool fileLoaded)
		{
			// fileLoaded - A file has been selected for display
			_cmdSampleFile_0.Visible = !fileLoaded;
			_cmdSampleFile_1.Visible = fileLoaded;
			_cmdSampleFile_2.Visible = fileLoaded;
			picParseFixedLineContainer.Visible = fileLoaded;
			lstLocalFields.Visible = fileLoaded;
			txtFixedValue.Visible = fileLoaded;
			cmbDateFormats.Visible = fileLoaded;
			lblDateFormat.Visible = fileLoaded;
			lblFixedValue.Visible = fileLoaded;
			if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? ""))
			{
				picParseFixedLineContainer.Visible = fileLoaded;
			}
			else
			{
				picParseFixedLineContainer.Visible = false;
			}
		} // AdjustLocalFrame

		private void cmbDateFormats_Leave(object eventSender, EventArgs eventArgs)
		{
			Type_ImportDate aImportDate = default;
			string userFormat;
			userFormat = Strings.Trim(cmbDateFormats.Text);
			if (cmbDateFormats.SelectedIndex == cmbDateFormats.Items.Count - 1)
			{
				// TODAY
				userFormat = "TODAY";
			}

			bool DisplayUnusualFormatMessage = false;
			ImportRoutines.DefineDateFormat(userFormat, ref aImportDate, DisplayUnusualFormatMessage);
			if (!aImportDate.ValidFormat)
			{
				userFormat = string.Empty;
				Interaction.MsgBox(cmbDateFormats.Text + "\r\r" + TorroTec_Resources.Resources.YouHaveNotEnteredAValidDateFormat, MsgBoxStyle.OkOnly, null);
				cmbDateFormats.Focus();
			}

			if (userFormat == "TODAY")
			{
				cmbDateFormats.Text = Conversions.ToString(cmbDateFormats.Items[cmbDateFormats.Items.Count - 1]);
			}
			else
			{
				cmbDateFormats.Text = userFormat;
			}
		} // cmbDateFormats_Leave

		private void cmdMatchFields_Click(object eventSender, EventArgs eventArgs)
		{
			MatchDataFields();
		} // cmdMatchFields_Click

		private void frmConfigFields_Load(object eventSender, EventArgs eventArgs)
		{
			try
			{
				InstructionsSplitContainer.Panel2Collapsed = true;

				// On the first load of this form, display the BacLink fields
				// current import positions.
				CountDisplayFields();

				int btnNum = 0;
				AdjustDateCombo(ref btnNum);

				int antNum = 0;
				bool antRes = false;
				AdjustAntibioticButtons(ref antNum, ref antRes);

				var comboDates = cmbDateFormats;
				MainModule.LoadDateFormats(ref comboDates, false);
				cmbDateFormats = comboDates;
				cmbDateFormats.SelectedIndex = 0;
				AdjustLocalFrame(false);
				txtFixedValue.Text = string.Empty;
				if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? ""))
				{
					_fixedPositionTaken = new bool[1];
					_configSampleFileFields = new Type_ImportNormalFields[1];
					var f = CreateGraphics();
					var p = picParseFixedLine;
					// Set up the initial size of the fixed length scroll bar.
					p.Font = new Font("Courier", 14.0f);
					hscParseFixedLine.Left = p.Left;
					hscParseFixedLine.Top = Utils.ConvertTwipsToYPixels(f, Utils.ConvertPixelsToYTwips(f, p.Top) + Utils.ConvertPixelsToYTwips(f, p.Height));
					hscParseFixedLine.Width = lstLocalFields.Width;
					var pc = picParseFixedLineContainer;
					pc.Top = lstLocalFields.Top;
					pc.Left = lstLocalFields.Left;
					pc.Width = lstLocalFields.Width;
					pc.Height = Utils.ConvertTwipsToYPixels(f, (int)Math.Round(Utils.ConvertPixelsToYTwips(f, hscParseFixedLine.Top) + Utils.ConvertPixelsToYTwips(f, hscParseFixedLine.Height) * 1.2));
					lstLocalFields.Top = Utils.ConvertTwipsToYPixels(f, (int)Math.Round(Utils.ConvertPixelsToYTwips(f, pc.Top) + Utils.ConvertPixelsToYTwips(f, pc.Height) * 1.2));
					lstLocalFields.Height = Utils.ConvertTwipsToYPixels(f, (int)Math.Round(Utils.ConvertPixelsToYTwips(f, lstLocalFields.Height) - Utils.ConvertPixelsToYTwips(f, pc.Height) * 1.2));
				}

				DisplayCalnevioFieldList();
			}
			catch (Exception ex)
			{
				var cancel = false;
				MainModule.SystemErrorHandler(ex, "frmConfigFields_Load", "MatchDataFieldsType", false, ref cancel);
			}
		} // frmConfigFields_Load

		private void lstLocalFields_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			txtFixedValue.Text = string.Empty;
		} // lstLocalFields_SelectedIndexChanged

		private void lstLocalFields_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			// Double clicking a field is equivelant to clicking
			// the equal sign.
			MatchDataFields();
		} // lstLocalFields_Click

		private void lvCalnevioFields_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			// Double clicking an antibiotic field is equivelant to clicking
			// the define button.
			if (lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems[0]) >= _firstAntibioticField - 1)
			{
				if (DefineFieldButton.Enabled)
				{
					DefineAntibiotic();
				}
			}
		} // lvCalnevioFields_DoubleClick

		private void txtFixedValue_Enter(object eventSender, EventArgs eventArgs)
		{
			lstLocalFields.SelectedIndex = -1;
		} // txtFixedValue_Enter

		private void txtFixedValue_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
		{
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);
			if (KeyAscii == 13)
			{
				MatchDataFields();
			}

			eventArgs.KeyChar = Strings.Chr(KeyAscii);
			if (KeyAscii == 0)
			{
				eventArgs.Handled = true;
			}
		} // txtFixedValue_KeyPress

		private void lvCalnevioFields_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Find out which field has been selected
			int fieldListViewPosition;
			bool resultField = false;
			_bacLinkFieldNumber = 0;
			_antibioticNumber = 0;
			if (lvCalnevioFields.SelectedItems.Count == 0)
			{
				int antNum = 0;
				bool antRes = false;
				AdjustAntibioticButtons(ref antNum, ref antRes);
				return;
			}

			var aListViewItem = lvCalnevioFields.SelectedItems[0];
			fieldListViewPosition = lvCalnevioFields.Items.IndexOf(aListViewItem) + 1;
			{
				var withBlock = fieldListViewPosition;
				if (1 <= withBlock && withBlock <= _numNormalCalnevioFieldsDisplay)
				{
					_bacLinkFieldNumber = (int)Math.Round(Conversion.Val(aListViewItem.Tag));
				}
				else
				{
					// An antibiotic field
					_antibioticNumber = GetAntibioticNumber(ref fieldListViewPosition, ref resultField);
				}
			}

			AdjustDateCombo(ref _bacLinkFieldNumber);
			AdjustAntibioticButtons(ref _antibioticNumber, ref resultField);
		}
		
		private void txtFixedValue_TextChanged(object sender, EventArgs e)
		{
		}

		private void ModifyTheListOfDataFieldsButton_Click(object sender, EventArgs e)
		{
			using (var form = new EditDataFieldsForm())
				FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent);
			CountDisplayFields();
			DisplayCalnevioFieldList();
		}

		private void AddAntibiotic()
		{
			// Adds an habtibiotic to the end of the antibiotic list
			// 
			Array.Resize(ref Globals.ImportFileDrugs, Globals.ImportFileDrugs.Length + 1);
			Globals.ImportFileDrugs[Globals.ImportFileDrugs.Length - 1].DrugTestMethod = -1;
			int newAntibioticNumber = Globals.ImportFileDrugs.Length - 1;
			ListViewItem aListViewItem;
			var withBlock = lvCalnevioFields;
			if (Globals.BaclinkConfig.ImportFile.VariableSequence)
			{
				aListViewItem = new ListViewItem() { Text = MakeAntibioticDisplayName(ref newAntibioticNumber, "ABXNAME") + " = <" + TorroTec_Resources.Resources.None + ">", Tag = string.Empty };
				withBlock.Items.Add(aListViewItem);
				aListViewItem = new ListViewItem() { Text = MakeAntibioticDisplayName(ref newAntibioticNumber, "ABXRESULT") + " = <" + TorroTec_Resources.Resources.None + ">", Tag = string.Empty };
				withBlock.Items.Add(aListViewItem);
			}
			else
			{
				aListViewItem = new ListViewItem() { Tag = string.Empty, Text = MakeAntibioticDisplayName(ref newAntibioticNumber, "ABXRESULT") + " = <" + TorroTec_Resources.Resources.None + ">" };
				withBlock.Items.Add(aListViewItem);
			}

			withBlock.Items[withBlock.Items.Count - 1].Selected = true;
			lvCalnevioFields.EnsureVisible(lvCalnevioFields.SelectedItems[0].Index);
			if (Globals.ImportFileDrugs.Length >= 105)
			{
				_cmdModifyAntibioticList_0.Enabled = false;
			}
		} // AddAntibiotic

		private void AdjustAntibioticButtons(ref int theAntibioticNumber, ref bool theAntibioticResultField)
		{

			// Adjust the antibiotic buttons depending on whether an antibiotic has been selected, and if it has
			// a result field.

			if (theAntibioticNumber == 0)
			{

				// No antibiotic
				_cmdModifyAntibioticList_1.Enabled = false;
				DefineFieldButton.Enabled = false;
				_cmdModifyAntibioticList_3.Enabled = false;
				if (Globals.BaclinkConfig.ImportFile.HasAntibioticResults == false)
				{
					_cmdModifyAntibioticList_0.Enabled = false;
				}

				{
					var withBlock = txtFixedValue;
					withBlock.BackColor = SystemColors.Window;
					withBlock.Enabled = true;
				}
			}
			else
			{
				_cmdModifyAntibioticList_0.Enabled = Globals.ImportFileDrugs.Length < 105;
				_cmdModifyAntibioticList_1.Enabled = true;
				var regFileInfo = Globals.BaclinkConfig.ImportFile;
				if (regFileInfo.VariableSequence == false || regFileInfo.MultipleMethodsPerLine)
				{
					DefineFieldButton.Enabled = theAntibioticResultField;
					_cmdModifyAntibioticList_3.Enabled = true;
				}
				else
				{
					DefineFieldButton.Enabled = false;
					_cmdModifyAntibioticList_3.Enabled = false;
				}

				{
					var withBlock1 = txtFixedValue;
					withBlock1.Text = string.Empty;
					withBlock1.Enabled = false;
				}
			}
		} // AdjustAntibioticButtons

		private void DefineAntibiotic()
		{
			// Define an antibiotic (drug and test code) after matching
			// field names to the antibioitic result  column.
			int fieldListViewPosition;
			int antibioticNumber;
			bool resultField = false;
			string defDrugCode;
			bool Exists = false;
			string antibioticResultField = string.Empty;
			string antibioticNameField;
			string defDrugName = string.Empty;
			string defAbxPotency;
			defDrugCode = string.Empty;
			string drugCode = string.Empty;
			string abxPotency = string.Empty;
			var defMethod = Drug.TestCodes.DD;
			try
			{
				fieldListViewPosition = lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems[0]) + 1;
				antibioticNumber = GetAntibioticNumber(ref fieldListViewPosition, ref resultField);

				// check drug 
				antibioticResultField = Globals.ImportFileDrugs[antibioticNumber].DrugResultField;


				if (!Globals.BaclinkConfig.ImportFile.VariableSequence)
				{

					// Fixed positions, mapping a drug and disk/mic on the same line.
					if (string.IsNullOrEmpty(antibioticResultField))
					{
						MessageBox.Show(TorroTec_Resources.Resources.PleaseMatchThisFieldBeforeDefiningTheAntibiotic);
						return;
					}

					antibioticNameField = "ANTIBIOTIC";

					using (var defineAntibioitc = new BacLinkDefineAntibiotic(Globals.BaclinkConfig, Globals.BacLinkFields, Globals.AntibioticsTable, new List<string>() { antibioticResultField }, false))
					{
						if (FormHelper.ShowModalChild(this, defineAntibioitc, false, FormStartPosition.CenterParent) == DialogResult.OK)
						{
							int defThisMethod = (int)defMethod;
							var defAntResult = defineAntibioitc.RetrieveResults(ref defThisMethod);
							defMethod = (Drug.TestCodes)defThisMethod;
							drugCode = DatabaseHelper.NullSafeString(defAntResult.Rows[0][BacLinkDefineAntibiotic.ColumnNames.AbxCodeColumnHeader]);
							defDrugCode = drugCode.Substring(0, 3);
							abxPotency = Strings.Mid(drugCode, 4);
							defDrugName = DatabaseHelper.NullSafeString(defAntResult.Rows[0][BacLinkDefineAntibiotic.ColumnNames.AbxNameColumnHeader]);
						}
						else
						{
							// no definition provided
							return;
						}
					}
				}
				else
				{
					// drug name and drug result are in different fields

					antibioticNameField = CommonFields.Microbiology.TestMethod;
					var TestMethod = string.Empty;
					for (int fieldNumber = 1, loopTo = Globals.BacLinkFields.Count() - 1; fieldNumber <= loopTo; fieldNumber++)
					{
						if ((Globals.BacLinkFields[fieldNumber].ExportField.dbName ?? "") == (antibioticNameField ?? ""))
						{
							TestMethod = Globals.BacLinkFields[fieldNumber].ExportField.Description;
							break;
						}
					}

					// get the method that the antibiotic tests from the test method column
					var abxMethodOpts = new List<Tuple<string, string>>() { new Tuple<string, string>(nameof(Drug.TestCodes.DD), TorroTec_Resources.Resources.DiskDiffusion), new Tuple<string, string>(nameof(Drug.TestCodes.MIC), TorroTec_Resources.Resources.MIC), new Tuple<string, string>(nameof(Drug.TestCodes.ETEST), TorroTec_Resources.Resources.Etest) };
					using (var defineAntibioitc = new BacLinkDefineGenericCode(new List<string>() { antibioticResultField }, abxMethodOpts, TestMethod))
					{
						if (FormHelper.ShowModalChild(this, defineAntibioitc, false, FormStartPosition.CenterParent) == DialogResult.OK)
						{
							var defAntResult = defineAntibioitc.RetrieveResults();
							defDrugCode = DatabaseHelper.NullSafeString(defAntResult.Rows[0][BacLinkDefineGenericCode.ColumnNames.CodeColumnHeader]);
							var defMethodText = DatabaseHelper.NullSafeString(defAntResult.Rows[0][BacLinkDefineGenericCode.ColumnNames.DescriptionColumnHeader]);
							switch (defDrugCode ?? "")
							{
								case object _ when defDrugCode == nameof(Drug.TestCodes.DD):
									{
										defMethod = Drug.TestCodes.DD;
										break;
									}

								case object _ when defDrugCode == nameof(Drug.TestCodes.MIC):
									{
										defMethod = Drug.TestCodes.MIC;
										break;
									}

								case object _ when defDrugCode == nameof(Drug.TestCodes.ETEST):
									{
										defMethod = Drug.TestCodes.ETEST;
										break;
									}
							}
						}
						else
						{
							return;
						}
					}
				}

				// we need the potency only if the suceptibilty was recorded on the same logical record
				// for this data source (MultipleMethodsPerLine)
				if (!Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
				{
					if (Globals.BaclinkConfig.ImportFile.MethodTested[(int)Drug.TestCodes.DD])
					{
						defMethod = Drug.TestCodes.DD;
					}
					else if (Globals.BaclinkConfig.ImportFile.MethodTested[(int)Drug.TestCodes.MIC])
					{
						defMethod = Drug.TestCodes.MIC;
					}
					else if (Globals.BaclinkConfig.ImportFile.MethodTested[(int)Drug.TestCodes.ETEST])
					{
						defMethod = Drug.TestCodes.ETEST;
					}
				}

				if (defMethod != Drug.TestCodes.DD)
				{
					defAbxPotency = defDrugCode;
				}
				else
				{
					defAbxPotency = defDrugCode + abxPotency;
				}

				// see if in use already as an antibiotic
				if (!string.IsNullOrEmpty(defDrugCode))
				{
					{
						var loopTo1 = Information.UBound(Globals.ImportFileDrugs, 1);
						for (fieldListViewPosition = 1; fieldListViewPosition <= loopTo1; fieldListViewPosition++)
						{
							ref var defined_drug = ref Globals.ImportFileDrugs[fieldListViewPosition];

							if (Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
							{
								if ((int)defMethod == defined_drug.DrugTestMethod)
								{
									if (defMethod != Drug.TestCodes.DD)
									{
										if ((defAbxPotency ?? "") == (defined_drug.DrugCalnevioCode ?? ""))
										{
											Exists = true;
											break;
										}
									}
									else
									{
										if ((defAbxPotency ?? "") == (defined_drug.DrugCalnevioCode + Globals.ImportFileDrugs[fieldListViewPosition].DrugCalnevioPotency))
										{
											Exists = true;
											break;
										}
									}
								}
							}
							else
							{
								if (defMethod != Drug.TestCodes.DD)
								{
									if ((defAbxPotency ?? "") == (defined_drug.DrugCalnevioCode ?? ""))
									{
										Exists = true;
										break;
									}
								}
								else
								{
									if ((defAbxPotency ?? "") == (defined_drug.DrugCalnevioCode + Globals.ImportFileDrugs[fieldListViewPosition].DrugCalnevioPotency))
									{
										Exists = true;
										break;
									}
								}
							}
						}
					}

					if (Exists)
					{
						Interaction.MsgBox(defAbxPotency + "\r\r" + TorroTec_Resources.Resources.ThisAntibioticHasAlreadyBeenSelected, MsgBoxStyle.OkOnly);
					}
					else
					{
						// Store as an antibiotic
						ref var accum_drug = ref Globals.ImportFileDrugs[antibioticNumber];
						accum_drug.DrugCalnevioCode = defDrugCode;
						accum_drug.DrugCalnevioPotency = abxPotency;

						if (Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
						{
							accum_drug.DrugTestMethod = (int)defMethod;
						}
						else
						{
							accum_drug.DrugTestMethod = -1;
						}

						{
							var withBlock5 = lvCalnevioFields;
							if (string.IsNullOrEmpty(antibioticResultField))
							{
								antibioticResultField = "<" + TorroTec_Resources.Resources.None + ">";
							}

							withBlock5.SelectedItems[0].Text = MakeAntibioticDisplayName(ref antibioticNumber, "ABXRESULT") + " = " + antibioticResultField;
							lvCalnevioFields.EnsureVisible(lvCalnevioFields.SelectedItems[0].Index);
						}
					}
				}
			}
			catch (Exception ex)
			{
				var cancel = false;
				MainModule.SystemErrorHandler(ex, "DefineAntibiotic", "MatchDataFieldsType", false, ref cancel);
			}
		} // EndOfDefine

		private void DeleteAntibiotic()
		{
			// Delete an antibiotic, and move others up in the list
			int fieldListViewPosition;
			int itemPosition;
			int antNumber, intArrayPosition;
			bool resultField = false;
			string antibioticResultField, antibioticNameField;

			// Where is the start of this antibiotic?
			{
				var withBlock = lvCalnevioFields;
				fieldListViewPosition = lvCalnevioFields.Items.IndexOf(lvCalnevioFields.SelectedItems[0]) + 1;
				antNumber = GetAntibioticNumber(ref fieldListViewPosition, ref resultField);

				// Move all the others ones up in the list.
				var loopTo = Information.UBound(Globals.ImportFileDrugs, 1) - 1;
				for (intArrayPosition = antNumber; intArrayPosition <= loopTo; intArrayPosition++)
				{
					Globals.ImportFileDrugs[intArrayPosition] = Globals.ImportFileDrugs[intArrayPosition + 1];
					antibioticResultField = Globals.ImportFileDrugs[intArrayPosition].DrugNameField;
					antibioticNameField = Globals.ImportFileDrugs[intArrayPosition].DrugResultField;
					if (string.IsNullOrEmpty(antibioticResultField))
					{
						antibioticResultField = "<" + TorroTec_Resources.Resources.None + ">";
					}

					if (string.IsNullOrEmpty(antibioticNameField))
					{
						antibioticNameField = "<" + TorroTec_Resources.Resources.None + ">";
					}

					if (Globals.BaclinkConfig.ImportFile.VariableSequence)
					{
						// map
						itemPosition = _firstAntibioticField + (intArrayPosition - 1) * 2;
						withBlock.Items[itemPosition - 1].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXNAME") + " = " + antibioticResultField;
						withBlock.Items[itemPosition].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = " + antibioticNameField;
					}
					else
					{
						// fixed
						itemPosition = _firstAntibioticField + intArrayPosition - 1;
						withBlock.Items[itemPosition - 1].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = " + antibioticNameField;
					}
				}
			}

			// Remove the last unused instance.
			if (Information.UBound(Globals.ImportFileDrugs, 1) > 1)
			{
				Array.Resize(ref Globals.ImportFileDrugs, Information.UBound(Globals.ImportFileDrugs, 1));
			}
			else
			{
				Array.Resize(ref Globals.ImportFileDrugs, 1);
			}

			lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1);
			if (Globals.BaclinkConfig.ImportFile.VariableSequence)
			{
				lvCalnevioFields.Items.RemoveAt(lvCalnevioFields.Items.Count - 1);
			}

			// Select the previous antibiotic
			if (fieldListViewPosition > lvCalnevioFields.Items.Count)
			{
				fieldListViewPosition = lvCalnevioFields.Items.Count;
			}

			lvCalnevioFields.Items[fieldListViewPosition - 1].Selected = true;
			if (Information.UBound(Globals.ImportFileDrugs, 1) < 105)
			{
				_cmdModifyAntibioticList_0.Enabled = true;
			}
		} // DeleteAntibiotic

		private int GetAntibioticNumber(ref int theListPosition, ref bool theResultField)
		{
			// List position for the listview which lives in this form's global
			// space is not just a direct relationship to the data array
			int int_GetAntibioticNumber;
			int antPos = theListPosition - _firstAntibioticField + 1;
			if (Globals.BaclinkConfig.ImportFile.VariableSequence == false)
			{
				// Each line has both drug and test result
				theResultField = true;
				int_GetAntibioticNumber = antPos;
			}
			else
			{
				theResultField = antPos % 2 == 0;
				int_GetAntibioticNumber = (antPos - 1) / 2 + 1;
			}

			return int_GetAntibioticNumber;
		} // GetAntibioticNumber

		private void InsertAntibiotic()
		{
			// Insert an antibiotic, and move others down in the list			
			int start, antibioticField, intArrayPosition;
			string computeResultText, computeNameText;
			bool resultField = false;

			// Increase the array size by one.
			Array.Resize(ref Globals.ImportFileDrugs, Information.UBound(Globals.ImportFileDrugs, 1) + 1 + 1);

			// Get the start position, and add new list box items
			ListView tempvwhonet = lvCalnevioFields;
			start = tempvwhonet.Items.IndexOf(tempvwhonet.SelectedItems[0]) + 1;
			antibioticField = GetAntibioticNumber(ref start, ref resultField);
			if (Globals.BaclinkConfig.ImportFile.VariableSequence)
			{
				tempvwhonet.Items.Add(string.Empty);
				tempvwhonet.Items.Add(string.Empty);
			}
			else
			{
				tempvwhonet.Items.Add(string.Empty);
			}

			// if the logic above was right, things in the list box should be symetric with the global array
			// Move everything down one .
			int intStartPoint = antibioticField + 1;
			for (intArrayPosition = Information.UBound(Globals.ImportFileDrugs, 1); intArrayPosition >= intStartPoint; intArrayPosition -= 1)
			{
				Globals.ImportFileDrugs[intArrayPosition] = Globals.ImportFileDrugs[intArrayPosition - 1];
				computeResultText = Globals.ImportFileDrugs[intArrayPosition].DrugResultField;
				computeNameText = Globals.ImportFileDrugs[intArrayPosition].DrugNameField;
				if (string.IsNullOrEmpty(computeResultText))
				{
					computeResultText = "<" + TorroTec_Resources.Resources.None + ">";
				}

				if (string.IsNullOrEmpty(computeNameText))
				{
					computeNameText = "<" + TorroTec_Resources.Resources.None + ">";
				}

				if (Globals.BaclinkConfig.ImportFile.VariableSequence)
				{
					// Map positions
					tempvwhonet.Items[_firstAntibioticField + 2 * intArrayPosition - 3].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXNAME") + " = " + computeNameText;
					tempvwhonet.Items[_firstAntibioticField + 2 * intArrayPosition - 2].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = " + computeResultText;
				}
				else
				{
					// Fixed values.
					tempvwhonet.Items[_firstAntibioticField + intArrayPosition - 2].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = " + computeResultText;
				}
			}

			// clear the new entry
			{
				ref var defined_drug = ref Globals.ImportFileDrugs[antibioticField];
				// drug_test_method
				defined_drug.DrugNameField = string.Empty;
				defined_drug.DrugResultField = string.Empty;
				defined_drug.DrugTestMethod = -1;
				defined_drug.DrugCalnevioCode = string.Empty;
				defined_drug.DrugCalnevioPotency = string.Empty;
			}

			// And blank the test container
			if (Globals.BaclinkConfig.ImportFile.VariableSequence)
			{
				if (resultField)
				{
					// The second position in the array
					tempvwhonet.Items[start - 2].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXNAME") + " = <" + TorroTec_Resources.Resources.None + ">";
					tempvwhonet.Items[start - 1].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = <" + TorroTec_Resources.Resources.None + ">";
				}
				else
				{
					// The first position
					tempvwhonet.Items[start - 1].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXNAME") + " = <" + TorroTec_Resources.Resources.None + ">";
					tempvwhonet.Items[start].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = <" + TorroTec_Resources.Resources.None + ">";
				}
			}
			else
			{
				// Fixed position values.
				tempvwhonet.Items[start - 1].Text = MakeAntibioticDisplayName(ref intArrayPosition, "ABXRESULT") + " = <" + TorroTec_Resources.Resources.None + ">";
			}

			// Select one that you have inserted.
			tempvwhonet.Items[start - 1].Selected = true;
		} // InsertAntibiotic

		private string MakeAntibioticDisplayName(ref int theAntibioticNumber, string theNameOrResult)
		{
			// Display the name of the antibiotic in the antibiotic list
			string result = null;
			try
			{
				if ((theNameOrResult ?? "") == "ABXNAME")
				{
					result = TorroTec_Resources.Resources.AntibioticName + " " + theAntibioticNumber.ToString();
				}
				else
				{
					result = TorroTec_Resources.Resources.AntibioticResult + " " + theAntibioticNumber.ToString();
				}

				string[] testDescription = new string[] { "DISK", "MIC", "ETEST" };
				int testMethod;
				string testCode;
				string nowTest;

				{
					ref var antibiotic = ref Globals.ImportFileDrugs[theAntibioticNumber];
					testMethod = antibiotic.DrugTestMethod;
					if (testMethod >= 0)
					{
						nowTest = testDescription[testMethod];
					}
					else
					{
						nowTest = TorroTec_Resources.Resources.Undefined;
					}

					if (!string.IsNullOrEmpty(antibiotic.DrugCalnevioCode))
					{
						if (testMethod > 0)
						{
							testCode = antibiotic.DrugCalnevioCode;
						}
						else
						{
							testCode = antibiotic.DrugCalnevioCode + antibiotic.DrugCalnevioPotency;
						}
					}
					else
					{
						testCode = TorroTec_Resources.Resources.Undefined;
					}
				}

				if (!Globals.BaclinkConfig.ImportFile.VariableSequence)
				{
					// Drug and code required.
					if (!Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
					{
						result += " (" + testCode + ")";
					}
					else
					{
						result = result + " (" + testCode + "-" + nowTest + ")";
					}
				}
				else
				{
					// Two fields to record
					if ((theNameOrResult ?? "") == "ABXNAME")
					{
					}
					else if (!Globals.BaclinkConfig.ImportFile.MultipleMethodsPerLine)
					{
					}
					else
					{
						result = result + " (" + nowTest + ")";
					}
				}

				return result;
			}
			catch (Exception ex)
			{
				var cancel = false;
				MainModule.SystemErrorHandler(ex, "MakeAntibioticDisplayName", "MatchDataFieldsType", false, ref cancel);
			}

			return result;
		} // MakeDisplayName

		private void CmdModifyAntibioticList_0_Click(Object sender, EventArgs e)
		{
			// Wrapper to BacLinkAddAntibiotic
			try
			{
				AddAntibiotic();
			}
			catch (Exception ex)
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(ex, "CmdModifyAntibioticList_0_Click", "MatchDataFieldsType", false, ref cancel);
			}
		} // CmdModifyAntibioticList_0_Click

		private void CmdModifyAntibioticList_1_Click(object sender, EventArgs e)
		{
			// Wrapper to BacLinkDeleteAntibiotic
			try
			{
				DeleteAntibiotic();
			}
			catch (Exception ex)
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(ex, "CmdModifyAntibioticList_1_Click", "MatchDataFieldsType", false, ref cancel);
			}
		} // CmdModifyAntibioticList_1_Click

		private void CmdModifyAntibioticList_2_Click(object sender, EventArgs e)
		{
			// Wrapper to BacLinkDefineAntibiotic
			try
			{
				DefineAntibiotic();
			}
			catch (Exception ex)
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(ex, "CmdModifyAntibioticList_2_Click", "MatchDataFieldsType", false, ref cancel);
			}
		} // CmdModifyAntibioticList_2_Click

		private void CmdModifyAntibioticList_3_Click(object sender, EventArgs e)
		{
			// Wrapper to BacLinkInsertAntibiotic
			try
			{
				InsertAntibiotic();
			}
			catch (Exception ex)
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(ex, "CmdModifyAntibioticList_3_Click", "MatchDataFieldsType", false, ref cancel);
			}
		} // CmdModifyAntibioticList_3_Click

		private void DetermineFixedPositions()
		{
			int fieldNumber, drugNumber;

			// Intialise the fixed position array.  If this is not the first time that
			// this procedure has been called, load previously selected positions into
			// the array.
			_fixedPositionTaken = new bool[1];

			// Restore previously defined values.
			{
				var loopTo = Information.UBound(Globals.BacLinkFields, 1);
				for (fieldNumber = 1; fieldNumber <= loopTo; fieldNumber++)
				{
					ref var thefield = ref Globals.BacLinkFields[fieldNumber].ImportField;
					FixPosition(ref thefield.LocalStartPosition, ref thefield.LocalFieldLength);
				}
			}

			{
				var loopTo1 = Information.UBound(Globals.ImportFileDrugs, 1);
				for (drugNumber = 1; drugNumber <= loopTo1; drugNumber++)
				{
					ref var drug = ref Globals.ImportFileDrugs[drugNumber];
					if (Globals.BaclinkConfig.ImportFile.VariableSequence)
					{
						FixPosition(ref drug.DrugNameStartPosition, ref drug.DrugNameLength);
					}

					FixPosition(ref drug.DrugResultStartPosition, ref drug.DrugResultLength);
				}
			}
		} // DetermineFixedPositions

		private void FixPosition(ref int locStartPosition, ref int locLength)
		{
			if (locStartPosition == 0)
			{
				// Unspecified.
				return;
			}

			if (Information.UBound(_fixedPositionTaken, 1) < locStartPosition + locLength)
			{
				Array.Resize(ref _fixedPositionTaken, locStartPosition + locLength + 1);
			}

			_fixedPositionTaken[locStartPosition - 1] = true;
			_fixedPositionTaken[locStartPosition + locLength - 1] = true;
		} // FixPosition

		private void GetFixedFieldsFromPositions()
		{
			int fieldNo = 1;
			int outputFieldNo = 1;
			_configSampleFileFields = new Type_ImportNormalFields[2];
			_configSampleFileFields[1].LocalStartPosition = 1;

			// Create an ImportCfgSamplefileFields array based on field positions.
			{
				var loopTo = Information.UBound(_fixedPositionTaken, 1);
				for (fieldNo = 1; fieldNo <= loopTo; fieldNo++)
				{
					if (_fixedPositionTaken[fieldNo] == true)
					{
						outputFieldNo += 1;
						Array.Resize(ref _configSampleFileFields, outputFieldNo + 1);
						_configSampleFileFields[outputFieldNo].LocalStartPosition = fieldNo + 1;
					}
				}
			}

			var loopTo1 = Information.UBound(_configSampleFileFields, 1);
			for (fieldNo = 1; fieldNo <= loopTo1; fieldNo++)
			{
				ref var sampleField = ref _configSampleFileFields[fieldNo];
				if (fieldNo != Information.UBound(_configSampleFileFields, 1))
				{
					sampleField.LocalFieldName = "COLUMNS " + sampleField.LocalStartPosition.ToString() + TextConstants.HyphenSpacer + (_configSampleFileFields[fieldNo + 1].LocalStartPosition - 1).ToString();
					sampleField.LocalFieldLength = _configSampleFileFields[fieldNo + 1].LocalStartPosition - sampleField.LocalStartPosition;
				}
				else
				{
					sampleField.LocalFieldName = "COLUMNS " + sampleField.LocalStartPosition.ToString() + " - END";
					// default just to end of line
					sampleField.LocalFieldLength = 100;
				}
			}
		} // GetFixedFieldsFromPositions

		private void hscParseFixedLine_Change(int newScrollValue)
		{
			using var f = CreateGraphics();
			var p = picParseFixedLine;
			p.Left = Utils.ConvertTwipsToXPixels(f, (int)Math.Round(Utils.ConvertPixelsToXTwips(f, hscParseFixedLine.Left) + (-Utils.ConvertPixelsToXTwips(f, p.Width) + Utils.ConvertPixelsToXTwips(f, hscParseFixedLine.Width)) * (double)newScrollValue / (hscParseFixedLine.Maximum - hscParseFixedLine.LargeChange + 1)));
		} // hscParseFixedLine_Change

		private void picParseFixedLine_MouseDown(object eventSender, MouseEventArgs eventArgs)
		{
			// Align mouse clicks to character boundaries.
			using var g = CreateGraphics();
			float x = Utils.ConvertPixelsToXTwips(g, eventArgs.X);
			int mouseClickChar;
			int characterWidth = (int)Math.Round(Utils.ConvertPixelsToXTwips(g, TextRenderer.MeasureText("X", picParseFixedLine.Font, Size.Empty, TextFormatFlags.NoPadding).Width));
			string[] tempSampleField = new string[0];

			mouseClickChar = (int)((long)Math.Round((double)(x + characterWidth / 2)) / characterWidth);

			// Store the position of the mouse click on the line
			if (mouseClickChar <= Information.UBound(_fixedPositionTaken, 1))
			{
				_fixedPositionTaken[mouseClickChar] = !_fixedPositionTaken[mouseClickChar];
			}

			GetFixedFieldsFromPositions();
			ImportRoutines.ParseFixedRecordAllFields(_parseFixedLine, ref _configSampleFileFields, ref tempSampleField);
			DisplayLocalFieldList(ref tempSampleField);
		} // picParseFixedLine_MouseDown

		private void hscParseFixedLine_Scroll(object eventSender, ScrollEventArgs eventArgs)
		{
			if (eventArgs.Type == ScrollEventType.EndScroll)
			{
				hscParseFixedLine_Change(eventArgs.NewValue);
			}
		} // hscParseFixedLine_Scroll

		private void CountDisplayFields()
		{
			int fieldNumber;
			_numNormalCalnevioFieldsDisplay = 0;
			var loopTo = Information.UBound(Globals.BacLinkFields, 1);
			for (fieldNumber = 1; fieldNumber <= loopTo; fieldNumber++)
			{
				if (Globals.BacLinkFields[fieldNumber].ImportField.IncludeInDisplay == true)
				{
					_numNormalCalnevioFieldsDisplay += 1;
				}
			}

			_firstAntibioticField = _numNormalCalnevioFieldsDisplay + 1;
		} // CountDisplayFields

		private void DisplayLocalFieldList(ref string[] locSampleValues)
		{
			// Display the list of local fields (from the user's data file) with
			// their fields and character positions, plus sample data values.

			int fieldNumber;
			{
				var withBlock = lstLocalFields;
				withBlock.Items.Clear();
				withBlock.Items.Add("<" + TorroTec_Resources.Resources.NoneOfTheBelow + ">");
				var loopTo = Information.UBound(_configSampleFileFields, 1);
				for (fieldNumber = 1; fieldNumber <= loopTo; fieldNumber++)
				{
					if (fieldNumber <= Information.UBound(locSampleValues, 1))
					{
						withBlock.Items.Add(_configSampleFileFields[fieldNumber].LocalFieldName + " = " + locSampleValues[fieldNumber]);
					}
					else
					{
						withBlock.Items.Add(_configSampleFileFields[fieldNumber].LocalFieldName + " = ");
					}
				}
			}
		} // DisplayLocalFieldList

		private void MatchDataFields()
		{
			int fieldListViewPosition;
			int bacLinkFieldNumber;
			int antibioticField;
			bool resultField = false;
			string defineName = string.Empty;
			string defineFixedValue = string.Empty;
			string dateDisplay = string.Empty;

			try
			{
				// Abort if there is no CALNEVIO field to match.
				if (lvCalnevioFields.SelectedItems.Count == 0)
				{
					return;
				}

				ListViewItem aListViewItem = lvCalnevioFields.SelectedItems[0];
				fieldListViewPosition = lvCalnevioFields.SelectedIndices[0] + 1;

				// Find out what to match to
				if (!string.IsNullOrEmpty(txtFixedValue.Text))
				{
					defineFixedValue = Strings.Trim(txtFixedValue.Text);
				}
				else if (lstLocalFields.SelectedIndex > 0)
				{
					defineName = _configSampleFileFields[lstLocalFields.SelectedIndex].LocalFieldName;
				}
				else
				{
					defineName = string.Empty;
				}

				{
					string fieldNumberOrDescription;

					{
						var withBlock = lvCalnevioFields;


						// Find out which field has been selected
						int withBlock1 = fieldListViewPosition;
						if (1 <= withBlock1 && withBlock1 <= _numNormalCalnevioFieldsDisplay)
						{
							bacLinkFieldNumber = (int)Math.Round(Conversion.Val(aListViewItem.Tag));
							// Matching to a normal data field.
							{
								ref var withBlock2 = ref Globals.BacLinkFields[bacLinkFieldNumber];

								// If this is the date field, then check for the date format and record
								// against that field.
								if (withBlock2.ExportField.dbType == "DATE")
								{
									// If date, check for date format
									dateDisplay = Strings.UCase(Strings.Trim(cmbDateFormats.Text));
									withBlock2.ImportField.DateField.DateFormat = dateDisplay;

									// Update CALNEVIO date formats if needed.
									switch (withBlock2.ExportField.dbName ?? "")
									{
										case object _ when (withBlock2.ExportField.dbName ?? "") == (CommonFields.Specimen.SpecimenDate ?? ""):
											{
												Globals.BaclinkConfig.SpecimenDate.DateFormat = dateDisplay;
												break;
											}

										case object _ when (withBlock2.ExportField.dbName ?? "") == (CommonFields.Origin.DateOfBirth ?? ""):
											{
												Globals.BaclinkConfig.BirthDate.DateFormat = dateDisplay;
												break;
											}
									}

									dateDisplay = " (" + dateDisplay + ")";
								}

								// Describe the field -- later on, we might want to use some generic
								// or standard description
								fieldNumberOrDescription = DynamicTranslator.DataField(withBlock2.ImportField.CalnevioDescription);
							}

							// Store the field name which has been matched to this CALNEVIO field.
							{
								ref var withBlock3 = ref Globals.BacLinkFields[bacLinkFieldNumber].ImportField;
								if (string.IsNullOrEmpty(defineFixedValue))
								{
									withBlock3.LocalFixedValue = string.Empty;
									withBlock3.LocalFieldName = defineName;
									if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? ""))
									{
										ImportRoutines.GetFixedColumnStartAndLength(withBlock3.LocalFieldName, ref withBlock3.LocalStartPosition, ref withBlock3.LocalFieldLength);
									}
								}
								else
								{
									withBlock3.LocalFixedValue = defineFixedValue;
									withBlock3.LocalFieldName = string.Empty;
									withBlock3.LocalStartPosition = 0;
									withBlock3.LocalFieldLength = 0;
								}
							}
						}
						else
						{
							// A antibiotic field
							antibioticField = GetAntibioticNumber(ref fieldListViewPosition, ref resultField);
							if (!Globals.BaclinkConfig.ImportFile.VariableSequence)
							{
								// If fields aren't on separate lines, then we
								// don't yet know which field holds the name
								// and which holds the result.  Assume that the
								// second should be checked first.
								Globals.ImportFileDrugs[antibioticField].DrugResultField = defineName;
								fieldNumberOrDescription = MakeAntibioticDisplayName(ref antibioticField, "ABXRESULT");
							}
							else
							{
								if (!resultField)
								{
									Globals.ImportFileDrugs[antibioticField].DrugNameField = defineName;
									fieldNumberOrDescription = MakeAntibioticDisplayName(ref antibioticField, "ABXNAME");
								}
								else
								{
									Globals.ImportFileDrugs[antibioticField].DrugResultField = defineName;
									fieldNumberOrDescription = MakeAntibioticDisplayName(ref antibioticField, "ABXRESULT");
								}
							}
						}

						// Add the matched field to the display.
						if (string.IsNullOrEmpty(defineFixedValue))
						{
							if (string.IsNullOrEmpty(defineName))
							{
								defineName = "<" + TorroTec_Resources.Resources.None + ">";
							}

							aListViewItem.Text = fieldNumberOrDescription + dateDisplay + " = " + defineName;
						}
						else
						{
							aListViewItem.Text = fieldNumberOrDescription + dateDisplay + " = '" + defineFixedValue + "'";
						}
					}
				}
			}
			catch
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "MatchDataFields", ModuleName, false, ref cancel);
			}
		} // MatchDataFields

		private void DisplayCalnevioFieldList()
		{
			try
			{
				int fieldNumber;
				int fieldListViewPosition;
				fieldListViewPosition = 0;

				{
					var withBlock = lvCalnevioFields;
					withBlock.Items.Clear();

					string localFormat;
					string localfieldName, antibioticField, antibioticResult;
					var loopTo = Information.UBound(Globals.BacLinkFields, 1);
					for (fieldNumber = 1; fieldNumber <= loopTo; fieldNumber++)
					{
						ref var bacLinkField = ref Globals.BacLinkFields[fieldNumber];
						if (bacLinkField.ImportField.IncludeInDisplay == true)
						{

							// Display the match field name
							if (bacLinkField.ExportField.dbType == "DATE")
							{
								localFormat = " (" + bacLinkField.ImportField.DateField.DateFormat + ")";
							}
							else
							{
								localFormat = string.Empty;
							}

							if (!string.IsNullOrEmpty(bacLinkField.ImportField.LocalFixedValue))
							{
								localfieldName = "'" + bacLinkField.ImportField.LocalFixedValue + "'";
							}
							else if (!string.IsNullOrEmpty(bacLinkField.ImportField.LocalFieldName))
							{
								localfieldName = bacLinkField.ImportField.LocalFieldName;
							}
							else
							{
								localfieldName = "<" + TorroTec_Resources.Resources.None + ">";
							}

							ListViewItem aListViewItem = new ListViewItem() { Text = DynamicTranslator.DataField(bacLinkField.ImportField.CalnevioDescription) + localFormat + " = " + localfieldName, Tag = fieldNumber.ToString() };
							withBlock.Items.Add(aListViewItem);
						}
					}

					var loopTo1 = Information.UBound(Globals.ImportFileDrugs, 1);
					for (fieldNumber = 1; fieldNumber <= loopTo1; fieldNumber++)
					{
						ref var thisDrug = ref Globals.ImportFileDrugs[fieldNumber];
						if (Globals.BaclinkConfig.ImportFile.VariableSequence)
						{
							if (!string.IsNullOrEmpty(thisDrug.DrugNameField))
							{
								localfieldName = thisDrug.DrugNameField;
							}
							else
							{
								localfieldName = "<" + TorroTec_Resources.Resources.None + ">";
							}

							ListViewItem argaListViewItem = new ListViewItem() { Text = MakeAntibioticDisplayName(ref fieldNumber, "ABXNAME") + " = " + localfieldName };
							withBlock.Items.Add(argaListViewItem);
						}


						if (!string.IsNullOrEmpty(thisDrug.DrugResultField))
						{
							antibioticResult = thisDrug.DrugResultField;
						}
						else
						{
							antibioticResult = "<" + TorroTec_Resources.Resources.None + ">";
						}

						ListViewItem aListViewItem = new ListViewItem() { Text = MakeAntibioticDisplayName(ref fieldNumber, "ABXRESULT") + " = " + antibioticResult, Tag = fieldNumber.ToString() };
						withBlock.Items.Add(aListViewItem);
					}


					if (lvCalnevioFields.Items.Count > 0)
					{
						lvCalnevioFields.Items[0].Selected = true;
						ActiveControl = lvCalnevioFields;
					}
				}
			}
			catch (Exception ex)
			{
				var cancel = false;
				MainModule.SystemErrorHandler(ex, "DisplayCalnevioFieldList", "MatchDataFieldsType", false, ref cancel);
			}
		} // DisplayCalnevioFieldList

		private void AdjustDateCombo(ref int theFieldNumber)
		{

			// Adjust the dates button depending on whether a field has been selected, and if it has
			// a date field.

			ComboBox comboDates = cmbDateFormats;
			comboDates.Enabled = Globals.BacLinkFields[theFieldNumber].ExportField.dbType == "DATE";
			if (comboDates.Enabled)
			{
				comboDates.BackColor = SystemColors.Window;
				var dateFormat = Globals.BacLinkFields[theFieldNumber].ImportField.DateField.DateFormat;
				if (Strings.UCase(dateFormat) == "TODAY")
				{
					comboDates.SelectedIndex = comboDates.Items.Count - 1;
				}
				else
				{
					comboDates.Text = dateFormat;
				}
			}
			else
			{
				comboDates.Text = string.Empty;
			}
		} // AdjustDateCombo

		private void CloseSampleFile()
		{
			// Close the sample data file and adjust the matching box.
			SampleTextFileReader?.Dispose();
			AdjustLocalFrame(false);
		}

		private bool LoadSampleFile(ref string locSampleFilePath, ref string locSampleFileName)
		{
			string tempInputFileName;
			string[] tempSampleField = new string[0];
			CurrentRowIndex = -1;
			FirstFewRows.Clear();
			locSampleFilePath = Globals.BaclinkConfig.ImportFile.DataFileLocation;
			if (string.IsNullOrEmpty(locSampleFilePath))
			{
				string applicationDataPath = Globals.ApplicationDataPath;
				locSampleFilePath = MainModule.UsePath(ref applicationDataPath);
			}

			var fileFilterExt = string.Empty;
			if (Globals.BaclinkConfig.ImportFile.DataFileName.Contains("*"))
			{
				fileFilterExt = $"{TorroTec.TorroTec_Resources.Resources.DataFiles} ({Globals.BaclinkConfig.ImportFile.DataFileName.Trim()})|{Globals.BaclinkConfig.ImportFile.DataFileName.Trim()}|";
			}
			else
			{
				var ext = System.IO.Path.GetExtension(Globals.BaclinkConfig.ImportFile.DataFileName);
				if (!string.IsNullOrEmpty(ext))
				{
					fileFilterExt = $"{TorroTec.TorroTec_Resources.Resources.DataFiles} (*{ext})|*{ext}|";
				}
			}
			fileFilterExt += $"{TorroTec.TorroTec_Resources.Resources.AllFiles} (*.*)|*.*";

			bool abortFlag;
			try
			{
				Cursor = Cursors.WaitCursor;
				// Start by finding out the file name of the user's file.

				// Use the command dialogue box as it will return the file directory which can
				// then be used for the virtual path to the data file.
				abortFlag = false;
				MainModule.FileOpenDialog(ref locSampleFilePath, ref locSampleFileName, ref Globals.BaclinkConfig.ImportFile.DataFileLocation, fileFilterExt, ref abortFlag);
				if (abortFlag)
				{
					return false;
				}
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}


			bool NoPathReturned = false;
			bool VbLongPath = true;
			if (!modDatabaseRoutines.FileExists(locSampleFilePath, locSampleFileName, ref NoPathReturned, ref VbLongPath))
			{
				// Skip if no user file name was returned by the system dialogue.
				if (!Globals.BatchMode)
				{
					MessageBox.Show(locSampleFileName + Environment.NewLine + Environment.NewLine + TorroTec_Resources.Resources.TheFileWasNotFound);
				}

				return false;
			}

			// Look for cancel...
			Globals.SystemCancelConversion = false;

			// For some input formats, convert or otherwise preprocess the file.
			tempInputFileName = string.Empty;
			switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
			{
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.dBASE ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Access ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.NARMS ?? ""):
					{
						// no preprocessing needed
						break;
					}

				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Excel ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.QUARIVAN_Excel ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.ALIS ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.PrilaLia_Excel ?? ""):
				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SILAB_Excel ?? ""):
					{
						// Choose the worksheet to sample.
						var sheetNames = ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName);
						if (sheetNames.Count == 1)
						{
							Globals.BaclinkConfig.ImportFile.DataTableName = DatabaseHelper.NullSafeString(sheetNames.FirstOrDefault());
						}
						else if (sheetNames.Count > 1)
						{
							using (var sheetSelection = new ExcelSheetSelection(sheetNames, Globals.BaclinkConfig.ImportFile.DataTableName))
							{
								if (FormHelper.ShowModalChild(this, sheetSelection, false, FormStartPosition.CenterParent) == DialogResult.OK)
								{
									Globals.BaclinkConfig.ImportFile.DataTableName = sheetSelection.RetrieveFormOptions();
								}
								else
								{
									return false;
								}
							}
						}

						break;
					}

				case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Vitek_Observa ?? ""):
					{
						// Handles files with lines ending in carriage returns rather 
						// than NL-CR, which VB requires. 
						tempInputFileName = "CR_" + locSampleFileName;
						string local_my_param = Globals.ApplicationPath;
						modDatabaseRoutinesADO.ConvertFile_CarriageReturns(locSampleFilePath, locSampleFileName, local_my_param, tempInputFileName);
						Globals.ApplicationPath = local_my_param;
						tempInputFileName = Globals.ApplicationPath + tempInputFileName;
						break;
					}

				default:
					{
						tempInputFileName = locSampleFilePath + locSampleFileName;
						break;
					}
			}

			_configSampleFileFields = new Type_ImportNormalFields[1];

			// Again, look for possible cancel.
			if (Globals.SystemCancelConversion)
			{
				return false;
			}

			if (!string.IsNullOrEmpty(tempInputFileName))
			{
				SampleTextFileReader = new Microsoft.VisualBasic.FileIO.TextFieldParser(tempInputFileName, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage));
				SampleTextFileReader.HasFieldsEnclosedInQuotes = true;
				if ((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? ""))
				{
					SampleTextFileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.FixedWidth;
				}
				else
				{
					SampleTextFileReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited;
					SampleTextFileReader.SetDelimiters(new string[] { Globals.BaclinkConfig.ImportFile.FieldDelimiter });
				}
			}

			if (BacLinkInputFileFormats.DelimitedFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat))
			{
				if (Globals.BaclinkConfig.ImportFile.Header)
				{
					// Get the header values
					var header_line = string.Empty;
					if (Globals.BaclinkConfig.ImportFile.FileFormat == BacLinkInputFileFormats.Vitek_REAL)
					{
						long line_number = 0;
						// the first non-empty line is the header line
						header_line = ImportRoutines.GetVitekREAL_Header(SampleTextFileReader, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage), ref line_number);
					}
					else
					{
						while (!SampleTextFileReader.EndOfData)
						{
							header_line = SampleTextFileReader.ReadLine();
							if (!string.IsNullOrWhiteSpace(header_line))
								break;
						}
					}

					tempSampleField = new string[1];
					int ic_header = 0;
					Misc.ParseDelimitedLine(header_line, Globals.BaclinkConfig.ImportFile.FieldDelimiter, true, ref ic_header, ref tempSampleField, 0, true);
					_configSampleFileFields = new Type_ImportNormalFields[Information.UBound(tempSampleField, 1) + 1];
					for (var i = 1; i <= Information.UBound(_configSampleFileFields, 1); i++)
					{
						if (string.IsNullOrEmpty(tempSampleField[i]))
						{
							tempSampleField[i] = "FIELD " + i.ToString();
						}

						_configSampleFileFields[i].LocalFieldName = tempSampleField[i];
					}
				}
			}
			else
			{
				// the not delimited case, including ACCESS and Excel sourced file formats
				switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
				{
					case var @case when @case == (BacLinkInputFileFormats.TextFixedColumns ?? ""):
						{
							_fixedPositionTaken = new bool[1];
							_configSampleFileFields = new Type_ImportNormalFields[1];
							DetermineFixedPositions();
							GetFixedFieldsFromPositions();
							break;
						}

					case var case1 when case1 == (BacLinkInputFileFormats.Vitek_Observa ?? ""):
						{
							long line_number = 0;
							var first_nonempty_line = string.Empty;
							var heading_line = ImportRoutines.GetVitekObservaHeading(SampleTextFileReader, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.ImportFile.CodePage), ref first_nonempty_line, ref line_number);

							// Note that Vitek Observa delimits the fields with quotes.
							tempSampleField = new string[1];
							int ic_header = 0;
							Misc.ParseDelimitedLine(heading_line, Globals.BaclinkConfig.ImportFile.FieldDelimiter, true, ref ic_header, ref tempSampleField, 0, true);
							_configSampleFileFields = new Type_ImportNormalFields[Information.UBound(tempSampleField, 1) + 1];
							for (var i = 1; i <= Information.UBound(_configSampleFileFields, 1); i++)
							{
								if (string.IsNullOrEmpty(tempSampleField[i]))
								{
									tempSampleField[i] = "FIELD " + i.ToString();
								}

								_configSampleFileFields[i].LocalFieldName = tempSampleField[i];
							}

							break;
						}

					case var case2 when case2 == (BacLinkInputFileFormats.dBASE ?? ""):
						{
							using (dBASE_Library.Reader aReader = new dBASE_Library.Reader(locSampleFilePath + locSampleFileName, MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode), null, false, false, null))
							{
								// Limit the number of rows to read in
								int lineCount = 0;
								var lineData = aReader.GetNextRecord(true, null, false);
								while (lineCount < MaxRows && lineData is not null)
								{
									lineCount++;
									FirstFewRows.Add(lineData);
									lineData = aReader.GetNextRecord(true, null, false);
								}

								// record the number of fields we found
								_configSampleFileFields = new Type_ImportNormalFields[aReader.Fields.Count()];
								for (int i = 1, loopTo = aReader.Fields.Count() - 1; i <= loopTo; i++)
									_configSampleFileFields[i].LocalFieldName = aReader.Fields[i].dbName;
							}

							break;
						}

					case var case3 when case3 == (BacLinkInputFileFormats.Access ?? "") || case3 == (BacLinkInputFileFormats.NARMS ?? ""):
						{
							string[] restrictions = new string[4];
							restrictions[2] = Globals.BaclinkConfig.ImportFile.DataTableName;

							using (var Connection = new OleDbConnection(DatabaseHelper.GetConnectionString(locSampleFilePath + locSampleFileName, false)))
							{
								Connection.Open();
								// get the metadata and retrieve only the information for this table

								using (var columnNames = Connection.GetSchema(OleDbMetaDataCollectionNames.Columns, restrictions))
								{
									// ORDINAL_POSITION starts at 1, so slot 0 stays unused.
									_configSampleFileFields = new Type_ImportNormalFields[columnNames.Rows.Count + 1];
									for (int i = 0, loopTo1 = columnNames.Rows.Count - 1; i <= loopTo1; i++)
									{
										_configSampleFileFields[(int)DatabaseHelper.NullSafeLong(columnNames.Rows[i][6], 0L)].LocalFieldName = DatabaseHelper.NullSafeString(columnNames.Rows[i][3]);
									}

									var quotedTableName = (Globals.BaclinkConfig.ImportFile.DataTableName ?? "").Replace("]", "]]");
									using (var previewCommand = new OleDbCommand($"SELECT TOP {MaxRows} * FROM [{quotedTableName}]", Connection))
									using (OleDbDataReader dataReader = previewCommand.ExecuteReader())
									{
										while (dataReader.Read())
										{
											var row = new Dictionary<string, object>();
											foreach (System.Data.DataRow thisColumn in columnNames.Rows)
											{
												var columnHeader = DatabaseHelper.NullSafeString(thisColumn[3]);
												row[columnHeader] = dataReader[columnHeader];
											}

											FirstFewRows.Add(row);
										}
									}
								}
							}

							break;
						}

					case var case4 when case4 == (BacLinkInputFileFormats.Excel ?? "") || case4 == (BacLinkInputFileFormats.QUARIVAN_Excel ?? "") || case4 == (BacLinkInputFileFormats.ALIS ?? "") || case4 == (BacLinkInputFileFormats.PrilaLia_Excel ?? "") || case4 == (BacLinkInputFileFormats.SILAB_Excel ?? ""):
						{
							Enabled = false;
							Cursor = Cursors.WaitCursor;
							try
							{
								var tableNames = TorroTec.ExcelLibrary.GetTableNames(locSampleFilePath, locSampleFileName);
								var lstOptions = new Dictionary<string, string>();
								if (!tableNames.Contains(Globals.BaclinkConfig.ImportFile.DataTableName))
								{
									if (!Globals.BatchMode)
									{
										MessageBox.Show(TorroTec_Resources.Resources.WeCannotFindTheRequestedSheetNameInTheMicrosoftExcelFile);
									}

									return false;
								}

								if (Globals.BaclinkConfig.ImportFile.Header)
								{
									// Get the header values
									var fieldNames = TorroTec.ExcelLibrary.GetFieldNames(locSampleFilePath, locSampleFileName, Globals.BaclinkConfig.ImportFile.DataTableName, Globals.BaclinkConfig.ImportFile.ExcelStartColumn, Globals.BaclinkConfig.ImportFile.ExcelStartRow);

									// Set to zero-base indexing (not 1-base index)
									_configSampleFileFields = new Type_ImportNormalFields[fieldNames.Count + 1];
									for (var i = 0; i <= fieldNames.Count - 1; ++i)
									{
										_configSampleFileFields[i + 1].LocalFieldName = fieldNames[i].Trim();
									}

									// required for proper data loading, determine which fields to reinterpret as a date (++j) used for ranges
									for (var i = 0; i <= fieldNames.Count - 1; ++i)
									{
										var fieldHeaderName = fieldNames[i].Trim();
										for (int j = 1, loopTo2 = Globals.BacLinkFields.Count() - 1; j <= loopTo2; j += 1)
										{
											if (System.StringComparer.InvariantCultureIgnoreCase.Equals(Globals.BacLinkFields[j].ImportField.LocalFieldName, fieldHeaderName) && Globals.BacLinkFields[j].ExportField.dbType == "DATE")
											{
												lstOptions.Add(fieldHeaderName, Globals.BacLinkFields[j].ImportField.DateField.DateFormat.ExpandDateFormat().Last());
												break;
											}
										}
									}

									// Now read the specified table 
									System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance);
									using (var stream = File.Open(locSampleFilePath + locSampleFileName, FileMode.Open, FileAccess.Read))
									{
										using (var reader = ExcelReaderFactory.CreateReader(stream))
										{
											var tableFound = false;
											do
											{
												if (reader.Name.Equals(Globals.BaclinkConfig.ImportFile.DataTableName, StringComparison.OrdinalIgnoreCase))
												{
													tableFound = true;
													break;
												}
											}
											while (reader.NextResult());

											if (tableFound)
											{
												var start_column_number = TorroTec.ExcelLibrary.GetExcelColumnNumber(Globals.BaclinkConfig.ImportFile.ExcelStartColumn) - 1;
												var start_row_number = Globals.BaclinkConfig.ImportFile.ExcelStartRow - 1;

												// skip to the data start, past the header row
												for (var rc = 0; rc <= start_row_number; rc++)
												{
													if (!reader.Read())
														break;
												}

												while (reader.Read())
												{
													var row = new Dictionary<string, object>();
													for (var icol = 0; icol < fieldNames.Count; icol++)
													{
														var col_header = fieldNames[icol];
														var ifield = start_column_number + icol;
														object col_val = null;
														if (ifield >= 0 && ifield < reader.FieldCount)
														{
															col_val = reader.GetValue(ifield);
														}

														if (col_val is not null && lstOptions.ContainsKey(col_header))
														{
															// recognize dates for column (row).
															col_val = modDatabaseRoutines.ConvertDateToString(col_val, lstOptions[col_header]);
														}

														row.Add(col_header, col_val ?? string.Empty);
													}

													FirstFewRows.Add(row);
													if (FirstFewRows.Count >= MaxRows)
														break;
												}
											}

											break;
										}
									}
								}

								// No headers or named fields are contiguous "FIELD n" where n is from 1 .. n
								System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance);
								using (var stream = File.Open(locSampleFilePath + locSampleFileName, FileMode.Open, FileAccess.Read))
								{
									using (var reader = ExcelReaderFactory.CreateReader(stream))
									{
										var tableFound = false;
										do
										{
											if (reader.Name.Equals(Globals.BaclinkConfig.ImportFile.DataTableName, StringComparison.OrdinalIgnoreCase))
											{
												tableFound = true;
												break;
											}
										}
										while (reader.NextResult());

										if (tableFound)
										{
											var start_column_number = TorroTec.ExcelLibrary.GetExcelColumnNumber(Globals.BaclinkConfig.ImportFile.ExcelStartColumn) - 1;

											// start row: data starts on this row (if used during import)  
											var start_row = Globals.BaclinkConfig.ImportFile.ExcelStartRow - 1;
											// skip to that row
											for (var rc = 0; rc <= start_row - 1 && reader.Read(); rc++)
											{
											}

											// Setup field names and parse rules
											var numCols = System.Math.Max(0, reader.FieldCount - start_column_number);
											for (var ifield = 1; ifield <= numCols; ifield++)
											{
												var fieldHeaderName = string.Format("FIELD {0}", ifield.ToInvariant());
												for (var j = 1; j <= Globals.BacLinkFields.Count() - 1; j += 1)
												{
													// limit matching to fields renamed from Excel files
													if (System.StringComparer.InvariantCultureIgnoreCase.Equals(Globals.BacLinkFields[j].ImportField.LocalFieldName, fieldHeaderName))
													{
														if (Globals.BacLinkFields[j].ExportField.dbType != "DATE")
														{
															break;
														}

														lstOptions.Add(fieldHeaderName, Globals.BacLinkFields[j].ImportField.DateField.DateFormat.ExpandDateFormat().Last());
														break;
													}
												}
											}

											// Next record 
											while (reader.Read() && FirstFewRows.Count < MaxRows)
											{
												var row = new Dictionary<string, object>();
												for (var icol = 1; icol <= numCols; icol++)
												{
													var fieldHeaderName = string.Format("FIELD {0}", icol.ToInvariant());
													var ifield = start_column_number + (icol - 1);
													object this_val = null;
													if (ifield >= 0 && ifield < reader.FieldCount)
													{
														this_val = reader.GetValue(ifield);
													}

													if (this_val is not null && lstOptions.ContainsKey(fieldHeaderName))
													{
														// recognize dates for column (row).
														this_val = modDatabaseRoutines.ConvertDateToString(this_val, lstOptions[fieldHeaderName]);
													}

													row.Add(fieldHeaderName, this_val ?? string.Empty);
												}

												FirstFewRows.Add(row);
											}
										}

									}
								}
							}
							finally
							{
								Cursor = Cursors.Arrow;
								Enabled = true;
							}

							break;
						}
				}
			}

			AdjustLocalFrame(true);
			ReadNextRecord();

			return true;
		} // LoadSampleFile

		private bool ReadNextRecord()
		{
			bool ReadNextRecord = false;
			int i;
			string input_string;
			bool checkQuotes = false;
			string[] tempSampleField = new string[0];
			try
			{
				// Read the next record from a delimted text or fixed length text file; a Vitek Observa
				// sample is read as delimited text too
				if (BacLinkInputFileFormats.DelimitedFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat)
					|| (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Vitek_Observa ?? ""))
				{
					input_string = SampleTextFileReader.ReadLine();
					if (Globals.BaclinkConfig.ImportFile.FieldDelimiter == ",")
					{
						checkQuotes = true;
					}

					// parse a line of CSV into fields
					int ic = 0;
					Misc.ParseDelimitedLine(input_string, Globals.BaclinkConfig.ImportFile.FieldDelimiter, checkQuotes, ref ic, ref tempSampleField, 0, true);
				}
				else
				{
					// fixed column field text files, SQL databases, Excel.
					switch (Globals.BaclinkConfig.ImportFile.FileFormat ?? "")
					{
						case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? ""):
							{
								input_string = SampleTextFileReader.ReadLine();
								picParseFixedLineContainer.Visible = true;
								// Adjust the zoom to match the record length.
								var h = hscParseFixedLine;
								h.Minimum = 0;
								h.Maximum = 100 + h.LargeChange - 1;
								// default of 100 chrs, to start with
								h.SmallChange = 1;
								i = 5 * h.SmallChange;
								h.Maximum = h.Maximum + i - h.LargeChange;
								h.LargeChange = i;
								// Display the fixed length column
								_parseFixedLine = input_string;

								// extend fixed place array if needed
								Array.Resize(ref _fixedPositionTaken, Strings.Len(input_string) + 1);

								// And display the text field delimitations
								ImportRoutines.ParseFixedRecordAllFields(input_string, ref _configSampleFileFields, ref tempSampleField);
								break;
							}

						case object _ when (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.dBASE ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Access ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.NARMS ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.Excel ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.QUARIVAN_Excel ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.ALIS ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.PrilaLia_Excel ?? "") || (Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.SILAB_Excel ?? ""):
							{
								CurrentRowIndex += 1;
								if (CurrentRowIndex < FirstFewRows.Count)
								{
									// one based array
									tempSampleField = new string[FirstFewRows[CurrentRowIndex].Count + 1];
									if (Globals.BaclinkConfig.ImportFile.Header)
									{
										for (var i_col = 1; i_col <= tempSampleField.Count() - 1; i_col++)
										{
											var col_header = _configSampleFileFields[i_col].LocalFieldName;
											object col_value;
											if (FirstFewRows[CurrentRowIndex].ContainsKey(col_header))
											{
												col_value = FirstFewRows[CurrentRowIndex][col_header];
											}
											else
											{
												col_value = DBNull.Value;
											}

											if (col_value is DBNull)
											{
												tempSampleField[i_col] = string.Empty;
											}
											else if (col_value is DateTime)
											{
												var dt = (DateTime)col_value;
												tempSampleField[i_col] = dt.ToString(DateFormatStrings.YearMonthDayFormat);
											}
											else
											{
												tempSampleField[i_col] = Conversions.ToString(col_value);
											}
										}
									}
									else
									{
										// Display without earlier header definition.
										for (var i_col = 1; i_col <= tempSampleField.Count() - 1; i_col++)
										{
											var col_header = string.Format("FIELD {0}", i_col.ToInvariant());
											object col_value;
											if (FirstFewRows[CurrentRowIndex].ContainsKey(col_header))
											{
												col_value = FirstFewRows[CurrentRowIndex][col_header];
											}
											else
											{
												col_value = DBNull.Value;
											}

											if (col_value is DBNull)
											{
												tempSampleField[i_col] = string.Empty;
											}
											else if (col_value is DateTime)
											{
												var dt = (DateTime)col_value;
												tempSampleField[i_col] = dt.ToString(DateFormatStrings.YearMonthDayFormat);
											}
											else
											{
												tempSampleField[i_col] = Conversions.ToString(col_value);
											}
										}
									}
								}

								break;
							}
					}
				}

				if (!Globals.BaclinkConfig.ImportFile.Header)
				{
					// No header, or for SQL databases or Excel files.
					if (!((Globals.BaclinkConfig.ImportFile.FileFormat ?? "") == (BacLinkInputFileFormats.TextFixedColumns ?? "")))
					{
						_configSampleFileFields = new Type_ImportNormalFields[Information.UBound(tempSampleField, 1) + 1];
						int loopTo1 = Information.UBound(_configSampleFileFields, 1);
						for (i = 1; i <= loopTo1; i++)
						{
							_configSampleFileFields[i].LocalFieldName = "FIELD " + Strings.LTrim(i.ToInvariant());
						}
					}
				}

				DisplayLocalFieldList(ref tempSampleField);
				ReadNextRecord = true;
				return ReadNextRecord;
			}
			catch (Exception ex)
			{
				bool cancel = false;
				MainModule.SystemErrorHandler(ex, "ReadNextRecord", "MatchDataFieldsType", false, ref cancel);
			}

			return ReadNextRecord;
		} // ReadNextRecord

		private void CmdSampleFile_0_Click(Object sender, EventArgs e)
		{
			// Find a new sample file.
			string locSampleFileName = string.Empty;
			string dataFilePath = string.Empty;

			// This is not a batch process understand.
			if (LoadSampleFile(ref dataFilePath, ref locSampleFileName))
			{
				if (SampleTextFileReader is not null)
				{
					_cmdSampleFile_1.Enabled = !SampleTextFileReader.EndOfData;
				}

				// Switch to the panel with the matching instructions
				InstructionsSplitContainer.Panel1Collapsed = true;
				InstructionsSplitContainer.Panel2Collapsed = false;
				fraLocalFields.Text = locSampleFileName;
			}
			else
			{
				InstructionsSplitContainer.Panel1Collapsed = false;
				InstructionsSplitContainer.Panel2Collapsed = true;
			}
		} // CmdSampleFile_Click

		private void CmdSampleFile_1_Click(Object sender, EventArgs e)
		{
			// Read the next sample record if possible.
			ReadNextRecord();
			if (SampleTextFileReader is not null)
			{
				_cmdSampleFile_1.Enabled = !SampleTextFileReader.EndOfData;
			}
		} // CmdSampleFile_Click
		private void CmdSampleFile_2_Click(Object eventSender, EventArgs eventArgs)
		{
			// Close the sample file.
			CloseSampleFile();

			// Switch back to the initial instructions panel
			InstructionsSplitContainer.Panel1Collapsed = false;
			InstructionsSplitContainer.Panel2Collapsed = true;
		} // CmdSampleFile_Click
	}
}
