/*
 * Edits the alert rules held in three global 1-based arrays: the user-defined rules, the
 * predefined rules and a combined array of both. LoadForm snapshots all three arrays and defines
 * the grid columns. Load then fills the filter combo, and each change of its index rebuilds the
 * grid through UpdateExpertRuleList. A grid click maps the row's combined index back to its source
 * array in UpdateExpertRuleDetails. New, Edit and Delete change the user-defined array, rebuild
 * the combined array and redraw the grid, and the active box writes through to both arrays. OK
 * records the switched-off predefined rules, and Cancel puts the snapshots back.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Lists every alert rule in one grid and shows the details of the selected one. Rules live in
    /// 1-based global arrays whose slot 0 is not shown. The grid rows point into
    /// s_expertRulesAlertCombined, which holds the user-defined rules first and then the predefined
    /// ones.
    /// </summary>
    class AlertEditor : FormTemplate
    {
        /// <summary>
        /// Zero means no rule is selected. When the combined number is non-zero, exactly one of the
        /// user-defined and predefined numbers is also non-zero (set in UpdateExpertRuleDetails).
        /// </summary>
        int _currentExpertRuleNumberUserDefined = 0;
        /// <summary>
        /// Index into s_expertRulesPreDefined. UpdateExpertRuleDetails derives it as the combined
        /// number minus the upper bound of the user-defined array.
        /// </summary>
        int _currentExpertRuleNumberPreDefined = 0;
        /// <summary>
        /// Index into s_expertRulesAlertCombined, read from column 0 of the selected grid row. A
        /// value of zero makes the active box handler write nothing.
        /// </summary>
        int _currentExpertRuleNumberCombined = 0;

        /// <summary>
        /// Arrays taken in LoadForm from the three globals. Cancel_Button_Click assigns them back,
        /// which undoes any later resize of the globals.
        /// </summary>
        ExpertRule[] _expertRulesUserDefinedOriginal;
        ExpertRule[] _expertRulesPreDefinedOriginal;
        ExpertRule[] _expertRulesAlertCombinedOriginal;

        /// <summary>
        /// Backing table of the grid. Its four columns are added once in LoadForm, and every
        /// UpdateExpertRuleList call clears and refills its rows.
        /// </summary>
        readonly DataTable _alertTable = new DataTable();
        /// <summary>
        /// Set only by a grid click. SelectionChanged also fires when the grid is rebound, and this
        /// flag stops those events from reloading the details before the user has picked a row.
        /// </summary>
        bool _userClicked = false;

        /// <summary>
        /// Owns the tooltip, so Dispose can release it together with the form.
        /// </summary>
        private System.ComponentModel.IContainer components;
        public ToolTip ToolTip1;
        /// <summary>
        /// Read-only box that shows the display text of the selected rule's priority.
        /// </summary>
        public TextBox txtExpertRulePriority;
        public ListBox lstAlerts;
        public ListBox lstMessages;
        public Label AlertsLabel;
        public Label MessagesLabel;
        public ListBox lstOrganisms;
        public ListBox lstIsolatesCriteria;
        public Label IsolatesLabel;
        public Label OrganismsLabel;
        /// <summary>
        /// The only control in the details panel whose change is written back into the rule arrays.
        /// </summary>
        public CheckBox ChkActiveRule;
        public Label lblExpertRuleDescription;
        public Button SelectPredefinedRulesButton;
        public Button NewRuleButton;
        public ComboBox CmbExpertRuleGroups;
        /// <summary>
        /// Edit and Delete are enabled only while a user-defined rule is selected, so their
        /// handlers can assume a user-defined index of 1 or more.
        /// </summary>
        public Button EditRuleButton;
        public Button DeleteRuleButton;
        public GroupBox Frame1;
        public Button PrintButton;
        public Button OkButton;
        /// <summary>
        /// Also serves as the form's CancelButton, so pressing Escape clicks it and runs the same
        /// restore of the snapshots.
        /// </summary>
        public Button Cancel_Button;
        /// <summary>
        /// Read-only grid with single selection, bound to _alertTable. Its cell clicks and
        /// selection changes drive the details panel.
        /// </summary>
        internal DoubleBufferedDataGridView AlertDataGrid;
        /// <summary>
        /// Its caption is replaced with the selected rule's translated organism names.
        /// </summary>
        internal GroupBox DetailsGroupBox;
        internal Panel Panel1;

        /// <summary>
        /// Builds the controls only. No rule data is read until LoadForm and the Load event run.
        /// </summary>
        public AlertEditor()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Releases the container that owns the tooltip, then lets the base form dispose itself and
        /// its controls.
        /// </summary>
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Lays out two regions inside Panel1: Frame1 at the top holds the action buttons, the
        /// filter combo and the grid, and DetailsGroupBox below holds the selected rule's details.
        /// It also wires every event handler, Load included. Layout is suspended while the controls
        /// are added and resumed at the end.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new ToolTip(this.components);
            this.lstIsolatesCriteria = new ListBox();
            this.lblExpertRuleDescription = new Label();
            this.OrganismsLabel = new Label();
            this.lstOrganisms = new ListBox();
            this.IsolatesLabel = new Label();
            this.lstMessages = new ListBox();
            this.ChkActiveRule = new CheckBox();
            this.MessagesLabel = new Label();
            this.lstAlerts = new ListBox();
            this.txtExpertRulePriority = new TextBox();
            this.AlertsLabel = new Label();
            this.Frame1 = new GroupBox();
            this.AlertDataGrid = new DoubleBufferedDataGridView();
            this.SelectPredefinedRulesButton = new Button();
            this.NewRuleButton = new Button();
            this.CmbExpertRuleGroups = new ComboBox();
            this.EditRuleButton = new Button();
            this.DeleteRuleButton = new Button();
            this.PrintButton = new Button();
            this.OkButton = new Button();
            this.Cancel_Button = new Button();
            this.DetailsGroupBox = new GroupBox();
            this.Panel1 = new Panel();
            this.Frame1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.AlertDataGrid).BeginInit();
            this.DetailsGroupBox.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.SuspendLayout();

            this.lstIsolatesCriteria.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            this.lstIsolatesCriteria.BackColor = SystemColors.Control;
            this.lstIsolatesCriteria.Cursor = Cursors.Default;
            this.lstIsolatesCriteria.Font = this.Font;
            this.lstIsolatesCriteria.ForeColor = SystemColors.WindowText;
            this.lstIsolatesCriteria.HorizontalScrollbar = true;
            this.lstIsolatesCriteria.Location = new Point(129, 107);
            this.lstIsolatesCriteria.Name = "lstIsolatesCriteria";
            this.lstIsolatesCriteria.RightToLeft = RightToLeft.No;
            this.lstIsolatesCriteria.Size = new Size(350, 160);
            this.lstIsolatesCriteria.TabIndex = 9;

            this.lblExpertRuleDescription.BackColor = SystemColors.Control;
            this.lblExpertRuleDescription.Cursor = Cursors.Default;
            this.lblExpertRuleDescription.Font = this.Font;
            this.lblExpertRuleDescription.ForeColor = SystemColors.ControlText;
            this.lblExpertRuleDescription.Location = new Point(6, 16);
            this.lblExpertRuleDescription.Name = "lblExpertRuleDescription";
            this.lblExpertRuleDescription.RightToLeft = RightToLeft.No;
            this.lblExpertRuleDescription.Size = new Size(501, 26);
            this.lblExpertRuleDescription.TabIndex = 3;
            this.lblExpertRuleDescription.Text = "lblExpertRuleDescription";

            this.OrganismsLabel.BackColor = SystemColors.Control;
            this.OrganismsLabel.Cursor = Cursors.Default;
            this.OrganismsLabel.Font = this.Font;
            this.OrganismsLabel.ForeColor = SystemColors.ControlText;
            this.OrganismsLabel.Location = new Point(6, 45);
            this.OrganismsLabel.Name = "OrganismsLabel";
            this.OrganismsLabel.RightToLeft = RightToLeft.No;
            this.OrganismsLabel.Size = new Size(117, 16);
            this.OrganismsLabel.TabIndex = 6;
            this.OrganismsLabel.Text = "Organisms";

            this.lstOrganisms.BackColor = SystemColors.Control;
            this.lstOrganisms.Cursor = Cursors.Default;
            this.lstOrganisms.Font = this.Font;
            this.lstOrganisms.ForeColor = SystemColors.WindowText;
            this.lstOrganisms.HorizontalScrollbar = true;
            this.lstOrganisms.Location = new Point(129, 45);
            this.lstOrganisms.Name = "lstOrganisms";
            this.lstOrganisms.RightToLeft = RightToLeft.No;
            this.lstOrganisms.Size = new Size(350, 56);
            this.lstOrganisms.TabIndex = 7;

            this.IsolatesLabel.BackColor = SystemColors.Control;
            this.IsolatesLabel.Cursor = Cursors.Default;
            this.IsolatesLabel.Font = this.Font;
            this.IsolatesLabel.ForeColor = SystemColors.ControlText;
            this.IsolatesLabel.Location = new Point(6, 107);
            this.IsolatesLabel.Name = "IsolatesLabel";
            this.IsolatesLabel.RightToLeft = RightToLeft.No;
            this.IsolatesLabel.Size = new Size(117, 16);
            this.IsolatesLabel.TabIndex = 8;
            this.IsolatesLabel.Text = "Isolates";

            this.lstMessages.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            this.lstMessages.BackColor = SystemColors.Control;
            this.lstMessages.Cursor = Cursors.Default;
            this.lstMessages.Font = this.Font;
            this.lstMessages.ForeColor = SystemColors.WindowText;
            this.lstMessages.HorizontalScrollbar = true;
            this.lstMessages.Location = new Point(631, 94);
            this.lstMessages.Name = "lstMessages";
            this.lstMessages.RightToLeft = RightToLeft.No;
            this.lstMessages.Size = new Size(350, 173);
            this.lstMessages.TabIndex = 13;

            this.ChkActiveRule.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ChkActiveRule.BackColor = SystemColors.Control;
            this.ChkActiveRule.Cursor = Cursors.Default;
            this.ChkActiveRule.Font = this.Font;
            this.ChkActiveRule.ForeColor = SystemColors.ControlText;
            this.ChkActiveRule.Location = new Point(483, 20);
            this.ChkActiveRule.Name = "ChkActiveRule";
            this.ChkActiveRule.RightToLeft = RightToLeft.No;
            this.ChkActiveRule.Size = new Size(116, 19);
            this.ChkActiveRule.TabIndex = 4;
            this.ChkActiveRule.Text = "Active rule";
            this.ChkActiveRule.UseVisualStyleBackColor = true;
            this.ChkActiveRule.CheckStateChanged += new EventHandler(this.ChkActiveRule_CheckStateChanged);

            this.MessagesLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.MessagesLabel.BackColor = SystemColors.Control;
            this.MessagesLabel.Cursor = Cursors.Default;
            this.MessagesLabel.Font = this.Font;
            this.MessagesLabel.ForeColor = SystemColors.ControlText;
            this.MessagesLabel.Location = new Point(505, 107);
            this.MessagesLabel.Name = "MessagesLabel";
            this.MessagesLabel.RightToLeft = RightToLeft.No;
            this.MessagesLabel.Size = new Size(120, 42);
            this.MessagesLabel.TabIndex = 12;
            this.MessagesLabel.Text = "Messages";

            this.lstAlerts.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.lstAlerts.BackColor = SystemColors.Control;
            this.lstAlerts.Cursor = Cursors.Default;
            this.lstAlerts.Font = this.Font;
            this.lstAlerts.ForeColor = SystemColors.WindowText;
            this.lstAlerts.HorizontalScrollbar = true;
            this.lstAlerts.Location = new Point(631, 45);
            this.lstAlerts.Name = "lstAlerts";
            this.lstAlerts.RightToLeft = RightToLeft.No;
            this.lstAlerts.Size = new Size(350, 43);
            this.lstAlerts.TabIndex = 11;

            this.txtExpertRulePriority.AcceptsReturn = true;
            this.txtExpertRulePriority.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.txtExpertRulePriority.BackColor = SystemColors.Control;
            this.txtExpertRulePriority.Cursor = Cursors.IBeam;
            this.txtExpertRulePriority.Font = this.Font;
            this.txtExpertRulePriority.ForeColor = SystemColors.WindowText;
            this.txtExpertRulePriority.Location = new Point(631, 19);
            this.txtExpertRulePriority.MaxLength = 0;
            this.txtExpertRulePriority.Name = "txtExpertRulePriority";
            this.txtExpertRulePriority.ReadOnly = true;
            this.txtExpertRulePriority.RightToLeft = RightToLeft.No;
            this.txtExpertRulePriority.Size = new Size(350, 20);
            this.txtExpertRulePriority.TabIndex = 5;
            this.txtExpertRulePriority.Text = "txtExpertRulePriority";

            this.AlertsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.AlertsLabel.BackColor = SystemColors.Control;
            this.AlertsLabel.Cursor = Cursors.Default;
            this.AlertsLabel.Font = this.Font;
            this.AlertsLabel.ForeColor = SystemColors.ControlText;
            this.AlertsLabel.Location = new Point(505, 46);
            this.AlertsLabel.Name = "AlertsLabel";
            this.AlertsLabel.RightToLeft = RightToLeft.No;
            this.AlertsLabel.Size = new Size(120, 42);
            this.AlertsLabel.TabIndex = 10;
            this.AlertsLabel.Text = "Alerts";

            this.Frame1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.Frame1.BackColor = SystemColors.Control;
            this.Frame1.Controls.Add(this.AlertDataGrid);
            this.Frame1.Controls.Add(this.SelectPredefinedRulesButton);
            this.Frame1.Controls.Add(this.NewRuleButton);
            this.Frame1.Controls.Add(this.CmbExpertRuleGroups);
            this.Frame1.Controls.Add(this.EditRuleButton);
            this.Frame1.Controls.Add(this.DeleteRuleButton);
            this.Frame1.Font = this.Font;
            this.Frame1.ForeColor = SystemColors.ControlText;
            this.Frame1.Location = new Point(3, 3);
            this.Frame1.Name = "Frame1";
            this.Frame1.Padding = new Padding(0);
            this.Frame1.RightToLeft = RightToLeft.No;
            this.Frame1.Size = new Size(987, 190);
            this.Frame1.TabIndex = 17;
            this.Frame1.TabStop = false;

            this.AlertDataGrid.AllowUserToAddRows = false;
            this.AlertDataGrid.AllowUserToDeleteRows = false;
            this.AlertDataGrid.AllowUserToResizeRows = false;
            this.AlertDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.AlertDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.AlertDataGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            this.AlertDataGrid.Location = new Point(3, 40);
            this.AlertDataGrid.MultiSelect = false;
            this.AlertDataGrid.Name = "AlertDataGrid";
            this.AlertDataGrid.ReadOnly = true;
            this.AlertDataGrid.RowTemplate.Height = 24;
            this.AlertDataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            this.AlertDataGrid.Size = new Size(981, 143);
            this.AlertDataGrid.TabIndex = 24;
            this.AlertDataGrid.CellClick += new DataGridViewCellEventHandler(this.DataGridView1_CellClick);
            this.AlertDataGrid.SelectionChanged += new EventHandler(this.DataGridView1_SelectionChanged);

            this.SelectPredefinedRulesButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.SelectPredefinedRulesButton.BackColor = SystemColors.Control;
            this.SelectPredefinedRulesButton.Cursor = Cursors.Default;
            this.SelectPredefinedRulesButton.Font = this.Font;
            this.SelectPredefinedRulesButton.ForeColor = SystemColors.ControlText;
            this.SelectPredefinedRulesButton.Location = new Point(741, 11);
            this.SelectPredefinedRulesButton.Name = "SelectPredefinedRulesButton";
            this.SelectPredefinedRulesButton.RightToLeft = RightToLeft.No;
            this.SelectPredefinedRulesButton.Size = new Size(243, 23);
            this.SelectPredefinedRulesButton.TabIndex = 23;
            this.SelectPredefinedRulesButton.Text = "&Select pre-defined alerts";
            this.SelectPredefinedRulesButton.UseVisualStyleBackColor = true;
            this.SelectPredefinedRulesButton.Click += new EventHandler(this.SelectPredefinedRulesButton_Click);

            this.NewRuleButton.BackColor = SystemColors.Control;
            this.NewRuleButton.Cursor = Cursors.Default;
            this.NewRuleButton.Font = this.Font;
            this.NewRuleButton.ForeColor = SystemColors.ControlText;
            this.NewRuleButton.Location = new Point(3, 11);
            this.NewRuleButton.Name = "NewRuleButton";
            this.NewRuleButton.RightToLeft = RightToLeft.No;
            this.NewRuleButton.Size = new Size(120, 23);
            this.NewRuleButton.TabIndex = 22;
            this.NewRuleButton.Text = "&New";
            this.NewRuleButton.UseVisualStyleBackColor = true;
            this.NewRuleButton.Click += new EventHandler(this.NewRuleButton_Click);

            this.CmbExpertRuleGroups.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.CmbExpertRuleGroups.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.CmbExpertRuleGroups.BackColor = SystemColors.Window;
            this.CmbExpertRuleGroups.Cursor = Cursors.Default;
            this.CmbExpertRuleGroups.DropDownStyle = ComboBoxStyle.DropDownList;
            this.CmbExpertRuleGroups.Font = this.Font;
            this.CmbExpertRuleGroups.ForeColor = SystemColors.WindowText;
            this.CmbExpertRuleGroups.Location = new Point(381, 12);
            this.CmbExpertRuleGroups.Name = "CmbExpertRuleGroups";
            this.CmbExpertRuleGroups.RightToLeft = RightToLeft.No;
            this.CmbExpertRuleGroups.Size = new Size(300, 21);
            this.CmbExpertRuleGroups.TabIndex = 1;
            this.CmbExpertRuleGroups.SelectedIndexChanged += new EventHandler(this.CmbExpertRuleGroups_SelectedIndexChanged);

            this.EditRuleButton.BackColor = SystemColors.Control;
            this.EditRuleButton.Cursor = Cursors.Default;
            this.EditRuleButton.Font = this.Font;
            this.EditRuleButton.ForeColor = SystemColors.ControlText;
            this.EditRuleButton.Location = new Point(129, 11);
            this.EditRuleButton.Name = "EditRuleButton";
            this.EditRuleButton.RightToLeft = RightToLeft.No;
            this.EditRuleButton.Size = new Size(120, 23);
            this.EditRuleButton.TabIndex = 18;
            this.EditRuleButton.Text = "&Edit";
            this.EditRuleButton.UseVisualStyleBackColor = true;
            this.EditRuleButton.Click += new EventHandler(this.EditRuleButton_Click);

            this.DeleteRuleButton.BackColor = SystemColors.Control;
            this.DeleteRuleButton.Cursor = Cursors.Default;
            this.DeleteRuleButton.Font = this.Font;
            this.DeleteRuleButton.ForeColor = SystemColors.ControlText;
            this.DeleteRuleButton.Location = new Point(255, 11);
            this.DeleteRuleButton.Name = "DeleteRuleButton";
            this.DeleteRuleButton.RightToLeft = RightToLeft.No;
            this.DeleteRuleButton.Size = new Size(120, 23);
            this.DeleteRuleButton.TabIndex = 19;
            this.DeleteRuleButton.Text = "&Delete";
            this.DeleteRuleButton.UseVisualStyleBackColor = true;
            this.DeleteRuleButton.Click += new EventHandler(this.DeleteRuleButton_Click);

            this.PrintButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.PrintButton.BackColor = SystemColors.Control;
            this.PrintButton.Cursor = Cursors.Default;
            this.PrintButton.Enabled = false;
            this.PrintButton.Font = this.Font;
            this.PrintButton.ForeColor = SystemColors.ControlText;
            this.PrintButton.Location = new Point(12, 496);
            this.PrintButton.Name = "PrintButton";
            this.PrintButton.RightToLeft = RightToLeft.No;
            this.PrintButton.Size = new Size(120, 23);
            this.PrintButton.TabIndex = 14;
            this.PrintButton.Text = "Print";
            this.PrintButton.UseVisualStyleBackColor = true;

            this.OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.OkButton.BackColor = SystemColors.Control;
            this.OkButton.Cursor = Cursors.Default;
            this.OkButton.Font = this.Font;
            this.OkButton.ForeColor = SystemColors.ControlText;
            this.OkButton.Location = new Point(756, 496);
            this.OkButton.Name = "OkButton";
            this.OkButton.RightToLeft = RightToLeft.No;
            this.OkButton.Size = new Size(120, 23);
            this.OkButton.TabIndex = 15;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new EventHandler(this.OkButton_Click);

            this.Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.Cancel_Button.BackColor = SystemColors.Control;
            this.Cancel_Button.Cursor = Cursors.Default;
            this.Cancel_Button.DialogResult = DialogResult.Cancel;
            this.Cancel_Button.Font = this.Font;
            this.Cancel_Button.ForeColor = SystemColors.ControlText;
            this.Cancel_Button.Location = new Point(885, 496);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.RightToLeft = RightToLeft.No;
            this.Cancel_Button.Size = new Size(120, 23);
            this.Cancel_Button.TabIndex = 16;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            this.Cancel_Button.Click += new EventHandler(this.Cancel_Button_Click);

            this.DetailsGroupBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.DetailsGroupBox.Controls.Add(this.lstOrganisms);
            this.DetailsGroupBox.Controls.Add(this.lstMessages);
            this.DetailsGroupBox.Controls.Add(this.IsolatesLabel);
            this.DetailsGroupBox.Controls.Add(this.OrganismsLabel);
            this.DetailsGroupBox.Controls.Add(this.txtExpertRulePriority);
            this.DetailsGroupBox.Controls.Add(this.lstIsolatesCriteria);
            this.DetailsGroupBox.Controls.Add(this.ChkActiveRule);
            this.DetailsGroupBox.Controls.Add(this.lblExpertRuleDescription);
            this.DetailsGroupBox.Controls.Add(this.lstAlerts);
            this.DetailsGroupBox.Controls.Add(this.AlertsLabel);
            this.DetailsGroupBox.Controls.Add(this.MessagesLabel);
            this.DetailsGroupBox.Location = new Point(3, 199);
            this.DetailsGroupBox.Name = "DetailsGroupBox";
            this.DetailsGroupBox.Size = new Size(987, 276);
            this.DetailsGroupBox.TabIndex = 18;
            this.DetailsGroupBox.TabStop = false;
            this.DetailsGroupBox.Text = "[Organism name]";

            this.Panel1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.Panel1.Controls.Add(this.DetailsGroupBox);
            this.Panel1.Controls.Add(this.Frame1);
            this.Panel1.Location = new Point(12, 12);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(993, 478);
            this.Panel1.TabIndex = 19;

            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new Size(1017, 531);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.PrintButton);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.Cancel_Button);
            this.Cursor = Cursors.Default;
            this.Location = new Point(18, 31);
            this.MinimumSize = new Size(1033, 570);
            this.Name = "AlertEditor";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Alerts";
            this.Frame1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.AlertDataGrid).EndInit();
            this.DetailsGroupBox.ResumeLayout(false);
            this.DetailsGroupBox.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.Load += new EventHandler(this.FrmExpertRulesList_Load);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Replaces the English design-time captions with resource strings. The filter combo gets
        /// its translated items separately, when Load adds them.
        /// </summary>
        protected override void ApplyTranslations()
        {
            this.AlertsLabel.Text = Resources.Alerts;
            this.MessagesLabel.Text = Resources.Messages;
            this.IsolatesLabel.Text = Resources.Isolates;
            this.OrganismsLabel.Text = Resources.Organisms;
            this.ChkActiveRule.Text = Resources.ActiveRule;
            this.SelectPredefinedRulesButton.Text = Resources.SelectPreDefinedAlerts1;
            this.NewRuleButton.Text = Resources.New1;
            this.EditRuleButton.Text = Resources.Edit1;
            this.DeleteRuleButton.Text = Resources.Delete1;
            this.PrintButton.Text = Resources.Print;
            this.OkButton.Text = Resources.OK1;
            this.Cancel_Button.Text = Resources.Cancel1;
            this.Text = Resources.Alerts;
        }

        /// <summary>
        /// Must run before the form is shown. Load sets the group combo's index, which fills the
        /// grid, and that needs these four columns. Their order has to match theRow[0..3] and
        /// Columns[0..3] in UpdateExpertRuleList.
        /// </summary>
        public void LoadForm()
        {
            // Taken before any change is made, so Cancel can put these arrays back in place of any
            // the form later resizes or replaces.
            this._expertRulesUserDefinedOriginal = Enumerable.ToArray(Globals.s_expertRulesUserDefined);
            this._expertRulesPreDefinedOriginal = Enumerable.ToArray(Globals.s_expertRulesPreDefined);
            this._expertRulesAlertCombinedOriginal = Enumerable.ToArray(Globals.s_expertRulesAlertCombined);

            // SET THE COLUMNS OF THE DATAGRID

            this._alertTable.Columns.Add(TorroTec.TorroTec_Resources.Resources.AlertNumber, typeof(int));
            // Columns 1 to 3 hold text: the rule source, the shortened organism list and the rule
            // description.
            this._alertTable.Columns.Add(TorroTec.TorroTec_Resources.Resources.RuleSource, typeof(string));
            this._alertTable.Columns.Add(TorroTec.TorroTec_Resources.Resources.Organism, typeof(string));
            this._alertTable.Columns.Add(TorroTec.TorroTec_Resources.Resources.Alert, typeof(string));
        }

        /// <summary>
        /// Rebuilds the grid from s_expertRulesAlertCombined, keeping only rules that match
        /// theFilter. Then it reselects the row whose first column equals theCurrentRuleNumber, a
        /// combined index. A number outside 1..UBound clears the selection.
        /// </summary>
        private void UpdateExpertRuleList(ref int theCurrentRuleNumber, ref string theFilter)
        {
            // Cleared first, so each call shows only the rules that pass the current filter. The
            // grid stays bound to this same table object.
            _alertTable.Rows.Clear();

            int i, loopTo1;

            bool showRule;
            string theValue;

            // Starts at 1 and skips slot 0. An array holding only slot 0 produces an empty grid.
            for (i = 1, loopTo1 = Information.UBound(Globals.s_expertRulesAlertCombined, 1); i <= loopTo1; i++)
            {
                // Reads the rule through a reference into the combined array, so the row shows the
                // array's current values, including any active-box changes.
                ref ExpertRule argexpertRule = ref Globals.s_expertRulesAlertCombined[i];

                // The filter is upper-cased, so the case labels below must stay upper-case and
                // match the strings set in CmbExpertRuleGroups_SelectedIndexChanged.
                theValue = theFilter.NullSafeUpperInvariant();

                // A null filter falls through to the default case, like an empty one.
                switch (theValue ?? "")
                {
                    case "HIGH_PRIORITY":
                        {
                            // Priorities are compared by their Value, so any priority object
                            // carrying the High value matches.
                            showRule = argexpertRule.RulePriority.Value == ExpertRule.RulePriorities.High.Value;
                            break;
                        }

                    case "MEDIUM_PRIORITY":
                        {
                            showRule = argexpertRule.RulePriority.Value == ExpertRule.RulePriorities.Medium.Value;
                            break;
                        }

                    case "LOW_PRIORITY":
                        {
                            showRule = argexpertRule.RulePriority.Value == ExpertRule.RulePriorities.Low.Value;
                            break;
                        }

                    case "IMPORTANT_SPECIES":
                        {
                            showRule = argexpertRule.ImportantSpecies;
                            break;
                        }

                    case "IMPORTANT_RESISTANCE":
                        {
                            showRule = argexpertRule.ImportantAbxResistance;
                            break;
                        }

                    case "QUALITY_CONTROL":
                        {
                            showRule = argexpertRule.QualityControlAlert;
                            break;
                        }

                    case "SAVE_ISOLATE":
                        {
                            showRule = argexpertRule.SaveIsolate;
                            break;
                        }

                    case "SEND_REFERENCE_LAB":
                        {
                            showRule = argexpertRule.SendToReferenceLaboratory;
                            break;
                        }

                    case "INFECTION_CONTROL":
                        {
                            showRule = argexpertRule.InfectionControlAlert;
                            break;
                        }

                    case "THERAPY_COMMENT":
                        {
                            showRule = argexpertRule.TherapyComment;
                            break;
                        }

                    // Keeps only rules whose source is USER-DEFINED in any letter case. Column 1
                    // below and OkButton_Click use the same test.
                    case "USER_DEFINED":
                        {
                            showRule = argexpertRule.RuleSource.NullSafeUpperInvariant() == "USER-DEFINED";
                            break;
                        }

                    // An empty or unrecognised filter shows every rule.
                    default:
                        {
                            showRule = true;
                            break;
                        }
                }


                if (showRule)
                {
                    // The new row takes the table's four columns but is not shown until Rows.Add.
                    var theRow = _alertTable.NewRow();

                    // Column 0 stores the combined index. UpdateExpertRuleDetails reads it back to
                    // find the rule, so it must never be a display number.
                    theRow[0] = i;                        theRow[1] = Interaction.IIf(argexpertRule.RuleSource.NullSafeUpperInvariant() != "USER-DEFINED", argexpertRule.RuleSourceDisplay.Trim(), TorroTec.TorroTec_Resources.Resources.UserDefined);
                    // Pads to at least 40 characters, keeps the first 40, then trims. A
                    // 55-character organism list is cut to 40 characters, and "E. coli" stays "E.
                    // coli".
                    theRow[2] = Strings.Left(TorroTec.DynamicTranslator.Organism(argexpertRule.OrganismNames) + Strings.Space(40), 40).Trim();
                    // The description goes in untranslated, whereas the details label passes it
                    // through DynamicTranslator.DataField.
                    theRow[3] = argexpertRule.RuleDescriptionDisplay;
                    _alertTable.Rows.Add(theRow);
                }
            }

            var dg = AlertDataGrid;

            // Binding to the table generates the grid columns, so the styling below must come
            // after this line.
            dg.DataSource = _alertTable;

            // set center for cell heading + content
            dg.Columns[0].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            // Column 0 centres both its header and its cells, while columns 1 to 3 centre only
            // their headers.
            dg.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;


            dg.Columns[1].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dg.Columns[2].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            // The organism column is fixed at 150 pixels, and the description column takes
            // whatever width remains.
            dg.Columns[2].Width = 150;
            dg.Columns[3].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dg.Columns[3].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

            // select correct row

            if (dg.Rows.Count > 0)
            {
                // The number is checked against the combined array's bound and not the row count,
                // because it is a combined index. If the current filter hides that rule, the loop
                // below finds no match and changes no selection.
                int loopTo3 = Information.UBound(Globals.s_expertRulesAlertCombined, 1);
                if (1 <= theCurrentRuleNumber && theCurrentRuleNumber <= loopTo3)
                {
                    int loopTo4 = dg.Rows.Count - 1;
                    for (i = 0; i <= loopTo4; i++)
                    {
                        // Loose equality, because the cell holds a boxed int taken from the
                        // DataTable.
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(dg.Rows[i].Cells[0].Value, theCurrentRuleNumber, false)))
                        {
                            // Stops at the first match. Each combined index appears at most once
                            // in column 0, so there is only one.
                            dg.Rows[i].Selected = true;
                            break;
                        }
                    }
                }
                else
                {
                    // Reached for zero, which callers pass after a filter change, a rule-set
                    // reload or the deletion of the only user-defined rule.
                    dg.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Writes the new state into the combined array and into the source array it came from, so
        /// the two stay in step. It also fires when UpdateExpertRuleDetails sets CheckState, and
        /// then it writes back the rule's own value.
        /// </summary>
        private void ChkActiveRule_CheckStateChanged(object eventSender, EventArgs eventArgs)
        {
            // Read before the guard, but used only when a rule is selected.
            bool tempEnabledFlag = ChkActiveRule.Checked;

            // No rule selected, so there is nothing to update.
            if (_currentExpertRuleNumberCombined == 0)
                return;

            // The combined array is written first. The index fields then tell which source array
            // also holds this rule.
            Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined].RuleEnabled = tempEnabledFlag;
            // The user-defined number is positive only for user-defined rules. Otherwise the
            // predefined number, set alongside it in UpdateExpertRuleDetails, points at the rule.
            if (_currentExpertRuleNumberUserDefined > 0)
            {
                Globals.s_expertRulesUserDefined[_currentExpertRuleNumberUserDefined].RuleEnabled = tempEnabledFlag;
            }
            else
            {
                Globals.s_expertRulesPreDefined[_currentExpertRuleNumberPreDefined].RuleEnabled = tempEnabledFlag;
            }
        }

        /// <summary>
        /// Combo indexes map to filter keys in the order the items are added in
        /// FrmExpertRulesList_Load. Adding or reordering an item means changing both places.
        /// </summary>
        private void CmbExpertRuleGroups_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // Stays empty for index 0 and for any index not listed below, including -1, and
            // UpdateExpertRuleList then shows every rule.
            string filterText = string.Empty;

            switch (CmbExpertRuleGroups.SelectedIndex)
            {
                case 0:
                    {
                        filterText = string.Empty;
                        break;
                    }

                case 1:
                    {
                        filterText = "HIGH_PRIORITY";
                        break;
                    }

                case 2:
                    {
                        filterText = "MEDIUM_PRIORITY";
                        break;
                    }

                case 3:
                    {
                        filterText = "LOW_PRIORITY";
                        break;
                    }

                case 4:
                    {
                        filterText = "IMPORTANT_SPECIES";
                        break;
                    }

                case 5:
                    {
                        filterText = "IMPORTANT_RESISTANCE";
                        break;
                    }

                case 6:
                    {
                        filterText = "QUALITY_CONTROL";
                        break;
                    }

                case 7:
                    {
                        filterText = "SAVE_ISOLATE";
                        break;
                    }

                case 8:
                    {
                        filterText = "SEND_REFERENCE_LAB";
                        break;
                    }

                case 9:
                    {
                        filterText = "INFECTION_CONTROL";
                        break;
                    }

                case 10:
                    {
                        filterText = "THERAPY_COMMENT";
                        break;
                    }

                case 11:
                    {
                        filterText = "USER_DEFINED";
                        break;
                    }
            }

            // Blanks the details panel, because after the filter change no rule is selected.
            txtExpertRulePriority.Text = string.Empty;
            lblExpertRuleDescription.Text = string.Empty;
            lstOrganisms.Items.Clear();
            lstIsolatesCriteria.Items.Clear();
            lstAlerts.Items.Clear();
            lstMessages.Items.Clear();
            // The selected-rule numbers are zeroed before the box is unchecked. The
            // CheckStateChanged handler then returns early and does not switch off the rule that
            // was shown.
            _currentExpertRuleNumberCombined = 0;
            _currentExpertRuleNumberUserDefined = 0;
            _currentExpertRuleNumberPreDefined = 0;
            ChkActiveRule.Checked = false;
            // The rebind below must not refresh the details until the user clicks a row again.
            _userClicked = false;

            // Zero asks UpdateExpertRuleList to clear the selection instead of restoring one.
            int theRuleNumber = 0;
            UpdateExpertRuleList(ref theRuleNumber, ref filterText);

            // Nothing is selected after the rebuild, so Edit and Delete are switched off.
            EditRuleButton.Enabled = false;
            DeleteRuleButton.Enabled = false;
        }

        /// <summary>
        /// Rebuilds the list of switched-off predefined rules from scratch, keyed by source and
        /// short description.
        /// </summary>
        private void OkButton_Click(object s, EventArgs e)
        {

            // STORE THE PRE-DEFINED RULES THAT GOT DEACTIVATED

            Globals.s_disabledPredefinedExpertRulesSource = new string[1];
            // Both arrays start at length 1 with slot 0 unused, and they always grow together, so
            // one index pairs a source with its description.
            Globals.s_disabledPredefinedExpertRulesDescriptionShort = new string[1];

            // Scans the combined array, so each predefined rule is judged by its current enabled
            // state, including changes made with the active box.
            int loopTo = Information.UBound(Globals.s_expertRulesAlertCombined, 1);
            for (int i = 1; i <= loopTo; i++)
            {
                {
                    ref ExpertRule withBlock = ref Globals.s_expertRulesAlertCombined[i];
                    // Any source other than "USER-DEFINED", compared case-insensitively, counts as
                    // predefined.
                    if (withBlock.RuleSource.NullSafeUpperInvariant() != "USER-DEFINED" && !withBlock.RuleEnabled)
                    {
                        // Grows each array by one and fills the new last slot. Two disabled rules
                        // give a length of 3 with entries in slots 1 and 2.
                        Array.Resize(ref Globals.s_disabledPredefinedExpertRulesSource, Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1) + 1 + 1);
                        Array.Resize(ref Globals.s_disabledPredefinedExpertRulesDescriptionShort, Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1) + 1 + 1);
                        Globals.s_disabledPredefinedExpertRulesSource[Information.UBound(Globals.s_disabledPredefinedExpertRulesSource, 1)] = withBlock.RuleSource;
                        Globals.s_disabledPredefinedExpertRulesDescriptionShort[Information.UBound(Globals.s_disabledPredefinedExpertRulesDescriptionShort, 1)] = withBlock.RuleDescriptionShort;
                    }
                }
            }

            // The user-defined and predefined arrays are left as edited in the globals.
            Close();
        }

        private void Cancel_Button_Click(object s, EventArgs e)
        {
            // Restores the arrays captured in LoadForm, so rules added or removed while the form
            // was open are no longer in the globals.
            Globals.s_expertRulesUserDefined = this._expertRulesUserDefinedOriginal;
            Globals.s_expertRulesPreDefined = this._expertRulesPreDefinedOriginal;
            Globals.s_expertRulesAlertCombined = this._expertRulesAlertCombinedOriginal;
            Close();
        }

        /// <summary>
        /// Adds a user-defined rule through DefineExpertRule in add mode. On OK the rule is
        /// appended, the combined array is rebuilt and the grid is shown unfiltered with the new
        /// rule selected.
        /// </summary>
        private void NewRuleButton_Click(object s, EventArgs e)
        {
            // CALL THE DefineExpertRule FORM SO THE USER CAN ADD A NEW RULE

            bool theEditMode = false;
            bool cancelFlag = false;

            int theRuleNumber = 0;
            // Slot 0 of the user-defined array serves as the starting template for a new rule.
            Globals.s_expertRuleUserDefinedTemp = Globals.s_expertRulesUserDefined[theRuleNumber];
            // The dialog is disposed when the block ends. s_expertRuleUserDefinedTemp is the value
            // stored in the array after it returns.
            using (var theForm = new DefineExpertRule())
            {
                theForm.LoadForm(ref theEditMode, ref cancelFlag);
                // LoadForm cannot report a later Cancel; the dialog's result does.
                cancelFlag = FormHelper.ShowModalChild(this, theForm, false, FormStartPosition.CenterParent) != DialogResult.OK;
            }

            // The rule is appended only if cancelFlag is still false after the dialog.
            if (!cancelFlag)
            {
                // Adds one slot at the end. The new rule's RuleNumber equals its index, for
                // example 4 when three rules already exist.
                Array.Resize(ref Globals.s_expertRulesUserDefined, Information.UBound(Globals.s_expertRulesUserDefined, 1) + 1 + 1);
                theRuleNumber = Information.UBound(Globals.s_expertRulesUserDefined, 1);
                Globals.s_expertRuleUserDefinedTemp.RuleNumber = Information.UBound(Globals.s_expertRulesUserDefined, 1);
                Globals.s_expertRulesUserDefined[theRuleNumber] = Globals.s_expertRuleUserDefinedTemp;

                // User-defined rules come first in the combined array, so the user-defined index
                // is also the combined index used to reselect the row.
                int currentRuleNumberTemp = theRuleNumber;

                // The combined array has to be rebuilt before the grid reads it.
                modConfigurationRoutines.ResetExpertRulesCombined();

                string filterText = "";
                // An empty filter shows every rule, so the new rule has a row that can be
                // selected. The combo box keeps showing whatever group it had.
                UpdateExpertRuleList(ref currentRuleNumberTemp, ref filterText);
            }
        }

        /// <summary>
        /// Opens DefineExpertRule in edit mode for the selected user-defined rule and stores the
        /// result back in the same slot.
        /// </summary>
        private void EditRuleButton_Click(object s, EventArgs e)
        {
            // CALL THE DefineExpertRule FORM SO THE USER CAN EDIT THE SELECTED RULE

            bool theEditMode = true;
            bool cancelFlag = false;

            // Edit is enabled only for user-defined rules, so this index is 1 or more.
            int theRuleNumber = _currentExpertRuleNumberUserDefined;

            // The selected rule is placed in the shared temporary slot before the dialog opens.
            Globals.s_expertRuleUserDefinedTemp = Globals.s_expertRulesUserDefined[theRuleNumber];
            using (var theForm = new DefineExpertRule())
            {
                theForm.LoadForm(ref theEditMode, ref cancelFlag);
                FormHelper.ShowModalChild(this, theForm, false, FormStartPosition.CenterParent);
            }

            if (!cancelFlag)
            {
                
                // The edited copy replaces the rule in place, keeping its index and RuleNumber.
                Globals.s_expertRulesUserDefined[theRuleNumber] = Globals.s_expertRuleUserDefinedTemp;
                
                // The user-defined index equals the combined index, so this reselects the edited
                // rule's row.
                int tempRuleNumber = theRuleNumber;

                // Rebuilt so that the combined array holds the edited rule before the grid reads
                // it.
                modConfigurationRoutines.ResetExpertRulesCombined();

                string tempFullText = "";
                UpdateExpertRuleList(ref tempRuleNumber, ref tempFullText);
            }

        }
        /// <summary>
        /// Removes the selected user-defined rule after a Yes/No prompt, then redraws the grid
        /// unfiltered with a neighbouring rule selected.
        /// </summary>
        private void DeleteRuleButton_Click(object s, EventArgs e)
        {
            // DELETE THE SELECTED RULE

            var cancelFlag = false;

            int theRuleNumber = 0;
            int newRuleNumber = 0;

            // With YesNo, only Yes or No comes back, and No leaves the rules untouched.
            var answer = Interaction.MsgBox(Resources.DoYouWantToDeleteThisRule, MsgBoxStyle.YesNo, null);
            switch (answer)
            {
                case MsgBoxResult.Yes:
                    {
                        // Delete is enabled only for user-defined rules, so this index is 1 or
                        // more.
                        theRuleNumber = _currentExpertRuleNumberUserDefined;
                        // The loop stops one below the upper bound because each step reads slot i
                        // + 1.
                        int loopTo = Information.UBound(Globals.s_expertRulesUserDefined, 1) - 1;
                        // Shifts every later rule down one slot and lowers its RuleNumber to match
                        // its new index, then drops the last slot.
                        for (int i = theRuleNumber; i <= loopTo; i++)
                        {
                            Globals.s_expertRulesUserDefined[i] = Globals.s_expertRulesUserDefined[i + 1];
                            Globals.s_expertRulesUserDefined[i].RuleNumber = Globals.s_expertRulesUserDefined[i].RuleNumber - 1;
                        }

                        // Resizing to the old upper bound shortens the array by one slot. A bound
                        // of 4 means length 5, and the new length 4 drops the last slot, which the
                        // shift left as a copy of the slot below it.
                        Array.Resize(ref Globals.s_expertRulesUserDefined, Information.UBound(Globals.s_expertRulesUserDefined, 1));
                        // Chooses which rule to reselect. An empty list selects nothing. Deleting
                        // the last of four selects the new last, 3. Deleting 2 of four selects 2,
                        // which is the former rule 3.
                        if (Information.UBound(Globals.s_expertRulesUserDefined, 1) == 0)
                        {
                            newRuleNumber = 0;   // good for all
                        }
                        else if (theRuleNumber > Information.UBound(Globals.s_expertRulesUserDefined, 1))
                        {
                            newRuleNumber = Information.UBound(Globals.s_expertRulesUserDefined, 1);  // selects last rule
                        }
                        else
                        {
                            newRuleNumber = theRuleNumber;  // current rule 
                        }

                        break;
                    }

                // No skips the rebuild and redraw, and the grid keeps its current selection.
                case MsgBoxResult.No:
                    {
                        cancelFlag = true;
                        break;
                    }
            }

            if (!cancelFlag)
            {
                // The combined array must be rebuilt from the shortened user-defined array before
                // the grid is redrawn, or the rows would point at stale slots.
                modConfigurationRoutines.ResetExpertRulesCombined();

                // The user-defined index chosen above doubles as the combined index, because
                // user-defined rules come first.
                int tempRuleNumber = newRuleNumber;

                string tempFullText = "";
                UpdateExpertRuleList(ref tempRuleNumber, ref tempFullText);
            }
        }

        /// <summary>
        /// Lets the user choose which predefined rule sets are loaded.
        /// </summary>
        private void SelectPredefinedRulesButton_Click(object eventSender, EventArgs eventArgs)
        {
            using (var theForm = new ExpertRuleSetSelectionForm())
            {
                theForm.LoadForm();
                // The rule sets are stored and the predefined rules reloaded only when the user
                // confirms with OK. The list then returns unfiltered with no selection.
                if (FormHelper.ShowModalChild(this, theForm, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    theForm.RetrieveFormOptions(ref Globals.Laboratory.PredefinedExpertRuleSets);
                    modConfigurationRoutines.ReadPredefinedExpertRules();
                    // After the reload the old indexes may point at other rules, so the selection
                    // state is reset along with the click flag.
                    _currentExpertRuleNumberCombined = 0;
                    _currentExpertRuleNumberUserDefined = 0;
                    _currentExpertRuleNumberPreDefined = 0;
                    _userClicked = false;
                    int theRuleNumber = 0;
                    string tempFullText = "";
                    UpdateExpertRuleList(ref theRuleNumber, ref tempFullText);
                }
            }
        }

        /// <summary>
        /// Setting SelectedIndex to 0 raises SelectedIndexChanged, which fills the grid. The row
        /// check below depends on that.
        /// </summary>
        private void FrmExpertRulesList_Load(object eventSender, EventArgs eventArgs)
        {
            // Removes the design-time placeholder texts before any rule is shown.
            txtExpertRulePriority.Text = string.Empty;
            lblExpertRuleDescription.Text = string.Empty;

            var expertRuleGroupComboBox = CmbExpertRuleGroups;

            // The order of these items must match the case indexes in
            // CmbExpertRuleGroups_SelectedIndexChanged.
            expertRuleGroupComboBox.Items.Add(Resources.AllRules);
            expertRuleGroupComboBox.Items.Add(Resources.HighPriority);
            expertRuleGroupComboBox.Items.Add(Resources.MediumPriority);
            expertRuleGroupComboBox.Items.Add(Resources.LowPriority);
            expertRuleGroupComboBox.Items.Add(Resources.ImportantSpecies);
            expertRuleGroupComboBox.Items.Add(Resources.ImportantAntibioticResistance);
            expertRuleGroupComboBox.Items.Add(Resources.QualityControl);
            expertRuleGroupComboBox.Items.Add(Resources.SaveTheIsolate);
            expertRuleGroupComboBox.Items.Add(Resources.SendTheIsolateToAReferenceLaboratory);
            expertRuleGroupComboBox.Items.Add(Resources.InfectionControl);
            expertRuleGroupComboBox.Items.Add(Resources.TherapyComment);
            expertRuleGroupComboBox.Items.Add(Resources.UserDefined);

            expertRuleGroupComboBox.SelectedIndex = 0;

            // When rows exist, the first row is selected. _userClicked is still false, so
            // SelectionChanged does not refresh the details, and the explicit call below does it
            // instead.
            if (AlertDataGrid.Rows.Count > 0)
            {
                // select first row and update information
                AlertDataGrid.Rows[0].Selected = true;
            }

            // With no rows, this clears the organism, criteria, alert and message lists and leaves
            // the combined index at zero.
            UpdateExpertRuleDetails();
            
            // After the first details update, Edit and Delete start disabled until the user clicks
            // a row.
            EditRuleButton.Enabled = false;
            DeleteRuleButton.Enabled = false;
        }

        /// <summary>
        /// Fires for any cell click. It sets the flag, so from then on SelectionChanged also
        /// refreshes the details, for example when the user moves with the arrow keys.
        /// </summary>
        private void DataGridView1_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (AlertDataGrid.Rows.Count > 0)
            {
                _userClicked = true;
                UpdateExpertRuleDetails();
            }
        }

        /// <summary>
        /// Ignored until the first click, and ignored again after each filter change or rule-set
        /// reload resets the flag.
        /// </summary>
        private void DataGridView1_SelectionChanged(object sender, EventArgs e)
        {
            if (_userClicked)
            {
                UpdateExpertRuleDetails();
            }
        }

        /// <summary>
        /// Maps the selected grid row to the combined array and to the user-defined or predefined
        /// array. It fills the detail panel and enables Edit and Delete only for user-defined
        /// rules.
        /// </summary>
        private void UpdateExpertRuleDetails()
        {
            int i, j, loopTo, loopTo1, loopTo2;

            string theValue;

            bool isUserDefinedRule = false;

            // The grid starts in cell selection and switches to whole rows here.
            AlertDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

            // Selects the current cell's row, so SelectedRows[0] below is the row the user is on.
            if (AlertDataGrid.CurrentRow != null)
            {
                AlertDataGrid.Rows[AlertDataGrid.CurrentRow.Index].Selected = true;
            }

            // An empty first cell is treated the same as no selection.
            if (AlertDataGrid.SelectedRows.Count > 0 && !string.IsNullOrEmpty(AlertDataGrid.SelectedRows[0].Cells[0].Value.ToString()))
            {
                // Column 0 holds the combined index as a boxed int, which is converted back here.
                _currentExpertRuleNumberCombined = Convert.ToInt32(AlertDataGrid.SelectedRows[0].Cells[0].Value);
            }
            else
            {
                _currentExpertRuleNumberCombined = 0;
            }

            // A zero combined number clears both source indexes, so the active box handler writes
            // nothing and the buttons below end up disabled.
            if (_currentExpertRuleNumberCombined == 0) // NO ROWS
            {
                _currentExpertRuleNumberUserDefined = 0;
                _currentExpertRuleNumberPreDefined = 0;

                lstOrganisms.Items.Clear();
                lstIsolatesCriteria.Items.Clear();
                lstAlerts.Items.Clear();
                lstMessages.Items.Clear();
            }
            else
            {
                // Combined numbers up to UBound of the user-defined array are user-defined, and
                // the rest are predefined and offset by that count. With three user rules,
                // combined 5 is predefined 2.
                if (_currentExpertRuleNumberCombined <= Information.UBound(Globals.s_expertRulesUserDefined, 1))
                {
                    _currentExpertRuleNumberUserDefined = _currentExpertRuleNumberCombined;
                    _currentExpertRuleNumberPreDefined = 0;
                    isUserDefinedRule = true;
                }
                else
                {
                    _currentExpertRuleNumberUserDefined = 0;
                    _currentExpertRuleNumberPreDefined = _currentExpertRuleNumberCombined - Information.UBound(Globals.s_expertRulesUserDefined, 1);
                    isUserDefinedRule = false;
                }

                // Every section below reads the same slot of the combined array through a
                // reference.
                ref ExpertRule theRule = ref Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined];

                // -------------------------------------------------------------------------
                // UPDATE THE DETAILS GROUPBOX
                // -------------------------------------------------------------------------

                DetailsGroupBox.Text = TorroTec.DynamicTranslator.Organism(theRule.OrganismNames);

                lblExpertRuleDescription.Text = TorroTec.DynamicTranslator.DataField(theRule.RuleDescriptionDisplay);
                txtExpertRulePriority.Text = theRule.RulePriority.DisplayText;
                // Conversions.ToInteger gives -1 for true and 0 for false. Math.Abs turns -1 into
                // 1, so true becomes Checked and false becomes Unchecked.
                ChkActiveRule.CheckState = (CheckState)Math.Abs(Conversions.ToInteger(theRule.RuleEnabled));

                lstOrganisms.Items.Clear();
                ref ExpertRule theRuleRef = ref Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined];
                // Organisms is 1-based as well, and slot 0 is skipped. Each line holds the code, a
                // tab and the translated name.
                var ub = Information.UBound(theRuleRef.Organisms, 1);
                for (i = 1; i <= ub; i++)
                    lstOrganisms.Items.Add(theRuleRef.Organisms[i].Code + "\t" + TorroTec.DynamicTranslator.Organism(theRuleRef.Organisms[i].Name));

                lstIsolatesCriteria.Items.Clear();

                ref ExpertRule ref1 = ref Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined];
                // General isolate criteria are listed first, followed by the drug criteria, all in
                // the same list box.
                loopTo = Information.UBound(ref1.Criteria, 1);
                for (i = 1; i <= loopTo; i++)
                {
                    ref TorroTec.Criteria argCriteria = ref ref1.Criteria[i];

                    // VariableFieldNumber indexes s_labDataFields to find the field's display
                    // description.
                    theValue = TorroTec.DynamicTranslator.DataField(Globals.s_labDataFields[argCriteria.VariableFieldNumber].Description) + ":   ";

                    theValue += argCriteria.DisplayText;

                    if (argCriteria.ExcludeIsolate)
                        theValue += string.Format("  ({0})", Resources.Exclude);

                    lstIsolatesCriteria.Items.Add(theValue);
                }

                // Each set adds its drug criteria in order. Sets of two and one criteria give the
                // lines c1, c2, AND, c3.
                loopTo1 = Information.UBound(ref1.DrugCriteriaSets, 1);
                for (i = 1; i <= loopTo1; i++)
                {
                    loopTo2 = Information.UBound(ref1.DrugCriteriaSets[i].DrugCriteria, 1);
                    for (j = 1; j <= loopTo2; j++)
                    {
                        ref TorroTec.Criteria argCriteria1 = ref ref1.DrugCriteriaSets[i].DrugCriteria[j];
                        // -1 stands for every antibiotic. Any other value indexes s_labDrugs.
                        if (argCriteria1.AntibioticNumber == -1) // ALL ANTIBIOTICS
                        {
                            theValue = "ALL:  ";
                        }
                        else
                        {
                            theValue = Globals.s_labDrugs[argCriteria1.AntibioticNumber].DrugCodeCompleteDisplay + ":   ";
                        }

                        theValue += argCriteria1.DisplayText;

                        if (argCriteria1.ExcludeIsolate)
                            theValue += string.Format("  ({0})", Resources.Exclude);

                        lstIsolatesCriteria.Items.Add(theValue);
                    }

                    // Drug criteria sets are joined by AND lines, with none after the last set.
                    if (i < Information.UBound(ref1.DrugCriteriaSets, 1))
                        lstIsolatesCriteria.Items.Add("  AND");
                }

                ref ExpertRule argexpertRule = ref Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined];

                lstMessages.Items.Clear();

                // When both messages are non-blank and identical, they are listed once under the
                // shared heading.
                if (!string.IsNullOrWhiteSpace(argexpertRule.MicrobiologistMessage) && !string.IsNullOrWhiteSpace(argexpertRule.ClinicalReportMessage)
                    && (argexpertRule.MicrobiologistMessage ?? "") == (argexpertRule.ClinicalReportMessage ?? ""))
                {
                    lstMessages.Items.Add(Resources.MicrobiologistAndClinicalReportMessage);
                    lstMessages.Items.Add(argexpertRule.MicrobiologistMessage);
                }
                else
                {
                    // Otherwise each non-blank message gets its own heading, so two different
                    // texts, or only one filled text, appear as separate sections.
                    if (!string.IsNullOrWhiteSpace(argexpertRule.MicrobiologistMessage))
                    {
                        lstMessages.Items.Add(Resources.MicrobiologistMessage);
                        lstMessages.Items.Add(argexpertRule.MicrobiologistMessage);
                    }

                    if (!string.IsNullOrWhiteSpace(argexpertRule.ClinicalReportMessage))
                    {
                        // A blank line separates the clinical message from a microbiologist
                        // message listed above it.
                        if (lstMessages.Items.Count > 0)
                            lstMessages.Items.Add(string.Empty);
                        lstMessages.Items.Add(Resources.ClinicalReportMessage);
                        lstMessages.Items.Add(argexpertRule.ClinicalReportMessage);
                    }
                }


                ref ExpertRule argexpertRule1 = ref Globals.s_expertRulesAlertCombined[_currentExpertRuleNumberCombined];

                // Adds one line for each alert flag set on the rule, in a fixed order. A rule with
                // no flags set leaves the list empty.
                lstAlerts.Items.Clear();
                

                // load the types of alerts selected

                if (argexpertRule1.QualityControlAlert)
                {
                    // QualityControlProblem indexes the names in s_qualityControlAlerts.
                    lstAlerts.Items.Add(Resources.QualityControlAlert + TorroTec.TextConstants.HyphenSpacer + Globals.s_qualityControlAlerts[argexpertRule1.QualityControlProblem]);
                }

                if (argexpertRule1.ImportantSpecies)
                    lstAlerts.Items.Add(Resources.ImportantSpecies);
                if (argexpertRule1.ImportantAbxResistance)
                    lstAlerts.Items.Add(Resources.ImportantResistance);
                if (argexpertRule1.SaveIsolate)
                    lstAlerts.Items.Add(Resources.SaveTheIsolate);
                if (argexpertRule1.SendToReferenceLaboratory)
                    lstAlerts.Items.Add(Resources.SendToAReferenceLaboratory);
                if (argexpertRule1.InfectionControlAlert)
                    lstAlerts.Items.Add(Resources.InfectionControlAlert);
                if (argexpertRule1.TherapyComment)
                    lstAlerts.Items.Add(Resources.TherapyComment);
                if (argexpertRule1.OtherAlert)
                    lstAlerts.Items.Add(Resources.OtherAlert);
            }

            // Reached on both paths. With no selection, isUserDefinedRule stays false and both
            // buttons are disabled.
            EditRuleButton.Enabled = isUserDefinedRule;
            DeleteRuleButton.Enabled = isUserDefinedRule;
        }
    } // class
} // namespace
