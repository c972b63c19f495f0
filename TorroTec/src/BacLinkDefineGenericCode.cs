/*
 * A dialog lets the user assign one code, picked from a list of available codes, to every code in
 * a list of local codes. The constructor fills two DataTables and binds them to two grids; the
 * available list also gets an extra row for ignoring the code. On load, the search box is seeded
 * from the first local code, and each text change filters the available grid by matching word
 * prefixes. Selecting an available row copies its code and description into every local row and
 * highlights them briefly through a 100 ms timer. After the dialog closes with OK, the caller
 * reads the mapping through RetrieveResults.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
    public class BacLinkDefineGenericCode : FormTemplate
    {
        internal System.Windows.Forms.Panel MainPanel;
        internal System.Windows.Forms.TextBox SearchTextBox;
        internal System.Windows.Forms.Label SearchLabel;
        internal DoubleBufferedDataGridView LocalCodesDataGrid;
        internal DoubleBufferedDataGridView AvailableCodesDataGrid;
        internal System.Windows.Forms.Button OkButton;
        internal System.Windows.Forms.Button Cancel_Button;

        #region{ Windows Designed Code }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            var LocalCodesDataGridStyle = new DataGridViewCellStyle();
            this.MainPanel = new System.Windows.Forms.Panel();
            this.AvailableCodesDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.AvailableCodesDataGrid.Resize += new System.EventHandler(this.AvailableCodesDataGrid_Resize);
            this.AvailableCodesDataGrid.SelectionChanged += new System.EventHandler(this.AvailableCodesDataGrid_RowSelected);
            this.AvailableCodesDataGrid.Sorted += new System.EventHandler(this.AvailableCodesDataGrid_Sorted);
            this.SearchTextBox = new System.Windows.Forms.TextBox();
            this.SearchTextBox.TextChanged += new System.EventHandler(this.SearchTextBox_TextChanged);
            this.SearchLabel = new System.Windows.Forms.Label();
            this.LocalCodesDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.LocalCodesDataGrid.Resize += new System.EventHandler(this.LocalCodesDataGrid_Resize);
            this.OkButton = new System.Windows.Forms.Button();
            this.OkButton.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OkButton_KeyPress);
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.Cancel_Button.Click += new System.EventHandler(this.Cancel_Button_Click);

            this.MainPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AvailableCodesDataGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LocalCodesDataGrid)).BeginInit();
            this.SuspendLayout();

            this.MainPanel.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)| AnchorStyles.Left)| AnchorStyles.Right));
            this.MainPanel.Controls.Add(this.AvailableCodesDataGrid);
            this.MainPanel.Controls.Add(this.SearchTextBox);
            this.MainPanel.Controls.Add(this.SearchLabel);
            this.MainPanel.Controls.Add(this.LocalCodesDataGrid);
            this.MainPanel.Location = new System.Drawing.Point(12, 12);
            this.MainPanel.Name = "MainPanel";
            this.MainPanel.Size = new System.Drawing.Size(651, 435);
            this.MainPanel.TabIndex = 1;

            this.AvailableCodesDataGrid.AllowUserToAddRows = false;
            this.AvailableCodesDataGrid.AllowUserToDeleteRows = false;
            this.AvailableCodesDataGrid.AllowUserToResizeColumns = false;
            this.AvailableCodesDataGrid.AllowUserToResizeRows = false;
            this.AvailableCodesDataGrid.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
            this.AvailableCodesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.AvailableCodesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.AvailableCodesDataGrid.Location = new System.Drawing.Point(3, 156);
            this.AvailableCodesDataGrid.MultiSelect = false;
            this.AvailableCodesDataGrid.Name = "AvailableCodesDataGrid";
            this.AvailableCodesDataGrid.ReadOnly = true;
            this.AvailableCodesDataGrid.RowHeadersVisible = false;
            this.AvailableCodesDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.AvailableCodesDataGrid.Size = new System.Drawing.Size(645, 276);
            this.AvailableCodesDataGrid.TabIndex = 7;

            this.SearchTextBox.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left)| AnchorStyles.Right));
            this.SearchTextBox.Location = new System.Drawing.Point(91, 130);
            this.SearchTextBox.Name = "SearchTextBox";
            this.SearchTextBox.Size = new System.Drawing.Size(557, 20);
            this.SearchTextBox.TabIndex = 4;

            this.SearchLabel.Location = new System.Drawing.Point(3, 133);
            this.SearchLabel.Name = "SearchLabel";
            this.SearchLabel.Size = new System.Drawing.Size(82, 13);
            this.SearchLabel.TabIndex = 6;
            this.SearchLabel.Text = "Search";

            this.LocalCodesDataGrid.AllowUserToAddRows = false;
            this.LocalCodesDataGrid.AllowUserToDeleteRows = false;
            this.LocalCodesDataGrid.AllowUserToResizeRows = false;
            this.LocalCodesDataGrid.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
            this.LocalCodesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            LocalCodesDataGridStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            LocalCodesDataGridStyle.BackColor = System.Drawing.SystemColors.Window;
            LocalCodesDataGridStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            LocalCodesDataGridStyle.ForeColor = System.Drawing.SystemColors.ControlText;
            LocalCodesDataGridStyle.SelectionBackColor = System.Drawing.SystemColors.Window;
            LocalCodesDataGridStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText;
            LocalCodesDataGridStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.LocalCodesDataGrid.DefaultCellStyle = LocalCodesDataGridStyle;
            this.LocalCodesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.LocalCodesDataGrid.Location = new System.Drawing.Point(3, 3);
            this.LocalCodesDataGrid.MultiSelect = false;
            this.LocalCodesDataGrid.Name = "LocalCodesDataGrid";
            this.LocalCodesDataGrid.ReadOnly = true;
            this.LocalCodesDataGrid.RowHeadersVisible = false;
            this.LocalCodesDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.LocalCodesDataGrid.Size = new System.Drawing.Size(645, 121);
            this.LocalCodesDataGrid.TabIndex = 0;
            this.LocalCodesDataGrid.TabStop = false;

            this.OkButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom| AnchorStyles.Right)));
            this.OkButton.Location = new System.Drawing.Point(431, 453);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(113, 23);
            this.OkButton.TabIndex = 4;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;

            this.Cancel_Button.Anchor = ((AnchorStyles)((AnchorStyles.Bottom| AnchorStyles.Right)));
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(550, 453);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(113, 23);
            this.Cancel_Button.TabIndex = 5;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;

            this.ClientSize = new System.Drawing.Size(675, 488);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.MainPanel);
            this.Name = "BacLinkDefineGenericCode";
            this.Text = "Define generic code";
            this.MainPanel.ResumeLayout(false);
            this.MainPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AvailableCodesDataGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LocalCodesDataGrid)).EndInit();
            this.Load += new EventHandler(LoadForm);
            this.ResumeLayout(false);
        }

        #endregion{ Windows Designed Code }

        #region Properties

        /// <summary>
        /// Holds one row per local code, keyed by LocalCode; its Code and Description cells start
        /// empty and are overwritten on each selection in the available grid.
        /// </summary>
        private DataTable LocalCodesTable
        {
            get;
            set;
        } = new DataTable();

        /// <summary>
        /// Holds the selectable codes plus the appended ignore row; it is bound to
        /// AvailableCodesDataGrid and sorted by description.
        /// </summary>
        private DataTable AvailableCodesTable
        {
            get;
            set;
        } = new DataTable();

        #endregion

        #region Style Properties
        /// <summary>
        /// Back colour for the local Code and Description columns while the highlight timer runs;
        /// ResetColor restores them afterwards.
        /// </summary>
        private Color AlertColor
        {
            get;
            set;
        } = SystemColors.Highlight;

        private Color ResetColor
        {
            get;
            set;
        } = SystemColors.Window;

        #endregion

        #region Helper Classes
        /// <summary>
        /// Shared names for the DataTable columns; the grids look up their columns by the same
        /// strings, so renaming one here renames it everywhere.
        /// </summary>
        public class ColumnNames
        {
            public static string LocalCodeColumnHeader
            {
                get;
                private set;
            } = "LocalCode";

            public static string CodeColumnHeader
            {
                get;
                private set;
            } = "Code";

            public static string DescriptionColumnHeader
            {
                get;
                private set;
            } = "Description";
        }
        #endregion

        #region Instance variables
        /// <summary>
        /// One-shot highlight timer: RowSelected starts it and its Tick handler, attached in
        /// LoadForm, stops it again through ResetMatchedCodeStyle.
        /// </summary>
        private readonly System.Windows.Forms.Timer _backgroundColorTimer;
        /// <summary>
        /// True while SearchTextBox_TextChanged shows and hides rows, so that selection changes
        /// raised meanwhile don't rewrite the local rows.
        /// </summary>
        private bool _blockRowUpdates;
        private readonly object _syncObject = new object();
        #endregion

        #region Methods

        #region Initializing Methods

        /// <summary>
        /// The timer is created before the grids are loaded, and the two tables are filled here, so
        /// both grids already have their columns when LoadForm sizes them.
        /// </summary>
        public BacLinkDefineGenericCode(List<string> localCodes, List<Tuple<string, string>> availableCodes, string translatedFieldDescription)
        {
            _backgroundColorTimer = new System.Windows.Forms.Timer { Interval = 100 };
            InitializeComponent();
            this.Text = translatedFieldDescription;
            LoadLocalCodesGrid(localCodes);
            LoadAvailableCodesGrid(availableCodes);
        }

        /// <summary>
        /// Runs once the form is shown. It sizes the columns, drops any default selection while
        /// Initialized is still false, and only then enables selection handling and seeds the
        /// search text.
        /// </summary>
        private void LoadForm(object s, EventArgs e)
        {
            LocalCodesDataGrid_Resize(LocalCodesDataGrid, new EventArgs());
            AvailableCodesDataGrid_Resize(AvailableCodesDataGrid, new EventArgs());

            // The selection made by default when the grid was bound is cleared here; RowSelected
            // still ignores it because Initialized is false.
            foreach(DataGridViewRow row in AvailableCodesDataGrid.SelectedRows)
            {
                row.Selected = false;
            }

            _backgroundColorTimer.Tick += (object _, EventArgs _) => ResetMatchedCodeStyle();

            this.Initialized = true;

            // This requires at least one local code, because Rows[0] is read. Commas, periods and
            // slashes become spaces so that they split the text into separate search words.
            var originalText = DatabaseHelper.NullSafeString(LocalCodesDataGrid.Rows[0].Cells[ColumnNames.LocalCodeColumnHeader].Value).Replace(",", " ").Replace(".", " ").Replace("/", " ");
            // Assigning Text raises SearchTextBox_TextChanged, so the grid is filtered straight
            // away, and if exactly one row matches, it is selected and fills the local rows.
            this.SearchTextBox.Text = CodeLookup.DetermineInitialSearchString(originalText, this.AvailableCodesTable, ColumnNames.CodeColumnHeader, ColumnNames.DescriptionColumnHeader);
        }

        protected override void ApplyTranslations()
        {
            this.OkButton.Text = TorroTec_Resources.Resources.OK1;
            this.Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
            this.SearchLabel.Text = TorroTec_Resources.Resources.Search;
        }
        #endregion

        #region Common methods
        /// <summary>
        /// Stays false until LoadForm has finished its setup; RowSelected does nothing before then.
        /// </summary>
        private bool Initialized
        {
            get;
            set;
        }

        /// <summary>
        /// Splits the usable width into sixths: Code gets one, Description two, and LocalCode takes
        /// the remainder, which also absorbs rounding. Example: 605 gives Code 100, Description 200
        /// and LocalCode 305.
        /// </summary>
        private void LocalCodesDataGrid_Resize(object s, EventArgs e)
        {
            var grid = (DoubleBufferedDataGridView)s;

            // Before binding, the grid has no columns, and the name lookups below would fail.
            if (grid.Columns.Count > 0)
            {
                var usable_width = grid.GetUsableGridWidth();

                int localCodeColumnWidth = usable_width / 6;
                int codeColumnWidth = localCodeColumnWidth;
                int descriptionColumnWidth = 2 * localCodeColumnWidth;

                int lastColumnWidth = usable_width - codeColumnWidth - descriptionColumnWidth;

                if (grid.Columns[ColumnNames.LocalCodeColumnHeader].Width != lastColumnWidth)
                {
                    grid.Columns[ColumnNames.LocalCodeColumnHeader].Width = lastColumnWidth;
                }

                if (grid.Columns[ColumnNames.CodeColumnHeader].Width != codeColumnWidth)
                {
                    grid.Columns[ColumnNames.CodeColumnHeader].Width = codeColumnWidth;
                }

                if (grid.Columns[ColumnNames.DescriptionColumnHeader].Width != descriptionColumnWidth)
                {
                    grid.Columns[ColumnNames.DescriptionColumnHeader].Width = descriptionColumnWidth;
                }
            }
        }

        /// <summary>
        /// Gives Code a quarter of the usable width and Description the rest. Example: 645 gives
        /// Code 161 and Description 484.
        /// </summary>
        private void AvailableCodesDataGrid_Resize(object s, EventArgs e)
        {
            var grid = (DoubleBufferedDataGridView)s;

            if (grid.Columns.Count > 0)
            {
                int usable_width = grid.GetUsableGridWidth();

                int codeColumnWidth = usable_width / 4;
                int nameColumnWidth = usable_width - codeColumnWidth;

                if (grid.Columns[ColumnNames.CodeColumnHeader].Width != codeColumnWidth)
                {
                    grid.Columns[ColumnNames.CodeColumnHeader].Width = codeColumnWidth;
                }

                if (grid.Columns[ColumnNames.DescriptionColumnHeader].Width != nameColumnWidth)
                {
                    grid.Columns[ColumnNames.DescriptionColumnHeader].Width = nameColumnWidth;
                }
            }
        }

        /// <summary>
        /// Copies the selected code and description into every local row. With no single row
        /// selected, all local rows are cleared to empty strings.
        /// </summary>
        private void AvailableCodesDataGrid_RowSelected(object s, EventArgs e)
        {
            if (this.Initialized && !_blockRowUpdates)
            {
                var grid = (DoubleBufferedDataGridView)s;
                string selectedCode;
                string selectedDescription;

                if (grid.SelectedRows.Count == 1)
                {
                    var selectedRow = grid.SelectedRows[0];
                    selectedCode = DatabaseHelper.NullSafeString(selectedRow.Cells[ColumnNames.CodeColumnHeader].Value);
                    selectedDescription = DatabaseHelper.NullSafeString(selectedRow.Cells[ColumnNames.DescriptionColumnHeader].Value);
                }
                else
                {
                    selectedCode = string.Empty;
                    selectedDescription = string.Empty;
                }

                // The highlight starts only when a code was selected and no highlight is already
                // running, so fast repeated selections don't restart it; the next timer tick
                // resets the style.
                if (!_backgroundColorTimer.Enabled && !string.IsNullOrEmpty(selectedCode))
                {
                    _backgroundColorTimer.Enabled = true;
                    var codeColumnStyle = this.LocalCodesDataGrid.Columns[ColumnNames.CodeColumnHeader].DefaultCellStyle;
                    codeColumnStyle.BackColor = this.AlertColor;
                    codeColumnStyle.SelectionBackColor = this.AlertColor;
                    codeColumnStyle.Font = new Font(this.Font, FontStyle.Bold);
                    var descriptionColumnStyle = this.LocalCodesDataGrid.Columns[ColumnNames.DescriptionColumnHeader].DefaultCellStyle;
                    descriptionColumnStyle.BackColor = this.AlertColor;
                    descriptionColumnStyle.SelectionBackColor = this.AlertColor;
                    descriptionColumnStyle.Font = new Font(this.Font, FontStyle.Bold);
                }

                foreach (DataGridViewRow row in this.LocalCodesDataGrid.Rows)
                {
                    row.Cells[ColumnNames.CodeColumnHeader].Value = selectedCode;
                    row.Cells[ColumnNames.DescriptionColumnHeader].Value = selectedDescription;
                }

                // Commits the edits so the table holds no pending row changes when it is copied
                // out.
                LocalCodesTable.AcceptChanges();
            }
        }

        /// <summary>
        /// A row stays visible when every distinct search word is a prefix of some word in its code
        /// plus description, ignoring case and accents. Example: "van br" keeps "Vanilla (Brown)",
        /// whose words are Vanilla and Brown. An empty search shows all rows.
        /// </summary>
        private void SearchTextBox_TextChanged(object s, EventArgs e)
        {
            var grid = this.AvailableCodesDataGrid;
            var searchTerms = ((TextBox)s).Text.Split(' ')
                .Where(str => !string.IsNullOrWhiteSpace(str)).Distinct().ToList();

            // The selection is cleared before _blockRowUpdates is set, so RowSelected runs with no
            // selection and empties the local rows whenever the search text changes.
            grid.ClearSelection();
            grid.CurrentCell = null;
            int firstVisibleRowIndex = -1;
            var visibleRowCount = 0;

            lock (_syncObject)
            {
                _blockRowUpdates = true;
                foreach (DataGridViewRow row in grid.Rows)
                {
                    // Parentheses are removed, and hyphens and slashes become spaces, so "(A-B)"
                    // yields the words A and B.
                    var rowText = string.Join(" ", new[]
                    {
                        DatabaseHelper.NullSafeString(row.Cells[ColumnNames.CodeColumnHeader].Value),
                        DatabaseHelper.NullSafeString(row.Cells[ColumnNames.DescriptionColumnHeader].Value)
                        }).Replace("(", string.Empty).Replace(")", string.Empty).Replace("-", " ").Replace("/", " ");
                    var codeComponents = rowText.Split(' ').Distinct().ToList();

                    row.Visible = searchTerms.Count == 0 || searchTerms.All(searchTerm =>
                        codeComponents.Any(rowComponent => {
                            // A search word longer than the row word can't be its prefix; the
                            // length check also keeps Substring within range.
                            if (searchTerm.Length <= rowComponent.Length)
                            {
                                string caseAndAccentInsensitiveRowComponentSubstring =
                                rowComponent.Substring(0, searchTerm.Length);
                                return String.Compare(caseAndAccentInsensitiveRowComponentSubstring, searchTerm,
                                culture: CultureInfo.CurrentCulture,
                                CompareOptions.IgnoreCase | CompareOptions.IgnoreNonSpace) == 0;
                            }
                            return false;
                        }));

                    if (firstVisibleRowIndex == -1 && row.Visible)
                    {
                        firstVisibleRowIndex = row.Index;
                    }

                    if (row.Visible)
                    {
                        visibleRowCount++;
                    }
                }
                // The flag is reset before any row is selected below, so a single match does reach
                // RowSelected and fills the local rows.
                _blockRowUpdates = false;
            }

            if (firstVisibleRowIndex != -1)
            {
                // Scrolls so that the first match is at the top of the grid.
                grid.FirstDisplayedScrollingRowIndex = firstVisibleRowIndex;
            }

            if (visibleRowCount == 1)
            {
                // the first visible row: no row is displayed yet while the form loads
                grid.Rows[grid.Rows.GetFirstRow(DataGridViewElementStates.Visible)].Selected = true;
                // Focusing OK lets Enter accept the single match at once.
                OkButton.Focus();
            }

            // Hiding rows can add or remove the scrollbar, which changes the usable width, so the
            // column widths are recomputed.
            AvailableCodesDataGrid_Resize(AvailableCodesDataGrid, new EventArgs());
        }

        /// <summary>
        /// Re-runs the current filter on the newly ordered rows; the handler uses only the sender,
        /// so a null EventArgs is enough.
        /// </summary>
        private void AvailableCodesDataGrid_Sorted(object s, EventArgs e)
        {
            this.AvailableCodesDataGrid.ClearSelection();
            SearchTextBox_TextChanged(SearchTextBox, null);
        }

        /// <summary>
        /// Only Return, Tab, Escape and Alt+O, the mnemonic of "&amp;OK", pass through; every other
        /// key is swallowed while OK has focus, so typing after a single match can't fire the
        /// button.
        /// </summary>
        private void OkButton_KeyPress(object s, KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Return && e.KeyCode != Keys.Tab && e.KeyCode != Keys.Escape &&
                !(e.Alt && e.KeyCode == Keys.O))
            {
                // Disable keyboard presses on the OK button
                e.SuppressKeyPress = true;
                e.Handled = true;
            }
        }

        /// <summary>
        /// Checking only the first row is enough, because RowSelected writes the same code to every
        /// local row.
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(DatabaseHelper.NullSafeString(this.LocalCodesTable.Rows[0][ColumnNames.CodeColumnHeader])))
            {
                MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotYetSelectedACode, TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
                return;
            }

            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void Cancel_Button_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Returns a copy with the columns LocalCode, Code and Description, one row per local code;
        /// later changes to the form's table don't reach the caller.
        /// </summary>
        public DataTable RetrieveResults()
        {
            return this.LocalCodesTable.Copy();
        }
        #endregion

        #region Grid Configuration
        /// <summary>
        /// The primary key on LocalCode makes a duplicate local code throw when its row is added.
        /// The "&amp;" is removed from the header text so that no mnemonic marker is shown.
        /// </summary>
        private void LoadLocalCodesGrid(List<string> localCodes)
        {
            DataColumnCollection localCodesTableColumns = LocalCodesTable.Columns;

            localCodesTableColumns.Add(ColumnNames.LocalCodeColumnHeader, typeof(string));
            localCodesTableColumns.Add(ColumnNames.CodeColumnHeader, typeof(string));
            localCodesTableColumns.Add(ColumnNames.DescriptionColumnHeader, typeof(string));
            LocalCodesTable.PrimaryKey = new DataColumn[] { LocalCodesTable.Columns[ColumnNames.LocalCodeColumnHeader] };

            foreach (var localCodeString in localCodes)
            {
                var dataRow = this.LocalCodesTable.NewRow();
                dataRow[ColumnNames.LocalCodeColumnHeader] = localCodeString;
                this.LocalCodesTable.Rows.Add(dataRow);
            }

            this.LocalCodesDataGrid.DataSource = this.LocalCodesTable;
            this.LocalCodesDataGrid.Columns[ColumnNames.LocalCodeColumnHeader].HeaderText = TorroTec_Resources.Resources.LocalCode;
            this.LocalCodesDataGrid.Columns[ColumnNames.CodeColumnHeader].HeaderText = TorroTec_Resources.Resources.CALNEVIOCode1.Replace("&", string.Empty);
            this.LocalCodesDataGrid.Columns[ColumnNames.DescriptionColumnHeader].HeaderText = TorroTec_Resources.Resources.Name;
        }

        private void LoadAvailableCodesGrid(List<Tuple<string, string>> availableCodes)
        {
            DataColumnCollection availableCodesTableColumns = AvailableCodesTable.Columns;

            availableCodesTableColumns.Add(ColumnNames.CodeColumnHeader, typeof(string));
            availableCodesTableColumns.Add(ColumnNames.DescriptionColumnHeader, typeof(string));

            // Pairs with an empty code or an empty description are skipped.
            foreach (var availableCode in availableCodes)
            {
                if (!string.IsNullOrEmpty(availableCode.Item1) && !string.IsNullOrEmpty(availableCode.Item2))
                {
                    DataRow dataRow = AvailableCodesTable.NewRow();
                    dataRow[ColumnNames.CodeColumnHeader] = availableCode.Item1;
                    dataRow[ColumnNames.DescriptionColumnHeader] = availableCode.Item2;
                    AvailableCodesTable.Rows.Add(dataRow);
                }
            }

            // The ignore row is always appended after the supplied codes, so it exists even when
            // the list is empty; the sort below places it by its description.
            DataRow ignoredCodeRow = AvailableCodesTable.NewRow();
            ignoredCodeRow[ColumnNames.CodeColumnHeader] = CodeListConstants.IgnoredCode;
            ignoredCodeRow[ColumnNames.DescriptionColumnHeader] = TorroTec_Resources.Resources.IgnoreThisCode;
            AvailableCodesTable.Rows.Add(ignoredCodeRow);
            AvailableCodesTable.AcceptChanges();

            this.AvailableCodesDataGrid.FillRows(this.AvailableCodesTable);
            var grid = this.AvailableCodesDataGrid;
            grid.Columns[ColumnNames.CodeColumnHeader].HeaderText = TorroTec_Resources.Resources.CALNEVIOCode1.Replace("&", string.Empty);
            grid.Columns[ColumnNames.DescriptionColumnHeader].HeaderText = TorroTec_Resources.Resources.Name;

            grid.Sort(grid.Columns[ColumnNames.DescriptionColumnHeader], ListSortDirection.Ascending);
        }
        #endregion

        #region Local Methods
        /// <summary>
        /// Stops the timer first, so the highlight lasts a single tick, then restores both local
        /// columns to ResetColor and a regular font.
        /// </summary>
        private void ResetMatchedCodeStyle()
        {
            try
            {
                _backgroundColorTimer.Stop();
                var styles = new []
                {
                    this.LocalCodesDataGrid.Columns[ColumnNames.CodeColumnHeader].DefaultCellStyle,
                    this.LocalCodesDataGrid.Columns[ColumnNames.DescriptionColumnHeader].DefaultCellStyle
                };

                foreach(var style in styles)
                {
                    style.BackColor = this.ResetColor;
                    style.SelectionBackColor = this.ResetColor;
                    style.Font = new Font(this.Font, FontStyle.Regular);
                }
            }
            catch (NullReferenceException) { }
        }
        #endregion

        #endregion
    }
}
