using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.Globals;
using static CALNEVIO.modConfigurationRoutines;
using static TorroTec.DatabaseHelper;
using static TorroTec.DynamicTranslator;

namespace CALNEVIO
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    internal partial class OrganismSpecificBreakpoints : FormTemplate
    {
        [DebuggerNonUserCode()]
        public OrganismSpecificBreakpoints() : base()
        {
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components is object)
            {
                components.Dispose();
            }

            base.Dispose(Disposing);
        }

        // Required by the Windows Form Designer
        private IContainer components;
        public ToolTip ToolTip1;
        public Button Cancel_Button;
        public Button AddButton;
        public Button DeleteButton;
        public Button OkButton;
        public Label MakeAnyNecessaryChangesLabel;
        public Label MakeAnyNecessaryChanges2Label;
        public Label CompareTheBreakpointsLabel;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ToolTip1 = new ToolTip(components);
            Cancel_Button = new Button();
            Cancel_Button.Click += new EventHandler(CancelButton_Click);
            AddButton = new Button();
            AddButton.Click += new EventHandler(AddButton_Click);
            DeleteButton = new Button();
            DeleteButton.Click += new EventHandler(DeleteButton_Click);
            OkButton = new Button();
            OkButton.Click += new EventHandler(OkButton_Click);
            DisplayGrid = new DoubleBufferedDataGridView();
            DisplayGrid.CellValueChanged += new DataGridViewCellEventHandler(DisplayGrid_CellValueChanged);
            DisplayGrid.DataError += new DataGridViewDataErrorEventHandler(InputErrorHandler);
            DisplayGrid.Resize += ResizeGridColumns;
            MakeAnyNecessaryChangesLabel = new Label();
            MakeAnyNecessaryChanges2Label = new Label();
            CompareTheBreakpointsLabel = new Label();
            OrganismFilter = new ComboBox();
            OrganismFilter.SelectedValueChanged += new EventHandler(FilteringHandler);
            OrganismFilterLabel = new Label();
            SiteOfInfectionFilter = new ComboBox();
            SiteOfInfectionFilter.SelectedValueChanged += new EventHandler(FilteringHandler);
            SiteOfInfectionLabel = new Label();
            AbxFilterLabel = new Label();
            AbxFilter = new ComboBox();
            AbxFilter.SelectedValueChanged += new EventHandler(FilteringHandler);
            TestMethodFilterLabel = new Label();
            TestMethodFilter = new ComboBox();
            TestMethodFilter.SelectedValueChanged += new EventHandler(FilteringHandler);
            BreakpointTypeFilterLabel = new Label();
            BreakpointTypeFilter = new ComboBox();
            BreakpointTypeFilter.SelectedValueChanged += new EventHandler(FilteringHandler);
            ((ISupportInitialize)DisplayGrid).BeginInit();
            SuspendLayout();
            Cancel_Button.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            Cancel_Button.BackColor = SystemColors.Control;
            Cancel_Button.Cursor = Cursors.Default;
            Cancel_Button.Font = this.Font;
            Cancel_Button.ForeColor = SystemColors.ControlText;
            Cancel_Button.Location = new System.Drawing.Point(976, 508);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.RightToLeft = RightToLeft.No;
            Cancel_Button.Size = new System.Drawing.Size(105, 23);
            Cancel_Button.TabIndex = 8;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            AddButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            AddButton.BackColor = SystemColors.Control;
            AddButton.Cursor = Cursors.Default;
            AddButton.Font = this.Font;
            AddButton.ForeColor = SystemColors.ControlText;
            AddButton.Location = new System.Drawing.Point(12, 508);
            AddButton.Name = "AddButton";
            AddButton.RightToLeft = RightToLeft.No;
            AddButton.Size = new System.Drawing.Size(105, 23);
            AddButton.TabIndex = 5;
            AddButton.Text = "&Add";
            AddButton.UseVisualStyleBackColor = true;
            DeleteButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            DeleteButton.BackColor = SystemColors.Control;
            DeleteButton.Cursor = Cursors.Default;
            DeleteButton.Font = this.Font;
            DeleteButton.ForeColor = SystemColors.ControlText;
            DeleteButton.Location = new System.Drawing.Point(123, 508);
            DeleteButton.Name = "DeleteButton";
            DeleteButton.RightToLeft = RightToLeft.No;
            DeleteButton.Size = new System.Drawing.Size(105, 23);
            DeleteButton.TabIndex = 6;
            DeleteButton.Text = "&Delete";
            DeleteButton.UseVisualStyleBackColor = true;
            OkButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            OkButton.BackColor = SystemColors.Control;
            OkButton.Cursor = Cursors.Default;
            OkButton.Font = this.Font;
            OkButton.ForeColor = SystemColors.ControlText;
            OkButton.Location = new System.Drawing.Point(865, 508);
            OkButton.Name = "OkButton";
            OkButton.RightToLeft = RightToLeft.No;
            OkButton.Size = new System.Drawing.Size(105, 23);
            OkButton.TabIndex = 7;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            DisplayGrid.AllowUserToAddRows = false;
            DisplayGrid.AllowUserToDeleteRows = false;
            DisplayGrid.AllowUserToResizeRows = false;
            DisplayGrid.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            DisplayGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            DisplayGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            DisplayGrid.Location = new System.Drawing.Point(12, 103);
            DisplayGrid.Name = "DisplayGrid";
            DisplayGrid.RowTemplate.Height = 24;
            DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            DisplayGrid.Size = new System.Drawing.Size(1069, 399);
            DisplayGrid.TabIndex = 12;
            MakeAnyNecessaryChangesLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            MakeAnyNecessaryChangesLabel.BackColor = SystemColors.Control;
            MakeAnyNecessaryChangesLabel.Cursor = Cursors.Default;
            MakeAnyNecessaryChangesLabel.Font = this.Font;
            MakeAnyNecessaryChangesLabel.ForeColor = SystemColors.ControlText;
            MakeAnyNecessaryChangesLabel.Location = new System.Drawing.Point(12, 24);
            MakeAnyNecessaryChangesLabel.Name = "MakeAnyNecessaryChangesLabel";
            MakeAnyNecessaryChangesLabel.RightToLeft = RightToLeft.No;
            MakeAnyNecessaryChangesLabel.Size = new System.Drawing.Size(1069, 16);
            MakeAnyNecessaryChangesLabel.TabIndex = 2;
            MakeAnyNecessaryChangesLabel.Text = "Make any necessary changes.";
            MakeAnyNecessaryChanges2Label.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            MakeAnyNecessaryChanges2Label.BackColor = SystemColors.Control;
            MakeAnyNecessaryChanges2Label.Cursor = Cursors.Default;
            MakeAnyNecessaryChanges2Label.Font = this.Font;
            MakeAnyNecessaryChanges2Label.ForeColor = SystemColors.ControlText;
            MakeAnyNecessaryChanges2Label.Location = new System.Drawing.Point(12, 40);
            MakeAnyNecessaryChanges2Label.Name = "MakeAnyNecessaryChanges2Label";
            MakeAnyNecessaryChanges2Label.RightToLeft = RightToLeft.No;
            MakeAnyNecessaryChanges2Label.Size = new System.Drawing.Size(1069, 16);
            MakeAnyNecessaryChanges2Label.TabIndex = 3;
            MakeAnyNecessaryChanges2Label.Text = "To add additional species or antibiotics, select 'Add'.";
            CompareTheBreakpointsLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            CompareTheBreakpointsLabel.BackColor = SystemColors.Control;
            CompareTheBreakpointsLabel.Cursor = Cursors.Default;
            CompareTheBreakpointsLabel.Font = this.Font;
            CompareTheBreakpointsLabel.ForeColor = SystemColors.ControlText;
            CompareTheBreakpointsLabel.Location = new System.Drawing.Point(12, 8);
            CompareTheBreakpointsLabel.Name = "CompareTheBreakpointsLabel";
            CompareTheBreakpointsLabel.RightToLeft = RightToLeft.No;
            CompareTheBreakpointsLabel.Size = new System.Drawing.Size(1069, 16);
            CompareTheBreakpointsLabel.TabIndex = 1;
            CompareTheBreakpointsLabel.Text = "Compare the breakpoints defined by CALNEVIO to the breakpoints used in your laboratory.";
            OrganismFilter.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            OrganismFilter.AutoCompleteSource = AutoCompleteSource.ListItems;
            OrganismFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            OrganismFilter.FormattingEnabled = true;
            OrganismFilter.Location = new System.Drawing.Point(12, 77);
            OrganismFilter.Name = "OrganismFilter";
            OrganismFilter.Size = new System.Drawing.Size(256, 21);
            OrganismFilter.TabIndex = 13;
            OrganismFilterLabel.AutoSize = true;
            OrganismFilterLabel.Location = new System.Drawing.Point(12, 60);
            OrganismFilterLabel.Name = "OrganismFilterLabel";
            OrganismFilterLabel.Size = new System.Drawing.Size(51, 13);
            OrganismFilterLabel.TabIndex = 14;
            OrganismFilterLabel.Text = "Organism";
            SiteOfInfectionFilter.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            SiteOfInfectionFilter.AutoCompleteSource = AutoCompleteSource.ListItems;
            SiteOfInfectionFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            SiteOfInfectionFilter.FormattingEnabled = true;
            SiteOfInfectionFilter.Location = new System.Drawing.Point(274, 77);
            SiteOfInfectionFilter.Name = "SiteOfInfectionFilter";
            SiteOfInfectionFilter.Size = new System.Drawing.Size(185, 21);
            SiteOfInfectionFilter.TabIndex = 15;
            SiteOfInfectionLabel.AutoSize = true;
            SiteOfInfectionLabel.Location = new System.Drawing.Point(271, 60);
            SiteOfInfectionLabel.Name = "SiteOfInfectionLabel";
            SiteOfInfectionLabel.Size = new System.Drawing.Size(80, 13);
            SiteOfInfectionLabel.TabIndex = 16;
            SiteOfInfectionLabel.Text = "Site of infection";
            AbxFilterLabel.AutoSize = true;
            AbxFilterLabel.Location = new System.Drawing.Point(462, 60);
            AbxFilterLabel.Name = "AbxFilterLabel";
            AbxFilterLabel.Size = new System.Drawing.Size(50, 13);
            AbxFilterLabel.TabIndex = 18;
            AbxFilterLabel.Text = "Antibiotic";
            AbxFilter.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            AbxFilter.AutoCompleteSource = AutoCompleteSource.ListItems;
            AbxFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            AbxFilter.FormattingEnabled = true;
            AbxFilter.Location = new System.Drawing.Point(465, 77);
            AbxFilter.Name = "AbxFilter";
            AbxFilter.Size = new System.Drawing.Size(250, 21);
            AbxFilter.TabIndex = 17;
            TestMethodFilterLabel.AutoSize = true;
            TestMethodFilterLabel.Location = new System.Drawing.Point(718, 60);
            TestMethodFilterLabel.Name = "TestMethodFilterLabel";
            TestMethodFilterLabel.Size = new System.Drawing.Size(66, 13);
            TestMethodFilterLabel.TabIndex = 20;
            TestMethodFilterLabel.Text = "Test method";
            TestMethodFilter.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            TestMethodFilter.AutoCompleteSource = AutoCompleteSource.ListItems;
            TestMethodFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            TestMethodFilter.FormattingEnabled = true;
            TestMethodFilter.Location = new System.Drawing.Point(721, 77);
            TestMethodFilter.Name = "TestMethodFilter";
            TestMethodFilter.Size = new System.Drawing.Size(154, 21);
            TestMethodFilter.TabIndex = 19;
            BreakpointTypeFilterLabel.AutoSize = true;
            BreakpointTypeFilterLabel.Location = new System.Drawing.Point(878, 60);
            BreakpointTypeFilterLabel.Name = "BreakpointTypeFilterLabel";
            BreakpointTypeFilterLabel.Size = new System.Drawing.Size(81, 13);
            BreakpointTypeFilterLabel.TabIndex = 22;
            BreakpointTypeFilterLabel.Text = "Breakpoint type";
            BreakpointTypeFilter.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
            BreakpointTypeFilter.AutoCompleteSource = AutoCompleteSource.ListItems;
            BreakpointTypeFilter.DropDownStyle = ComboBoxStyle.DropDownList;
            BreakpointTypeFilter.FormattingEnabled = true;
            BreakpointTypeFilter.Location = new System.Drawing.Point(881, 77);
            BreakpointTypeFilter.Name = "BreakpointTypeFilter";
            BreakpointTypeFilter.Size = new System.Drawing.Size(154, 21);
            BreakpointTypeFilter.TabIndex = 21;
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new System.Drawing.Size(1093, 542);
            Controls.Add(BreakpointTypeFilterLabel);
            Controls.Add(BreakpointTypeFilter);
            Controls.Add(TestMethodFilterLabel);
            Controls.Add(TestMethodFilter);
            Controls.Add(AbxFilterLabel);
            Controls.Add(AbxFilter);
            Controls.Add(SiteOfInfectionLabel);
            Controls.Add(SiteOfInfectionFilter);
            Controls.Add(OrganismFilterLabel);
            Controls.Add(OrganismFilter);
            Controls.Add(Cancel_Button);
            Controls.Add(DisplayGrid);
            Controls.Add(AddButton);
            Controls.Add(DeleteButton);
            Controls.Add(OkButton);
            Controls.Add(MakeAnyNecessaryChangesLabel);
            Controls.Add(MakeAnyNecessaryChanges2Label);
            Controls.Add(CompareTheBreakpointsLabel);
            Cursor = Cursors.Default;
            Font = this.Font;
            Location = new System.Drawing.Point(9, 50);
            MinimumSize = new System.Drawing.Size(847, 500);
            Name = "OrganismSpecificBreakpoints";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Species-Specific Breakpoints";
            ((ISupportInitialize)DisplayGrid).EndInit();
            Load += LoadForm;
            ResumeLayout(false);
            PerformLayout();
        }

        internal DoubleBufferedDataGridView DisplayGrid;
        internal ComboBox OrganismFilter;
        internal Label OrganismFilterLabel;
        internal ComboBox SiteOfInfectionFilter;
        internal Label SiteOfInfectionLabel;
        internal Label AbxFilterLabel;
        internal ComboBox AbxFilter;
        internal Label TestMethodFilterLabel;
        internal ComboBox TestMethodFilter;
        internal Label BreakpointTypeFilterLabel;
        internal ComboBox BreakpointTypeFilter;
    }
}
