/*
 * Shows how a data file's field layout differs from the laboratory field definitions in
 * Globals.s_labDataFields, and lets the user fix each kind of difference. The constructor builds
 * the controls. LoadCompareFieldDefinitions then calls modDatabaseTools.FindFileDifferences to
 * fill three 1-based index arrays, builds one DataTable per non-empty kind, and calls
 * DisplayFieldDifferences to fill the rows. Every action button goes through
 * OldCentralClickHandler with a grid number: 0 adds fields, 1 removes them, 2 changes lengths.
 * That handler asks for confirmation twice and then changes the file through the Access or SQLite
 * library, or by copying every record into a new temporary DBF file. ClickHandlerFinalization then
 * swaps files, reports the outcome, recomputes the differences and either refreshes the grids or
 * closes the form. After the form closes, the caller reads the outcome through
 * RetrieveFormOptions.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.DataManipulation;
using static TorroTec.dBASE_Library;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	/// <summary>
	/// The grid number 0, 1 or 2 is used the same way in _displayGrid, _dataTables, _dataGrids, the
	/// three panels and the three action buttons, so all of them must stay in step.
	/// </summary>
	internal class CompareFileStructure : FormTemplate
    {
        private IContainer components;
        public ToolTip ToolTip1;
        public Button PrintButton;
        public Button ContinueWithDataEntryButton;
        public Button Cancel_Button;
        public Button AddFieldsToDataFileButton;
        public GroupBox AddFieldsPanel;
        public Button RemoveFieldsFromDataFileButton;
        public GroupBox RemoveFieldsPanel;
        public Button ModifyFieldLengthsInDataFileButton;
        public GroupBox ModifyLengthsPanel;
        public Label ContinueWithDataEntryInstructionLabel;
        public Label MakeAnyNecessaryChangesLabel;
        public Label RecordCountLabel;
        internal DoubleBufferedDataGridView AddFieldsDataGridView;
        internal DoubleBufferedDataGridView RemoveFieldsDataGridView;
        internal DoubleBufferedDataGridView ModifyLengthsDataGridView;
        internal Label AddFieldsLabel;
        internal Label RemoveFieldsLabel;
        internal Label ModifyLengthsLabel;

        /// <summary>
        /// Folder and file name of the data file being compared. FindFileDifferences receives both
        /// by ref, so it can replace them. The Access, SQLite and DBF paths all join the two with
        /// plain concatenation, so the folder is expected to end with a separator.
        /// </summary>
        private string _dataFilePath;
        private string _dataFileName;
        /// <summary>
        /// Becomes the answer that RetrieveFormOptions hands back. Continue and a successful
        /// modification set it true; Cancel, a declined confirmation and a failed modification set
        /// it false.
        /// </summary>
        private bool _proceedToDataEntry;
        /// <summary>
        /// The data file's own field definitions, filled by FindFileDifferences. Slot 0 is unused,
        /// and the other two index arrays point into it.
        /// </summary>
        private DataField[] _dataFileFields;
        /// <summary>
        /// Indices into Globals.s_labDataFields of laboratory fields that the data file lacks. Slot
        /// 0 is unused, so a UBound above 0 means at least one such field exists.
        /// </summary>
        private int[] _dataFileMissingLabField;
        /// <summary>
        /// Indices into _dataFileFields of data file fields that the laboratory configuration
        /// lacks. Slot 0 is unused, as in the array above.
        /// </summary>
        private int[] _labMissingDataFileField;
        /// <summary>
        /// One flag per grid saying whether its panel should be shown. DisplayFieldDifferences and
        /// HideDisabledSections only act on grids still flagged, so once a grid is cleared it is
        /// not refilled or shown again.
        /// </summary>
        private bool[] _displayGrid;

        /// <summary>
        /// Releases the designer component container (and with it the tooltip) before the base form
        /// disposes its controls.
        /// </summary>
        [DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components != null)
                components.Dispose();

            base.Dispose(Disposing);
        }

        /// <summary>
        /// Creates and positions every control and wires the events. Cancel_Button is the form's
        /// CancelButton, so Escape fires its handler. Only the length grid gets the CellValidated
        /// and DataError handlers. Load is hooked last, so HideDisabledSections runs once the
        /// constructor has already worked out which grids have rows.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            ToolTip1 = new ToolTip(components);
            PrintButton = new Button();
            ContinueWithDataEntryButton = new Button();
            Cancel_Button = new Button();
            AddFieldsPanel = new GroupBox();
            AddFieldsLabel = new Label();
            AddFieldsDataGridView = new DoubleBufferedDataGridView();
            AddFieldsToDataFileButton = new Button();
            RemoveFieldsPanel = new GroupBox();
            RemoveFieldsLabel = new Label();
            RemoveFieldsDataGridView = new DoubleBufferedDataGridView();
            RemoveFieldsFromDataFileButton = new Button();
            ModifyLengthsPanel = new GroupBox();
            ModifyLengthsLabel = new Label();
            ModifyLengthsDataGridView = new DoubleBufferedDataGridView();
            ModifyFieldLengthsInDataFileButton = new Button();
            ContinueWithDataEntryInstructionLabel = new Label();
            MakeAnyNecessaryChangesLabel = new Label();
            RecordCountLabel = new Label();
            AddFieldsPanel.SuspendLayout();
            ((ISupportInitialize)AddFieldsDataGridView).BeginInit();
            RemoveFieldsPanel.SuspendLayout();
            ((ISupportInitialize)RemoveFieldsDataGridView).BeginInit();
            ModifyLengthsPanel.SuspendLayout();
            ((ISupportInitialize)ModifyLengthsDataGridView).BeginInit();
            SuspendLayout();

            // PrintButton
            PrintButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            PrintButton.BackColor = SystemColors.Control;
            PrintButton.Cursor = Cursors.Default;
            PrintButton.Font = Font;
            PrintButton.ForeColor = SystemColors.ControlText;
            PrintButton.Location = new Point(499, 63);
            PrintButton.Name = "PrintButton";
            PrintButton.RightToLeft = RightToLeft.No;
            PrintButton.Size = new Size(224, 20);
            PrintButton.TabIndex = 17;
            PrintButton.Text = "&Print";
            PrintButton.UseVisualStyleBackColor = true;
            PrintButton.Click += PrintButton_Click;

            // ContinueWithDataEntryButton
            ContinueWithDataEntryButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ContinueWithDataEntryButton.BackColor = SystemColors.Control;
            ContinueWithDataEntryButton.Cursor = Cursors.Default;
            ContinueWithDataEntryButton.Font = Font;
            ContinueWithDataEntryButton.ForeColor = SystemColors.ControlText;
            ContinueWithDataEntryButton.Location = new Point(499, 11);
            ContinueWithDataEntryButton.Name = "ContinueWithDataEntryButton";
            ContinueWithDataEntryButton.RightToLeft = RightToLeft.No;
            ContinueWithDataEntryButton.Size = new Size(224, 20);
            ContinueWithDataEntryButton.TabIndex = 2;
            ContinueWithDataEntryButton.Text = "Continue with data &entry";
            ContinueWithDataEntryButton.UseVisualStyleBackColor = true;
            ContinueWithDataEntryButton.Click += ContinueWithDataEntryButton_Click;

            // Cancel_Button
            Cancel_Button.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Cancel_Button.BackColor = SystemColors.Control;
            Cancel_Button.Cursor = Cursors.Default;
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Font = Font;
            Cancel_Button.ForeColor = SystemColors.ControlText;
            Cancel_Button.Location = new Point(499, 37);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.RightToLeft = RightToLeft.No;
            Cancel_Button.Size = new Size(224, 20);
            Cancel_Button.TabIndex = 3;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            Cancel_Button.Click += Cancel_Button_Click;

            // AddFieldsPanel
            AddFieldsPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            AddFieldsPanel.BackColor = SystemColors.Control;
            AddFieldsPanel.Controls.Add(AddFieldsLabel);
            AddFieldsPanel.Controls.Add(AddFieldsDataGridView);
            AddFieldsPanel.Controls.Add(AddFieldsToDataFileButton);
            AddFieldsPanel.Font = Font;
            AddFieldsPanel.ForeColor = SystemColors.ControlText;
            AddFieldsPanel.Location = new Point(12, 89);
            AddFieldsPanel.Name = "AddFieldsPanel";
            AddFieldsPanel.Padding = new Padding(0);
            AddFieldsPanel.RightToLeft = RightToLeft.No;
            AddFieldsPanel.Size = new Size(711, 128);
            AddFieldsPanel.TabIndex = 4;
            AddFieldsPanel.TabStop = false;

            // AddFieldsLabel
            AddFieldsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            AddFieldsLabel.Location = new Point(3, 12);
            AddFieldsLabel.Name = "AddFieldsLabel";
            AddFieldsLabel.Size = new Size(203, 90);
            AddFieldsLabel.TabIndex = 8;
            AddFieldsLabel.Text = "The data file is missing the following fields.";

            // AddFieldsDataGridView
            AddFieldsDataGridView.AllowUserToAddRows = false;
            AddFieldsDataGridView.AllowUserToDeleteRows = false;
            AddFieldsDataGridView.AllowUserToResizeRows = false;
            AddFieldsDataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            AddFieldsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            AddFieldsDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            AddFieldsDataGridView.EditMode = DataGridViewEditMode.EditOnEnter;
            AddFieldsDataGridView.Location = new Point(236, 15);
            AddFieldsDataGridView.Name = "AddFieldsDataGridView";
            AddFieldsDataGridView.RowHeadersVisible = false;
            AddFieldsDataGridView.Size = new Size(472, 110);
            AddFieldsDataGridView.TabIndex = 7;

            // AddFieldsToDataFileButton
            AddFieldsToDataFileButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            AddFieldsToDataFileButton.BackColor = SystemColors.Control;
            AddFieldsToDataFileButton.Cursor = Cursors.Default;
            AddFieldsToDataFileButton.Font = Font;
            AddFieldsToDataFileButton.ForeColor = SystemColors.ControlText;
            AddFieldsToDataFileButton.Location = new Point(3, 105);
            AddFieldsToDataFileButton.Name = "AddFieldsToDataFileButton";
            AddFieldsToDataFileButton.RightToLeft = RightToLeft.No;
            AddFieldsToDataFileButton.Size = new Size(227, 20);
            AddFieldsToDataFileButton.TabIndex = 6;
            AddFieldsToDataFileButton.Text = "&Add fields to the data file";
            AddFieldsToDataFileButton.UseVisualStyleBackColor = true;
            AddFieldsToDataFileButton.Click += AddFieldsToDataFileButton_Click;

            // RemoveFieldsPanel
            RemoveFieldsPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            RemoveFieldsPanel.BackColor = SystemColors.Control;
            RemoveFieldsPanel.Controls.Add(RemoveFieldsLabel);
            RemoveFieldsPanel.Controls.Add(RemoveFieldsDataGridView);
            RemoveFieldsPanel.Controls.Add(RemoveFieldsFromDataFileButton);
            RemoveFieldsPanel.Font = Font;
            RemoveFieldsPanel.ForeColor = SystemColors.ControlText;
            RemoveFieldsPanel.Location = new Point(12, 223);
            RemoveFieldsPanel.Name = "RemoveFieldsPanel";
            RemoveFieldsPanel.Padding = new Padding(0);
            RemoveFieldsPanel.RightToLeft = RightToLeft.No;
            RemoveFieldsPanel.Size = new Size(711, 114);
            RemoveFieldsPanel.TabIndex = 7;
            RemoveFieldsPanel.TabStop = false;

            // RemoveFieldsLabel
            RemoveFieldsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            RemoveFieldsLabel.Location = new Point(3, 12);
            RemoveFieldsLabel.Name = "RemoveFieldsLabel";
            RemoveFieldsLabel.Size = new Size(203, 76);
            RemoveFieldsLabel.TabIndex = 11;
            RemoveFieldsLabel.Text = "The laboratory configuration is missing the following fields.";

            // RemoveFieldsDataGridView
            RemoveFieldsDataGridView.AllowUserToAddRows = false;
            RemoveFieldsDataGridView.AllowUserToDeleteRows = false;
            RemoveFieldsDataGridView.AllowUserToResizeRows = false;
            RemoveFieldsDataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            RemoveFieldsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            RemoveFieldsDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            RemoveFieldsDataGridView.EditMode = DataGridViewEditMode.EditOnEnter;
            RemoveFieldsDataGridView.Location = new Point(236, 15);
            RemoveFieldsDataGridView.Name = "RemoveFieldsDataGridView";
            RemoveFieldsDataGridView.RowHeadersVisible = false;
            RemoveFieldsDataGridView.Size = new Size(472, 97);
            RemoveFieldsDataGridView.TabIndex = 10;

            // RemoveFieldsFromDataFileButton
            RemoveFieldsFromDataFileButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            RemoveFieldsFromDataFileButton.BackColor = SystemColors.Control;
            RemoveFieldsFromDataFileButton.Cursor = Cursors.Default;
            RemoveFieldsFromDataFileButton.Font = Font;
            RemoveFieldsFromDataFileButton.ForeColor = SystemColors.ControlText;
            RemoveFieldsFromDataFileButton.Location = new Point(3, 91);
            RemoveFieldsFromDataFileButton.Name = "RemoveFieldsFromDataFileButton";
            RemoveFieldsFromDataFileButton.RightToLeft = RightToLeft.No;
            RemoveFieldsFromDataFileButton.Size = new Size(227, 20);
            RemoveFieldsFromDataFileButton.TabIndex = 9;
            RemoveFieldsFromDataFileButton.Text = "&Remove fields from the data file";
            RemoveFieldsFromDataFileButton.UseVisualStyleBackColor = true;
            RemoveFieldsFromDataFileButton.Click += RemoveFieldsFromDataFileButton_Click;

            // ModifyLengthsPanel
            ModifyLengthsPanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ModifyLengthsPanel.BackColor = SystemColors.Control;
            ModifyLengthsPanel.Controls.Add(ModifyLengthsLabel);
            ModifyLengthsPanel.Controls.Add(ModifyLengthsDataGridView);
            ModifyLengthsPanel.Controls.Add(ModifyFieldLengthsInDataFileButton);
            ModifyLengthsPanel.Font = Font;
            ModifyLengthsPanel.ForeColor = SystemColors.ControlText;
            ModifyLengthsPanel.Location = new Point(12, 343);
            ModifyLengthsPanel.Name = "ModifyLengthsPanel";
            ModifyLengthsPanel.Padding = new Padding(0);
            ModifyLengthsPanel.RightToLeft = RightToLeft.No;
            ModifyLengthsPanel.Size = new Size(711, 131);
            ModifyLengthsPanel.TabIndex = 10;
            ModifyLengthsPanel.TabStop = false;

            // ModifyLengthsLabel
            ModifyLengthsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            ModifyLengthsLabel.Location = new Point(3, 12);
            ModifyLengthsLabel.Name = "ModifyLengthsLabel";
            ModifyLengthsLabel.Size = new Size(203, 92);
            ModifyLengthsLabel.TabIndex = 14;
            ModifyLengthsLabel.Text = "The fields do not have the same length.";

            // ModifyLengthsDataGridView
            ModifyLengthsDataGridView.AllowUserToAddRows = false;
            ModifyLengthsDataGridView.AllowUserToDeleteRows = false;
            ModifyLengthsDataGridView.AllowUserToResizeRows = false;
            ModifyLengthsDataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ModifyLengthsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            ModifyLengthsDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            ModifyLengthsDataGridView.EditMode = DataGridViewEditMode.EditOnEnter;
            ModifyLengthsDataGridView.Location = new Point(236, 15);
            ModifyLengthsDataGridView.Name = "ModifyLengthsDataGridView";
            ModifyLengthsDataGridView.RowHeadersVisible = false;
            ModifyLengthsDataGridView.Size = new Size(472, 113);
            ModifyLengthsDataGridView.TabIndex = 13;
            ModifyLengthsDataGridView.CellValidated += ValidateNumericResponseConstraints;
            ModifyLengthsDataGridView.DataError += HandleInvalidNumericResponseForFieldLengths;

            // ModifyFieldLengthsInDataFileButton
            ModifyFieldLengthsInDataFileButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            ModifyFieldLengthsInDataFileButton.BackColor = SystemColors.Control;
            ModifyFieldLengthsInDataFileButton.Cursor = Cursors.Default;
            ModifyFieldLengthsInDataFileButton.Font = Font;
            ModifyFieldLengthsInDataFileButton.ForeColor = SystemColors.ControlText;
            ModifyFieldLengthsInDataFileButton.Location = new Point(3, 107);
            ModifyFieldLengthsInDataFileButton.Name = "ModifyFieldLengthsInDataFileButton";
            ModifyFieldLengthsInDataFileButton.RightToLeft = RightToLeft.No;
            ModifyFieldLengthsInDataFileButton.Size = new Size(227, 20);
            ModifyFieldLengthsInDataFileButton.TabIndex = 12;
            ModifyFieldLengthsInDataFileButton.Text = "&Modify the lengths in the data file";
            ModifyFieldLengthsInDataFileButton.UseVisualStyleBackColor = true;
            ModifyFieldLengthsInDataFileButton.Click += ModifyFieldLengthsInDataFileButton_Click;

            // ContinueWithDataEntryInstructionLabel
            ContinueWithDataEntryInstructionLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            ContinueWithDataEntryInstructionLabel.BackColor = SystemColors.Control;
            ContinueWithDataEntryInstructionLabel.Cursor = Cursors.Default;
            ContinueWithDataEntryInstructionLabel.Font = Font;
            ContinueWithDataEntryInstructionLabel.ForeColor = SystemColors.ControlText;
            ContinueWithDataEntryInstructionLabel.Location = new Point(8, 23);
            ContinueWithDataEntryInstructionLabel.Name = "ContinueWithDataEntryInstructionLabel";
            ContinueWithDataEntryInstructionLabel.RightToLeft = RightToLeft.No;
            ContinueWithDataEntryInstructionLabel.Size = new Size(485, 21);
            ContinueWithDataEntryInstructionLabel.TabIndex = 1;
            ContinueWithDataEntryInstructionLabel.Text = "Select 'Continue with data entry' when you want to continue.";

            // MakeAnyNecessaryChangesLabel
            MakeAnyNecessaryChangesLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            MakeAnyNecessaryChangesLabel.BackColor = SystemColors.Control;
            MakeAnyNecessaryChangesLabel.Cursor = Cursors.Default;
            MakeAnyNecessaryChangesLabel.Font = Font;
            MakeAnyNecessaryChangesLabel.ForeColor = SystemColors.ControlText;
            MakeAnyNecessaryChangesLabel.Location = new Point(9, 6);
            MakeAnyNecessaryChangesLabel.Name = "MakeAnyNecessaryChangesLabel";
            MakeAnyNecessaryChangesLabel.RightToLeft = RightToLeft.No;
            MakeAnyNecessaryChangesLabel.Size = new Size(484, 16);
            MakeAnyNecessaryChangesLabel.TabIndex = 0;
            MakeAnyNecessaryChangesLabel.Text = "Make any necessary changes.";

            // RecordCountLabel
            RecordCountLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            RecordCountLabel.BackColor = SystemColors.Control;
            RecordCountLabel.Cursor = Cursors.Default;
            RecordCountLabel.Font = Font;
            RecordCountLabel.ForeColor = SystemColors.ControlText;
            RecordCountLabel.Location = new Point(12, 487);
            RecordCountLabel.Name = "RecordCountLabel";
            RecordCountLabel.RightToLeft = RightToLeft.No;
            RecordCountLabel.Size = new Size(711, 14);
            RecordCountLabel.TabIndex = 13;
            RecordCountLabel.Text = "Number of records";

            // CompareFileStructure
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            BackColor = SystemColors.Control;
            CancelButton = Cancel_Button;
            ClientSize = new Size(735, 509);
            Controls.Add(ModifyLengthsPanel);
            Controls.Add(AddFieldsPanel);
            Controls.Add(RemoveFieldsPanel);
            Controls.Add(PrintButton);
            Controls.Add(ContinueWithDataEntryButton);
            Controls.Add(Cancel_Button);
            Controls.Add(ContinueWithDataEntryInstructionLabel);
            Controls.Add(MakeAnyNecessaryChangesLabel);
            Controls.Add(RecordCountLabel);
            Cursor = Cursors.Default;
            FormBorderStyle = FormBorderStyle.Sizable;
            Location = new Point(4, 45);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "CompareFileStructure";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Data file structure";
            AddFieldsPanel.ResumeLayout(false);
            ((ISupportInitialize)AddFieldsDataGridView).EndInit();
            RemoveFieldsPanel.ResumeLayout(false);
            ((ISupportInitialize)RemoveFieldsDataGridView).EndInit();
            ModifyLengthsPanel.ResumeLayout(false);
            ((ISupportInitialize)ModifyLengthsDataGridView).EndInit();
            Load += FrmCompareFieldDefinitions_Load;
            ResumeLayout(false);
        }

		/// <summary>
		/// Two rows by n columns, with column 0 unused. Row 0 holds the index into _dataFileFields
		/// and row 1 the index into s_labDataFields of a field whose lengths differ. The initial
		/// 1-by-1 array has UBound(…, 2) = 0, which reads as "no length differences" until
		/// FindFileDifferences replaces it.
		/// </summary>
		private int[,] _differentFieldLengths = new int[1, 1];
        /// <summary>
        /// One table per grid number. An entry stays null for a grid that was empty at load, which
        /// is safe only because every reader first checks _displayGrid for that index.
        /// </summary>
        private readonly DataTable[] _dataTables = new DataTable[3];
        /// <summary>
        /// Filled in LoadCompareFieldDefinitions in the order add, remove, modify, so list position
        /// matches grid number. Adding in any other order would bind tables to the wrong grids.
        /// </summary>
        private readonly List<DoubleBufferedDataGridView> _dataGrids = new List<DoubleBufferedDataGridView>();
        /// <summary>
        /// Holds the report text between building and printing. PrintFieldDiscrepancies replaces it
        /// on each call.
        /// </summary>
        private StringBuilder _sb = new StringBuilder();

		/// <summary>
		/// InitializeComponent must run first: LoadCompareFieldDefinitions adds the grid controls
		/// to _dataGrids and binds tables to them, and those controls would otherwise still be
		/// null.
		/// </summary>
		public CompareFileStructure(string filePath, string fileName)
		{
			InitializeComponent();
            LoadCompareFieldDefinitions(ref filePath, ref fileName);
		}

        /// <summary>
        /// Replaces the designer's English captions with resource strings. The texts match the
        /// designer texts one for one, so adding a control caption means updating both places.
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Initialize UI elements internationally
            AddFieldsLabel.Text = Resources.TheDataFileIsMissingTheFollowingFields;
            RemoveFieldsLabel.Text = Resources.TheLaboratoryConfigurationIsMissingTheFollowingFields;
            ModifyLengthsLabel.Text = Resources.TheFieldsDoNotHaveTheSameLength;

            PrintButton.Text = Resources.Print1;
            ContinueWithDataEntryButton.Text = Resources.ContinueWithDataEntry1;
            Cancel_Button.Text = Resources.Cancel1;
            AddFieldsToDataFileButton.Text = Resources.AddFieldsToTheDataFile1;
            RemoveFieldsFromDataFileButton.Text = Resources.RemoveFieldsFromTheDataFile1;
            ModifyFieldLengthsInDataFileButton.Text = Resources.ModifyTheLengthsInTheDataFile1;
            ContinueWithDataEntryInstructionLabel.Text = Resources.SelectContinueWithDataEntryWhenYouWantToContinue;
            MakeAnyNecessaryChangesLabel.Text = Resources.MakeAnyNecessaryChanges;
            RecordCountLabel.Text = Resources.NumberOfRecords;

            Text = Resources.DataFileStructure;
        }

        /// <summary>
        /// Rebuilds the rows of every grid still flagged in _displayGrid from the current index
        /// arrays. Each row starts ticked, and a grid that ends up with no rows is unflagged.
        /// </summary>
        private void DisplayFieldDifferences()
        {
            var orderList = new Collection();
            var labFields = Array.Empty<DataField>();

            // The lookup of laboratory database descriptions is needed only by the remove grid
            // (case 1), so it is read only when that list is non-empty. Otherwise labFields stays
            // empty and case 1 has no rows to index it with.
            if (Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1) > 0)
            {
                // Crosswalk: Laboratory DB -> S_NDataFields
                modDatabaseTools.ReadDataFieldNames(ref orderList, ref labFields);
            }

            // Display contents of specified grids:
            for (int index = 0; index <= 2; index++)
            {
                // Clearing before refilling matters because ClickHandlerFinalization calls this
                // again after each change. Without it, rows from the previous comparison would
                // stay on screen.
                if (_displayGrid[index])
                {
                    // Clear prior contents of specified grid:
                    _dataTables[index].Rows.Clear();

                    // Process specified grid:
                    switch (index)
                    {
                        // Row r of the table matches entry r of _dataFileMissingLabField because
                        // rows are added in array order from index 1. OldCentralClickHandler
                        // relies on this when it counts rows to find the field again.
                        case 0:
                            // Add missing fields on laboratory configuration to data file:
                            for (int row = 1, loopTo = Microsoft.VisualBasic.Information.UBound(_dataFileMissingLabField, 1); row <= loopTo; row++)
                            {
                                DataRow newRow = _dataTables[index].NewRow();
                                // The column was created as "AddRemove". DataTable column lookup
                                // by name falls back to a case-insensitive match, so "ADDREMOVE"
                                // still resolves.
                                newRow["ADDREMOVE"] = true;

                                // Description(s) for Standard Fields
                                newRow["DESCRIPT"] = TorroTec.DynamicTranslator.DataField(Globals.s_labDataFields[_dataFileMissingLabField[row]].Description);
                                newRow["FIELDNAME"] = Globals.s_labDataFields[_dataFileMissingLabField[row]].dbName;

                                _dataTables[index].Rows.Add(newRow);
                            }

                            // Remove empty grid from display:
                            _displayGrid[index] = _dataTables[index].Rows.Count > 0;
                            break;

                        // Lists data file fields unknown to the laboratory configuration. The
                        // description comes from the laboratory database field list rather than
                        // from s_labDataFields, since these fields are not in the configuration.
                        case 1:
                            // Remove fields from data file that are not in the laboratory configuration:
                            for (int row = 1, loopTo1 = Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1); row <= loopTo1; row++)
                            {
                                DataRow newRow = _dataTables[index].NewRow();
                                newRow["ADDREMOVE"] = true;
                                // The field's name is looked up in orderList, the returned text is
                                // converted with Val and rounded to a whole number, and that
                                // number is used as a position in labFields. The description found
                                // there is null-guarded and translated.
                                string description = TorroTec.DynamicTranslator.DataField(DatabaseHelper.NullSafeString(labFields[(int)Math.Round(Microsoft.VisualBasic.Conversion.Val(modDatabaseTools.GetCollectionItem(orderList, _dataFileFields[_labMissingDataFileField[row]].dbName, "0")))].Description));
                                // When no description is found, the raw field name is shown
                                // instead, so the Description column is never blank.
                                if (string.IsNullOrEmpty(description))
                                    description = _dataFileFields[_labMissingDataFileField[row]].dbName;

                                newRow["DESCRIPT"] = description;
                                newRow["FIELDNAME"] = _dataFileFields[_labMissingDataFileField[row]].dbName;
                                _dataTables[index].Rows.Add(newRow);
                            }

                            // Remove empty grid from display:
                            _displayGrid[index] = _dataTables[index].Rows.Count > 0;
                            break;

                        // Each row pairs the data file's current length with the laboratory length
                        // for the same field, taken from the two rows of _differentFieldLengths.
                        case 2:
                            // Modify field lengths that differ between data file and laboratory configuration:
                            for (int row = 1, loopTo2 = Microsoft.VisualBasic.Information.UBound(_differentFieldLengths, 2); row <= loopTo2; row++)
                            {
                                DataRow newRow = _dataTables[index].NewRow();
                                newRow["MODIFY"] = true;

                                // Description(s) for Standard Fields
                                newRow["DESCRIPT"] = TorroTec.DynamicTranslator.DataField(Globals.s_labDataFields[_differentFieldLengths[1, row]].Description);
                                newRow["FILELENGTH"] = _dataFileFields[_differentFieldLengths[0, row]].dbLength;
                                newRow["LABLENGTH"] = Globals.s_labDataFields[_differentFieldLengths[1, row]].dbLength;
                                _dataTables[index].Rows.Add(newRow);
                            }

                            // Remove empty grid from display:
                            _displayGrid[index] = _dataTables[index].Rows.Count > 0;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Builds a plain-text report of the three kinds of difference and sends it straight to the
        /// printer. Columns are padded to fixed widths for the monospaced font set further down.
        /// The report reads the index arrays, not the grid check boxes, so every difference is
        /// printed whether or not its row is ticked.
        /// </summary>
        private void PrintFieldDiscrepancies()
        {
            int row;
            Collection orderList;
            var labFields = Array.Empty<DataField>();
            string labFieldName = string.Empty;
            string labFieldDescription = string.Empty;

            try
            {
                orderList = new Collection();
                // Gives the lookup array a single empty slot before the optional read below fills
                // it.
                labFields = new DataField[1];

                if (Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1) > 0)
                {
                    // Crosswalk: Laboratory DB -> S_NDataFields
                    modDatabaseTools.ReadDataFieldNames(ref orderList, ref labFields);
                }

                _sb = new StringBuilder();
                // Three tabs push the timestamp toward the right. The format gives day,
                // abbreviated month name, four-digit year and 24-hour time.
                _sb.Append("\t\t\t" + DateTime.Now.ToInvarientString("d-MMM-yyyy   HH:mm"));
                _sb.AppendLine();
                _sb.Append(Resources.Laboratory + " = " + Globals.Laboratory.LaboratoryName);

                if (Microsoft.VisualBasic.Information.UBound(_dataFileMissingLabField, 1) > 0)
                {
                    _sb.AppendLine();
                    _sb.AppendLine();
                    _sb.Append(Resources.TheDataFileIsMissingTheFollowingFields);
                    _sb.AppendLine();
                    // Left(text + Space(20), 20) pads or cuts a value to exactly 20 characters. A
                    // 9-character heading gets 11 spaces; a 25-character one loses its last 5.
                    // This keeps the tab-separated columns lined up.
                    _sb.Append(Microsoft.VisualBasic.Strings.Left(Resources.FieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Resources.FieldDescription);
                    _sb.AppendLine();
                    for (row = 1; row <= Microsoft.VisualBasic.Information.UBound(_dataFileMissingLabField, 1); row++)
                    {
                        labFieldName = Globals.s_labDataFields[_dataFileMissingLabField[row]].dbName;
                        labFieldDescription = DynamicTranslator.DataField(Globals.s_labDataFields[_dataFileMissingLabField[row]].Description);
                        _sb.Append(Microsoft.VisualBasic.Strings.Left(labFieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Microsoft.VisualBasic.Strings.Left(labFieldDescription + Microsoft.VisualBasic.Strings.Space(50), 50));
                        _sb.AppendLine();
                    }
                }

                if (Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1) > 0)
                {
                    _sb.AppendLine();
                    _sb.Append(Resources.TheLaboratoryConfigurationIsMissingTheFollowingFields);
                    _sb.AppendLine();
                    _sb.Append(Microsoft.VisualBasic.Strings.Left(Resources.FieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Microsoft.VisualBasic.Strings.Left(Resources.FieldDescription + Microsoft.VisualBasic.Strings.Space(30), 30));
                    _sb.AppendLine();
                    for (row = 1; row <= Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1); row++)
                    {
                        labFieldName = _dataFileFields[_labMissingDataFileField[row]].dbName;
                        // Uses the same orderList-to-labFields lookup as DisplayFieldDifferences
                        // case 1, with the field name as fallback, so the printout and the screen
                        // agree.
                        labFieldDescription = DynamicTranslator.DataField(labFields[(int)Math.Round(Microsoft.VisualBasic.Conversion.Val(modDatabaseTools.GetCollectionItem(orderList, _dataFileFields[_labMissingDataFileField[row]].dbName, "0")))].Description);
                        if (string.IsNullOrEmpty(labFieldDescription))
                            labFieldDescription = _dataFileFields[_labMissingDataFileField[row]].dbName;

                        _sb.Append(Microsoft.VisualBasic.Strings.Left(labFieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Microsoft.VisualBasic.Strings.Left(labFieldDescription + Microsoft.VisualBasic.Strings.Space(50), 50));
                        _sb.AppendLine();
                    }
                }

                if (Microsoft.VisualBasic.Information.UBound(_differentFieldLengths, 2) > 0)
                {
                    _sb.AppendLine();
                    _sb.Append(Resources.TheFieldsDoNotHaveTheSameLength);
                    _sb.AppendLine();
                    _sb.Append(Microsoft.VisualBasic.Strings.Left(Resources.FieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Microsoft.VisualBasic.Strings.Left(Resources.FieldDescription + Microsoft.VisualBasic.Strings.Space(30), 30) + "\t" + Microsoft.VisualBasic.Strings.Left(Resources.DataFile + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Resources.Laboratory);
                    _sb.AppendLine();
                    for (row = 1; row <= Microsoft.VisualBasic.Information.UBound(_differentFieldLengths, 2); row++)
                    {
                        labFieldName = Globals.s_labDataFields[_differentFieldLengths[1, row]].dbName;
                        labFieldDescription = DynamicTranslator.DataField(Globals.s_labDataFields[_differentFieldLengths[1, row]].Description);
                        int filelength = _dataFileFields[_differentFieldLengths[0, row]].dbLength;
                        int lablength = Globals.s_labDataFields[_differentFieldLengths[1, row]].dbLength;
                        // Each length is padded to 20 characters after three extra spaces, which
                        // puts the two numbers under the "data file" and "laboratory" headings
                        // written just above.
                        _sb.Append(Microsoft.VisualBasic.Strings.Left(labFieldName + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t" + Microsoft.VisualBasic.Strings.Left(labFieldDescription + Microsoft.VisualBasic.Strings.Space(30), 30) + "\t   " + Microsoft.VisualBasic.Strings.Left(filelength + Microsoft.VisualBasic.Strings.Space(20), 20) + "\t   " + lablength);
                        _sb.AppendLine();
                    }
                }

                // Initialize report font:
                using (var lcf = new Font("Courier New", 8))
                using (var lcpd = new PrintDocument())
                {
                    // The text is split on form feed characters to make pages for PrintHelper.
                    // This method adds no form feed itself, so the report goes to PrintHelper as
                    // one chunk. Courier New is monospaced, which keeps the space padding aligned.
                    var oPrintHelper = new PrintHelper(lcf, _sb.ToString().Split('\u000C'));

                    // Send report to printer:
                    lcpd.PrintPage += oPrintHelper.Print_This_Page;
					// The print-finished handler is attached only when not in batch mode.
					if (!Globals.s_batchMode)
						lcpd.EndPrint += PrintLibrary.PrintCompleted_EventHandler;

                    lcpd.Print();
                }

                return;
            }
            finally
            {
                // In finally so the arrow cursor comes back even if building or printing the
                // report throws.
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Marks that data entry may go ahead and closes the form. The caller picks the flag up
        /// through RetrieveFormOptions.
        /// </summary>
        private void ContinueWithDataEntryButton_Click(object s, EventArgs e)
        {
            _proceedToDataEntry = true;
            Close();
        }

        private void Cancel_Button_Click(object s, EventArgs e)
        {
            _proceedToDataEntry = false;
            Close();
        }

        /// <summary>
        /// Prints and then closes without changing _proceedToDataEntry, so the caller sees whatever
        /// an earlier modification left in it (false if none).
        /// </summary>
        private void PrintButton_Click(object s, EventArgs e)
        {
            PrintFieldDiscrepancies();
            Close();
        }

        /// <summary>
        /// The argument is the grid number: 0 selects the add-fields path in
        /// OldCentralClickHandler.
        /// </summary>
        private void AddFieldsToDataFileButton_Click(object s, EventArgs e)
        {
            OldCentralClickHandler(0);
        }

        /// <summary>
        /// The argument is the grid number: 1 selects the remove-fields path.
        /// </summary>
        private void RemoveFieldsFromDataFileButton_Click(object s, EventArgs e)
        {
            OldCentralClickHandler(1);
        }

        /// <summary>
        /// The argument is the grid number: 2 selects the length-change path.
        /// </summary>
        private void ModifyFieldLengthsInDataFileButton_Click(object s, EventArgs e)
        {
            OldCentralClickHandler(2);
        }

        /// <summary>
        /// Runs one of the three structural changes, chosen by grid number, on the rows the user
        /// left ticked. The change uses the Access library, the SQLite library, or, for any other
        /// file, a full copy into a temporary DBF file with the new structure. Every path that gets
        /// past both confirmations ends in ClickHandlerFinalization.
        /// </summary>
        private void OldCentralClickHandler(int index)
        {
            var i = 0;
            int recordCount = 0;
            string temporaryFileName = string.Empty;
            var outputDataFields = Array.Empty<DataField>();
            // Counts output fields as they are placed from slot 1 up. It starts at 0, which the
            // remove path below relies on because it never resets it.
            int outcount = 0;
            // counter for array that will be put on dbf
            var modificationSucceeded = false;
            string message = string.Empty;

            switch (index)
            {
                case 0:
                    message = Resources.DoYouWantToAddTheMissingFieldsToTheDataFile;
                    break;
                case 1:
                    message = Resources.DoYouWantToRemoveTheFieldsFromTheDataFile;
                    // The remove and length paths add a data-loss warning, since both can drop
                    // stored values.
                    message = message + "\r\r" + Resources.Warning + "   " + Resources.YouWillLoseAllInformationSavedInTheDeletedFields;
                    break;
                case 2:
                    message = Resources.DoYouWantToModifyTheLengthsOfTheFieldsInTheDataFile;
                    message = message + "\r\r" + Resources.Warning + "   " + Resources.IfYouShortenAFieldYouMayLoseInformationSavedInThoseFields;
                    break;
            }

            // DefaultButton2 makes Cancel the default, so pressing Enter by accident does not go
            // ahead. The same message is then asked a second time as warning #2.
            MsgBoxResult warning1 = Interaction.MsgBox(Resources.Warning + ": #1" + "\r\r" + message, MsgBoxStyle.OkCancel | MsgBoxStyle.Question | MsgBoxStyle.DefaultButton2);

            if (warning1 == MsgBoxResult.Cancel)
            {
                // Cancelling returns without calling ClickHandlerFinalization, so nothing changes
                // on disk and the grids stay as they are.
                _proceedToDataEntry = false;
                return;
            }
            else if (warning1 == MsgBoxResult.Ok)
            {
                MsgBoxResult warning2 = Interaction.MsgBox(Resources.Warning + ": #2" +  "\r\r" + message, MsgBoxStyle.OkCancel | MsgBoxStyle.Question | MsgBoxStyle.DefaultButton2);

                if (warning2 == MsgBoxResult.Cancel)
                {
                    _proceedToDataEntry = false;
                    return;
                }
                else if (warning2 == MsgBoxResult.Ok)
                {
                    if (_dataFileName.IsAccess())
                    {
                        switch (index)
                        {
                            case 0: // Process Add Fields operation:
                                var addFieldsList = new List<DataField>();
                                i = 0;
                                // The counter i turns the table row position into the matching
                                // 1-based index into _dataFileMissingLabField. DataTable.Rows
                                // keeps insertion order even if the grid view is sorted.
                                foreach (DataRow row in _dataTables[0].Rows)
                                {
                                    i++;
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                        addFieldsList.Add(Globals.s_labDataFields[_dataFileMissingLabField[i]]);
                                }

                                // Nothing is sent to the library when no row is ticked, and
                                // modificationSucceeded stays false, so finalization reports that
                                // no change was made.
                                if (addFieldsList.Count > 0)
                                {
                                    AccessManipulationLibrary.AddFieldsToTable(_dataFilePath + _dataFileName, DatabaseHelper.IsolatesTableName, addFieldsList);
                                    modificationSucceeded = true;
                                }

                                break;
                            case 1: // Process Remove Fields operation:
                                var deleteFieldsList = new List<string>();
                                i = 0;
                                foreach (DataRow row in _dataTables[1].Rows)
                                {
                                    i++;
                                    // Removal uses the field name stored in the row itself, so no
                                    // index lookup is needed here.
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                        deleteFieldsList.Add(Convert.ToString(row["FIELDNAME"]));
                                }

                                if (deleteFieldsList.Count > 0)
                                {
                                    AccessManipulationLibrary.RemoveFieldsFromTable(_dataFilePath + _dataFileName, DatabaseHelper.IsolatesTableName, deleteFieldsList);
                                    modificationSucceeded = true;
                                }

                                break;
                            case 2: // Process Modify Fields operation:
                                var modifyFieldsList = new List<DataField>();
                                i = 0;
                                foreach (DataRow row in _dataTables[2].Rows)
                                {
                                    i++;
                                    if (Convert.ToBoolean(row["MODIFY"]))
                                        modifyFieldsList.Add(Globals.s_labDataFields[_differentFieldLengths[1, i]]);
                                }

                                if (modifyFieldsList.Count > 0)
                                {
                                    // The wait cursor is shown only around the length change.
                                    Cursor = Cursors.WaitCursor;
                                    AccessManipulationLibrary.ModifyTextFieldLengths(_dataFilePath + _dataFileName, DatabaseHelper.IsolatesTableName, modifyFieldsList);
                                    modificationSucceeded = true;
                                    Cursor = Cursors.Arrow;
                                }

                                break;
                        }
                    }
                    else if (_dataFileName.IsSQLite())
                    {
                        switch (index)
                        {
                            case 0: // Process Add Fields operation:
                                var addFieldsList = new List<DataField>();
                                i = 0;
                                foreach (DataRow row in _dataTables[0].Rows)
                                {
                                    i++;
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                        addFieldsList.Add(Globals.s_labDataFields[_dataFileMissingLabField[i]]);
                                }

                                if (addFieldsList.Count > 0)
                                {
                                    SQLite_Database.AddFieldsToTable(_dataFilePath + _dataFileName, DatabaseHelper.IsolatesTableName, addFieldsList);
                                    modificationSucceeded = true;
                                }

                                break;
                            case 1: // Process Remove Fields operation:
                                var deleteFieldsList = new List<string>();
                                i = 0;
                                foreach (DataRow row in _dataTables[1].Rows)
                                {
                                    i++;
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                        deleteFieldsList.Add(Convert.ToString(row["FIELDNAME"]));
                                }

                                if (deleteFieldsList.Count > 0)
                                {
                                    SQLite_Database.RemoveFieldsFromTable(_dataFilePath + _dataFileName, DatabaseHelper.IsolatesTableName, deleteFieldsList);
                                    modificationSucceeded = true;
                                }

                                break;
                        }
                    }
                    else
                    {
                        var inputFields = new DataField[1];

                        // Reads the data file's current field list into inputFields (1-based) and
                        // its record count. The arrays below are sized UBound + 1 so they can be
                        // indexed by the same field numbers.
                        ManipulationLibrary.GetFileStructure(_dataFilePath, _dataFileName, ref inputFields, ref recordCount, Globals.s_labDataFields);

                        // Copy df() to outputField(). Change order and/or remove data as needed:
                        var removeField = new bool[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];
                        var newlength = new int[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];

                        switch (index)
                        { // Process user rearrangement of isolate file structure:
                            case 0: // Handle "Add Fields" grid:
                                // Sized for every laboratory field, filled from slot 1 with only
                                // the ticked rows, then cut to outcount + 1 so slot 0 stays empty.
                                // Example: 3 ticked rows leave an array of length 4.
                                var additionalFields = new DataField[Microsoft.VisualBasic.Information.UBound(Globals.s_labDataFields, 1) + 1];
                                var j = 0;

                                outcount = 0;
                                foreach (DataRow row in _dataTables[0].Rows)
                                {
                                    j++;
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                    {
                                        outcount++;
                                        additionalFields[outcount] = Globals.s_labDataFields[_dataFileMissingLabField[j]];
                                    }
                                }

                                System.Array.Resize(ref additionalFields, outcount + 1);

                                // Crosswalk: Data file + laboratory database -> output fields
                                if (!modDatabaseTools.MergeFieldDefinitions(ref inputFields, ref additionalFields, ref outputDataFields))
                                {
                                    modificationSucceeded = false;
                                    ClickHandlerFinalization(modificationSucceeded, temporaryFileName, index);
                                    return;
                                }

                                break;
                            case 1: // Handle "Remove Fields" grid:
                                j = 0;
                                foreach (System.Data.DataRow row in _dataTables[1].Rows)
                                {
                                    j++;
                                    // Flags are kept by data file field number, taken from
                                    // _labMissingDataFileField, so the copy loop below can test
                                    // each input field directly.
                                    if (Convert.ToBoolean(row["ADDREMOVE"]))
                                        removeField[_labMissingDataFileField[j]] = true;
                                }

                                outputDataFields = new DataField[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];
                                var loopTo4 = Microsoft.VisualBasic.Information.UBound(inputFields, 1);
                                // Copies the fields that are kept and closes the gaps. Example:
                                // with 5 input fields and field 2 removed, fields 1, 3, 4 and 5
                                // land in slots 1 to 4, and the array is cut to length 5.
                                for (i = 1; i <= loopTo4; i++)
                                {
                                    if (!removeField[i])
                                    {
                                        outcount++;
                                        outputDataFields[outcount] = inputFields[i];
                                    }
                                }

                                System.Array.Resize(ref outputDataFields, outcount + 1);
                                break;
                            case 2: // Handle "Modify Lengths" grid:
                                j = 0;
                                newlength = new int[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];
                                // Here removeField means "length changes" rather than "remove".
                                // Both arrays are indexed by data file field number, and newlength
                                // takes the laboratory length.
                                removeField = new bool[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];

                                foreach (System.Data.DataRow row in _dataTables[2].Rows)
                                {
                                    j++;
                                    if (Convert.ToBoolean(row["MODIFY"]))
                                    {
                                        removeField[_differentFieldLengths[0, j]] = true;
                                        newlength[_differentFieldLengths[0, j]] = Globals.s_labDataFields[_differentFieldLengths[1, j]].dbLength;
                                    }
                                }

                                outputDataFields = new DataField[Microsoft.VisualBasic.Information.UBound(inputFields, 1) + 1];
                                var loopTo5 = Microsoft.VisualBasic.Information.UBound(inputFields, 1);
                                // Field order and count stay the same on this path. Only the
                                // flagged entries get the laboratory length.
                                for (i = 1; i <= loopTo5; i++)
                                {
                                    outputDataFields[i] = inputFields[i];
                                    if (removeField[i])
                                        outputDataFields[i].dbLength = newlength[i];
                                }

                                break;
                        }

                        // Proceed with change:
                        temporaryFileName = ManipulationLibrary.GetTempFileName(Globals.TemporaryFilesPath, "DBF");
                        var oChanges = ManipulationLibrary.ConvertDataFieldRepresentation(outputDataFields);

                        // The writer creates the temporary file with the new structure, and the
                        // reader walks the original file. Both use the OEM encoding for the
                        // laboratory's country code, so text bytes are read and written the same
                        // way.
                        using (var writer = new Writer(temporaryFileName, oChanges, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                        using (var reader = new TorroTec.dBASE_Library.Reader(_dataFilePath + _dataFileName, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                        {
                            i = 0;
                            var row = reader.GetNextRecord();
                            while (row != null)
                            {
                                i++;
                                // Every record of the original file is handed to the writer. The
                                // counter i is reused here to count records for the label below.
                                writer.UpdateOrAppendRecord(true, row);

                                row = reader.GetNextRecord();
                            }

                            RecordCountLabel.Text = $"{Resources.NumberOfIsolates} = {i}";

                            // Set only once the copy loop has finished. If anything throws first,
                            // the flag is never set and the temporary file is not moved over the
                            // original.
                            modificationSucceeded = true;
                        }
                    }
                }
            }

            ClickHandlerFinalization(modificationSucceeded, temporaryFileName, index);
        }

        /// <summary>
        /// Process the shared operations for the three operations that allow user to relieve difference between data file and laboratory configuration
        /// </summary>
        /// <param name="modificationSucceeded"></param>
        /// <param name="temporaryFileName"></param>
        /// <param name="operationIndex"></param>
        private void ClickHandlerFinalization(bool modificationSucceeded,string temporaryFileName,int operationIndex)
        {
            if (modificationSucceeded)
            {
                // Access and SQLite files are changed in place by their libraries, so only the DBF
                // path has a temporary file to move in.
                if (!_dataFileName.IsAccess() && !_dataFileName.IsSQLite())
                {
                    // Reset the file name:
                    File.Delete(_dataFilePath + _dataFileName);
                    File.Move(temporaryFileName, _dataFilePath + _dataFileName);
                }

                _proceedToDataEntry = true; //okay to proceed to Data Entry

                switch (operationIndex)
                {
                    case 0:
                        Interaction.MsgBox(Resources.TheAdditionalFieldsHaveBeenAddedToTheDataFile, MsgBoxStyle.Information);
                        break;
                    case 1:
                        Interaction.MsgBox(Resources.TheFieldsHaveBeenRemovedFromTheDataFile, MsgBoxStyle.Information);
                        break;
                    case 2:
                        Interaction.MsgBox(Resources.TheFieldLengthsHaveBeenModified, MsgBoxStyle.Information);
                        break;
                }
            }
            else
            {
                Interaction.MsgBox(Resources.ItWasNotPossibleToMakeTheChangesToTheDataFile, MsgBoxStyle.Exclamation);
                _proceedToDataEntry = false;
            }

            var somethingsDifferent = false;

            // Compares again against the changed file, replacing all the difference arrays by ref.
            // If it returns true, the grids are rebuilt and empty panels hidden; otherwise the
            // form closes with _proceedToDataEntry as set above.
            if (modDatabaseTools.FindFileDifferences(ref Globals.s_labDataFields, ref _dataFilePath, ref _dataFileName, ref _dataFileFields, ref _dataFileMissingLabField, ref _labMissingDataFileField, ref _differentFieldLengths, ref somethingsDifferent))
            {
                // Display the new changes
                DisplayFieldDifferences();
                HideDisabledSections();
            }
            else
            {
                Close();
            }
        }

        /// <summary>
        /// Clears the placeholder record-count text, which is only filled after a DBF rewrite, and
        /// collapses the panels for kinds of difference that were empty at load.
        /// </summary>
        private void FrmCompareFieldDefinitions_Load(object eventSender, EventArgs eventArgs)
        {
            RecordCountLabel.Text = string.Empty;
            HideDisabledSections();
        }

        /// <summary>
        /// Hides each panel whose grid is unflagged, moves the visible panels below it up by its
        /// height, and shrinks the form by the same amount. Example at designer size: hiding the
        /// 128-pixel add panel moves the remove panel from 223 to 95 and the modify panel from 343
        /// to 215. The Visible check stops a panel from being removed twice on later calls.
        /// </summary>
        private void HideDisabledSections()
        {
            for (int index = 0; index <= 2; index++)
            {
                switch (index)
                {
                    case 0:
                        if (!_displayGrid[index] && AddFieldsPanel.Visible == true)
                        {
                            int heightDiff = AddFieldsPanel.Height;
                            AddFieldsPanel.Visible = false;

                            if (RemoveFieldsPanel.Visible == true)
                                RemoveFieldsPanel.Top = RemoveFieldsPanel.Top - heightDiff;

                            if (ModifyLengthsPanel.Visible == true)
                                ModifyLengthsPanel.Top = ModifyLengthsPanel.Top - heightDiff;

                            // Shrinking the form keeps the bottom-anchored record-count label just
                            // under the last visible panel.
                            Height = Height - heightDiff;
                        }
                        break;
                    case 1:
                        if (!_displayGrid[index] && RemoveFieldsPanel.Visible == true)
                        {
                            int heightDiff = RemoveFieldsPanel.Height;
                            RemoveFieldsPanel.Visible = false;

                            if (ModifyLengthsPanel.Visible == true)
                                ModifyLengthsPanel.Top = ModifyLengthsPanel.Top - heightDiff;

                            Height = Height - heightDiff;
                        }
                        break;
                    case 2:
                        if (!_displayGrid[index] && ModifyLengthsPanel.Visible == true)
                        {
                            int heightDiff = ModifyLengthsPanel.Height;
                            ModifyLengthsPanel.Visible = false;
                            Height = Height - heightDiff;
                        }
                        break;
                }
            }
        }

		// We need to analyze the file, just to see if there's something different
		// between the lab structure and the data file. In case there are differences,
        // the user is presented with a form to resolve those differences
		private void LoadCompareFieldDefinitions(ref string TheDataFilePath, ref string TheDataFileName)
        {
            // Runs from the constructor. It records the file, computes the differences, builds a
            // DataTable whose columns are defined by a small DataField array for each non-empty
            // kind, binds it to its grid, sets up the grid columns, and fills the rows. The
            // somethingsDifferent result is not used here.
            bool somethingsDifferent = false;
			var inputDataFields = Array.Empty<DataField>();

            // The order of these three calls fixes the grid number of each control; see
            // _dataGrids.
            _dataGrids.Add(AddFieldsDataGridView);
            _dataGrids.Add(RemoveFieldsDataGridView);
            _dataGrids.Add(ModifyLengthsDataGridView);

            // Save original file information.
            _dataFilePath = TheDataFilePath;
            _dataFileName = TheDataFileName;

            // Crosswalk: Data file + laboratory database -> output fields
            modDatabaseTools.FindFileDifferences(ref Globals.s_labDataFields, ref _dataFilePath, ref _dataFileName, ref _dataFileFields, ref _dataFileMissingLabField, ref _labMissingDataFileField, ref _differentFieldLengths, ref somethingsDifferent);
            _displayGrid = new bool[3];
            for (int index = 0; index <= 2; index++)
            {
                // Decide which grids contents change is required and note:
                switch (index)
                {
                    case 0: // Add missing fields on laboratory configuration to data file:
                        // UBound > 0 because slot 0 of every difference array is unused. The same
                        // rule is applied to dimension 2 of _differentFieldLengths.
                        _displayGrid[index] = Microsoft.VisualBasic.Information.UBound(_dataFileMissingLabField, 1) > 0;
                        break;
                    case 1: // Remove fields from data file that are not in the laboratory configuration:
                        _displayGrid[index] = Microsoft.VisualBasic.Information.UBound(_labMissingDataFileField, 1) > 0;
                        break;
                    case 2: // Modify shortened field lengths in data file:
                        _displayGrid[index] = Microsoft.VisualBasic.Information.UBound(_differentFieldLengths, 2) > 0;
                        break;
                }


                // -----------------------------------
                // Define structure for display grid(s)
                if (_displayGrid[index])
                {
                    switch (index)
                    {
                        case 0:
                        case 1:
                            // Four slots, with slot 0 unused, give the three columns of the add
                            // and remove grids: a check box, the description and the field name.
                            inputDataFields = new DataField[4];
                            for (int outputField = 1, loopTo = Microsoft.VisualBasic.Information.UBound(inputDataFields, 1); outputField <= loopTo; outputField++)
                            {
                                ref var inputDataField = ref inputDataFields[outputField];
                                switch (outputField)
                                {
                                    case 1:
                                        inputDataField.dbName = "AddRemove";
                                        inputDataField.dbLength = 1;

                                        // The two grids share a layout and differ only in the
                                        // check box heading, Add or Remove.
                                        if (index == 0)
                                            inputDataField.Description = Resources.Add;
                                        else
                                            inputDataField.Description = Resources.Remove;

                                        inputDataField.dbType = FieldTypes.Boolean_;
                                        break;
                                    case 2:
                                        inputDataField.dbName = "Descript";

                                        inputDataField.dbLength = 255;
                                        inputDataField.Description = Resources.Description;
                                        inputDataField.dbType = FieldTypes.Text;
                                        break;
                                    case 3:
                                        inputDataField.dbName = "FieldName";

                                        inputDataField.dbLength = 10;
                                        inputDataField.Description = Resources.FieldName;
                                        inputDataField.dbType = FieldTypes.Text;
                                        break;
                                }
                            }

                            break;
                        case 2:
                            // Five slots, with slot 0 unused, give the four columns of the length
                            // grid. FileLength and LabLength are grid columns 2 and 3, which
                            // ValidateNumericResponseConstraints checks.
                            inputDataFields = new DataField[5];
                            for (int outputField = 1, loopTo1 = Microsoft.VisualBasic.Information.UBound(inputDataFields, 1); outputField <= loopTo1; outputField++)
                            {
                                ref var inputDataField = ref inputDataFields[outputField];
                                switch (outputField)
                                {
                                    case 1:
                                        inputDataField.dbName = "Modify";
                                        inputDataField.dbLength = 1;
                                        inputDataField.Description = Resources.Modify;
                                        inputDataField.dbType = FieldTypes.Boolean_;
                                        break;
                                    case 2:
                                        inputDataField.dbName = "Descript";
                                        inputDataField.dbLength = 255;
                                        inputDataField.Description = Resources.Description;
                                        inputDataField.dbType = FieldTypes.Text;
                                        break;
                                    case 3:
                                        inputDataField.dbName = "FileLength";
                                        inputDataField.dbLength = 3;
                                        inputDataField.Description = Resources.DataFile;
                                        inputDataField.dbType = FieldTypes.Integer_;
                                        break;
                                    case 4:
                                        inputDataField.dbName = "LabLength";
                                        inputDataField.dbLength = 3;
                                        inputDataField.Description = Resources.Laboratory;
                                        inputDataField.dbType = FieldTypes.Integer_;
                                        break;
                                }
                            }

                            break;
                    }

                    var dt = new DataTable();

                    // Add the columns to the DataTable:
                    foreach (var inputDataField in inputDataFields.Skip(1))
                    {
                        var col = new DataColumn(inputDataField.dbName);
                        switch (inputDataField.dbType ?? "")
                        {
                            case var @case when @case == (FieldTypes.Text ?? ""):
                                {
                                    col.DataType = typeof(string);
                                    col.MaxLength = inputDataField.dbLength;
                                    break;
                                }

                            case var case1 when case1 == (FieldTypes.Integer_ ?? ""):
                                {
                                    col.DataType = typeof(int);
                                    break;
                                }

                            case var case2 when case2 == (FieldTypes.Boolean_ ?? ""):
                                {
                                    col.DataType = typeof(bool);
                                    break;
                                }
                        }
                        dt.Columns.Add(col);
                    }

                    // Save the DataTable:
                    _dataTables[index] = dt;

                    // Bind the DataTable to the grid:
                    _dataGrids[index].DataSource = _dataTables[index];

                    // Configure the DataGridView:
                    switch (index)
                    {
                        case 0:
                        case 1:
                            for (int fieldIndex = 0, loopTo2 = _dataTables[index].Columns.Count - 1; fieldIndex <= loopTo2; fieldIndex++)
                            {
                                // Set the headers of the DataGridView:
                                DataGridViewColumn col = _dataGrids[index].Columns[fieldIndex];
                                col.HeaderText = inputDataFields[fieldIndex + 1].Description;

                                // The grid's text-box columns get the table column's MaxLength, so
                                // typing is stopped at the same limit the DataTable enforces.
                                if (col.GetType() == typeof(DataGridViewTextBoxColumn) && _dataTables[index].Columns[fieldIndex].DataType == typeof(string))
                                    ((DataGridViewTextBoxColumn)_dataGrids[index].Columns[fieldIndex]).MaxInputLength = _dataTables[index].Columns[fieldIndex].MaxLength;

                                // Column 0 is the check box and is centred. The text columns are
                                // left-aligned under centred headings that wrap.
                                if (fieldIndex == 0)
                                {
                                    // Set the widths of the columns:
                                    col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                }
                                else
                                {
                                    col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                }

                                col.HeaderCell.Style.WrapMode = DataGridViewTriState.True;
                            }

                            break;
                        case 2:
                            for (int fieldIndex = 0, loopTo3 = _dataTables[index].Columns.Count - 1; fieldIndex <= loopTo3; fieldIndex++)
                            {
                                // Set the headers of the DataGridView:
                                DataGridViewColumn col = _dataGrids[index].Columns[fieldIndex];
                                col.HeaderText = inputDataFields[fieldIndex + 1].Description;

                                if (col.GetType() == typeof(DataGridViewTextBoxColumn) && _dataTables[index].Columns[fieldIndex].DataType == typeof(string))
                                    ((DataGridViewTextBoxColumn)_dataGrids[index].Columns[fieldIndex]).MaxInputLength = _dataTables[index].Columns[fieldIndex].MaxLength;

                                // The case 1 and default branches set the same alignments. Only
                                // the check box column is set differently.
                                switch (fieldIndex)
                                {
                                    case 0: // Set the widths of the columns:
                                        col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                        break;

                                    case 1:
                                        col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                        break;

                                    default:
                                        col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                                        break;
                                }

                                col.HeaderCell.Style.WrapMode = DataGridViewTriState.True;
                            }

                            break;
                    }
                }
            }

            // Display all the differences we found:
            DisplayFieldDifferences();

            // Data entry is blocked until a button sets the flag again.
            _proceedToDataEntry = false;
        }

        /// <summary>
        /// Wired only to the length grid, where columns 2 and 3 are FileLength and LabLength. An
        /// integer outside 1 to 255 is reported and replaced with 255; for example, 0 or 300
        /// becomes 255. Text that is not an integer is left for the DataError handler.
        /// </summary>
        private void ValidateNumericResponseConstraints(object s, DataGridViewCellEventArgs e)
        {
            var currentGrid = ((DoubleBufferedDataGridView)s);
            if (e.ColumnIndex == 2 || e.ColumnIndex == 3)
            {
                bool result = int.TryParse(Convert.ToString(currentGrid[e.ColumnIndex, e.RowIndex].Value), out int val);
                if (result)
                {
                    // The modification paths take lengths from s_labDataFields, not from these
                    // cells, so the value written here only affects what is shown.
                    if (val < 1 || val > 255)
                    {
                        MessageBox.Show("You must choose a value between 1 and 255.");
                        currentGrid[e.ColumnIndex, e.RowIndex].Value = 255;
                    }
                }
            }
        }

        /// <summary>
        /// A FormatException means the typed text could not be turned into the column's integer
        /// type. The user is told, the cell is cleared, and Cancel keeps the grid from raising the
        /// error further.
        /// </summary>
        private void HandleInvalidNumericResponseForFieldLengths(object s, DataGridViewDataErrorEventArgs e)
        {
            var currentGrid = ((DoubleBufferedDataGridView)s);
            if (e.Exception.GetType() == typeof(FormatException))
            {
                MessageBox.Show("Please verify your response.");
                currentGrid[e.ColumnIndex, e.RowIndex].Value = string.Empty;
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Meant to be called after the form closes. It copies the final data-entry decision into
        /// the caller's variable.
        /// </summary>
        public void RetrieveFormOptions(ref bool ProceedToDataEntry)
        {
            ProceedToDataEntry = _proceedToDataEntry;
        }
    }
}
