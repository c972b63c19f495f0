/*
 * Shows a dialog where the user maps a list of local codes to CALNEVIO codes and descriptions in
 * an editable grid, and picks institution, department and location-type codes. The constructor
 * builds the grid table from the given codes, fills the three combo boxes, sizes the grid columns
 * and sets the text-box length limits. Choosing a combo item copies its code into the paired text
 * box, which can also be typed in directly. EnforceFieldLength cuts that text to MaxLength. OK
 * closes the dialog unless all three combos sit on the empty first option. The caller then reads
 * the edited table and the three trimmed codes through RetrieveResults.
 */
#region Imports
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
#endregion Imports

namespace TorroTec
{
public class BacLinkDefineLocationCode : FormTemplate
{
	#region Designer
	private GroupBox __fraCodeList_1;

	private TextBox _DepartmentTextBox;

	private TextBox _InstitutionTextBox;

	private ComboBox _InstitutionComboBox;

	private ComboBox _LocationTypeComboBox;

	private ComboBox _DepartmentComboBox;

	private Label _LocationTypeLabel;

	private Label _DepartmentLabel;

	private Label _InstitutionLabel;

	internal Button Cancel_Button;

	internal Button OkButton;

	private TextBox _LocationTypeTextBox;

	/// <summary>
	/// Grid bound to LocationDataTable in InitializeDataGrid, so cell edits go straight into that
	/// table.
	/// </summary>
	internal DoubleBufferedDataGridView LocationDataGrid;

	[DebuggerStepThrough]
	private void InitializeComponent()
	{
		this.__fraCodeList_1 = new System.Windows.Forms.GroupBox();
		this.LocationDataGrid = new DoubleBufferedDataGridView();
		LocationDataGrid.Resize += new EventHandler(this.LocationDataGrid_Resized);
		this._LocationTypeTextBox = new System.Windows.Forms.TextBox();
		_LocationTypeTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
		_LocationTypeTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
		this._DepartmentTextBox = new System.Windows.Forms.TextBox();
		_DepartmentTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
		_DepartmentTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
		this._InstitutionTextBox = new System.Windows.Forms.TextBox();
		_InstitutionTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
		_InstitutionTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
		this._InstitutionComboBox = new System.Windows.Forms.ComboBox();
		_InstitutionComboBox.SelectedIndexChanged += new EventHandler(this.InstitutionComboBox_SelectedIndexChanged);
		this._LocationTypeComboBox = new System.Windows.Forms.ComboBox();
		_LocationTypeComboBox.SelectedIndexChanged += new EventHandler(this.LocationTypeComboBox_SelectedIndexChanged);
		this._DepartmentComboBox = new System.Windows.Forms.ComboBox();
		_DepartmentComboBox.SelectedIndexChanged += new EventHandler(this.DepartmentComboBox_SelectedIndexChanged);
		this._LocationTypeLabel = new System.Windows.Forms.Label();
		this._DepartmentLabel = new System.Windows.Forms.Label();
		this._InstitutionLabel = new System.Windows.Forms.Label();
		this.Cancel_Button = new System.Windows.Forms.Button();
		Cancel_Button.Click += new EventHandler(this.Cancel_Button_Click);
		this.OkButton = new System.Windows.Forms.Button();
		OkButton.Click += new EventHandler(this.OkButton_Click);
		__fraCodeList_1.SuspendLayout();
		((ISupportInitialize)LocationDataGrid).BeginInit();
		SuspendLayout();
		__fraCodeList_1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		__fraCodeList_1.BackColor = SystemColors.Control;
		__fraCodeList_1.Controls.Add(LocationDataGrid);
		__fraCodeList_1.Controls.Add(LocationTypeTextBox);
		__fraCodeList_1.Controls.Add(DepartmentTextBox);
		__fraCodeList_1.Controls.Add(InstitutionTextBox);
		__fraCodeList_1.Controls.Add(InstitutionComboBox);
		__fraCodeList_1.Controls.Add(LocationTypeComboBox);
		__fraCodeList_1.Controls.Add(DepartmentComboBox);
		__fraCodeList_1.Controls.Add(LocationTypeLabel);
		__fraCodeList_1.Controls.Add(DepartmentLabel);
		__fraCodeList_1.Controls.Add(InstitutionLabel);
		__fraCodeList_1.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		__fraCodeList_1.ForeColor = SystemColors.ControlText;
		__fraCodeList_1.Location = new Point(12, 12);
		__fraCodeList_1.Name = "__fraCodeList_1";
		__fraCodeList_1.Padding = new Padding(0);
		__fraCodeList_1.RightToLeft = RightToLeft.No;
		__fraCodeList_1.Size = new Size(510, 255);
		__fraCodeList_1.TabIndex = 1;
		__fraCodeList_1.TabStop = false;
		LocationDataGrid.AllowUserToAddRows = false;
		LocationDataGrid.AllowUserToDeleteRows = false;
		LocationDataGrid.AllowUserToResizeRows = false;
		LocationDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		LocationDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
		LocationDataGrid.EditMode = DataGridViewEditMode.EditOnEnter;
		LocationDataGrid.Location = new Point(3, 16);
		LocationDataGrid.MultiSelect = false;
		LocationDataGrid.Name = "LocationDataGrid";
		LocationDataGrid.RowHeadersVisible = false;
		LocationDataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
		LocationDataGrid.Size = new Size(504, 151);
		LocationDataGrid.TabIndex = 0;
		_LocationTypeTextBox.AcceptsReturn = true;
		_LocationTypeTextBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_LocationTypeTextBox.BackColor = SystemColors.Window;
		_LocationTypeTextBox.Cursor = Cursors.IBeam;
		_LocationTypeTextBox.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_LocationTypeTextBox.ForeColor = SystemColors.WindowText;
		_LocationTypeTextBox.Location = new Point(214, 226);
		_LocationTypeTextBox.MaxLength = 0;
		_LocationTypeTextBox.Name = "_LocationTypeSearchTextBox";
		_LocationTypeTextBox.RightToLeft = RightToLeft.No;
		_LocationTypeTextBox.Size = new Size(50, 20);
		_LocationTypeTextBox.TabIndex = 5;
		_DepartmentTextBox.AcceptsReturn = true;
		_DepartmentTextBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_DepartmentTextBox.BackColor = SystemColors.Window;
		_DepartmentTextBox.Cursor = Cursors.IBeam;
		_DepartmentTextBox.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_DepartmentTextBox.ForeColor = SystemColors.WindowText;
		_DepartmentTextBox.Location = new Point(214, 198);
		_DepartmentTextBox.MaxLength = 0;
		_DepartmentTextBox.Name = "_DepartmentSearchTextBox";
		_DepartmentTextBox.RightToLeft = RightToLeft.No;
		_DepartmentTextBox.Size = new Size(50, 20);
		_DepartmentTextBox.TabIndex = 3;
		_InstitutionTextBox.AcceptsReturn = true;
		_InstitutionTextBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_InstitutionTextBox.BackColor = SystemColors.Window;
		_InstitutionTextBox.Cursor = Cursors.IBeam;
		_InstitutionTextBox.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_InstitutionTextBox.ForeColor = SystemColors.WindowText;
		_InstitutionTextBox.Location = new Point(214, 170);
		_InstitutionTextBox.MaxLength = 0;
		_InstitutionTextBox.Name = "_InstitutionSearchTextBox";
		_InstitutionTextBox.RightToLeft = RightToLeft.No;
		_InstitutionTextBox.Size = new Size(50, 20);
		_InstitutionTextBox.TabIndex = 1;
		_InstitutionComboBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		_InstitutionComboBox.BackColor = SystemColors.Window;
		_InstitutionComboBox.Cursor = Cursors.Default;
		_InstitutionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
		_InstitutionComboBox.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_InstitutionComboBox.ForeColor = SystemColors.WindowText;
		_InstitutionComboBox.Location = new Point(270, 170);
		_InstitutionComboBox.Name = "_InstitutionComboBox";
		_InstitutionComboBox.RightToLeft = RightToLeft.No;
		_InstitutionComboBox.Size = new Size(237, 22);
		_InstitutionComboBox.TabIndex = 2;
		_LocationTypeComboBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		_LocationTypeComboBox.BackColor = SystemColors.Window;
		_LocationTypeComboBox.Cursor = Cursors.Default;
		_LocationTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
		_LocationTypeComboBox.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_LocationTypeComboBox.ForeColor = SystemColors.WindowText;
		_LocationTypeComboBox.Location = new Point(270, 226);
		_LocationTypeComboBox.Name = "_LocationTypeComboBox";
		_LocationTypeComboBox.RightToLeft = RightToLeft.No;
		_LocationTypeComboBox.Size = new Size(237, 22);
		_LocationTypeComboBox.TabIndex = 6;
		_DepartmentComboBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
		_DepartmentComboBox.BackColor = SystemColors.Window;
		_DepartmentComboBox.Cursor = Cursors.Default;
		_DepartmentComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
		_DepartmentComboBox.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_DepartmentComboBox.ForeColor = SystemColors.WindowText;
		_DepartmentComboBox.Location = new Point(270, 198);
		_DepartmentComboBox.Name = "_DepartmentComboBox";
		_DepartmentComboBox.RightToLeft = RightToLeft.No;
		_DepartmentComboBox.Size = new Size(237, 22);
		_DepartmentComboBox.TabIndex = 4;
		_LocationTypeLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_LocationTypeLabel.BackColor = SystemColors.Control;
		_LocationTypeLabel.Cursor = Cursors.Default;
		_LocationTypeLabel.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_LocationTypeLabel.ForeColor = SystemColors.ControlText;
		_LocationTypeLabel.Location = new Point(3, 229);
		_LocationTypeLabel.Name = "_LocationTypeLabel";
		_LocationTypeLabel.RightToLeft = RightToLeft.No;
		_LocationTypeLabel.Size = new Size(143, 19);
		_LocationTypeLabel.TabIndex = 40;
		_LocationTypeLabel.Text = "&Location type";
		_DepartmentLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_DepartmentLabel.BackColor = SystemColors.Control;
		_DepartmentLabel.Cursor = Cursors.Default;
		_DepartmentLabel.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_DepartmentLabel.ForeColor = SystemColors.ControlText;
		_DepartmentLabel.Location = new Point(3, 201);
		_DepartmentLabel.Name = "_DepartmentLabel";
		_DepartmentLabel.RightToLeft = RightToLeft.No;
		_DepartmentLabel.Size = new Size(143, 22);
		_DepartmentLabel.TabIndex = 37;
		_DepartmentLabel.Text = "&Department";
		_InstitutionLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
		_InstitutionLabel.BackColor = SystemColors.Control;
		_InstitutionLabel.Cursor = Cursors.Default;
		_InstitutionLabel.Font = new Font("Arial", 8F, FontStyle.Regular, GraphicsUnit.Point, 0);
		_InstitutionLabel.ForeColor = SystemColors.ControlText;
		_InstitutionLabel.Location = new Point(3, 173);
		_InstitutionLabel.Name = "_InstitutionLabel";
		_InstitutionLabel.RightToLeft = RightToLeft.No;
		_InstitutionLabel.Size = new Size(143, 22);
		_InstitutionLabel.TabIndex = 34;
		_InstitutionLabel.Text = "&Institution";
		Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		Cancel_Button.DialogResult = DialogResult.Cancel;
		Cancel_Button.Location = new Point(401, 273);
		Cancel_Button.Name = "Cancel_Button";
		Cancel_Button.Size = new Size(121, 23);
		Cancel_Button.TabIndex = 3;
		Cancel_Button.Text = "&Cancel";
		Cancel_Button.UseVisualStyleBackColor = true;
		OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
		OkButton.Location = new Point(274, 273);
		OkButton.Name = "OkButton";
		OkButton.Size = new Size(121, 23);
		OkButton.TabIndex = 2;
		OkButton.Text = "&OK";
		OkButton.UseVisualStyleBackColor = true;
		CancelButton = Cancel_Button;
		ClientSize = new Size(534, 308);
		Controls.Add(OkButton);
		Controls.Add(Cancel_Button);
		Controls.Add(__fraCodeList_1);
		MinimumSize = new Size(474, 268);
		Name = "BacLinkDefineLocationCode";
		Text = "Location";
		__fraCodeList_1.ResumeLayout(false);
		__fraCodeList_1.PerformLayout();
		((ISupportInitialize)LocationDataGrid).EndInit();
		Load += new EventHandler(this.LoadForm);
		ResumeLayout(false);
	}

	/// <summary>
	/// Only the text-box and combo-box property setters rewire event handlers; the group-box and
	/// label setters just store the field.
	/// </summary>
	public virtual GroupBox _fraCodeList_1
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this.__fraCodeList_1;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			this.__fraCodeList_1 = value;
		}
	}

	public virtual TextBox DepartmentTextBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._DepartmentTextBox;
		}
		// The old box is unhooked before the new one is hooked, so reassigning the same instance
		// leaves exactly one Enter and one TextChanged subscription rather than two.
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._DepartmentTextBox != null)
			{
				_DepartmentTextBox.Enter -= new EventHandler(this.AutoHighlightOnEntry);
				_DepartmentTextBox.TextChanged -= new EventHandler(this.EnforceFieldLength);
			}
			this._DepartmentTextBox = value;
			if (this._DepartmentTextBox != null)
			{
				_DepartmentTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
				_DepartmentTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
			}
		}
	}

	public virtual TextBox InstitutionTextBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._InstitutionTextBox;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._InstitutionTextBox != null)
			{
				_InstitutionTextBox.Enter -= new EventHandler(this.AutoHighlightOnEntry);
				_InstitutionTextBox.TextChanged -= new EventHandler(this.EnforceFieldLength);
			}
			this._InstitutionTextBox = value;
			if (this._InstitutionTextBox != null)
			{
				_InstitutionTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
				_InstitutionTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
			}
		}
	}

	public virtual ComboBox InstitutionComboBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._InstitutionComboBox;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._InstitutionComboBox != null)
			{
				_InstitutionComboBox.SelectedIndexChanged -= new EventHandler(this.InstitutionComboBox_SelectedIndexChanged);
			}
			this._InstitutionComboBox = value;
			if (this._InstitutionComboBox != null)
			{
				_InstitutionComboBox.SelectedIndexChanged += new EventHandler(this.InstitutionComboBox_SelectedIndexChanged);
			}
		}
	}

	public virtual ComboBox LocationTypeComboBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._LocationTypeComboBox;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._LocationTypeComboBox != null)
			{
				_LocationTypeComboBox.SelectedIndexChanged -= new EventHandler(this.LocationTypeComboBox_SelectedIndexChanged);
			}
			this._LocationTypeComboBox = value;
			if (this._LocationTypeComboBox != null)
			{
				_LocationTypeComboBox.SelectedIndexChanged += new EventHandler(this.LocationTypeComboBox_SelectedIndexChanged);
			}
		}
	}

	public virtual ComboBox DepartmentComboBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._DepartmentComboBox;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._DepartmentComboBox != null)
			{
				_DepartmentComboBox.SelectedIndexChanged -= new EventHandler(this.DepartmentComboBox_SelectedIndexChanged);
			}
			this._DepartmentComboBox = value;
			if (this._DepartmentComboBox != null)
			{
				_DepartmentComboBox.SelectedIndexChanged += new EventHandler(this.DepartmentComboBox_SelectedIndexChanged);
			}
		}
	}

	public virtual Label LocationTypeLabel
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._LocationTypeLabel;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			this._LocationTypeLabel = value;
		}
	}

	public virtual Label DepartmentLabel
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._DepartmentLabel;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			this._DepartmentLabel = value;
		}
	}

	public virtual Label InstitutionLabel
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._InstitutionLabel;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			this._InstitutionLabel = value;
		}
	}

	public virtual TextBox LocationTypeTextBox
	{
		[MethodImpl(MethodImplOptions.Synchronized)]
		get
		{
			return this._LocationTypeTextBox;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (this._LocationTypeTextBox != null)
			{
				_LocationTypeTextBox.Enter -= new EventHandler(this.AutoHighlightOnEntry);
				_LocationTypeTextBox.TextChanged -= new EventHandler(this.EnforceFieldLength);
			}
			this._LocationTypeTextBox = value;
			if (this._LocationTypeTextBox != null)
			{
				_LocationTypeTextBox.Enter += new EventHandler(this.AutoHighlightOnEntry);
				_LocationTypeTextBox.TextChanged += new EventHandler(this.EnforceFieldLength);
			}
		}
	}
	#endregion Designer

	#region Constructor
	/// <summary>
	/// The max-length arguments are clamped to at least 1, so zero or a negative value gives a
	/// one-character box rather than the unlimited length a MaxLength of 0 means.
	/// </summary>
	public BacLinkDefineLocationCode(Type_BacLinkConfiguration bacLinkConfig_, string codePath_, int institutionMaxLength, int departmentMaxLength, int locationTypeMaxLength, List<string> localCodes)
	{
		InitializeComponent();

		// Persist
		BacLinkConfig = bacLinkConfig_;
		CodePath = codePath_;

		// Initialize data
		InitializeDataGrid(localCodes);
		// The combos are filled here without setting a selection, so no SelectedIndexChanged fires
		// until LoadForm picks the defaults.
		PopulateInstitutionOptions();
		PopulateDepartmentOptions();
		PopulateLocationTypeOptions();

		// Dynamic field sizing
		LocationDataGrid_Resized(LocationDataGrid, new EventArgs());
		InstitutionTextBox.MaxLength = Math.Max(1, institutionMaxLength);
		DepartmentTextBox.MaxLength = Math.Max(1, departmentMaxLength);
		LocationTypeTextBox.MaxLength = Math.Max(1, locationTypeMaxLength);

		// Assigning each field back through its property runs the setters, which unhook and rehook
		// the handlers added in InitializeComponent, leaving one subscription each.
		_fraCodeList_1 = __fraCodeList_1;
		LocationTypeTextBox = _LocationTypeTextBox;
		DepartmentTextBox = _DepartmentTextBox;
		InstitutionTextBox = _InstitutionTextBox;
		InstitutionComboBox = _InstitutionComboBox;
		LocationTypeComboBox = _LocationTypeComboBox;
		DepartmentComboBox = _DepartmentComboBox;
		LocationTypeLabel = _LocationTypeLabel;
		DepartmentLabel = _DepartmentLabel;
		InstitutionLabel = _InstitutionLabel;

		// Renames the controls to their property names, replacing the names set in
		// InitializeComponent.
		__fraCodeList_1.Name = "_fraCodeList_1";
		_LocationTypeTextBox.Name = "LocationTypeTextBox";
		_DepartmentTextBox.Name = "DepartmentTextBox";
		_InstitutionTextBox.Name = "InstitutionTextBox";
		_InstitutionComboBox.Name = "InstitutionComboBox";
		_LocationTypeComboBox.Name = "LocationTypeComboBox";
		_DepartmentComboBox.Name = "DepartmentComboBox";
		_LocationTypeLabel.Name = "LocationTypeLabel";
		_DepartmentLabel.Name = "DepartmentLabel";
		_InstitutionLabel.Name = "InstitutionLabel";
	}
	#endregion Constructor

	#region Functions
	protected override void ApplyTranslations()
	{
		Text = TorroTec_Resources.Resources.Location;

		LocationTypeLabel.Text = TorroTec_Resources.Resources.LocationType1;
		DepartmentLabel.Text = TorroTec_Resources.Resources.Department1;
		InstitutionLabel.Text = TorroTec_Resources.Resources.Institution1;
	}
	#endregion Functions

	#region Event Handlers
	private void LoadForm(object s, EventArgs e)
	{
		// Index 1 of the institution list is the configured laboratory; index 0 in all three lists
		// is the empty manual-entry option. Each assignment fires its SelectedIndexChanged handler
		// and fills the paired text box.
		InstitutionComboBox.SelectedIndex = 1;
		DepartmentComboBox.SelectedIndex = 0;
		LocationTypeComboBox.SelectedIndex = 0;
	}
	#endregion Event Handlers

	#region Properties
	DataTable LocationDataTable { get; set; }
	Type_BacLinkConfiguration BacLinkConfig { get; set; }
	string CodePath { get; set; }
	#endregion Properties

	#region Public functions
	/// <summary>
	/// The returned table is the same instance bound to the grid, so it carries the user's edits.
	/// The entry takes its codes from the text boxes, not the combos, so typed values are returned
	/// as trimmed.
	/// </summary>
	public void RetrieveResults(ref DataTable localCodesDataTable, ref DictionaryInfoEntry entryTemplate)
	{
		entryTemplate = new DictionaryInfoEntry
		{
			DictCalnevioInstitutionCode = InstitutionTextBox.Text.Trim(),
			DictCalnevioDepartmentCode = DepartmentTextBox.Text.Trim(),
			DictCalnevioLocationType = LocationTypeTextBox.Text.Trim()
		};

		localCodesDataTable = LocationDataTable;
	}
	#endregion Public functions

	#region Private functions

	#region UI-related
	/// <summary>
	/// Highlight contents of control on entry to facilitate replacing existing text
	/// </summary>
	void AutoHighlightOnEntry(object s, EventArgs e)
	{
		((TextBox)s).SelectAll();
	}

	/// <summary>
	/// Event handlers for three search boxes
	/// </summary>
	private void InstitutionComboBox_SelectedIndexChanged(object s, EventArgs e)
	{
		// SelectedItem is null when nothing is selected; then the text box keeps whatever the user
		// typed.
		var comboBox = (ComboBox)s;
		if (comboBox.SelectedItem != null)
		{
			// Each item is the Tuple built by FormatOption; Item1 is the code and Item2 the text
			// shown in the list.
			var item = (Tuple<string, string>)comboBox.SelectedItem;
			InstitutionTextBox.Text = item.Item1;
		}
	}

	private void DepartmentComboBox_SelectedIndexChanged(object s, EventArgs e)
	{
		var comboBox = (ComboBox)s;
		if (comboBox.SelectedItem != null)
		{
			var item = (Tuple<string, string>)comboBox.SelectedItem;
			DepartmentTextBox.Text = item.Item1;
		}
	}

	private void LocationTypeComboBox_SelectedIndexChanged(object s, EventArgs e)
	{
		var comboBox = (ComboBox)s;
		if (comboBox.SelectedItem != null)
		{
			var item = (Tuple<string, string>)comboBox.SelectedItem;
			LocationTypeTextBox.Text = item.Item1;
		}
	}

	/// <summary>
	/// The usable width is split so the two code columns take a third each and Description takes
	/// the rest, absorbing rounding. With width 500: 500 / 3 = 166, so the code columns are 166 and
	/// Description is 500 - 332 = 168.
	/// </summary>
	private void LocationDataGrid_Resized(object s, EventArgs e)
	{
		var dataGridView = (DoubleBufferedDataGridView)s;
		// Guards the Resize events that fire before the DataSource has created any columns.
		if (dataGridView.ColumnCount > 0)
		{
			int width = dataGridView.GetUsableGridWidth();
			int code_column_width = width / 3;
			// Indexing grid columns by these names works because the bound grid names its
			// generated columns after the DataTable columns.
			dataGridView.Columns[ColumnNames.LocalCode].Width = code_column_width;
			dataGridView.Columns[ColumnNames.CALNEVIO_Code].Width = code_column_width;
			dataGridView.Columns[ColumnNames.Description].Width = width - 2 * code_column_width;
		}
	}

	private void OkButton_Click(object sender, EventArgs e)
	{
		// Rejects only the case where all three combos are on the empty first option; a single
		// non-empty choice is enough. Typed text is not checked here, so a code typed with every
		// combo at index 0 still gets the message.
		if (InstitutionComboBox.SelectedIndex == 0
			&& DepartmentComboBox.SelectedIndex == 0
			&& LocationTypeComboBox.SelectedIndex == 0)
		{
			MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
			return;
		}
		else
		{
			// Setting DialogResult before Close is what lets a ShowDialog caller see OK.
			DialogResult = DialogResult.OK;
			Close();
		}
	}

	private void Cancel_Button_Click(object sender, EventArgs e)
	{
		DialogResult = DialogResult.Cancel;
		Close();
	}
	#endregion UI-related

	#region Data grid
	// Wrapper around class references to ease future changes to DataTable column names
	public class ColumnNames
	{
		/// <summary>
		/// nameof yields the property's own name, so each value is the literal column name, e.g.
		/// "LocalCode".
		/// </summary>
		public static string LocalCode { get; private set; } = nameof(LocalCode);
		public static string CALNEVIO_Code { get; private set; } = nameof(CALNEVIO_Code);
		public static string Description { get; private set; } = nameof(Description);
	}

	/// <summary>
	/// Populate local-code data grid
	/// </summary>
	private void InitializeDataGrid(List<string> localCodes)
	{
		// Generate DataTable
		LocationDataTable = GenerateLocationDataTable(localCodes);
		LocationDataGrid.DataSource = LocationDataTable;

		// Add header labels
		var dataGridView = LocationDataGrid;
		dataGridView.Columns[ColumnNames.LocalCode].HeaderText = TorroTec_Resources.Resources.LocalCode;
		dataGridView.Columns[ColumnNames.CALNEVIO_Code].HeaderText = Properties.Resources.NonTranslatedResources.CALNEVIO;
		dataGridView.Columns[ColumnNames.Description].HeaderText = TorroTec_Resources.Resources.Description;
	}

	/// <summary>
	/// Builds a table with one string row per local code, using the LocalCode, CALNEVIO_Code and
	/// Description columns.
	/// </summary>
	static DataTable GenerateLocationDataTable(List<string> localCodes)
	{
		// Create DataTable
		var dataTable = new DataTable();

		// Populate columns
		var columns = dataTable.Columns;
		columns.Add(ColumnNames.LocalCode, typeof(string));
		columns.Add(ColumnNames.CALNEVIO_Code, typeof(string));
		columns.Add(ColumnNames.Description, typeof(string));

		// Local code column acts as an unique key
		dataTable.Columns[ColumnNames.LocalCode].ReadOnly = true;
		// With LocalCode as primary key, Rows.Add throws a ConstraintException if localCodes holds
		// the same string twice. The ReadOnly flag also keeps that column from being edited in the
		// grid.
		dataTable.PrimaryKey = new DataColumn[] { dataTable.Columns[ColumnNames.LocalCode] };

		// Populate rows
		foreach (string localCode in localCodes)
		{
			var row = dataTable.NewRow();
			// For example, a local code "W3" gives the row W3 | W3 | W3.
			row[ColumnNames.LocalCode] = localCode;
			// The CALNEVIO code and description start as a copy of the local code, so every row has
			// values even if the user edits nothing.
			row[ColumnNames.CALNEVIO_Code] = localCode;
			row[ColumnNames.Description] = localCode;
			dataTable.Rows.Add(row);
		}

		return dataTable;
	}
	#endregion Data grid

	#region Data entry boxes
	/// <summary>
	/// Items are Tuple(code, description). The "oth" option uses a fixed code with a translated
	/// label.
	/// </summary>
	private void PopulateInstitutionOptions()
	{
		// Manual entry
		var entryTemplate = FormatOption(string.Empty, string.Empty);

		// List of options
		InstitutionComboBox.Items.AddRange(
		new object[]
		{
			entryTemplate,
			FormatOption(BacLinkConfig.LaboratoryCode, BacLinkConfig.LaboratoryName),
			FormatOption("oth", TorroTec_Resources.Resources.Other)
		});

		// Bind properties
		InstitutionComboBox.DisplayMember = "Item2";
		// DisplayMember and ValueMember name the Tuple properties, so the list shows Item2 while
		// the handlers read Item1 from SelectedItem.
		InstitutionComboBox.ValueMember = "Item1";
	}

	private void PopulateDepartmentOptions()
	{
		// Manual entry
		var entryTemplate = FormatOption(string.Empty, string.Empty);

		// The empty option is added first so it lands at index 0, which LoadForm and
		// OkButton_Click rely on.
		var options = new List<Tuple<string, string>> { entryTemplate };

		// Extract values from CALNEVIO list
		options.AddRange(DepartmentTypes.DefaultList(CodePath)
			.Skip(1)
			.Select(ct => FormatOption(ct.Code, ct.TextDisplay))
			.ToList());

		// List of options
		DepartmentComboBox.Items.AddRange(options.ToArray());

		// Bind properties
		DepartmentComboBox.DisplayMember = "Item2";
		DepartmentComboBox.ValueMember = "Item1";
	}

	private void PopulateLocationTypeOptions()
	{
		// Manual entry
		var entryTemplate = FormatOption(string.Empty, string.Empty);

		// Built the same way as the department list: the empty option at index 0, then the default
		// list without its first entry.
		var options = new List<Tuple<string, string>> { entryTemplate };

		// Extract values from CALNEVIO list
		options.AddRange(LocationTypes.DefaultList(CodePath)
			.Skip(1)
			.Select(ct => FormatOption(ct.Code, ct.TextDisplay))
			.ToList());

		// List of options
		LocationTypeComboBox.Items.AddRange(options.ToArray());

		// Bind properties
		LocationTypeComboBox.DisplayMember = "Item2";
		LocationTypeComboBox.ValueMember = "Item1";
	}

	/// <summary>
	/// Needed because MaxLength limits only typed input; text assigned from code, as the combo
	/// handlers do, can be longer.
	/// </summary>
	private void EnforceFieldLength(object s, EventArgs e)
	{
		var textbox = (TextBox)s;

		// Setting Text again raises TextChanged once more, but the new text is no longer than
		// MaxLength, so the second call does nothing.
		if (textbox.Text.Length > textbox.MaxLength)
		{
			// Trim runs after the cut, so the result can be shorter than MaxLength. With MaxLength
			// 3, "ab cd" becomes "ab " and then "ab".
			textbox.Text = textbox.Text.Substring(0, textbox.MaxLength).Trim();
		}
	}

	/// <summary>
	/// Tuples compare by value, so two options with the same code and description are equal even as
	/// separate objects.
	/// </summary>
	private static Tuple<string, string> FormatOption(string code, string description)
	{
		return new Tuple<string, string>(code, description);
	}
	#endregion Data entry boxes

	#endregion Private functions
}
}
