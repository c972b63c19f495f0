/*
 * Runs a find-and-replace dialog over the data shown by a DatabaseVisualizer, with the work itself
 * done by that visualizer. LoadMatches reads the criteria from whichever tab is open and passes
 * them to the visualizer. The visualizer reports back through its BackgroundOperationCompleted
 * event: a DataTable goes to LoadMatchesCompleted, which fills the results grid, and a HashSet of
 * record indexes goes to ReplaceMatchesCompleted. Picking a result row asks the visualizer to
 * select that record, and the replace buttons send the listed record indexes back for updating.
 * SearchIsDirty makes a replace run a fresh search first whenever the criteria changed, and
 * SuppressRowUpdates keeps grid rebinding from moving the visualizer's selection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;
namespace TorroTec;

/// <summary>
/// Two tabs with their own criteria controls share one results grid, and their search boxes are
/// kept holding the same text.
/// </summary>
public class FindAndReplace : FormTemplate
{
    #region Dispose

    private bool disposedValue = false; // To detect redundant calls

    // IDisposable
    [System.Diagnostics.DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        if (!disposedValue)
        {
            if (disposing)
            {
                // Unhooks from the visualizer's events, which the constructor subscribed;
                // otherwise the visualizer would keep calling into a disposed form.
                DatabaseVisualizerReference.BackgroundOperationStarted -= HandleVisualizerBackgroundOperationStarted;
                DatabaseVisualizerReference.BackgroundOperationCompleted -= HandleVisualizerBackgroundOperationCompleted;
            }
            base.Dispose(disposing);
            // Set only after base disposal, so a repeated call skips both the unhooking and the
            // base disposal.
            disposedValue = true;
        }
    }

    #endregion

    /// <summary>
    /// Builds every control and wires its handler. Each criteria control's change handler sets
    /// SearchIsDirty. The replace buttons start hidden, and KeyPreview lets HandleShortcuts see
    /// Ctrl+F before the focused control does.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
        MainTabContainer = new System.Windows.Forms.TabControl();
        MainTabContainer.SelectedIndexChanged += new EventHandler(TabChanged);
        FindTab = new System.Windows.Forms.TabPage();
        FindMatchEntireCellContentsCheckbox = new System.Windows.Forms.CheckBox();
        FindMatchEntireCellContentsCheckbox.CheckedChanged += new EventHandler(AnyCheckboxChanged);
        FindMatchCaseCheckbox = new System.Windows.Forms.CheckBox();
        FindMatchCaseCheckbox.CheckedChanged += new EventHandler(AnyCheckboxChanged);
        FindSearchInLabel = new System.Windows.Forms.Label();
        FindSearchInComboBox = new System.Windows.Forms.ComboBox();
        FindSearchInComboBox.SelectedValueChanged += new EventHandler(AnyComboBoxChanged);
        FindSearchTextBox = new System.Windows.Forms.TextBox();
        FindSearchTextBox.KeyDown += new KeyEventHandler(SearchOnEnter);
        FindSearchTextBox.TextChanged += new EventHandler(SynchronizeSearches);
        FindFindWhatLabel = new System.Windows.Forms.Label();
        ReplaceTab = new System.Windows.Forms.TabPage();
        ReplaceMatchEntireCellContentsCheckbox = new System.Windows.Forms.CheckBox();
        ReplaceMatchEntireCellContentsCheckbox.CheckedChanged += new EventHandler(AnyCheckboxChanged);
        ReplaceMatchCaseCheckbox = new System.Windows.Forms.CheckBox();
        ReplaceMatchCaseCheckbox.CheckedChanged += new EventHandler(AnyCheckboxChanged);
        ReplaceSearchInLabel = new System.Windows.Forms.Label();
        ReplaceSearchInComboBox = new System.Windows.Forms.ComboBox();
        ReplaceSearchInComboBox.SelectedValueChanged += new EventHandler(AnyComboBoxChanged);
        ReplaceReplaceWithLabel = new System.Windows.Forms.Label();
        ReplaceReplaceWithTextBox = new System.Windows.Forms.TextBox();
        ReplaceFindWhatLabel = new System.Windows.Forms.Label();
        ReplaceSearchTextBox = new System.Windows.Forms.TextBox();
        ReplaceSearchTextBox.KeyDown += new KeyEventHandler(SearchOnEnter);
        ReplaceSearchTextBox.TextChanged += new EventHandler(SynchronizeSearches);
        FindMatchesButton = new System.Windows.Forms.Button();
        FindMatchesButton.Click += new EventHandler(FindMatchesButton_Click);
        Cancel_Button = new System.Windows.Forms.Button();
        ReplaceAllButton = new System.Windows.Forms.Button();
        ReplaceAllButton.Click += new EventHandler(ReplaceAllButton_Click);
        ReplaceButton = new System.Windows.Forms.Button();
        ReplaceButton.Click += new EventHandler(ReplaceButton_Click);
        ResultsGroupBox = new System.Windows.Forms.GroupBox();
        ResultsDataGrid = new DoubleBufferedDataGridView();
        ResultsDataGrid.SelectionChanged += new EventHandler(UpdateBackgroundTable);
        MainTabContainer.SuspendLayout();
        FindTab.SuspendLayout();
        ReplaceTab.SuspendLayout();
        ResultsGroupBox.SuspendLayout();
        ((ISupportInitialize)ResultsDataGrid).BeginInit();
        SuspendLayout();
        // 
        // MainTabContainer
        // 
        MainTabContainer.Anchor =  AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
        MainTabContainer.Controls.Add(FindTab);
        MainTabContainer.Controls.Add(ReplaceTab);
        MainTabContainer.Location = new System.Drawing.Point(12, 12);
        MainTabContainer.Name = "MainTabContainer";
        MainTabContainer.SelectedIndex = 0;
        MainTabContainer.Size = new System.Drawing.Size(785, 160);
        MainTabContainer.TabIndex = 0;
        // 
        // FindTab
        // 
        FindTab.Controls.Add(FindMatchEntireCellContentsCheckbox);
        FindTab.Controls.Add(FindMatchCaseCheckbox);
        FindTab.Controls.Add(FindSearchInLabel);
        FindTab.Controls.Add(FindSearchInComboBox);
        FindTab.Controls.Add(FindSearchTextBox);
        FindTab.Controls.Add(FindFindWhatLabel);
        FindTab.Location = new System.Drawing.Point(4, 22);
        FindTab.Name = "FindTab";
        FindTab.Padding = new System.Windows.Forms.Padding(3);
        FindTab.Size = new System.Drawing.Size(777, 134);
        FindTab.TabIndex = 0;
        FindTab.Text = "Find";
        FindTab.UseVisualStyleBackColor = true;
        // 
        // FindMatchEntireCellContentsCheckbox
        // 
        FindMatchEntireCellContentsCheckbox.AutoSize = true;
        FindMatchEntireCellContentsCheckbox.Location = new System.Drawing.Point(113, 82);
        FindMatchEntireCellContentsCheckbox.Name = "FindMatchEntireCellContentsCheckbox";
        FindMatchEntireCellContentsCheckbox.Size = new System.Drawing.Size(148, 17);
        FindMatchEntireCellContentsCheckbox.TabIndex = 3;
        FindMatchEntireCellContentsCheckbox.Text = "Match entire cell contents";
        FindMatchEntireCellContentsCheckbox.UseVisualStyleBackColor = true;
        // 
        // FindMatchCaseCheckbox
        // 
        FindMatchCaseCheckbox.AutoSize = true;
        FindMatchCaseCheckbox.Location = new System.Drawing.Point(113, 59);
        FindMatchCaseCheckbox.Name = "FindMatchCaseCheckbox";
        FindMatchCaseCheckbox.Size = new System.Drawing.Size(82, 17);
        FindMatchCaseCheckbox.TabIndex = 2;
        FindMatchCaseCheckbox.Text = "Match case";
        FindMatchCaseCheckbox.UseVisualStyleBackColor = true;
        // 
        // FindSearchInLabel
        // 
        FindSearchInLabel.Location = new System.Drawing.Point(6, 35);
        FindSearchInLabel.Name = "FindSearchInLabel";
        FindSearchInLabel.Size = new System.Drawing.Size(101, 17);
        FindSearchInLabel.TabIndex = 3;
        FindSearchInLabel.Text = "Search in";
        // 
        // FindSearchInComboBox
        // 
        FindSearchInComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
        FindSearchInComboBox.FormattingEnabled = true;
        FindSearchInComboBox.Location = new System.Drawing.Point(113, 32);
        FindSearchInComboBox.Name = "FindSearchInComboBox";
        FindSearchInComboBox.Size = new System.Drawing.Size(262, 21);
        FindSearchInComboBox.TabIndex = 1;
        // 
        // FindSearchTextBox
        // 
        FindSearchTextBox.Anchor =  AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
        FindSearchTextBox.Location = new System.Drawing.Point(113, 6);
        FindSearchTextBox.Name = "FindSearchTextBox";
        FindSearchTextBox.Size = new System.Drawing.Size(658, 20);
        FindSearchTextBox.TabIndex = 0;
        // 
        // FindFindWhatLabel
        // 
        FindFindWhatLabel.Location = new System.Drawing.Point(6, 9);
        FindFindWhatLabel.Name = "FindFindWhatLabel";
        FindFindWhatLabel.Size = new System.Drawing.Size(101, 17);
        FindFindWhatLabel.TabIndex = 0;
        FindFindWhatLabel.Text = "Find what:";
        // 
        // ReplaceTab
        // 
        ReplaceTab.Controls.Add(ReplaceMatchEntireCellContentsCheckbox);
        ReplaceTab.Controls.Add(ReplaceMatchCaseCheckbox);
        ReplaceTab.Controls.Add(ReplaceSearchInLabel);
        ReplaceTab.Controls.Add(ReplaceSearchInComboBox);
        ReplaceTab.Controls.Add(ReplaceReplaceWithLabel);
        ReplaceTab.Controls.Add(ReplaceReplaceWithTextBox);
        ReplaceTab.Controls.Add(ReplaceFindWhatLabel);
        ReplaceTab.Controls.Add(ReplaceSearchTextBox);
        ReplaceTab.Location = new System.Drawing.Point(4, 22);
        ReplaceTab.Name = "ReplaceTab";
        ReplaceTab.Padding = new System.Windows.Forms.Padding(3);
        ReplaceTab.Size = new System.Drawing.Size(719, 134);
        ReplaceTab.TabIndex = 1;
        ReplaceTab.Text = "Replace";
        ReplaceTab.UseVisualStyleBackColor = true;
        // 
        // ReplaceMatchEntireCellContentsCheckbox
        // 
        ReplaceMatchEntireCellContentsCheckbox.AutoSize = true;
        ReplaceMatchEntireCellContentsCheckbox.Location = new System.Drawing.Point(113, 108);
        ReplaceMatchEntireCellContentsCheckbox.Name = "ReplaceMatchEntireCellContentsCheckbox";
        ReplaceMatchEntireCellContentsCheckbox.Size = new System.Drawing.Size(148, 17);
        ReplaceMatchEntireCellContentsCheckbox.TabIndex = 4;
        ReplaceMatchEntireCellContentsCheckbox.Text = "Match entire cell contents";
        ReplaceMatchEntireCellContentsCheckbox.UseVisualStyleBackColor = true;
        // 
        // ReplaceMatchCaseCheckbox
        // 
        ReplaceMatchCaseCheckbox.AutoSize = true;
        ReplaceMatchCaseCheckbox.Location = new System.Drawing.Point(113, 85);
        ReplaceMatchCaseCheckbox.Name = "ReplaceMatchCaseCheckbox";
        ReplaceMatchCaseCheckbox.Size = new System.Drawing.Size(82, 17);
        ReplaceMatchCaseCheckbox.TabIndex = 3;
        ReplaceMatchCaseCheckbox.Text = "Match case";
        ReplaceMatchCaseCheckbox.UseVisualStyleBackColor = true;
        // 
        // ReplaceSearchInLabel
        // 
        ReplaceSearchInLabel.Location = new System.Drawing.Point(6, 61);
        ReplaceSearchInLabel.Name = "ReplaceSearchInLabel";
        ReplaceSearchInLabel.Size = new System.Drawing.Size(101, 17);
        ReplaceSearchInLabel.TabIndex = 7;
        ReplaceSearchInLabel.Text = "Search in";
        // 
        // ReplaceSearchInComboBox
        // 
        ReplaceSearchInComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
        ReplaceSearchInComboBox.FormattingEnabled = true;
        ReplaceSearchInComboBox.Location = new System.Drawing.Point(113, 58);
        ReplaceSearchInComboBox.Name = "ReplaceSearchInComboBox";
        ReplaceSearchInComboBox.Size = new System.Drawing.Size(262, 21);
        ReplaceSearchInComboBox.TabIndex = 2;
        // 
        // ReplaceReplaceWithLabel
        // 
        ReplaceReplaceWithLabel.Location = new System.Drawing.Point(6, 35);
        ReplaceReplaceWithLabel.Name = "ReplaceReplaceWithLabel";
        ReplaceReplaceWithLabel.Size = new System.Drawing.Size(101, 17);
        ReplaceReplaceWithLabel.TabIndex = 3;
        ReplaceReplaceWithLabel.Text = "Replace with:";
        // 
        // ReplaceReplaceWithTextBox
        // 
        ReplaceReplaceWithTextBox.Anchor =  AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
        ReplaceReplaceWithTextBox.Location = new System.Drawing.Point(113, 32);
        ReplaceReplaceWithTextBox.Name = "ReplaceReplaceWithTextBox";
        ReplaceReplaceWithTextBox.Size = new System.Drawing.Size(600, 20);
        ReplaceReplaceWithTextBox.TabIndex = 1;
        // 
        // ReplaceFindWhatLabel
        // 
        ReplaceFindWhatLabel.Location = new System.Drawing.Point(6, 9);
        ReplaceFindWhatLabel.Name = "ReplaceFindWhatLabel";
        ReplaceFindWhatLabel.Size = new System.Drawing.Size(101, 17);
        ReplaceFindWhatLabel.TabIndex = 1;
        ReplaceFindWhatLabel.Text = "Find what:";
        // 
        // ReplaceSearchTextBox
        // 
        ReplaceSearchTextBox.Anchor =  AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
        ReplaceSearchTextBox.Location = new System.Drawing.Point(113, 6);
        ReplaceSearchTextBox.Name = "ReplaceSearchTextBox";
        ReplaceSearchTextBox.Size = new System.Drawing.Size(600, 20);
        ReplaceSearchTextBox.TabIndex = 0;
        // 
        // FindMatchesButton
        // 
        FindMatchesButton.Anchor =  AnchorStyles.Bottom | AnchorStyles.Right;
        FindMatchesButton.Location = new System.Drawing.Point(537, 446);
        FindMatchesButton.Name = "FindMatchesButton";
        FindMatchesButton.Size = new System.Drawing.Size(127, 23);
        FindMatchesButton.TabIndex = 4;
        FindMatchesButton.Text = "&Find";
        FindMatchesButton.UseVisualStyleBackColor = true;
        // 
        // Cancel_Button
        // 
        Cancel_Button.Anchor =  AnchorStyles.Bottom | AnchorStyles.Right;
        Cancel_Button.DialogResult = DialogResult.Cancel;
        Cancel_Button.Location = new System.Drawing.Point(670, 446);
        Cancel_Button.Name = "Cancel_Button";
        Cancel_Button.Size = new System.Drawing.Size(127, 23);
        Cancel_Button.TabIndex = 5;
        Cancel_Button.Text = "&Cancel";
        Cancel_Button.UseVisualStyleBackColor = true;
        // 
        // ReplaceAllButton
        // 
        ReplaceAllButton.Anchor =  AnchorStyles.Bottom | AnchorStyles.Left;
        ReplaceAllButton.Location = new System.Drawing.Point(12, 446);
        ReplaceAllButton.Name = "ReplaceAllButton";
        ReplaceAllButton.Size = new System.Drawing.Size(127, 23);
        ReplaceAllButton.TabIndex = 2;
        ReplaceAllButton.Text = "Replace &all";
        ReplaceAllButton.UseVisualStyleBackColor = true;
        ReplaceAllButton.Visible = false;
        // 
        // ReplaceButton
        // 
        ReplaceButton.Anchor =  AnchorStyles.Bottom | AnchorStyles.Left;
        ReplaceButton.Location = new System.Drawing.Point(145, 446);
        ReplaceButton.Name = "ReplaceButton";
        ReplaceButton.Size = new System.Drawing.Size(127, 23);
        ReplaceButton.TabIndex = 3;
        ReplaceButton.Text = "&Replace";
        ReplaceButton.UseVisualStyleBackColor = true;
        ReplaceButton.Visible = false;
        // 
        // ResultsGroupBox
        // 
        ResultsGroupBox.Anchor =  AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        ResultsGroupBox.Controls.Add(ResultsDataGrid);
        ResultsGroupBox.Location = new System.Drawing.Point(12, 178);
        ResultsGroupBox.Name = "ResultsGroupBox";
        ResultsGroupBox.Size = new System.Drawing.Size(785, 262);
        ResultsGroupBox.TabIndex = 1;
        ResultsGroupBox.TabStop = false;
        ResultsGroupBox.Text = "Results";
        // 
        // ResultsDataGrid
        // 
        ResultsDataGrid.AllowUserToAddRows = false;
        ResultsDataGrid.AllowUserToDeleteRows = false;
        ResultsDataGrid.AllowUserToResizeRows = false;
        ResultsDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        ResultsDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        ResultsDataGrid.Dock = DockStyle.Fill;
        ResultsDataGrid.EditMode = DataGridViewEditMode.EditProgrammatically;
        ResultsDataGrid.Location = new System.Drawing.Point(3, 16);
        ResultsDataGrid.MultiSelect = false;
        ResultsDataGrid.Name = "ResultsDataGrid";
        ResultsDataGrid.ReadOnly = true;
        ResultsDataGrid.RowHeadersVisible = false;
        ResultsDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        ResultsDataGrid.Size = new System.Drawing.Size(779, 243);
        ResultsDataGrid.TabIndex = 0;
        // 
        // FindAndReplace
        // 
        CancelButton = Cancel_Button;
        ClientSize = new System.Drawing.Size(809, 481);
        Controls.Add(ResultsGroupBox);
        Controls.Add(ReplaceButton);
        Controls.Add(ReplaceAllButton);
        Controls.Add(Cancel_Button);
        Controls.Add(FindMatchesButton);
        Controls.Add(MainTabContainer);
        KeyPreview = true;
        MaximizeBox = false;
        MinimizeBox = false;
        MinimumSize = new System.Drawing.Size(587, 320);
        Name = "FindAndReplace";
        Text = "Find and replace";
        KeyDown += HandleShortcuts;
        MainTabContainer.ResumeLayout(false);
        FindTab.ResumeLayout(false);
        FindTab.PerformLayout();
        ReplaceTab.ResumeLayout(false);
        ReplaceTab.PerformLayout();
        ResultsGroupBox.ResumeLayout(false);
        ((ISupportInitialize)ResultsDataGrid).EndInit();
        ResumeLayout(false);
    }

    /// <summary>
    /// Designer-built controls; the Find and Replace tabs each hold a matching set of search-text,
    /// search-in and match option controls.
    /// </summary>
    internal TabControl MainTabContainer;
    internal TabPage FindTab;
    internal TabPage ReplaceTab;
    internal Button FindMatchesButton;
    internal Button Cancel_Button;
    internal ComboBox FindSearchInComboBox;
    internal TextBox FindSearchTextBox;
    internal Label FindFindWhatLabel;
    internal Label FindSearchInLabel;
    internal CheckBox FindMatchEntireCellContentsCheckbox;
    internal CheckBox FindMatchCaseCheckbox;
    internal Button ReplaceAllButton;
    internal Button ReplaceButton;
    internal Label ReplaceFindWhatLabel;
    internal TextBox ReplaceSearchTextBox;
    internal Label ReplaceReplaceWithLabel;
    internal TextBox ReplaceReplaceWithTextBox;
    internal CheckBox ReplaceMatchEntireCellContentsCheckbox;
    internal CheckBox ReplaceMatchCaseCheckbox;
    internal Label ReplaceSearchInLabel;
    internal ComboBox ReplaceSearchInComboBox;
    internal GroupBox ResultsGroupBox;
    internal DoubleBufferedDataGridView ResultsDataGrid;

    /// <summary>
    /// This class has strong ties to the main application and should only be used in this context. Generalizing can make it even more robust than it is now.
    /// </summary>
    public FindAndReplace(bool findMode, DatabaseVisualizer databaseVisualizerReference_, List<Tuple<string, string, Type>> columnInfo, string initialSearchString)
    {
        // Must run first, since the statements below set properties on the controls it creates.
        InitializeComponent();
        DatabaseVisualizerReference = databaseVisualizerReference_;
        DatabaseVisualizerReference.BackgroundOperationStarted += HandleVisualizerBackgroundOperationStarted;
        DatabaseVisualizerReference.BackgroundOperationCompleted += HandleVisualizerBackgroundOperationCompleted;
        // Setting the text raises SynchronizeSearches when it differs from the empty default, so
        // the Replace box receives the same initial text.
        FindSearchTextBox.Text = initialSearchString;
        // Only string columns can be searched; the "all columns" entry is put first so it is the
        // default choice.
        var searchableColumns = columnInfo.Where(c => c.Item3 == typeof(string));
        // DisplayMember shows each tuple's Item1, while SelectedValue yields Item2, the key that
        // LoadMatches and the replace handlers compare with AllColumns.
        FindSearchInComboBox.DataSource = new[] { AllColumnsTuple }.Concat(searchableColumns).ToList();
        FindSearchInComboBox.DisplayMember = "Item1";
        FindSearchInComboBox.ValueMember = "Item2";
        // Each combo box gets its own list so the two do not share a binding position and their
        // selections stay independent.
        ReplaceSearchInComboBox.DataSource = new[] { AllColumnsTuple }.Concat(searchableColumns).ToList();
        ReplaceSearchInComboBox.DisplayMember = "Item1";
        ReplaceSearchInComboBox.ValueMember = "Item2";
        // Keeps every column, non-string ones included, so LoadMatchesCompleted can map result
        // column keys to display names.
        ColumnInfoContainer = columnInfo.ToList();
        if (findMode)
        {
            MainTabContainer.SelectedTab = FindTab;
        }
        else
        {
            // This raises TabChanged while Initialized is still false, so the replace buttons are
            // made visible explicitly below.
            MainTabContainer.SelectedTab = ReplaceTab;
            ReplaceAllButton.Visible = true;
            ReplaceButton.Visible = true;
        }
        // Set last so TabChanged, raised while the starting tab is chosen, does not toggle the
        // replace buttons before construction is done.
        Initialized = true;
    }

    /// <summary>
    /// False until the constructor's last step; TabChanged only toggles button visibility once it
    /// is true.
    /// </summary>
    private bool Initialized { get; set; }

    /// <summary>
    /// Its Item2 equals the AllColumns constant; the search-in checks compare the selected value
    /// against that constant.
    /// </summary>
    private static Tuple<string, string, Type> AllColumnsTuple { get; set; } = new(Resources.AllColumns, "AllColumns", typeof(DBNull));

    private const string AllColumns = "AllColumns";

    /// <summary>
    /// Runs the searches and replacements for this form and reports their results through the
    /// events subscribed in the constructor.
    /// </summary>
    private readonly DatabaseVisualizer DatabaseVisualizerReference;

    private List<Tuple<string, string, Type>> ColumnInfoContainer { get; set; }

    /// <summary>
    /// True from the moment LoadMatches dispatches a search until LoadMatchesCompleted has rebound
    /// the grid; UpdateBackgroundTable does nothing while it is set.
    /// </summary>
    private bool SuppressRowUpdates { get; set; } = false;

    /// <summary>
    /// Starts true, so the first Replace or Replace all click runs a search before anything is
    /// replaced.
    /// </summary>
    private bool SearchIsDirty { get; set; } = true;
    /// <summary>
    /// Overwrites the designer's fixed English captions with resource strings. Both tabs reuse the
    /// same strings for their matching labels.
    /// </summary>
    protected override void ApplyTranslations()
    {
        {
            Text = Resources.FindAndReplace;
            ReplaceAllButton.Text = Resources.ReplaceAll1;
            ReplaceButton.Text = Resources.Replace1;
            FindMatchesButton.Text = Resources.Find1;
            Cancel_Button.Text = Resources.Cancel1;
            ResultsGroupBox.Text = Resources.Results;
            FindTab.Text = Resources.Find;
            FindFindWhatLabel.Text = Resources.FindWhat1;
            FindSearchInLabel.Text = Resources.SearchIn;
            FindMatchCaseCheckbox.Text = Resources.Matchcase1;
            FindMatchEntireCellContentsCheckbox.Text = Resources.MatchEntireCellContents;
            // The tab caption drops the "&" that the shared resource string carries for the
            // button's access key.
            ReplaceTab.Text = Resources.Replace1?.Replace("&", string.Empty);
            ReplaceFindWhatLabel.Text = Resources.FindWhat1;
            ReplaceReplaceWithLabel.Text = Resources.ReplaceWith;
            ReplaceSearchInLabel.Text = Resources.SearchIn;
            ReplaceMatchCaseCheckbox.Text = Resources.Matchcase1;
            ReplaceMatchEntireCellContentsCheckbox.Text = Resources.MatchEntireCellContents;
        }
    }
    /// <summary>
    /// Returns only the Find box text; because SynchronizeSearches mirrors the boxes, this is also
    /// the Replace tab's search text.
    /// </summary>
    public string RetrieveFormOptions()
    {
        return FindSearchTextBox.Text;
    }

    /// <summary>
    /// Locks the form for any background operation the visualizer reports, whichever one started
    /// it.
    /// </summary>
    private void HandleVisualizerBackgroundOperationStarted()
    {
        LockUI(true);
    }

    /// <summary>
    /// Completion result decides the follow-up: a DataTable is search results, a
    /// HashSet&lt;long&gt; is the set of updated record indexes. Any other or null result only
    /// unlocks the UI.
    /// </summary>
    private void HandleVisualizerBackgroundOperationCompleted(object result)
    {
        LockUI(false);
        if (result is not null)
        {
            // The checks use exact runtime types, so an object derived from DataTable or another
            // set type takes neither branch and only unlocks the UI.
            if (result.GetType() == typeof(DataTable))
            {
                {
                    var result_ = (DataTable)result;
                    LoadMatchesCompleted(result_);
                }
            }
            else if (result.GetType() == typeof(HashSet<long>))
            {
                {
                    var result_ = (HashSet<long>)result;
                    ReplaceMatchesCompleted(result_);
                }
            }
        }
    }

    /// <summary>
    /// Because KeyPreview is on, Ctrl+F searches from anywhere in the form, using the criteria on
    /// the active tab.
    /// </summary>
    private void HandleShortcuts(object s, KeyEventArgs e)
    {
        if (e.Control && e.KeyCode == Keys.F)
        {
            e.Handled = true;
            LoadMatches();
        }
    }

    /// <summary>
    /// Wired to both search boxes. Enter searches straight away; every other key marks the current
    /// results stale.
    /// </summary>
    private void SearchOnEnter(object s, KeyEventArgs e)
    {
        if (e.KeyCode == System.Windows.Forms.Keys.Return)
        {
            e.Handled = true;
            LoadMatches();
        }
        else
        {
            // Any key other than Enter marks the results stale, so Replace first searches again.
            SearchIsDirty = true;
        }
    }

    /// <summary>
    /// Keeps both search boxes holding the same text. The inequality check stops the two
    /// TextChanged handlers from setting each other back and forth.
    /// </summary>
    private void SynchronizeSearches(object s, EventArgs e)
    {
        // The sender is always one of the two search boxes, since only they subscribe this
        // handler.
        var t = (TextBox)s;
        if (t == FindSearchTextBox)
        {
            // The null-to-empty coalescing makes a null Text compare equal to an empty one, so no
            // needless assignment is made.
            if ((t.Text ?? "") != (ReplaceSearchTextBox.Text ?? ""))
            {
                ReplaceSearchTextBox.Text = t.Text;
            }
        }
        else if ((t.Text ?? "") != (FindSearchTextBox.Text ?? ""))
        {
            FindSearchTextBox.Text = t.Text;
        }
    }

    private void TabChanged(object s, EventArgs e)
    {
        // Every tab switch marks the results stale, because each tab reads its own criteria
        // controls.
        SearchIsDirty = true;
        if (Initialized)
        {
            // The replace buttons are shown only while the Replace tab is active.
            var isReplaceTab = ((TabControl)s).SelectedTab == ReplaceTab;
            ReplaceAllButton.Visible = isReplaceTab;
            ReplaceButton.Visible = isReplaceTab;
        }
    }

    /// <summary>
    /// Any change to a match option invalidates the current results.
    /// </summary>
    private void AnyCheckboxChanged(object s, EventArgs e)
    {
        SearchIsDirty = true;
    }

    /// <summary>
    /// Changing the searched column invalidates the current results.
    /// </summary>
    private void AnyComboBoxChanged(object s, EventArgs e)
    {
        SearchIsDirty = true;
    }

    private void FindMatchesButton_Click(object sender, EventArgs e)
    {
        LoadMatches();
    }

    private void ReplaceAllButton_Click(object sender, EventArgs e)
    {
        // Holds the Replace tab's search text; the replacement text is read from
        // ReplaceReplaceWithTextBox when the call is made.
        string replaceString = ReplaceSearchTextBox.Text;
        // True when the leading "all columns" entry is selected, whose SelectedValue is the
        // AllColumns key.
        var allColumns = (DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue) ?? "") == AllColumns;
        // A click with no results or with changed criteria only runs the search; the user must
        // press again to replace, so a replace never acts on results that no longer match the
        // inputs.
        if (ResultsDataGrid.RowCount == 0 || SearchIsDirty)
        {
            LoadMatches();
        }
        else if (string.IsNullOrEmpty(replaceString) & allColumns)
        {
            // Replacing empty text is refused unless the search is limited to one named column.
            MessageBox.Show(Resources.YouMustChooseASpecificColumnWhenReplacingEmptyValues);
        }
        else if (MessageBox.Show(Resources.NumberOfRecordsToBeUpdated + TextConstants.HyphenSpacer + ResultsDataGrid.RowCount.ToString() + Environment.NewLine + Environment.NewLine + Resources.DoYouWantToContinue, Resources.Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
            // The confirmation shows the grid's row count, and every one of those rows is listed
            // here.
            var rowIndexes = new List<long>();
            // Collects the record index of every listed match, so Replace all acts on the matches
            // as shown, not on a fresh search.
            for (int i = 0, loopTo = ResultsDataGrid.RowCount - 1; i <= loopTo; i++)
                rowIndexes.Add(DatabaseHelper.NullSafeLong(ResultsDataGrid.Rows[i].Cells[DatabaseHelper.RowIndexColumnName].Value));
            // Passes both the all-columns flag and the selected key, which is AllColumns itself
            // when all columns are chosen. The visualizer reports the updated indexes as a
            // HashSet, which reaches ReplaceMatchesCompleted.
            DatabaseVisualizerReference.InvokePerformReplacements(
                replaceString,
                ReplaceReplaceWithTextBox.Text,
                ReplaceMatchCaseCheckbox.Checked,
                ReplaceMatchEntireCellContentsCheckbox.Checked,
                rowIndexes,
                allColumns,
                DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue)
            );
        }
    }

    /// <summary>
    /// Uses the same stale-results and empty-text guards as Replace all, but updates only the one
    /// selected row and asks for no confirmation.
    /// </summary>
    private void ReplaceButton_Click(object sender, EventArgs e)
    {
        string replaceString = ReplaceSearchTextBox.Text;
        var allColumns = (DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue) ?? "") == AllColumns;
        if (ResultsDataGrid.RowCount == 0 || SearchIsDirty)
        {
            LoadMatches();
        }
        else if (string.IsNullOrEmpty(replaceString) & allColumns)
        {
            MessageBox.Show(Resources.YouMustChooseASpecificColumnWhenReplacingEmptyValues);
        }
        else if (ResultsDataGrid.SelectedRows.Count == 1)
        {
            // The record index is read from the hidden row-index column of the selected result
            // row.
            var rowIndexes =
                new List<long>(1) { DatabaseHelper.NullSafeLong(ResultsDataGrid.SelectedRows[0].Cells[DatabaseHelper.RowIndexColumnName].Value) };

            DatabaseVisualizerReference.InvokePerformReplacements(
                replaceString,
                ReplaceReplaceWithTextBox.Text,
                ReplaceMatchCaseCheckbox.Checked,
                ReplaceMatchEntireCellContentsCheckbox.Checked,
                rowIndexes,
                allColumns,
                DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue)
            );
        }
        else
        {
            // Reached when no row is selected, as after LoadMatchesCompleted clears the selection
            // following a search.
            MessageBox.Show(Resources.NoRecordHasBeenSelected);
        }
    }

    /// <summary>
    /// Handles a finished replacement. It shades the updated rows, moves on or refreshes the
    /// display, and reports how many rows changed.
    /// </summary>
    private void ReplaceMatchesCompleted(HashSet<long> updatedRowIndexes)
    {
        foreach (DataGridViewRow r in ResultsDataGrid.Rows)
        {
            for (int i = 0, loopTo = ResultsDataGrid.ColumnCount - 1; i <= loopTo; i++)
            {
                // Rows whose index came back in the update set are shaded; the colour check avoids
                // reassigning a style that is already set, so cells are not repainted for nothing.
                if (updatedRowIndexes.Contains(DatabaseHelper.NullSafeLong(r.Cells[DatabaseHelper.RowIndexColumnName].Value)) && r.Cells[i].Style.BackColor != System.Drawing.SystemColors.ControlLight)
                {
                    r.Cells[i].Style.BackColor = System.Drawing.SystemColors.ControlLight;
                }
            }
        }
        if (updatedRowIndexes.Count == 1)
        {
            // A value of -1 means the updated record has not been found in the grid.
            int updatedRowIndex = -1;
            long oldPageNum = -1;
            for (int i = 0, loopTo1 = ResultsDataGrid.RowCount - 1; i <= loopTo1; i++)
            {
                // Casts the cell straight to long, unlike the other lookups, so a row whose index
                // cell is null or not a long throws here. ElementAtOrDefault(0) is the only
                // element, since the set holds exactly one index.
                if ((long)ResultsDataGrid.Rows[i].Cells[DatabaseHelper.RowIndexColumnName].Value == updatedRowIndexes.ElementAtOrDefault(0))
                {
                    updatedRowIndex = i;
                    oldPageNum = (long)ResultsDataGrid.Rows[i].Cells["PageNum"].Value;
                    break;
                }
            }
            // After a single replace, selection moves to the next match so repeated Replace clicks
            // walk through the list. If the updated row was the last match, the display is
            // refreshed on that row instead.
            if (updatedRowIndex > -1 && updatedRowIndex + 1 < ResultsDataGrid.RowCount)
            {
                ResultsDataGrid.Rows[updatedRowIndex].Selected = false;
                ResultsDataGrid.Rows[updatedRowIndex + 1].Selected = true;
                // A refresh is only requested here when the next match sits on the same page;
                // moving the selection already raised SelectionChanged, which selects the row on
                // its page through UpdateBackgroundTable.
                if ((long)ResultsDataGrid.Rows[updatedRowIndex + 1].Cells["PageNum"].Value == oldPageNum)
                {
                    long rowIndex = (long)ResultsDataGrid.Rows[updatedRowIndex + 1].Cells[DatabaseHelper.RowIndexColumnName].Value;
                    DatabaseVisualizerReference.InvokeDisplayUpdate(rowIndex);
                }
            }
            else
            {
                // Reached also when updatedRowIndex stays -1, meaning the index was not found in
                // the grid; Rows[-1] then throws.
                long rowIndex = (long)ResultsDataGrid.Rows[updatedRowIndex].Cells[DatabaseHelper.RowIndexColumnName].Value;
                DatabaseVisualizerReference.InvokeDisplayUpdate(rowIndex);
            }
        }
        else if (updatedRowIndexes.Count > 0)
        {
            // With several updated rows there is no single row to focus, so the whole display is
            // refreshed.
            DatabaseVisualizerReference.InvokeDisplayUpdate();
        }
        // Shown for every completed replacement, including one that reports zero updated rows.
        MessageBox.Show(Resources.TheUpdateWasSuccessful + TextConstants.HyphenSpacer + Resources.Rows + " " + updatedRowIndexes.Count.ToString());
    }

    /// <summary>
    /// SelectionChanged handler that shows the chosen match in the visualizer by its page and
    /// record index.
    /// </summary>
    private void UpdateBackgroundTable(object s, EventArgs e)
    {
        if (!SuppressRowUpdates)
        {
            var g = (DoubleBufferedDataGridView)s;
            if (g.SelectedRows.Count == 1)
            {
                var r = g.SelectedRows[0];
                // PageNum in the results is 1-based; the visualizer takes a 0-based page index, so
                // page 3 becomes index 2.
                int newPageIndex = Convert.ToInt32(DatabaseHelper.NullSafeLong(r.Cells["PageNum"].Value)) - 1;
                long rowIndex = DatabaseHelper.NullSafeLong(r.Cells[DatabaseHelper.RowIndexColumnName].Value);
                // Runs on the visualizer through its Invoke.
                DatabaseVisualizerReference.Invoke(new Action(() => DatabaseVisualizerReference.SelectRow(newPageIndex, rowIndex)));
            }
        }
    }

    /// <summary>
    /// Locks the UI before dispatching, without waiting for the visualizer's started event, so the
    /// user cannot start a second search at once.
    /// </summary>
    private void LoadMatches()
    {
        LockUI(true);
        // Blocks UpdateBackgroundTable while the grid is rebound, so reloading results does not
        // push selection changes to the viewer; LoadMatchesCompleted turns it back off.
        SuppressRowUpdates = true;
        string searchString;
        bool matchCase;
        bool matchEntireCell;
        bool searchInAllColumns;
        string columnName;
        // Criteria come only from the visible tab's controls. The search text matches on both
        // tabs, but the match options and column do not.
        if (MainTabContainer.SelectedTab == FindTab)
        {
            searchString = FindSearchTextBox.Text;
            matchCase = FindMatchCaseCheckbox.Checked;
            matchEntireCell = FindMatchEntireCellContentsCheckbox.Checked;
            searchInAllColumns = (DatabaseHelper.NullSafeString(FindSearchInComboBox.SelectedValue) ?? "") == AllColumns;
            columnName = DatabaseHelper.NullSafeString(FindSearchInComboBox.SelectedValue);
        }
        else
        {
            searchString = ReplaceSearchTextBox.Text;
            matchCase = ReplaceMatchCaseCheckbox.Checked;
            matchEntireCell = ReplaceMatchEntireCellContentsCheckbox.Checked;
            searchInAllColumns = (DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue) ?? "") == AllColumns;
            columnName = DatabaseHelper.NullSafeString(ReplaceSearchInComboBox.SelectedValue);
        }
        // Cleared before the search is dispatched, so edits made while it runs mark the results
        // dirty again.
        SearchIsDirty = false;
        // The search runs in the visualizer and reports back through BackgroundOperationCompleted
        // as a DataTable, handled by LoadMatchesCompleted.
        DatabaseVisualizerReference.Invoke(new Action(() => DatabaseVisualizerReference.InvokeFindAllMatches(searchString, matchCase, matchEntireCell, searchInAllColumns, columnName)));
    }

    /// <summary>
    /// Receives search results from the completion handler and shows them in the grid.
    /// </summary>
    private void LoadMatchesCompleted(DataTable findResults)
    {
        // For example, twelve matches give a header of the Results caption followed by " - 12".
        ResultsGroupBox.Text = string.Format("{0} - {1}", Resources.Results, findResults.Rows.Count);
        // First results bind the grid and set up its columns; later results reuse the same table
        // by clearing and merging, so the column setup survives. With zero first results the grid
        // stays unbound.
        if (ResultsDataGrid.DataSource is null)
        {
            if (findResults.Rows.Count > 0)
            {
                // The grid is hidden while columns are hidden and renamed, then shown again.
                ResultsDataGrid.Visible = false;
                ResultsDataGrid.DataSource = findResults;
                // Hidden columns stay in the bound table, so the replace handlers can still read
                // the record index and page number from each row.
                ResultsDataGrid.Columns[DatabaseHelper.RowIndexColumnName].Visible = false;
                ResultsDataGrid.Columns["RowNum"].Visible = false;
                ResultsDataGrid.Columns["PageNum"].HeaderText = Resources.Page;
                ResultsDataGrid.Columns["MatchNum"].HeaderText = Resources.Number;
                // Renames each additional info column to its display name; First throws if
                // ColumnInfoContainer has no column whose key matches.
                foreach (string additionalColumn in DatabaseVisualizer.AdditionalInfoColumns)
                {
                    if (ResultsDataGrid.Columns.Contains(additionalColumn))
                        ResultsDataGrid.Columns[additionalColumn].HeaderText = ColumnInfoContainer.First(f => (f.Item2 ?? "") == (additionalColumn ?? "")).Item1;
                }

                ResultsDataGrid.Visible = true;
            }
        }
        else
        {
            ((DataTable)ResultsDataGrid.DataSource).Rows.Clear();
            // The existing table has already been emptied above, so on zero results it stays
            // empty.
            if (findResults.Rows.Count > 0)
            {
                ((DataTable)ResultsDataGrid.DataSource).Merge(findResults);
            }

            ((DataTable)ResultsDataGrid.DataSource).AcceptChanges();
        }

        // No match is selected after loading, so nothing jumps until the user picks a row.
        ResultsDataGrid.ClearSelection();
        // Turned off only after ClearSelection, so clearing the selection never sends a row
        // selection to the visualizer.
        SuppressRowUpdates = false;
        if (findResults.Rows.Count == 0)
        {
            // The grid has still been emptied at this point, so results from an earlier search are
            // no longer listed.
            MessageBox.Show(Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria);
        }
    }

    /// <summary>
    /// Disables every control that can start a search or replace while a background operation runs.
    /// </summary>
    private void LockUI(bool @lock)
    {
        if (@lock)
        {
            // The wait cursor shows while the form is locked; Arrow is restored when it unlocks.
            Cursor = Cursors.WaitCursor;
        }
        else
        {
            Cursor = Cursors.Arrow;
        }

        // Disabling the tab container also disables every criteria control inside both tabs;
        // Cancel stays enabled, so the dialog can still be closed.
        MainTabContainer.Enabled = !@lock;
        ResultsDataGrid.Enabled = !@lock;
        ReplaceAllButton.Enabled = !@lock;
        ReplaceButton.Enabled = !@lock;
        FindMatchesButton.Enabled = !@lock;
    }
}
