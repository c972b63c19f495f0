namespace CALNEVIO
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	internal partial class IsolateCriteriaEditor : TorroTec.FormTemplate
	{
		private global::System.ComponentModel.IContainer components;
        public global::System.Windows.Forms.ToolTip ToolTip1;
		public global::System.Windows.Forms.ListBox lstTextRangeCriteria;
		public global::System.Windows.Forms.TextBox txtStartTextRange;
		public global::System.Windows.Forms.TextBox txtEndTextRange;
		public global::System.Windows.Forms.RadioButton NumericRangeIncludeRadioButton;
		public global::System.Windows.Forms.RadioButton NumericRangeExcludeRadioButton;
		public global::System.Windows.Forms.Label LessThanOrEqualLabel;
		public global::System.Windows.Forms.Label GreaterThanOrEqualLabel;
		public global::System.Windows.Forms.Label NumericRangeDataFieldNameLabel;
		public global::System.Windows.Forms.RadioButton DateRangeExcludeRadioButton;
		public global::System.Windows.Forms.RadioButton DateRangeIncludeRadioButton;
		public global::System.Windows.Forms.TextBox txtEndDateCriterion;
		public global::System.Windows.Forms.TextBox txtStartDateCriterion;
		public global::System.Windows.Forms.Label StartDateLabel;
		public global::System.Windows.Forms.Label EndDateLabel;
		public global::System.Windows.Forms.Label DateRangeDataFieldNameLabel;
		public global::System.Windows.Forms.ListBox lstAntibioticValues;
		public global::System.Windows.Forms.ListBox lstAntibioticCriteria;
		public global::System.Windows.Forms.ListBox lstAntibioticCriteriaDisplay;
		public global::System.Windows.Forms.Button cmdMoveAbxRight;
		public global::System.Windows.Forms.Button cmdMoveAbxLeft;
		public global::System.Windows.Forms.Label DoubleClickingInstructionsLabel;
		public global::System.Windows.Forms.Label AbxDataFieldNameLabel;
        public global::System.Windows.Forms.Button Cancel_Button;
        public global::System.Windows.Forms.Button OkButton;
		public global::System.Windows.Forms.Button cmdMoveTextLeft;
		public global::System.Windows.Forms.Button cmdMoveTextRight;
		public global::System.Windows.Forms.RadioButton MultiValueIncludeRadioButton;
		public global::System.Windows.Forms.RadioButton MultiValueExcludeRadioButton;
        public System.Windows.Forms.ListBox selectedCriterionList;
		public System.Windows.Forms.TextBox txtSearchValue;
        public System.Windows.Forms.CheckBox UseExtendedListCheckbox;
		public System.Windows.Forms.TextBox textCodeEntryBox;
		public System.Windows.Forms.ListBox candidateValueList;
		public System.Windows.Forms.Label CodeLabel;
		public System.Windows.Forms.Label SearchLabel;
		public System.Windows.Forms.Label DoubleClickingInstructionsLabel_2;
		public System.Windows.Forms.Label MultiValueDataFieldNameLabel;
		internal global::System.Windows.Forms.Panel fraDateCriteria;
		internal global::System.Windows.Forms.Panel fraTextRangeCriteria;
		internal global::System.Windows.Forms.Panel fraTextCriteria;
		internal global::System.Windows.Forms.Panel fraTextPossibleValues;
		internal global::System.Windows.Forms.Panel fraTextSelectedValues;
		internal global::System.Windows.Forms.Panel fraAntibioticCriteria;
		internal global::System.Windows.Forms.CheckBox GroupCheckbox;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[global::System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			this.components = new global::System.ComponentModel.Container();
			this.ToolTip1 = new global::System.Windows.Forms.ToolTip(this.components);
			this.lstTextRangeCriteria = new global::System.Windows.Forms.ListBox();
			this.txtStartTextRange = new global::System.Windows.Forms.TextBox();
			this.txtEndTextRange = new global::System.Windows.Forms.TextBox();
			this.NumericRangeIncludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.NumericRangeExcludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.LessThanOrEqualLabel = new global::System.Windows.Forms.Label();
			this.GreaterThanOrEqualLabel = new global::System.Windows.Forms.Label();
			this.NumericRangeDataFieldNameLabel = new global::System.Windows.Forms.Label();
			this.DateRangeExcludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.DateRangeIncludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.txtEndDateCriterion = new global::System.Windows.Forms.TextBox();
			this.txtEndDateCriterion.Enter += new global::System.EventHandler(this.txtEndDateCriterion_Enter);
			this.txtEndDateCriterion.KeyPress += new global::System.Windows.Forms.KeyPressEventHandler(this.DateTextBoxFormatHandler);
			this.txtEndDateCriterion.Leave += new global::System.EventHandler(this.txtEndDateCriterion_Leave);
			this.txtStartDateCriterion = new global::System.Windows.Forms.TextBox();
			this.txtStartDateCriterion.KeyPress += new global::System.Windows.Forms.KeyPressEventHandler(this.DateTextBoxFormatHandler);
			this.txtStartDateCriterion.Enter += new global::System.EventHandler(this.txtStartDateCriterion_Enter);
			this.txtStartDateCriterion.Leave += new global::System.EventHandler(this.txtStartDateCriterion_Leave);
			this.StartDateLabel = new global::System.Windows.Forms.Label();
			this.EndDateLabel = new global::System.Windows.Forms.Label();
			this.DateRangeDataFieldNameLabel = new global::System.Windows.Forms.Label();
			this.lstAntibioticValues = new global::System.Windows.Forms.ListBox();
			this.lstAntibioticValues.DoubleClick += new global::System.EventHandler(this.lstAntibioticValues_DoubleClick);
			this.lstAntibioticValues.KeyPress += new global::System.Windows.Forms.KeyPressEventHandler(this.lstAntibioticValues_KeyPress);
			this.lstAntibioticCriteria = new global::System.Windows.Forms.ListBox();
			this.lstAntibioticCriteriaDisplay = new global::System.Windows.Forms.ListBox();
			this.lstAntibioticCriteriaDisplay.DoubleClick += new global::System.EventHandler(this.lstAntibioticCriteriaDisplay_DoubleClick);
			this.cmdMoveAbxRight = new global::System.Windows.Forms.Button();
			this.cmdMoveAbxRight.Click += new global::System.EventHandler(this.cmdMoveAbxRight_Click);
			this.cmdMoveAbxLeft = new global::System.Windows.Forms.Button();
			this.cmdMoveAbxLeft.Click += new global::System.EventHandler(this.cmdMoveAbxLeft_Click);
			this.DoubleClickingInstructionsLabel = new global::System.Windows.Forms.Label();
			this.AbxDataFieldNameLabel = new global::System.Windows.Forms.Label();
			this.Cancel_Button = new global::System.Windows.Forms.Button();
			this.Cancel_Button.Click += new global::System.EventHandler(this.cmdCancel_Click);
			this.OkButton = new global::System.Windows.Forms.Button();
			this.OkButton.Click += new global::System.EventHandler(this.cmdOK_Click);
			this.cmdMoveTextLeft = new global::System.Windows.Forms.Button();
			this.cmdMoveTextLeft.Click += new global::System.EventHandler(this.cmdMoveTextLeft_Click);
			this.cmdMoveTextRight = new global::System.Windows.Forms.Button();
			this.cmdMoveTextRight.Click += new global::System.EventHandler(this.cmdMoveTextRight_Click);
			this.MultiValueIncludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.MultiValueExcludeRadioButton = new global::System.Windows.Forms.RadioButton();
			this.selectedCriterionList = new global::System.Windows.Forms.ListBox();
			this.selectedCriterionList.DoubleClick += new global::System.EventHandler(this.lstTextCriteria_DoubleClick);
			this.txtSearchValue = new global::System.Windows.Forms.TextBox();
			this.txtSearchValue.TextChanged += new global::System.EventHandler(this.txtSearchValue_TextChanged);
			this.UseExtendedListCheckbox = new global::System.Windows.Forms.CheckBox();
			this.UseExtendedListCheckbox.CheckStateChanged += new global::System.EventHandler(this.chkExtendedList_CheckStateChanged);
			this.textCodeEntryBox = new global::System.Windows.Forms.TextBox();
			this.textCodeEntryBox.KeyPress += new global::System.Windows.Forms.KeyPressEventHandler(this.txtTextCriterion_KeyPress);
			this.candidateValueList = new global::System.Windows.Forms.ListBox();
			this.candidateValueList.SelectedIndexChanged += new global::System.EventHandler(this.lstTextValues_SelectedIndexChanged);
			this.candidateValueList.DoubleClick += new global::System.EventHandler(this.lstTextValues_DoubleClick);
			this.CodeLabel = new global::System.Windows.Forms.Label();
			this.SearchLabel = new global::System.Windows.Forms.Label();
			this.DoubleClickingInstructionsLabel_2 = new global::System.Windows.Forms.Label();
			this.MultiValueDataFieldNameLabel = new global::System.Windows.Forms.Label();
			this.fraDateCriteria = new global::System.Windows.Forms.Panel();
			this.fraTextRangeCriteria = new global::System.Windows.Forms.Panel();
			this.fraTextCriteria = new global::System.Windows.Forms.Panel();
			this.fraTextSelectedValues = new global::System.Windows.Forms.Panel();
			this.fraTextPossibleValues = new global::System.Windows.Forms.Panel();
			this.GroupCheckbox = new global::System.Windows.Forms.CheckBox();
			this.GroupCheckbox.CheckedChanged += new global::System.EventHandler(this.GroupCheckbox_CheckedChanged);
			this.fraAntibioticCriteria = new global::System.Windows.Forms.Panel();
			this.fraDateCriteria.SuspendLayout();
			this.fraTextRangeCriteria.SuspendLayout();
			this.fraTextCriteria.SuspendLayout();
			this.fraTextSelectedValues.SuspendLayout();
			this.fraTextPossibleValues.SuspendLayout();
			this.fraAntibioticCriteria.SuspendLayout();
			this.SuspendLayout();
			//
			//lstTextRangeCriteria
			//
			this.lstTextRangeCriteria.BackColor = global::System.Drawing.SystemColors.Window;
			this.lstTextRangeCriteria.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.lstTextRangeCriteria.Font = this.Font;
			this.lstTextRangeCriteria.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.lstTextRangeCriteria.Location = new global::System.Drawing.Point(3, 122);
			this.lstTextRangeCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.lstTextRangeCriteria.Name = "lstTextRangeCriteria";
			this.lstTextRangeCriteria.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.lstTextRangeCriteria.Size = new global::System.Drawing.Size(334, 95);
			this.lstTextRangeCriteria.TabIndex = 39;
			//
			//txtStartTextRange
			//
			this.txtStartTextRange.AcceptsReturn = true;
			this.txtStartTextRange.BackColor = global::System.Drawing.SystemColors.Window;
			this.txtStartTextRange.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.txtStartTextRange.Font = this.Font;
			this.txtStartTextRange.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.txtStartTextRange.Location = new global::System.Drawing.Point(190, 29);
			this.txtStartTextRange.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.txtStartTextRange.MaxLength = 0;
			this.txtStartTextRange.Name = "txtStartTextRange";
			this.txtStartTextRange.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.txtStartTextRange.Size = new global::System.Drawing.Size(104, 20);
			this.txtStartTextRange.TabIndex = 34;
			this.txtStartTextRange.Text = "txtStartTextRange";
			//
			//txtEndTextRange
			//
			this.txtEndTextRange.AcceptsReturn = true;
			this.txtEndTextRange.BackColor = global::System.Drawing.SystemColors.Window;
			this.txtEndTextRange.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.txtEndTextRange.Font = this.Font;
			this.txtEndTextRange.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.txtEndTextRange.Location = new global::System.Drawing.Point(190, 51);
			this.txtEndTextRange.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.txtEndTextRange.MaxLength = 0;
			this.txtEndTextRange.Name = "txtEndTextRange";
			this.txtEndTextRange.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.txtEndTextRange.Size = new global::System.Drawing.Size(104, 20);
			this.txtEndTextRange.TabIndex = 36;
			this.txtEndTextRange.Text = "txtEndTextRange";
			//
			//NumericRangeIncludeRadioButton
			//
			this.NumericRangeIncludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.NumericRangeIncludeRadioButton.Checked = true;
			this.NumericRangeIncludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.NumericRangeIncludeRadioButton.Font = this.Font;
			this.NumericRangeIncludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.NumericRangeIncludeRadioButton.Location = new global::System.Drawing.Point(15, 89);
			this.NumericRangeIncludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.NumericRangeIncludeRadioButton.Name = "NumericRangeIncludeRadioButton";
			this.NumericRangeIncludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.NumericRangeIncludeRadioButton.Size = new global::System.Drawing.Size(97, 29);
			this.NumericRangeIncludeRadioButton.TabIndex = 37;
			this.NumericRangeIncludeRadioButton.TabStop = true;
			this.NumericRangeIncludeRadioButton.Text = "&Include";
			this.NumericRangeIncludeRadioButton.UseVisualStyleBackColor = true;
			//
			//NumericRangeExcludeRadioButton
			//
			this.NumericRangeExcludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.NumericRangeExcludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.NumericRangeExcludeRadioButton.Font = this.Font;
			this.NumericRangeExcludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.NumericRangeExcludeRadioButton.Location = new global::System.Drawing.Point(117, 89);
			this.NumericRangeExcludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.NumericRangeExcludeRadioButton.Name = "NumericRangeExcludeRadioButton";
			this.NumericRangeExcludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.NumericRangeExcludeRadioButton.Size = new global::System.Drawing.Size(97, 29);
			this.NumericRangeExcludeRadioButton.TabIndex = 38;
			this.NumericRangeExcludeRadioButton.TabStop = true;
			this.NumericRangeExcludeRadioButton.Text = "&Exclude";
			this.NumericRangeExcludeRadioButton.UseVisualStyleBackColor = true;
			//
			//LessThanOrEqualLabel
			//
			this.LessThanOrEqualLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.LessThanOrEqualLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.LessThanOrEqualLabel.Font = this.Font;
			this.LessThanOrEqualLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.LessThanOrEqualLabel.Location = new global::System.Drawing.Point(17, 54);
			this.LessThanOrEqualLabel.Name = "LessThanOrEqualLabel";
			this.LessThanOrEqualLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.LessThanOrEqualLabel.Size = new global::System.Drawing.Size(169, 14);
			this.LessThanOrEqualLabel.TabIndex = 35;
			this.LessThanOrEqualLabel.Text = "&Less than or equals";
			//
			//GreaterThanOrEqualLabel
			//
			this.GreaterThanOrEqualLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.GreaterThanOrEqualLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.GreaterThanOrEqualLabel.Font = this.Font;
			this.GreaterThanOrEqualLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.GreaterThanOrEqualLabel.Location = new global::System.Drawing.Point(16, 30);
			this.GreaterThanOrEqualLabel.Name = "GreaterThanOrEqualLabel";
			this.GreaterThanOrEqualLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.GreaterThanOrEqualLabel.Size = new global::System.Drawing.Size(170, 17);
			this.GreaterThanOrEqualLabel.TabIndex = 33;
			this.GreaterThanOrEqualLabel.Text = "&Greater than or equals";
			//
			//NumericRangeDataFieldNameLabel
			//
			this.NumericRangeDataFieldNameLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.NumericRangeDataFieldNameLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.NumericRangeDataFieldNameLabel.Font = this.Font;
			this.NumericRangeDataFieldNameLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.NumericRangeDataFieldNameLabel.Location = new global::System.Drawing.Point(16, 9);
			this.NumericRangeDataFieldNameLabel.Name = "NumericRangeDataFieldNameLabel";
			this.NumericRangeDataFieldNameLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.NumericRangeDataFieldNameLabel.Size = new global::System.Drawing.Size(165, 15);
			this.NumericRangeDataFieldNameLabel.TabIndex = 31;
			this.NumericRangeDataFieldNameLabel.Text = "lblDataFieldName";
			//
			//DateRangeExcludeRadioButton
			//
			this.DateRangeExcludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.DateRangeExcludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DateRangeExcludeRadioButton.Font = this.Font;
			this.DateRangeExcludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DateRangeExcludeRadioButton.Location = new global::System.Drawing.Point(97, 97);
			this.DateRangeExcludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.DateRangeExcludeRadioButton.Name = "DateRangeExcludeRadioButton";
			this.DateRangeExcludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DateRangeExcludeRadioButton.Size = new global::System.Drawing.Size(90, 24);
			this.DateRangeExcludeRadioButton.TabIndex = 29;
			this.DateRangeExcludeRadioButton.TabStop = true;
			this.DateRangeExcludeRadioButton.Text = "&Exclude";
			this.DateRangeExcludeRadioButton.UseVisualStyleBackColor = true;
			//
			//DateRangeIncludeRadioButton
			//
			this.DateRangeIncludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.DateRangeIncludeRadioButton.Checked = true;
			this.DateRangeIncludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DateRangeIncludeRadioButton.Font = this.Font;
			this.DateRangeIncludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DateRangeIncludeRadioButton.Location = new global::System.Drawing.Point(3, 97);
			this.DateRangeIncludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.DateRangeIncludeRadioButton.Name = "DateRangeIncludeRadioButton";
			this.DateRangeIncludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DateRangeIncludeRadioButton.Size = new global::System.Drawing.Size(76, 25);
			this.DateRangeIncludeRadioButton.TabIndex = 28;
			this.DateRangeIncludeRadioButton.TabStop = true;
			this.DateRangeIncludeRadioButton.Text = "&Include";
			this.DateRangeIncludeRadioButton.UseVisualStyleBackColor = true;
			//
			//txtEndDateCriterion
			//
			this.txtEndDateCriterion.AcceptsReturn = true;
			this.txtEndDateCriterion.BackColor = global::System.Drawing.SystemColors.Window;
			this.txtEndDateCriterion.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.txtEndDateCriterion.Font = this.Font;
			this.txtEndDateCriterion.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.txtEndDateCriterion.Location = new global::System.Drawing.Point(108, 70);
			this.txtEndDateCriterion.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.txtEndDateCriterion.MaxLength = 0;
			this.txtEndDateCriterion.Name = "txtEndDateCriterion";
			this.txtEndDateCriterion.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.txtEndDateCriterion.Size = new global::System.Drawing.Size(114, 20);
			this.txtEndDateCriterion.TabIndex = 27;
			this.txtEndDateCriterion.Text = "txtEndDateCriterion";
			//
			//txtStartDateCriterion
			//
			this.txtStartDateCriterion.AcceptsReturn = true;
			this.txtStartDateCriterion.BackColor = global::System.Drawing.SystemColors.Window;
			this.txtStartDateCriterion.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.txtStartDateCriterion.Font = this.Font;
			this.txtStartDateCriterion.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.txtStartDateCriterion.Location = new global::System.Drawing.Point(108, 46);
			this.txtStartDateCriterion.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.txtStartDateCriterion.MaxLength = 0;
			this.txtStartDateCriterion.Name = "txtStartDateCriterion";
			this.txtStartDateCriterion.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.txtStartDateCriterion.Size = new global::System.Drawing.Size(114, 20);
			this.txtStartDateCriterion.TabIndex = 25;
			this.txtStartDateCriterion.Text = "txtStartDateCriterion";
			//
			//StartDateLabel
			//
			this.StartDateLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.StartDateLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.StartDateLabel.Font = this.Font;
			this.StartDateLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.StartDateLabel.Location = new global::System.Drawing.Point(3, 49);
			this.StartDateLabel.Name = "StartDateLabel";
			this.StartDateLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.StartDateLabel.Size = new global::System.Drawing.Size(64, 14);
			this.StartDateLabel.TabIndex = 24;
			this.StartDateLabel.Text = "Start date";
			//
			//EndDateLabel
			//
			this.EndDateLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.EndDateLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.EndDateLabel.Font = this.Font;
			this.EndDateLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.EndDateLabel.Location = new global::System.Drawing.Point(3, 73);
			this.EndDateLabel.Name = "EndDateLabel";
			this.EndDateLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.EndDateLabel.Size = new global::System.Drawing.Size(63, 14);
			this.EndDateLabel.TabIndex = 26;
			this.EndDateLabel.Text = "End date";
			//
			//DateRangeDataFieldNameLabel
			//
			this.DateRangeDataFieldNameLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.DateRangeDataFieldNameLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DateRangeDataFieldNameLabel.Font = this.Font;
			this.DateRangeDataFieldNameLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DateRangeDataFieldNameLabel.Location = new global::System.Drawing.Point(13, 4);
			this.DateRangeDataFieldNameLabel.Name = "DateRangeDataFieldNameLabel";
			this.DateRangeDataFieldNameLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DateRangeDataFieldNameLabel.Size = new global::System.Drawing.Size(165, 27);
			this.DateRangeDataFieldNameLabel.TabIndex = 22;
			this.DateRangeDataFieldNameLabel.Text = "lblDataFieldName";
			//
			//lstAntibioticValues
			//
			this.lstAntibioticValues.BackColor = global::System.Drawing.SystemColors.Window;
			this.lstAntibioticValues.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.lstAntibioticValues.Font = this.Font;
			this.lstAntibioticValues.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.lstAntibioticValues.Location = new global::System.Drawing.Point(3, 48);
			this.lstAntibioticValues.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.lstAntibioticValues.Name = "lstAntibioticValues";
			this.lstAntibioticValues.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.lstAntibioticValues.Size = new global::System.Drawing.Size(147, 134);
			this.lstAntibioticValues.TabIndex = 15;
			//
			//lstAntibioticCriteria
			//
			this.lstAntibioticCriteria.BackColor = global::System.Drawing.SystemColors.Window;
			this.lstAntibioticCriteria.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.lstAntibioticCriteria.Font = this.Font;
			this.lstAntibioticCriteria.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.lstAntibioticCriteria.Location = new global::System.Drawing.Point(206, 67);
			this.lstAntibioticCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.lstAntibioticCriteria.Name = "lstAntibioticCriteria";
			this.lstAntibioticCriteria.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.lstAntibioticCriteria.Size = new global::System.Drawing.Size(150, 121);
			this.lstAntibioticCriteria.TabIndex = 20;
			this.lstAntibioticCriteria.Visible = false;
			//
			//lstAntibioticCriteriaDisplay
			//
			this.lstAntibioticCriteriaDisplay.BackColor = global::System.Drawing.SystemColors.Window;
			this.lstAntibioticCriteriaDisplay.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.lstAntibioticCriteriaDisplay.Font = this.Font;
			this.lstAntibioticCriteriaDisplay.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.lstAntibioticCriteriaDisplay.Location = new global::System.Drawing.Point(206, 48);
			this.lstAntibioticCriteriaDisplay.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.lstAntibioticCriteriaDisplay.Name = "lstAntibioticCriteriaDisplay";
			this.lstAntibioticCriteriaDisplay.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.lstAntibioticCriteriaDisplay.Size = new global::System.Drawing.Size(150, 134);
			this.lstAntibioticCriteriaDisplay.TabIndex = 19;
			//
			//cmdMoveAbxRight
			//
			this.cmdMoveAbxRight.BackColor = global::System.Drawing.SystemColors.Control;
			this.cmdMoveAbxRight.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.cmdMoveAbxRight.Font = this.Font;
			this.cmdMoveAbxRight.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.cmdMoveAbxRight.Location = new global::System.Drawing.Point(165, 69);
			this.cmdMoveAbxRight.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cmdMoveAbxRight.Name = "cmdMoveAbxRight";
			this.cmdMoveAbxRight.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.cmdMoveAbxRight.Size = new global::System.Drawing.Size(29, 20);
			this.cmdMoveAbxRight.TabIndex = 16;
			this.cmdMoveAbxRight.Text = "-->";
			this.cmdMoveAbxRight.UseVisualStyleBackColor = true;
			//
			//cmdMoveAbxLeft
			//
			this.cmdMoveAbxLeft.BackColor = global::System.Drawing.SystemColors.Control;
			this.cmdMoveAbxLeft.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.cmdMoveAbxLeft.Font = this.Font;
			this.cmdMoveAbxLeft.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.cmdMoveAbxLeft.Location = new global::System.Drawing.Point(165, 108);
			this.cmdMoveAbxLeft.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cmdMoveAbxLeft.Name = "cmdMoveAbxLeft";
			this.cmdMoveAbxLeft.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.cmdMoveAbxLeft.Size = new global::System.Drawing.Size(29, 20);
			this.cmdMoveAbxLeft.TabIndex = 17;
			this.cmdMoveAbxLeft.Text = "<--";
			this.cmdMoveAbxLeft.UseVisualStyleBackColor = true;
			//
			//DoubleClickingInstructionsLabel
			//
			this.DoubleClickingInstructionsLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.DoubleClickingInstructionsLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DoubleClickingInstructionsLabel.Font = this.Font;
			this.DoubleClickingInstructionsLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DoubleClickingInstructionsLabel.Location = new global::System.Drawing.Point(3, 4);
			this.DoubleClickingInstructionsLabel.Name = "DoubleClickingInstructionsLabel";
			this.DoubleClickingInstructionsLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DoubleClickingInstructionsLabel.Size = new global::System.Drawing.Size(335, 14);
			this.DoubleClickingInstructionsLabel.TabIndex = 42;
			this.DoubleClickingInstructionsLabel.Text = "You may make your selections by double-clicking.";
			//
			//AbxDataFieldNameLabel
			//
			this.AbxDataFieldNameLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.AbxDataFieldNameLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.AbxDataFieldNameLabel.Font = this.Font;
			this.AbxDataFieldNameLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.AbxDataFieldNameLabel.Location = new global::System.Drawing.Point(9, 25);
			this.AbxDataFieldNameLabel.Name = "AbxDataFieldNameLabel";
			this.AbxDataFieldNameLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.AbxDataFieldNameLabel.Size = new global::System.Drawing.Size(207, 15);
			this.AbxDataFieldNameLabel.TabIndex = 13;
			this.AbxDataFieldNameLabel.Text = "lblDataFieldName";
			//
			//Cancel_Button
			//
			this.Cancel_Button.BackColor = global::System.Drawing.SystemColors.Control;
			this.Cancel_Button.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.Cancel_Button.Font = this.Font;
			this.Cancel_Button.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.Cancel_Button.Location = new global::System.Drawing.Point(109, 304);
			this.Cancel_Button.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.Cancel_Button.Size = new global::System.Drawing.Size(96, 20);
			this.Cancel_Button.TabIndex = 41;
			this.Cancel_Button.Text = "&Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			//
			//OkButton
			//
			this.OkButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.OkButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.OkButton.Font = this.Font;
			this.OkButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.OkButton.Location = new global::System.Drawing.Point(8, 304);
			this.OkButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.OkButton.Name = "OkButton";
			this.OkButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.OkButton.Size = new global::System.Drawing.Size(95, 20);
			this.OkButton.TabIndex = 40;
			this.OkButton.Text = "&OK";
			this.OkButton.UseVisualStyleBackColor = true;
			//
			//cmdMoveTextLeft
			//
			this.cmdMoveTextLeft.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left;
			this.cmdMoveTextLeft.BackColor = global::System.Drawing.SystemColors.Control;
			this.cmdMoveTextLeft.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.cmdMoveTextLeft.Font = this.Font;
			this.cmdMoveTextLeft.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.cmdMoveTextLeft.Location = new global::System.Drawing.Point(258, 164);
			this.cmdMoveTextLeft.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cmdMoveTextLeft.Name = "cmdMoveTextLeft";
			this.cmdMoveTextLeft.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.cmdMoveTextLeft.Size = new global::System.Drawing.Size(29, 20);
			this.cmdMoveTextLeft.TabIndex = 7;
			this.cmdMoveTextLeft.Text = "<--";
			this.cmdMoveTextLeft.UseVisualStyleBackColor = true;
			//
			//cmdMoveTextRight
			//
			this.cmdMoveTextRight.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left;
			this.cmdMoveTextRight.BackColor = global::System.Drawing.SystemColors.Control;
			this.cmdMoveTextRight.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.cmdMoveTextRight.Font = this.Font;
			this.cmdMoveTextRight.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.cmdMoveTextRight.Location = new global::System.Drawing.Point(258, 131);
			this.cmdMoveTextRight.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.cmdMoveTextRight.Name = "cmdMoveTextRight";
			this.cmdMoveTextRight.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.cmdMoveTextRight.Size = new global::System.Drawing.Size(29, 20);
			this.cmdMoveTextRight.TabIndex = 6;
			this.cmdMoveTextRight.Text = "-->";
			this.cmdMoveTextRight.UseVisualStyleBackColor = true;
			//
			//MultiValueIncludeRadioButton
			//
			this.MultiValueIncludeRadioButton.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left;
			this.MultiValueIncludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.MultiValueIncludeRadioButton.Checked = true;
			this.MultiValueIncludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.MultiValueIncludeRadioButton.Font = this.Font;
			this.MultiValueIncludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.MultiValueIncludeRadioButton.Location = new global::System.Drawing.Point(3, 213);
			this.MultiValueIncludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.MultiValueIncludeRadioButton.Name = "MultiValueIncludeRadioButton";
			this.MultiValueIncludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.MultiValueIncludeRadioButton.Size = new global::System.Drawing.Size(116, 27);
			this.MultiValueIncludeRadioButton.TabIndex = 10;
			this.MultiValueIncludeRadioButton.TabStop = true;
			this.MultiValueIncludeRadioButton.Text = "&Include";
			this.MultiValueIncludeRadioButton.UseVisualStyleBackColor = true;
			//
			//MultiValueExcludeRadioButton
			//
			this.MultiValueExcludeRadioButton.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left;
			this.MultiValueExcludeRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
			this.MultiValueExcludeRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.MultiValueExcludeRadioButton.Font = this.Font;
			this.MultiValueExcludeRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.MultiValueExcludeRadioButton.Location = new global::System.Drawing.Point(125, 214);
			this.MultiValueExcludeRadioButton.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.MultiValueExcludeRadioButton.Name = "MultiValueExcludeRadioButton";
			this.MultiValueExcludeRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.MultiValueExcludeRadioButton.Size = new global::System.Drawing.Size(133, 25);
			this.MultiValueExcludeRadioButton.TabIndex = 11;
			this.MultiValueExcludeRadioButton.TabStop = true;
			this.MultiValueExcludeRadioButton.Text = "&Exclude";
			this.MultiValueExcludeRadioButton.UseVisualStyleBackColor = true;
			//
			//selectedCriterionList
			//
			this.selectedCriterionList.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
			this.selectedCriterionList.BackColor = global::System.Drawing.SystemColors.Window;
			this.selectedCriterionList.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.selectedCriterionList.Font = this.Font;
			this.selectedCriterionList.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.selectedCriterionList.Location = new global::System.Drawing.Point(3, 2);
			this.selectedCriterionList.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.selectedCriterionList.Name = "selectedCriterionList";
			this.selectedCriterionList.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.selectedCriterionList.SelectionMode = global::System.Windows.Forms.SelectionMode.MultiExtended;
			this.selectedCriterionList.Size = new global::System.Drawing.Size(255, 199);
			this.selectedCriterionList.TabIndex = 9;
			//
			//txtSearchValue
			//
			this.txtSearchValue.AcceptsReturn = true;
			this.txtSearchValue.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
			this.txtSearchValue.BackColor = global::System.Drawing.SystemColors.Window;
			this.txtSearchValue.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.txtSearchValue.Font = this.Font;
			this.txtSearchValue.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.txtSearchValue.Location = new global::System.Drawing.Point(70, 220);
			this.txtSearchValue.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.txtSearchValue.MaxLength = 0;
			this.txtSearchValue.Name = "txtSearchValue";
			this.txtSearchValue.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.txtSearchValue.Size = new global::System.Drawing.Size(171, 20);
			this.txtSearchValue.TabIndex = 44;
			//
			//UseExtendedListCheckbox
			//
			this.UseExtendedListCheckbox.AutoSize = true;
			this.UseExtendedListCheckbox.BackColor = global::System.Drawing.SystemColors.Control;
			this.UseExtendedListCheckbox.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.UseExtendedListCheckbox.Font = this.Font;
			this.UseExtendedListCheckbox.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.UseExtendedListCheckbox.Location = new global::System.Drawing.Point(3, 27);
			this.UseExtendedListCheckbox.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.UseExtendedListCheckbox.Name = "UseExtendedListCheckbox";
			this.UseExtendedListCheckbox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.UseExtendedListCheckbox.Size = new global::System.Drawing.Size(86, 17);
			this.UseExtendedListCheckbox.TabIndex = 5;
			this.UseExtendedListCheckbox.Text = "Extended list";
			this.UseExtendedListCheckbox.UseVisualStyleBackColor = true;
			//
			//textCodeEntryBox
			//
			this.textCodeEntryBox.AcceptsReturn = true;
			this.textCodeEntryBox.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
			this.textCodeEntryBox.BackColor = global::System.Drawing.SystemColors.Window;
			this.textCodeEntryBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
			this.textCodeEntryBox.Font = this.Font;
			this.textCodeEntryBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.textCodeEntryBox.Location = new global::System.Drawing.Point(70, 3);
			this.textCodeEntryBox.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.textCodeEntryBox.MaxLength = 0;
			this.textCodeEntryBox.Name = "textCodeEntryBox";
			this.textCodeEntryBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.textCodeEntryBox.Size = new global::System.Drawing.Size(171, 20);
			this.textCodeEntryBox.TabIndex = 3;
			this.textCodeEntryBox.Text = "txtTextCriterion";
			//
			//candidateValueList
			//
			this.candidateValueList.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right;
			this.candidateValueList.BackColor = global::System.Drawing.SystemColors.Window;
			this.candidateValueList.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.candidateValueList.Font = this.Font;
			this.candidateValueList.ForeColor = global::System.Drawing.SystemColors.WindowText;
			this.candidateValueList.Location = new global::System.Drawing.Point(3, 71);
			this.candidateValueList.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.candidateValueList.Name = "candidateValueList";
			this.candidateValueList.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.candidateValueList.SelectionMode = global::System.Windows.Forms.SelectionMode.MultiExtended;
			this.candidateValueList.Size = new global::System.Drawing.Size(238, 147);
			this.candidateValueList.TabIndex = 4;
			//
			//CodeLabel
			//
			this.CodeLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.CodeLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.CodeLabel.Font = this.Font;
			this.CodeLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.CodeLabel.Location = new global::System.Drawing.Point(3, 6);
			this.CodeLabel.Name = "CodeLabel";
			this.CodeLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.CodeLabel.Size = new global::System.Drawing.Size(51, 14);
			this.CodeLabel.TabIndex = 46;
			this.CodeLabel.Text = "Code";
			//
			//SearchLabel
			//
			this.SearchLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left;
			this.SearchLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.SearchLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.SearchLabel.Font = this.Font;
			this.SearchLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.SearchLabel.Location = new global::System.Drawing.Point(3, 223);
			this.SearchLabel.Name = "SearchLabel";
			this.SearchLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.SearchLabel.Size = new global::System.Drawing.Size(46, 14);
			this.SearchLabel.TabIndex = 45;
			this.SearchLabel.Text = "Search";
			//
			//DoubleClickingInstructionsLabel_2
			//
			this.DoubleClickingInstructionsLabel_2.BackColor = global::System.Drawing.SystemColors.Control;
			this.DoubleClickingInstructionsLabel_2.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.DoubleClickingInstructionsLabel_2.Font = this.Font;
			this.DoubleClickingInstructionsLabel_2.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.DoubleClickingInstructionsLabel_2.Location = new global::System.Drawing.Point(6, 8);
			this.DoubleClickingInstructionsLabel_2.Name = "DoubleClickingInstructionsLabel_2";
			this.DoubleClickingInstructionsLabel_2.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.DoubleClickingInstructionsLabel_2.Size = new global::System.Drawing.Size(550, 17);
			this.DoubleClickingInstructionsLabel_2.TabIndex = 43;
			this.DoubleClickingInstructionsLabel_2.Text = "Make your selections by double-clicking or by typing the codes and pressing <Enter>" + " after each one.";
			//
			//MultiValueDataFieldNameLabel
			//
			this.MultiValueDataFieldNameLabel.BackColor = global::System.Drawing.SystemColors.Control;
			this.MultiValueDataFieldNameLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.MultiValueDataFieldNameLabel.Font = this.Font;
			this.MultiValueDataFieldNameLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
			this.MultiValueDataFieldNameLabel.Location = new global::System.Drawing.Point(6, 28);
			this.MultiValueDataFieldNameLabel.Name = "MultiValueDataFieldNameLabel";
			this.MultiValueDataFieldNameLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
			this.MultiValueDataFieldNameLabel.Size = new global::System.Drawing.Size(207, 17);
			this.MultiValueDataFieldNameLabel.TabIndex = 1;
			this.MultiValueDataFieldNameLabel.Text = "lblDataFieldName";
			//
			//fraDateCriteria
			//
			this.fraDateCriteria.Controls.Add(this.DateRangeExcludeRadioButton);
			this.fraDateCriteria.Controls.Add(this.DateRangeIncludeRadioButton);
			this.fraDateCriteria.Controls.Add(this.DateRangeDataFieldNameLabel);
			this.fraDateCriteria.Controls.Add(this.StartDateLabel);
			this.fraDateCriteria.Controls.Add(this.txtEndDateCriterion);
			this.fraDateCriteria.Controls.Add(this.txtStartDateCriterion);
			this.fraDateCriteria.Controls.Add(this.EndDateLabel);
			this.fraDateCriteria.Location = new global::System.Drawing.Point(12, 354);
			this.fraDateCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraDateCriteria.Name = "fraDateCriteria";
			this.fraDateCriteria.Size = new global::System.Drawing.Size(225, 124);
			this.fraDateCriteria.TabIndex = 42;
			this.fraDateCriteria.Visible = false;
			//
			//fraTextRangeCriteria
			//
			this.fraTextRangeCriteria.Controls.Add(this.lstTextRangeCriteria);
			this.fraTextRangeCriteria.Controls.Add(this.NumericRangeIncludeRadioButton);
			this.fraTextRangeCriteria.Controls.Add(this.txtEndTextRange);
			this.fraTextRangeCriteria.Controls.Add(this.NumericRangeExcludeRadioButton);
			this.fraTextRangeCriteria.Controls.Add(this.txtStartTextRange);
			this.fraTextRangeCriteria.Controls.Add(this.NumericRangeDataFieldNameLabel);
			this.fraTextRangeCriteria.Controls.Add(this.GreaterThanOrEqualLabel);
			this.fraTextRangeCriteria.Controls.Add(this.LessThanOrEqualLabel);
			this.fraTextRangeCriteria.Location = new global::System.Drawing.Point(597, 21);
			this.fraTextRangeCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraTextRangeCriteria.Name = "fraTextRangeCriteria";
			this.fraTextRangeCriteria.Size = new global::System.Drawing.Size(340, 227);
			this.fraTextRangeCriteria.TabIndex = 43;
			this.fraTextRangeCriteria.Visible = false;
			//
			//fraTextCriteria
			//
			this.fraTextCriteria.Controls.Add(this.fraTextSelectedValues);
			this.fraTextCriteria.Controls.Add(this.fraTextPossibleValues);
			this.fraTextCriteria.Controls.Add(this.cmdMoveTextLeft);
			this.fraTextCriteria.Controls.Add(this.cmdMoveTextRight);
			this.fraTextCriteria.Controls.Add(this.DoubleClickingInstructionsLabel_2);
			this.fraTextCriteria.Controls.Add(this.MultiValueDataFieldNameLabel);
			this.fraTextCriteria.Location = new global::System.Drawing.Point(8, 7);
			this.fraTextCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraTextCriteria.Name = "fraTextCriteria";
			this.fraTextCriteria.Size = new global::System.Drawing.Size(559, 293);
			this.fraTextCriteria.TabIndex = 44;
			this.fraTextCriteria.Visible = false;
			//
			//fraTextSelectedValues
			//
			this.fraTextSelectedValues.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right;
			this.fraTextSelectedValues.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
			this.fraTextSelectedValues.Controls.Add(this.MultiValueIncludeRadioButton);
			this.fraTextSelectedValues.Controls.Add(this.MultiValueExcludeRadioButton);
			this.fraTextSelectedValues.Controls.Add(this.selectedCriterionList);
			this.fraTextSelectedValues.Location = new global::System.Drawing.Point(293, 47);
			this.fraTextSelectedValues.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraTextSelectedValues.Name = "fraTextSelectedValues";
			this.fraTextSelectedValues.Size = new global::System.Drawing.Size(263, 244);
			this.fraTextSelectedValues.TabIndex = 48;
			//
			//fraTextPossibleValues
			//
			this.fraTextPossibleValues.Anchor = global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left;
			this.fraTextPossibleValues.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
			this.fraTextPossibleValues.Controls.Add(this.GroupCheckbox);
			this.fraTextPossibleValues.Controls.Add(this.txtSearchValue);
			this.fraTextPossibleValues.Controls.Add(this.SearchLabel);
			this.fraTextPossibleValues.Controls.Add(this.UseExtendedListCheckbox);
			this.fraTextPossibleValues.Controls.Add(this.candidateValueList);
			this.fraTextPossibleValues.Controls.Add(this.CodeLabel);
			this.fraTextPossibleValues.Controls.Add(this.textCodeEntryBox);
			this.fraTextPossibleValues.Location = new global::System.Drawing.Point(6, 47);
			this.fraTextPossibleValues.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraTextPossibleValues.Name = "fraTextPossibleValues";
			this.fraTextPossibleValues.Size = new global::System.Drawing.Size(246, 244);
			this.fraTextPossibleValues.TabIndex = 47;
			//
			//GroupCheckbox
			//
			this.GroupCheckbox.AutoSize = true;
			this.GroupCheckbox.Location = new global::System.Drawing.Point(3, 49);
			this.GroupCheckbox.Name = "GroupCheckbox";
			this.GroupCheckbox.Size = new global::System.Drawing.Size(55, 17);
			this.GroupCheckbox.TabIndex = 47;
			this.GroupCheckbox.Text = "Group";
			this.GroupCheckbox.UseVisualStyleBackColor = true;
			this.GroupCheckbox.Visible = false;
			//
			//fraAntibioticCriteria
			//
			this.fraAntibioticCriteria.Controls.Add(this.lstAntibioticCriteria);
			this.fraAntibioticCriteria.Controls.Add(this.lstAntibioticCriteriaDisplay);
			this.fraAntibioticCriteria.Controls.Add(this.lstAntibioticValues);
			this.fraAntibioticCriteria.Controls.Add(this.DoubleClickingInstructionsLabel);
			this.fraAntibioticCriteria.Controls.Add(this.cmdMoveAbxLeft);
			this.fraAntibioticCriteria.Controls.Add(this.cmdMoveAbxRight);
			this.fraAntibioticCriteria.Controls.Add(this.AbxDataFieldNameLabel);
			this.fraAntibioticCriteria.Location = new global::System.Drawing.Point(578, 282);
			this.fraAntibioticCriteria.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.fraAntibioticCriteria.Name = "fraAntibioticCriteria";
			this.fraAntibioticCriteria.Size = new global::System.Drawing.Size(359, 196);
			this.fraAntibioticCriteria.TabIndex = 45;
			this.fraAntibioticCriteria.Visible = false;
			//
			//IsolateCriteriaEditor
			//
			this.AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
			this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = global::System.Drawing.SystemColors.Control;
			this.ClientSize = new global::System.Drawing.Size(949, 489);
			this.Controls.Add(this.fraAntibioticCriteria);
			this.Controls.Add(this.fraTextCriteria);
			this.Controls.Add(this.fraTextRangeCriteria);
			this.Controls.Add(this.fraDateCriteria);
			this.Controls.Add(this.Cancel_Button);
			this.Controls.Add(this.OkButton);
			this.Cursor = global::System.Windows.Forms.Cursors.Default;
			this.Font = this.Font;
			this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.Sizable;
			this.Location = new global::System.Drawing.Point(41, 20);
			this.Margin = new global::System.Windows.Forms.Padding(3, 2, 3, 2);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "IsolateCriteriaEditor";
			this.ShowInTaskbar = false;
			this.StartPosition = global::System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Isolates";
			this.fraDateCriteria.ResumeLayout(false);
			this.fraDateCriteria.PerformLayout();
			this.fraTextRangeCriteria.ResumeLayout(false);
			this.fraTextRangeCriteria.PerformLayout();
			this.fraTextCriteria.ResumeLayout(false);
			this.fraTextSelectedValues.ResumeLayout(false);
			this.fraTextPossibleValues.ResumeLayout(false);
			this.fraTextPossibleValues.PerformLayout();
			this.fraAntibioticCriteria.ResumeLayout(false);
			this.Load += new global::System.EventHandler(this.Form_Load_Handler);
			this.ResumeLayout(false);

        }
	}
}
