/*
 * A modal dialog that maps one or more local antibiotic codes to a single code from a reference
 * list of antibiotics. The constructor fills two grids: the local codes, whose code and name
 * columns start empty, and the reference list, built from the passed table plus optional special
 * rows and sorted by name. On load, the method radio buttons are set from the import
 * configuration, and the search box is seeded from the first local code, which filters the
 * reference grid. Picking a reference row, or defining a user antibiotic, writes one code and name
 * into every local row. The caller reads that table and the chosen method index through
 * RetrieveResults once OK has accepted a complete choice.
 */
#nullable restore
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
    public class BacLinkDefineAntibiotic : FormTemplate
    {
        #region Constructors

        /// <summary>
        /// The order matters. InitializeComponent must create the grids before the two Load methods
        /// bind data to them, and IncludeNonAntibioticTests must be set before LoadAntibioticsGrid
        /// reads it.
        /// </summary>
        public BacLinkDefineAntibiotic(Type_BacLinkConfiguration bacLinkConfig_, Type_ImportExportFields[] bacLinkFields_,
            DataTable bacLinkAntibioticsTable_, List<string> localCodes, bool includeNonAntibioticTests_ = true)
        {
            // Selection-change events raised while the grids are filled and sorted are ignored by
            // AntibioticsDataGrid_RowSelected, because Initialized stays false until LoadForm
            // finishes.
            InitializeComponent();

            BacLinkConfig = bacLinkConfig_;
            BacLinkFields = bacLinkFields_;
            BacLinkAntibioticsTable = bacLinkAntibioticsTable_;
            IncludeNonAntibioticTests = includeNonAntibioticTests_;

            // LoadForm and OkButton_Click both read row 0, so localCodes needs at least one entry.
            // LocalCode is the primary key, so a duplicate entry makes Rows.Add throw.
            LoadLocalCodesGrid(localCodes);
            LoadAntibioticsGrid();

            TestMethodLabel = _TestMethodLabel;
            AbxInstructionsLabel = _AbxInstructionsLabel;
            DiskPotencyMessageLabel = _DiskPotencyMessageLabel;

#pragma warning disable CS8602 // Dereferenziazione di un possibile riferimento Null.
            // These overwrite the underscore-prefixed Name values assigned in InitializeComponent.
            _TestMethodLabel.Name = "TestMethodLabel";
            _AbxInstructionsLabel.Name = "AbxInstructionsLabel";
            _DiskPotencyMessageLabel.Name = "DiskPotencyMessageLabel";
#pragma warning restore CS8602 // Dereferenziazione di un possibile riferimento Null.
        }

        #endregion Constructors

        #region Designer

        /// <summary>
        /// Builds every control and subscribes all the handlers. Load is wired to LoadForm last.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            var localCodesCellStyle = new DataGridViewCellStyle();
            _TestMethodLabel = new Label();
            _AbxInstructionsLabel = new Label();
            _DiskPotencyMessageLabel = new Label();
            DiskRadioButton = new RadioButton();
            MicRadioButton = new RadioButton();
            ETestRadioButton = new RadioButton();
            MainPanel = new Panel();
            AntibioticsDataGrid = new DoubleBufferedDataGridView();
            AntibioticsDataGrid.SelectionChanged += AntibioticsDataGrid_RowSelected;
            AntibioticsDataGrid.Resize += AntibioticsDataGrid_Resize;
            AntibioticsDataGrid.Sorted += AntibioticsDataGrid_Sorted;
            SearchTextBox = new TextBox();
            SearchTextBox.TextChanged += SearchTextBox_TextChanged;
            SearchLabel = new Label();
            LocalCodesDataGrid = new DoubleBufferedDataGridView();
            LocalCodesDataGrid.Resize += LocalCodesGrid_Resize;
            Cancel_Button = new Button();
            Cancel_Button.Click += Cancel_Button_Click;
            OkButton = new Button();
            OkButton.KeyDown += OkButton_KeyPress;
            OkButton.Click += OkButton_Click;
            UserDefinedAntibioticButton = new Button();
            UserDefinedAntibioticButton.Click += UserDefinedAntibiotic_Click;
            MainPanel.SuspendLayout();
            ((ISupportInitialize)AntibioticsDataGrid).BeginInit();
            ((ISupportInitialize)LocalCodesDataGrid).BeginInit();
            SuspendLayout();
            //
            // _TestMethodLabel
            //
            _TestMethodLabel.BackColor = SystemColors.Control;
            _TestMethodLabel.Cursor = Cursors.Default;
            _TestMethodLabel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _TestMethodLabel.ForeColor = Color.Black;
            _TestMethodLabel.Location = new Point(3, 132);
            _TestMethodLabel.Name = "_TestMethodLabel";
            _TestMethodLabel.RightToLeft = RightToLeft.No;
            _TestMethodLabel.Size = new Size(159, 15);
            _TestMethodLabel.TabIndex = 15;
            _TestMethodLabel.Text = "Test method";
            //
            // _AbxInstructionsLabel
            //
            _AbxInstructionsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _AbxInstructionsLabel.BackColor = SystemColors.Control;
            _AbxInstructionsLabel.Cursor = Cursors.Default;
            _AbxInstructionsLabel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _AbxInstructionsLabel.ForeColor = SystemColors.ControlText;
            _AbxInstructionsLabel.Location = new Point(12, 9);
            _AbxInstructionsLabel.Name = "_AbxInstructionsLabel";
            _AbxInstructionsLabel.RightToLeft = RightToLeft.No;
            _AbxInstructionsLabel.Size = new Size(645, 15);
            _AbxInstructionsLabel.TabIndex = 8;
            _AbxInstructionsLabel.Text = "Select the CALNEVIO code which is most similar to your code.";
            //
            // _DiskPotencyMessageLabel
            //
            _DiskPotencyMessageLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _DiskPotencyMessageLabel.BackColor = SystemColors.Control;
            _DiskPotencyMessageLabel.Cursor = Cursors.Default;
            _DiskPotencyMessageLabel.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _DiskPotencyMessageLabel.ForeColor = SystemColors.ControlText;
            _DiskPotencyMessageLabel.Location = new Point(12, 24);
            _DiskPotencyMessageLabel.Name = "_DiskPotencyMessageLabel";
            _DiskPotencyMessageLabel.RightToLeft = RightToLeft.No;
            _DiskPotencyMessageLabel.Size = new Size(645, 17);
            _DiskPotencyMessageLabel.TabIndex = 9;
            _DiskPotencyMessageLabel.Text = "The disk potency is only important if your file includes disk diffusion data.";
            //
            // DiskRadioButton
            //
            DiskRadioButton.AutoSize = true;
            DiskRadioButton.Location = new Point(168, 130);
            DiskRadioButton.Name = "DiskRadioButton";
            DiskRadioButton.Size = new Size(46, 17);
            DiskRadioButton.TabIndex = 1;
            DiskRadioButton.TabStop = true;
            DiskRadioButton.Text = "Disk";
            DiskRadioButton.UseVisualStyleBackColor = true;
            //
            // MicRadioButton
            //
            MicRadioButton.Anchor = AnchorStyles.Top | AnchorStyles.Left;
            MicRadioButton.AutoSize = true;
            MicRadioButton.Location = new Point(314, 130);
            MicRadioButton.Name = "MicRadioButton";
            MicRadioButton.Size = new Size(44, 17);
            MicRadioButton.TabIndex = 2;
            MicRadioButton.TabStop = true;
            MicRadioButton.Text = "MIC";
            MicRadioButton.UseVisualStyleBackColor = true;
            //
            // ETestRadioButton
            //
            ETestRadioButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ETestRadioButton.AutoSize = true;
            ETestRadioButton.Location = new Point(453, 130);
            ETestRadioButton.Name = "ETestRadioButton";
            ETestRadioButton.Size = new Size(53, 17);
            ETestRadioButton.TabIndex = 3;
            ETestRadioButton.TabStop = true;
            ETestRadioButton.Text = "ETest";
            ETestRadioButton.UseVisualStyleBackColor = true;
            //
            // MainPanel
            //
            MainPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            MainPanel.Controls.Add(SearchTextBox);
            MainPanel.Controls.Add(AntibioticsDataGrid);
            MainPanel.Controls.Add(ETestRadioButton);
            MainPanel.Controls.Add(MicRadioButton);
            MainPanel.Controls.Add(SearchLabel);
            MainPanel.Controls.Add(DiskRadioButton);
            MainPanel.Controls.Add(LocalCodesDataGrid);
            MainPanel.Controls.Add(_TestMethodLabel);
            MainPanel.Location = new Point(12, 44);
            MainPanel.Name = "MainPanel";
            MainPanel.Size = new Size(645, 393);
            MainPanel.TabIndex = 0;
            //
            // AntibioticsDataGrid
            //
            AntibioticsDataGrid.AllowUserToAddRows = false;
            AntibioticsDataGrid.AllowUserToDeleteRows = false;
            AntibioticsDataGrid.AllowUserToResizeColumns = false;
            AntibioticsDataGrid.AllowUserToResizeRows = false;
            AntibioticsDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            AntibioticsDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            AntibioticsDataGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            AntibioticsDataGrid.Location = new Point(3, 179);
            AntibioticsDataGrid.MultiSelect = false;
            AntibioticsDataGrid.Name = "AntibioticsDataGrid";
            AntibioticsDataGrid.ReadOnly = true;
            AntibioticsDataGrid.RowHeadersVisible = false;
            AntibioticsDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            AntibioticsDataGrid.Size = new Size(639, 211);
            AntibioticsDataGrid.TabIndex = 5;
            //
            // SearchTextBox
            //
            SearchTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            SearchTextBox.Location = new Point(91, 153);
            SearchTextBox.Name = "SearchTextBox";
            SearchTextBox.Size = new Size(551, 20);
            SearchTextBox.TabIndex = 4;
            //
            // SearchLabel
            //
            SearchLabel.Location = new Point(3, 156);
            SearchLabel.Name = "SearchLabel";
            SearchLabel.Size = new Size(82, 13);
            SearchLabel.TabIndex = 6;
            SearchLabel.Text = "Search";
            //
            // LocalCodesDataGrid
            //
            LocalCodesDataGrid.AllowUserToAddRows = false;
            LocalCodesDataGrid.AllowUserToDeleteRows = false;
            LocalCodesDataGrid.AllowUserToResizeRows = false;
            LocalCodesDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            LocalCodesDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            localCodesCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            localCodesCellStyle.BackColor = SystemColors.Window;
            localCodesCellStyle.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            localCodesCellStyle.ForeColor = SystemColors.ControlText;
            localCodesCellStyle.SelectionBackColor = SystemColors.Window;
            localCodesCellStyle.SelectionForeColor = SystemColors.ControlText;
            localCodesCellStyle.WrapMode = DataGridViewTriState.False;
            LocalCodesDataGrid.DefaultCellStyle = localCodesCellStyle;
            LocalCodesDataGrid.EditMode = DataGridViewEditMode.EditProgrammatically;
            LocalCodesDataGrid.Location = new Point(3, 3);
            LocalCodesDataGrid.MultiSelect = false;
            LocalCodesDataGrid.Name = "LocalCodesDataGrid";
            LocalCodesDataGrid.ReadOnly = true;
            LocalCodesDataGrid.RowHeadersVisible = false;
            LocalCodesDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            LocalCodesDataGrid.Size = new Size(639, 121);
            LocalCodesDataGrid.TabIndex = 0;
            LocalCodesDataGrid.TabStop = false;
            //
            // Cancel_Button
            //
            Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Location = new Point(544, 443);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new Size(113, 23);
            Cancel_Button.TabIndex = 3;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            //
            // OkButton
            //
            OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            OkButton.Location = new Point(425, 443);
            OkButton.Name = "OkButton";
            OkButton.Size = new Size(113, 23);
            OkButton.TabIndex = 2;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            //
            // UserDefinedAntibioticButton
            //
            UserDefinedAntibioticButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            UserDefinedAntibioticButton.Location = new Point(12, 443);
            UserDefinedAntibioticButton.Name = "UserDefinedAntibioticButton";
            UserDefinedAntibioticButton.Size = new Size(282, 23);
            UserDefinedAntibioticButton.TabIndex = 1;
            UserDefinedAntibioticButton.Text = "User-defined antibiotic";
            UserDefinedAntibioticButton.UseVisualStyleBackColor = true;
            //
            // BacLinkDefineAntibiotic
            //
            CancelButton = Cancel_Button;
            ClientSize = new Size(669, 478);
            Controls.Add(UserDefinedAntibioticButton);
            Controls.Add(OkButton);
            Controls.Add(Cancel_Button);
            Controls.Add(MainPanel);
            Controls.Add(_AbxInstructionsLabel);
            Controls.Add(_DiskPotencyMessageLabel);
            MinimumSize = new Size(589, 439);
            Name = "BacLinkDefineAntibiotic";
            Text = "Antibiotic";
            MainPanel.ResumeLayout(false);
            MainPanel.PerformLayout();
            ((ISupportInitialize)AntibioticsDataGrid).EndInit();
            ((ISupportInitialize)LocalCodesDataGrid).EndInit();
            Load += LoadForm;
            ResumeLayout(false);
        }

        #endregion Designer

        #region Fields

        /// <summary>
        /// Held for the whole filter pass in SearchTextBox_TextChanged, which also sets and clears
        /// BlockRowUpdates.
        /// </summary>
        private readonly object _syncObject = new object();

        private Label _TestMethodLabel;

        private Label _AbxInstructionsLabel;

        private Label _DiskPotencyMessageLabel;

        /// <summary>
        /// Enabled when a reference row is picked. The Tick handler added in LoadForm calls
        /// ResetMatchedCodeStyle, which stops the timer, so the highlight lasts for about one 100
        /// ms tick.
        /// </summary>
        private readonly Timer _backgroundColorTimer = new Timer { Interval = 100 };

        internal RadioButton DiskRadioButton;

        internal RadioButton MicRadioButton;

        internal RadioButton ETestRadioButton;

        internal Panel MainPanel;

        internal DoubleBufferedDataGridView LocalCodesDataGrid;

        internal TextBox SearchTextBox;

        internal Label SearchLabel;

        internal Button Cancel_Button;

        internal Button OkButton;

        internal DoubleBufferedDataGridView AntibioticsDataGrid;

        internal Button UserDefinedAntibioticButton;

        #endregion Fields

        #region Properties

        /// <summary>
        /// Both tables and both grids look up their columns by these names, so a change here
        /// applies to every lookup in the form.
        /// </summary>
        public class ColumnNames
        {
            public static string LocalCodeColumnHeader { get; private set; } = "LocalCode";

            public static string AbxCodeColumnHeader { get; private set; } = "AbxCode";

            public static string AbxNameColumnHeader { get; private set; } = "AbxName";
        }

        /// <summary>
        /// Codes for the extra non-antibiotic rows that LoadAntibioticsGrid appends when
        /// IncludeNonAntibioticTests is true.
        /// </summary>
        public class SpecialCases
        {
            public static string BetaLactamase { get; private set; } = "BETA";

            public static string ESBL { get; private set; } = "ESBL";

            public static string InducibleClindamycinResistance { get; private set; } = "INDUC_CLI";

            public static string Carbapenemase { get; private set; } = "CARBAPENEM";
        }

        public virtual Label TestMethodLabel
        {
            // For an instance member, Synchronized makes the accessor lock on the form instance
            // itself.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _TestMethodLabel;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set => _TestMethodLabel = value;
        }

        public virtual Label AbxInstructionsLabel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _AbxInstructionsLabel;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set => _AbxInstructionsLabel = value;
        }

        public virtual Label DiskPotencyMessageLabel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get => _DiskPotencyMessageLabel;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set => _DiskPotencyMessageLabel = value;
        }

        /// <summary>
        /// Holds one row per local code plus the chosen code and name. It is bound to
        /// LocalCodesDataGrid, and RetrieveResults hands the caller a copy.
        /// </summary>
        private DataTable LocalCodesTable { get; set; } = new();

        private DataTable AntibioticsTable { get; set; } = new();

        private Color AlertColor { get; set; } = SystemColors.Highlight;

        private Color ResetColor { get; set; } = SystemColors.Window;

        /// <summary>
        /// True during filtering. Without it, the ClearSelection call in SearchTextBox_TextChanged
        /// would reach the selection handler with no row selected, and that would blank the mapping
        /// in every local row.
        /// </summary>
        private bool BlockRowUpdates { get; set; } = false;

        /// <summary>
        /// Set near the end of LoadForm. Before that, selection events do not touch the local
        /// codes.
        /// </summary>
        private bool Initialized { get; set; } = false;

        private bool IncludeNonAntibioticTests { get; set; }

        private Type_BacLinkConfiguration BacLinkConfig { get; set; }

        private Type_ImportExportFields[] BacLinkFields { get; set; }

        private DataTable BacLinkAntibioticsTable { get; set; }

        #endregion Properties

        #region Form Events

        /// <summary>
        /// Decides whether a test method must be picked, then sizes both grids and seeds the search
        /// text.
        /// </summary>
        private void LoadForm(object s, EventArgs e)
        {
            // Identify allowable import file method tested fields once, so it doesn't get checked with every selection in  grid
            int cbManyMethodsPerLineCount = 0;

            // The loop covers indexes 0 to 2 inclusive: Disk, MIC and ETest, the same order used
            // by the radio buttons and RetrieveResults.
            for (int i = 0, loopTo = 2; i <= loopTo; i++)
            {
                if (BacLinkConfig.ImportFile.MethodTested[i])
                {
                    cbManyMethodsPerLineCount += 1;
                }
            }

            // The buttons are offered only for a fixed sequence with several methods per line and
            // more than one method tested. For example, MethodTested {true, true, false} gives a
            // count of 2, so Disk and MIC are enabled and ETest is not. A count of 1 disables all
            // three.
            if (!BacLinkConfig.ImportFile.VariableSequence && BacLinkConfig.ImportFile.MultipleMethodsPerLine && cbManyMethodsPerLineCount > 1)
            {
                DiskRadioButton.Enabled = BacLinkConfig.ImportFile.MethodTested[0];
                MicRadioButton.Enabled = BacLinkConfig.ImportFile.MethodTested[1];
                ETestRadioButton.Enabled = BacLinkConfig.ImportFile.MethodTested[2];
            }
            else
            {
                DiskRadioButton.Enabled = false;
                MicRadioButton.Enabled = false;
                ETestRadioButton.Enabled = false;
            }

            // The columns exist by now, so the resize handlers, which skip grids with no columns,
            // can set the widths directly.
            LocalCodesGrid_Resize(LocalCodesDataGrid, new EventArgs());
            AntibioticsDataGrid_Resize(AntibioticsDataGrid, new EventArgs());

            // Clears the grid's default selection. Initialized is still false, so no mapping is
            // written.
            foreach (DataGridViewRow dr in AntibioticsDataGrid.SelectedRows)
            {
                dr.Selected = false;
            }

            _backgroundColorTimer.Tick += (_, _) => ResetMatchedCodeStyle();

            // Must be set before the search text is assigned. If the initial search leaves exactly
            // one row, selecting that row then copies its code into the local rows.
            Initialized = true;

            // Commas, periods and slashes become spaces so they split into separate search terms.
            // For example, "AMP/SUL.10" becomes "AMP SUL 10".
            string localAbxCode = DatabaseHelper.NullSafeString(LocalCodesDataGrid.Rows[0].Cells[ColumnNames.LocalCodeColumnHeader].Value)
                .Replace(",", " ")
                .Replace(".", " ")
                .Replace("/", " ");

            // Assigning a different Text raises SearchTextBox_TextChanged, which filters the
            // reference grid.
            SearchTextBox.Text = CodeLookup.DetermineInitialSearchString(localAbxCode, AntibioticsTable, ColumnNames.AbxCodeColumnHeader, ColumnNames.AbxNameColumnHeader);
        }

        #endregion Form Events

        #region DictionaryTranslator

        /// <summary>
        /// Replaces the designer's fixed captions with resource strings.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.Antibiotic;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
            SearchLabel.Text = TorroTec_Resources.Resources.Search;
            DiskRadioButton.Text = TorroTec_Resources.Resources.Disk1;
            MicRadioButton.Text = TorroTec_Resources.Resources.MIC1;
            ETestRadioButton.Text = TorroTec_Resources.Resources.Etest1;
            DiskPotencyMessageLabel.Text = TorroTec_Resources.Resources.TheDiskPotencyIsOnlyImportantIfYourFileIncludesDiskDiffusionData;
            AbxInstructionsLabel.Text = TorroTec_Resources.Resources.SelectTheCALNEVIOCodeWhichIsMostSimilarToYourCode;
            TestMethodLabel.Text = TorroTec_Resources.Resources.TestMethod;
            UserDefinedAntibioticButton.Text = TorroTec_Resources.Resources.UserDefinedAntibiotic;

        }



        #endregion DictionaryTranslator

        #region Button Events

        /// <summary>
        /// While OK has focus, every key except Return, Tab, Escape and Alt+O is swallowed on
        /// KeyDown. This matters because the search moves focus to OK after a single match.
        /// </summary>
        private void OkButton_KeyPress(object s, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Return && e.KeyCode != Keys.Tab && e.KeyCode != Keys.Escape)
            {
                if (!e.Alt || e.KeyCode != Keys.O)
                {
                    e.SuppressKeyPress = true;
                    e.Handled = true;
                }
            }
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            // Every selection writes the same code into all local rows, so checking row 0 covers
            // them all. The dialog stays open on failure.
            if (string.IsNullOrEmpty(DatabaseHelper.NullSafeString(LocalCodesTable.Rows[0][ColumnNames.AbxCodeColumnHeader])))
            {
                _ = MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotYetSelectedACode, TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
                return;
            }

            // This repeats the LoadForm test: where the method buttons are offered (more than one
            // method enabled), a method must be picked before OK is accepted.
            if (!BacLinkConfig.ImportFile.VariableSequence &&
                BacLinkConfig.ImportFile.MultipleMethodsPerLine &&
                BacLinkConfig.ImportFile.MethodTested.Count(tested => tested) > 1 &&
                !DiskRadioButton.Checked &&
                !MicRadioButton.Checked &&
                !ETestRadioButton.Checked)
            {
                _ = MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotYetSelectedAnAntibioticTestMethod, TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
                return;
            }

            // The dialog result is set before Close so the caller sees OK.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void Cancel_Button_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #endregion Button Events

        #region Data Grids

        /// <summary>
        /// Splits the usable width into three sixths for the local code, one sixth for the code,
        /// and the remainder for the name. For example, width 605 gives w = 100, so the columns are
        /// 300, 100 and 205; the name column absorbs the leftover from integer division.
        /// </summary>
        private void LocalCodesGrid_Resize(object s, EventArgs e)
        {
            var dataGrid = (DoubleBufferedDataGridView)s;
            if (dataGrid.Columns.Count > 0)
            {
                int ControlWidth = dataGrid.GetUsableGridWidth();

                int w = ControlWidth / 6;
                int _localColWidth = 3 * w;
                int _abxColWidth = w;
                int _abxNameColWidth = ControlWidth - _localColWidth - _abxColWidth; // to correct for 1 pixel difference -
                // Each width is assigned only when it differs from the current one.
                if (dataGrid.Columns[ColumnNames.LocalCodeColumnHeader].Width != _localColWidth)
                {
                    dataGrid.Columns[ColumnNames.LocalCodeColumnHeader].Width = _localColWidth;
                }

                if (dataGrid.Columns[ColumnNames.AbxCodeColumnHeader].Width != _abxColWidth)
                {
                    dataGrid.Columns[ColumnNames.AbxCodeColumnHeader].Width = _abxColWidth;
                }

                if (dataGrid.Columns[ColumnNames.AbxNameColumnHeader].Width != _abxNameColWidth)
                {
                    dataGrid.Columns[ColumnNames.AbxNameColumnHeader].Width = _abxNameColWidth;
                }
            }
        }

        /// <summary>
        /// Copies the picked reference row into every local row, and briefly highlights those
        /// columns.
        /// </summary>
        private void AntibioticsDataGrid_RowSelected(object s, EventArgs e)
        {
            if (Initialized && !BlockRowUpdates)
            {
                var dataGrid = (DoubleBufferedDataGridView)s;

                string abxCode;
                string abxName;

                // Anything other than exactly one selected row yields empty strings, which clears
                // the mapping in all local rows.
                if (dataGrid.SelectedRows.Count == 1)
                {
                    DataGridViewRow row = dataGrid.SelectedRows[0];
                    abxCode = DatabaseHelper.NullSafeString(row.Cells[ColumnNames.AbxCodeColumnHeader].Value);
                    abxName = DatabaseHelper.NullSafeString(row.Cells[ColumnNames.AbxNameColumnHeader].Value);
                }
                else
                {
                    abxCode = string.Empty;
                    abxName = string.Empty;
                }

                // Highlighting is skipped while the timer is already running or when no code was
                // picked. Because the column DefaultCellStyle is changed, every row in both
                // columns is affected.
                if (!_backgroundColorTimer.Enabled && !string.IsNullOrEmpty(abxCode))
                {
                    _backgroundColorTimer.Enabled = true;

                    DataGridViewCellStyle cellStyle = LocalCodesDataGrid.Columns[ColumnNames.AbxCodeColumnHeader].DefaultCellStyle;
                    cellStyle.BackColor = AlertColor;
                    cellStyle.SelectionBackColor = AlertColor;
                    cellStyle.Font = new Font(Font, FontStyle.Bold);

                    DataGridViewCellStyle cellStyle2 = LocalCodesDataGrid.Columns[ColumnNames.AbxNameColumnHeader].DefaultCellStyle;
                    cellStyle2.BackColor = AlertColor;
                    cellStyle2.SelectionBackColor = AlertColor;
                    cellStyle2.Font = new Font(Font, FontStyle.Bold);
                }

                // The writes go through the grid cells into the bound LocalCodesTable.
                // AcceptChanges then commits them as unchanged rows.
                foreach (DataGridViewRow gr in LocalCodesDataGrid.Rows)
                {
                    gr.Cells[ColumnNames.AbxCodeColumnHeader].Value = abxCode;
                    gr.Cells[ColumnNames.AbxNameColumnHeader].Value = abxName;
                }
                LocalCodesTable.AcceptChanges();
            }
        }

        private void AntibioticsDataGrid_Resize(object s, EventArgs e)
        {
            var dataGrid = (DoubleBufferedDataGridView)s;
            if (dataGrid.Columns.Count > 0)
            {
                int controlWidth = dataGrid.GetUsableGridWidth();

                // One quarter of the width goes to the code and the rest to the name. For example,
                // 642 gives 160 and 482.
                int abxWidth = controlWidth / 4;
                int abxNameColWidth = controlWidth - abxWidth; // to correct for 1 pixel difference
                if (dataGrid.Columns[ColumnNames.AbxCodeColumnHeader].Width != abxWidth)
                {
                    dataGrid.Columns[ColumnNames.AbxCodeColumnHeader].Width = abxWidth;
                }

                if (dataGrid.Columns[ColumnNames.AbxNameColumnHeader].Width != abxNameColWidth)
                {
                    dataGrid.Columns[ColumnNames.AbxNameColumnHeader].Width = abxNameColWidth;
                }
            }
        }

        private void SearchTextBox_TextChanged(object s, EventArgs e)
        {
            // Slashes are padded with spaces so they stand alone as a term, and blank and repeated
            // terms are dropped.
            var searchTerms = ((TextBox)s).Text.Replace("/", " / ")
                .Split(' ')
                .Where(str => !string.IsNullOrWhiteSpace(str))
                .Distinct()
                .ToList();

            int visibleRows = 0;

            lock (_syncObject)
            {
                BlockRowUpdates = true;

                // The WinForms grid refuses to hide the current row, so both the selection and the
                // current cell are cleared before visibility is changed.
                AntibioticsDataGrid.ClearSelection();
                AntibioticsDataGrid.CurrentCell = null;

                int firstVisibleRowIdx = -1;

                foreach (DataGridViewRow gr in AntibioticsDataGrid.Rows)
                {
                    var fullAbxCode = $"{DatabaseHelper.NullSafeString(gr.Cells[ColumnNames.AbxCodeColumnHeader].Value)} {DatabaseHelper.NullSafeString(gr.Cells[ColumnNames.AbxNameColumnHeader].Value).Replace("/", " / ")}";
                    var codeComponents = fullAbxCode.Split(' ').Distinct().ToList();

                    // A row stays visible only if every term is a prefix of some word in its code
                    // plus name. The comparison ignores case and diacritics under the current
                    // culture. For example, "amp sul" matches "Ampicillin / sulbactam" because
                    // "amp" begins "Ampicillin" and "sul" begins "sulbactam". No terms means every
                    // row is shown.
                    gr.Visible = searchTerms.Count == 0 ||
                        searchTerms.All(searchTerm => codeComponents.Any(rowComponent =>
                        {
                            // The length check keeps Substring within bounds, including for empty
                            // words that come from doubled spaces.
                            if (searchTerm.Length <= rowComponent.Length)
                            {
                                var matchLocation = rowComponent.Substring(0, searchTerm.Length);
                                return string.Compare(matchLocation, searchTerm, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.CompareOptions.IgnoreNonSpace | System.Globalization.CompareOptions.IgnoreCase) == 0;
                            }
                            return false;
                        }));

                    if (firstVisibleRowIdx == -1 && gr.Visible)
                    {
                        firstVisibleRowIdx = gr.Index;
                    }

                    if (gr.Visible)
                    {
                        visibleRows += 1;
                    }
                }

                if (firstVisibleRowIdx != -1)
                {
                    // Scrolls so the first match is at the top. The index is only used when a
                    // visible row was found.
                    AntibioticsDataGrid.FirstDisplayedScrollingRowIndex = firstVisibleRowIdx;
                }

                BlockRowUpdates = false;
            }

            if (visibleRows == 1)
            {
                // GetFirstRow returns the index of the first visible row. With one visible row,
                // that is the match (no row is displayed yet while the form loads).
                AntibioticsDataGrid.Rows[AntibioticsDataGrid.Rows.GetFirstRow(DataGridViewElementStates.Visible)].Selected = true;
                OkButton.Focus();
            }

            // Column widths are recomputed after the row visibility changes.
            AntibioticsDataGrid_Resize(AntibioticsDataGrid, new EventArgs());
        }

        /// <summary>
        /// Sorting reorders the rows, so the current filter is run again to restore visibility and
        /// scrolling. The null EventArgs is never read by the handler.
        /// </summary>
        private void AntibioticsDataGrid_Sorted(object s, EventArgs e)
        {
            AntibioticsDataGrid.ClearSelection();
            SearchTextBox_TextChanged(SearchTextBox, null);
        }

        #endregion Data Grids

        #region Other Event Handlers

        /// <summary>
        /// Suggests the first code not already used by any BacLinkFields entry after the first,
        /// then opens the user-defined antibiotic form.
        /// </summary>
        private void UserDefinedAntibiotic_Click(object s, EventArgs e)
        {
            string abxCodeSuggestion;

            using (var abxForm = new UserDefinedAntibiotics())
            {
                int intCodeSuffix = 1;

                do
                {
                    // The suffix is increased before its first use, so the first candidate is X_2.
                    // Suffixes 2 to 9 give X_2 to X_9, and from 10 on the form is X10, X11 and so
                    // on. For example, if X_2 and X_3 are taken, the suggestion is X_4.
                    intCodeSuffix += 1;

                    if (intCodeSuffix < 10)
                    {
                        abxCodeSuggestion = $"X_{intCodeSuffix}";
                    }
                    else
                    {
                        abxCodeSuggestion = $"X{intCodeSuffix}";
                    }
                }
                while (BacLinkFields.Skip(1).Any(a => (a.ExportField.dbName ?? "") == (abxCodeSuggestion ?? "")));

                // A suffix above 99 clears the suggestion, so the form opens with no code filled
                // in.
                if (intCodeSuffix > 99)
                {
                    abxCodeSuggestion = string.Empty;
                }

                // The same suggestion is passed as both of the first two arguments.
                abxForm.InitializeForm(abxCodeSuggestion, abxCodeSuggestion, string.Empty, 0);

                if (FormHelper.ShowModalChild(this, abxForm, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    string abxCode = string.Empty;
                    string abxName = string.Empty;
                    string potency = string.Empty;

                    if (abxForm.RetrieveFormOptions(ref abxCode, ref abxName, ref potency))
                    {
                        // The short potency is appended the same way LoadAntibioticsGrid builds
                        // reference codes, and the name is set to that combined code. Both are
                        // then written into every local row.
                        abxCode += Misc.MakeShortPotency(ref potency);
                        abxName = abxCode;

                        foreach (DataGridViewRow gr in LocalCodesDataGrid.Rows)
                        {
                            gr.Cells[ColumnNames.AbxCodeColumnHeader].Value = abxCode;
                            gr.Cells[ColumnNames.AbxNameColumnHeader].Value = abxName;
                        }
                        LocalCodesTable.AcceptChanges();
                    }
                }
            }
        }

        #endregion Other Event Handlers

        #region Public Methods

        /// <summary>
        /// Maps the checked button to 0 for Disk, 1 for MIC and 2 for ETest, matching the
        /// MethodTested indexes, or to -1 when none is checked. Copy returns a separate table that
        /// holds the same structure and rows.
        /// </summary>
        public DataTable RetrieveResults(ref int selectedTestMethod)
        {
            if (DiskRadioButton.Checked)
            {
                selectedTestMethod = 0;
            }
            else if (MicRadioButton.Checked)
            {
                selectedTestMethod = 1;
            }
            else if (ETestRadioButton.Checked)
            {
                selectedTestMethod = 2;
            }
            else
            {
                selectedTestMethod = -1;
            }

            return LocalCodesTable.Copy();
        }

        #endregion Public Methods

        #region Private methods

        private void LoadLocalCodesGrid(List<string> localAbxCodes)
        {
            DataColumnCollection columns = LocalCodesTable.Columns;

            columns.Add(ColumnNames.LocalCodeColumnHeader, typeof(string));
            columns.Add(ColumnNames.AbxCodeColumnHeader, typeof(string));
            columns.Add(ColumnNames.AbxNameColumnHeader, typeof(string));

            // The key makes a repeated local code throw when its row is added.
            LocalCodesTable.PrimaryKey = new DataColumn[] { LocalCodesTable.Columns[ColumnNames.LocalCodeColumnHeader] };

            foreach (string localAbxCode in localAbxCodes)
            {
                DataRow newLocalRow = LocalCodesTable.NewRow();
                newLocalRow[ColumnNames.LocalCodeColumnHeader] = localAbxCode;
                LocalCodesTable.Rows.Add(newLocalRow);
            }

            // Binding generates grid columns named after the table columns, which the Columns
            // lookups below and in the handlers rely on.
            LocalCodesDataGrid.DataSource = LocalCodesTable;
            LocalCodesDataGrid.Columns[ColumnNames.LocalCodeColumnHeader].HeaderText = TorroTec_Resources.Resources.LocalCode;
            LocalCodesDataGrid.Columns[ColumnNames.AbxCodeColumnHeader].HeaderText = TorroTec_Resources.Resources.CALNEVIOCode1.Replace("&", string.Empty);
            LocalCodesDataGrid.Columns[ColumnNames.AbxNameColumnHeader].HeaderText = TorroTec_Resources.Resources.Name;
        }

        /// <summary>
        /// Builds the reference list from the CALNEVIO_ABX_CODE, ANTIBIOTIC, GUIDELINES and POTENCY
        /// columns of the passed table, then binds it to the grid and sorts it by name.
        /// </summary>
        private void LoadAntibioticsGrid()
        {
            DataColumnCollection columns = AntibioticsTable.Columns;

            columns.Add(ColumnNames.AbxCodeColumnHeader, typeof(string));
            columns.Add(ColumnNames.AbxNameColumnHeader, typeof(string));

            foreach (DataRow r in BacLinkAntibioticsTable.Rows)
            {
                string calnevioCode = DatabaseHelper.NullSafeString(r["CALNEVIO_ABX_CODE"]);
                string antibiotic = DynamicTranslator.Antibiotic(DatabaseHelper.NullSafeString(r["ANTIBIOTIC"]));
                string guidelines = DatabaseHelper.NullSafeString(r["GUIDELINES"]);
                string potency = DatabaseHelper.NullSafeString(r["POTENCY"]);
                DataRow newRow = AntibioticsTable.NewRow();

                // The code column holds the CALNEVIO code followed by the short potency, so the same
                // antibiotic at different potencies gives separate rows.
                newRow[ColumnNames.AbxCodeColumnHeader] = $"{calnevioCode}{Misc.MakeShortPotency(ref potency)}";
                newRow[ColumnNames.AbxNameColumnHeader] = CodeLookup.MakeFullAntibioticName(antibiotic, guidelines, potency);

                AntibioticsTable.Rows.Add(newRow);
            }

            // The special rows use the SpecialCases codes plus the ignored-code entry, and are
            // searchable like any other row.
            if (IncludeNonAntibioticTests)
            {
                DataRow newRowBAL = AntibioticsTable.NewRow();
                newRowBAL[ColumnNames.AbxCodeColumnHeader] = SpecialCases.BetaLactamase;
                newRowBAL[ColumnNames.AbxNameColumnHeader] = DynamicTranslator.DataField("Beta-lactamase");

                AntibioticsTable.Rows.Add(newRowBAL);

                DataRow newRowESBL = AntibioticsTable.NewRow();
                newRowESBL[ColumnNames.AbxCodeColumnHeader] = SpecialCases.ESBL;
                newRowESBL[ColumnNames.AbxNameColumnHeader] = DynamicTranslator.DataField("ESBL");

                AntibioticsTable.Rows.Add(newRowESBL);

                DataRow newRowiCLIN = AntibioticsTable.NewRow();
                newRowiCLIN[ColumnNames.AbxCodeColumnHeader] = SpecialCases.InducibleClindamycinResistance;
                newRowiCLIN[ColumnNames.AbxNameColumnHeader] = DynamicTranslator.DataField("Inducible clindamycin resistance");

                AntibioticsTable.Rows.Add(newRowiCLIN);

                DataRow newRowCarb = AntibioticsTable.NewRow();
                newRowCarb[ColumnNames.AbxCodeColumnHeader] = SpecialCases.Carbapenemase;
                newRowCarb[ColumnNames.AbxNameColumnHeader] = TorroTec_Resources.Resources.CarbapenemResistance;

                AntibioticsTable.Rows.Add(newRowCarb);

                DataRow newRow = AntibioticsTable.NewRow();
                newRow[ColumnNames.AbxCodeColumnHeader] = CodeListConstants.IgnoredCode;
                newRow[ColumnNames.AbxNameColumnHeader] = TorroTec_Resources.Resources.IgnoreThisCode;

                AntibioticsTable.Rows.Add(newRow);
            }

            AntibioticsDataGrid.FillRows(AntibioticsTable);
            DoubleBufferedDataGridView dg = AntibioticsDataGrid;
            dg.Columns[ColumnNames.AbxCodeColumnHeader].HeaderText = TorroTec_Resources.Resources.CALNEVIOCode1.Replace("&", string.Empty);
            dg.Columns[ColumnNames.AbxNameColumnHeader].HeaderText = TorroTec_Resources.Resources.Name;
            // Sorting raises Sorted, which runs the filter. At construction the search text is
            // still empty, so every row stays visible.
            dg.Sort(dg.Columns[ColumnNames.AbxNameColumnHeader], ListSortDirection.Ascending);
        }

        /// <summary>
        /// Ends the highlight started in AntibioticsDataGrid_RowSelected. The timer is stopped
        /// first so this runs only once per highlight.
        /// </summary>
        private void ResetMatchedCodeStyle()
        {
            try
            {
                _backgroundColorTimer.Stop();

                var cellStyles = new List<DataGridViewCellStyle>();

                DataGridViewCellStyle cellStyle = LocalCodesDataGrid.Columns[ColumnNames.AbxCodeColumnHeader].DefaultCellStyle;
                cellStyles.Add(cellStyle);

                DataGridViewCellStyle cellStyle2 = LocalCodesDataGrid.Columns[ColumnNames.AbxNameColumnHeader].DefaultCellStyle;
                cellStyles.Add(cellStyle2);

                foreach (DataGridViewCellStyle style in cellStyles)
                {
                    // Both the normal and the selected background are restored, and the font
                    // returns to the form's regular font.
                    style.BackColor = ResetColor;
                    style.SelectionBackColor = ResetColor;
                    style.Font = new Font(Font, FontStyle.Regular);
                }
            }
            catch (NullReferenceException)
            {
                // Just catch the exception if the cell is still, somehow, null, as per Issue 116.
            }
        }

        #endregion Private methods
    }
}
