/*
 * Runs a Windows Forms dialog where the user browses folders, filters files by type and builds a
 * list of data files to analyze. The constructor fills the type filter based on the data format,
 * loads favorites, Desktop, Documents and ready drives as lazily expanded tree nodes, and
 * navigates to the start directory. It then pre-fills the selection from every initial file after
 * the first slot. Selecting a folder node lists its matching files in FileListView. Double-click
 * or the include button validates each file by kind and copies it into SelectedFilesListView.
 * Every tree node carries a DirectoryInfo in Tag and a single placeholder child until scanned.
 * After the dialog closes, the caller reads results through RetrieveFormOptions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
    public class FileSelection : FormTemplate
    {
        /// <summary>
        /// Owns the image list, tooltip and both context menus, so disposing it releases them along
        /// with the form.
        /// </summary>
        private System.ComponentModel.IContainer components;
        internal SplitContainer InnerSplitContainer;
        internal ImageList ImageListControl;
        internal TreeView FolderBrowserTreeView;
        internal ListView FileListView;
        internal ColumnHeader NameColumn;
        internal ColumnHeader SizeColumn;
        internal ColumnHeader LastModified;
        internal TextBox CurrentPathTextBox;
        internal ListView SelectedFilesListView;
        internal SplitContainer OuterSplitContainer;
        internal ComboBox FileTypeComboBox;
        internal ToolTip FormTooltip;
        internal ColumnHeader SelectedFilesColumn;
        internal Button RemoveSelectionButton;
        internal Button AddSelectionButton;
        internal Button ClearListButton;
        internal Button Cancel_Button;
        internal Button OkButton;
        internal CheckBox AnalyzeFilesSeparatelyCheckbox;
        internal Panel SelectedFilesPanel;
        internal Label FileNameLabel;
        internal ContextMenuStrip AddNewFavoriteContextMenu;
        internal ToolStripMenuItem AddFolderToFavoritesToolStripMenuItem;
        internal ContextMenuStrip RemoveFavoriteContextMenu;
        internal ToolStripMenuItem RemoveFavoriteToolStripMenuItem;
        internal SplitContainer TreeSplitContainer;
        internal TreeView FavoritesTreeView;
        internal ToolStripMenuItem RenameFavoriteToolStripMenuItem;

        /// <summary>
        /// Disposes the owned components only on an explicit Dispose; base.Dispose sits in finally
        /// so the form is released even if component disposal throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Builds the layout: the outer split holds the inner split (trees left, file list right)
        /// and the selected-files panel, and the tree split stacks favorites above the folder
        /// browser. Both trees share FolderClicked, FolderExpanded, AddFavorite and
        /// RemoveOpposingSelection. Only the favorites tree also gets RemoveFavorite and the
        /// label-edit handler. Layout stays suspended until every control is configured.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileSelection));
            this.InnerSplitContainer = new SplitContainer();
            this.TreeSplitContainer = new SplitContainer();
            this.FavoritesTreeView = new TreeView();
            this.ImageListControl = new ImageList(this.components);
            this.FolderBrowserTreeView = new TreeView();
            this.FileListView = new ListView();
            this.NameColumn = new ColumnHeader();
            this.LastModified = new ColumnHeader();
            this.SizeColumn = new ColumnHeader();
            this.CurrentPathTextBox = new TextBox();
            this.SelectedFilesListView = new ListView();
            this.SelectedFilesColumn = new ColumnHeader();
            this.OuterSplitContainer = new SplitContainer();
            this.SelectedFilesPanel = new Panel();
            this.AddSelectionButton = new Button();
            this.RemoveSelectionButton = new Button();
            this.FileTypeComboBox = new ComboBox();
            this.FormTooltip = new ToolTip(this.components);
            this.ClearListButton = new Button();
            this.Cancel_Button = new Button();
            this.OkButton = new Button();
            this.AnalyzeFilesSeparatelyCheckbox = new CheckBox();
            this.FileNameLabel = new Label();
            this.AddNewFavoriteContextMenu = new ContextMenuStrip(this.components);
            this.AddFolderToFavoritesToolStripMenuItem = new ToolStripMenuItem();
            this.RemoveFavoriteContextMenu = new ContextMenuStrip(this.components);
            this.RenameFavoriteToolStripMenuItem = new ToolStripMenuItem();
            this.RemoveFavoriteToolStripMenuItem = new ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)this.InnerSplitContainer).BeginInit();
            this.InnerSplitContainer.Panel1.SuspendLayout();
            this.InnerSplitContainer.Panel2.SuspendLayout();
            this.InnerSplitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.TreeSplitContainer).BeginInit();
            this.TreeSplitContainer.Panel1.SuspendLayout();
            this.TreeSplitContainer.Panel2.SuspendLayout();
            this.TreeSplitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.OuterSplitContainer).BeginInit();
            this.OuterSplitContainer.Panel1.SuspendLayout();
            this.OuterSplitContainer.Panel2.SuspendLayout();
            this.OuterSplitContainer.SuspendLayout();
            this.SelectedFilesPanel.SuspendLayout();
            this.AddNewFavoriteContextMenu.SuspendLayout();
            this.RemoveFavoriteContextMenu.SuspendLayout();
            this.SuspendLayout();
            //
            // InnerSplitContainer
            //
            this.InnerSplitContainer.Dock = DockStyle.Fill;
            this.InnerSplitContainer.Location = new Point(0, 0);
            this.InnerSplitContainer.Name = "InnerSplitContainer";
            this.InnerSplitContainer.Panel1.Controls.Add(this.TreeSplitContainer);
            this.InnerSplitContainer.Panel2.Controls.Add(this.FileListView);
            this.InnerSplitContainer.Size = new Size(653, 438);
            this.InnerSplitContainer.SplitterDistance = 286;
            this.InnerSplitContainer.TabIndex = 0;
            //
            // TreeSplitContainer
            //
            this.TreeSplitContainer.Dock = DockStyle.Fill;
            this.TreeSplitContainer.Location = new Point(0, 0);
            this.TreeSplitContainer.Name = "TreeSplitContainer";
            this.TreeSplitContainer.Orientation = Orientation.Horizontal;
            this.TreeSplitContainer.Panel1.Controls.Add(this.FavoritesTreeView);
            this.TreeSplitContainer.Panel1MinSize = 40;
            this.TreeSplitContainer.Panel2.Controls.Add(this.FolderBrowserTreeView);
            this.TreeSplitContainer.Panel2MinSize = 300;
            this.TreeSplitContainer.Size = new Size(286, 438);
            this.TreeSplitContainer.SplitterDistance = 60;
            this.TreeSplitContainer.SplitterWidth = 6;
            this.TreeSplitContainer.TabIndex = 1;
            //
            // FavoritesTreeView
            //
            this.FavoritesTreeView.Dock = DockStyle.Fill;
            this.FavoritesTreeView.HideSelection = false;
            this.FavoritesTreeView.ImageKey = "FolderIcon.ico";
            this.FavoritesTreeView.ImageList = this.ImageListControl;
            this.FavoritesTreeView.Location = new Point(0, 0);
            this.FavoritesTreeView.Name = "FavoritesTreeView";
            this.FavoritesTreeView.SelectedImageKey = "FolderIcon.ico";
            this.FavoritesTreeView.Size = new Size(286, 60);
            this.FavoritesTreeView.TabIndex = 1;
            this.FavoritesTreeView.GotFocus += new EventHandler(this.RemoveOpposingSelection);
            this.FavoritesTreeView.AfterSelect += new TreeViewEventHandler(this.FolderClicked);
            this.FavoritesTreeView.BeforeExpand += new TreeViewCancelEventHandler(this.FolderExpanded);
            this.FavoritesTreeView.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.AddFavorite);
            this.FavoritesTreeView.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.RemoveFavorite);
            this.FavoritesTreeView.AfterLabelEdit += new NodeLabelEditEventHandler(this.FavoritesNameEditCompleted);
            //
            // ImageListControl
            //
            this.ImageListControl.ImageStream = (ImageListStreamer)resources.GetObject("ImageListControl.ImageStream");
            this.ImageListControl.TransparentColor = Color.Transparent;
            this.ImageListControl.Images.SetKeyName(0, "FolderIcon.ico");
            this.ImageListControl.Images.SetKeyName(1, "FileIcon.ico");
            this.ImageListControl.Images.SetKeyName(2, "HardDriveIcon.ico");
            this.ImageListControl.Images.SetKeyName(3, "DesktopIcon.ico");
            this.ImageListControl.Images.SetKeyName(4, "DocumentsIcon.ico");
            this.ImageListControl.Images.SetKeyName(5, "UpArrow.ico");
            this.ImageListControl.Images.SetKeyName(6, "DownArrow.ico");
            this.ImageListControl.Images.SetKeyName(7, "FavoriteStar.ico");
            //
            // FolderBrowserTreeView
            //
            this.FolderBrowserTreeView.Dock = DockStyle.Fill;
            this.FolderBrowserTreeView.HideSelection = false;
            this.FolderBrowserTreeView.ImageKey = "FolderIcon.ico";
            this.FolderBrowserTreeView.ImageList = this.ImageListControl;
            this.FolderBrowserTreeView.Location = new Point(0, 0);
            this.FolderBrowserTreeView.Name = "FolderBrowserTreeView";
            this.FolderBrowserTreeView.SelectedImageKey = "FolderIcon.ico";
            this.FolderBrowserTreeView.Size = new Size(286, 372);
            this.FolderBrowserTreeView.TabIndex = 0;
            this.FolderBrowserTreeView.GotFocus += new EventHandler(this.RemoveOpposingSelection);
            this.FolderBrowserTreeView.AfterSelect += new TreeViewEventHandler(this.FolderClicked);
            this.FolderBrowserTreeView.BeforeExpand += new TreeViewCancelEventHandler(this.FolderExpanded);
            this.FolderBrowserTreeView.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.AddFavorite);
            //
            // FileListView
            //
            this.FileListView.Columns.AddRange(new ColumnHeader[] { this.NameColumn, this.LastModified, this.SizeColumn });
            this.FileListView.Dock = DockStyle.Fill;
            this.FileListView.HideSelection = false;
            this.FileListView.Location = new Point(0, 0);
            this.FileListView.Name = "FileListView";
            this.FileListView.Size = new Size(363, 438);
            this.FileListView.SmallImageList = this.ImageListControl;
            this.FileListView.TabIndex = 1;
            this.FormTooltip.SetToolTip(this.FileListView, "You may make your selections by double-clicking.");
            this.FileListView.UseCompatibleStateImageBehavior = false;
            this.FileListView.View = View.Details;
            this.FileListView.MouseDoubleClick += new MouseEventHandler(this.FileSelected);
            this.FileListView.Resize += new EventHandler(this.FileListViewResized);
            this.FileListView.ColumnClick += new ColumnClickEventHandler(this.FileListView_ColumnClicked);
            //
            // NameColumn
            //
            this.NameColumn.Text = "Name";
            this.NameColumn.Width = 180;
            //
            // LastModified
            //
            this.LastModified.Text = "Last Modified";
            this.LastModified.Width = 126;
            //
            // SizeColumn
            //
            this.SizeColumn.Text = "Size";
            //
            // CurrentPathTextBox
            //
            this.CurrentPathTextBox.Location = new Point(99, 12);
            this.CurrentPathTextBox.Name = "CurrentPathTextBox";
            this.CurrentPathTextBox.Size = new Size(367, 20);
            this.CurrentPathTextBox.TabIndex = 0;
            this.FormTooltip.SetToolTip(this.CurrentPathTextBox, "Search");
            this.CurrentPathTextBox.KeyDown += new KeyEventHandler(this.SearchKeyPressed);
            //
            // SelectedFilesListView
            //
            this.SelectedFilesListView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.SelectedFilesListView.Columns.AddRange(new ColumnHeader[] { this.SelectedFilesColumn });
            this.SelectedFilesListView.HideSelection = false;
            this.SelectedFilesListView.Location = new Point(42, 0);
            this.SelectedFilesListView.Name = "SelectedFilesListView";
            this.SelectedFilesListView.Size = new Size(245, 438);
            this.SelectedFilesListView.SmallImageList = this.ImageListControl;
            this.SelectedFilesListView.TabIndex = 2;
            this.FormTooltip.SetToolTip(this.SelectedFilesListView, "Double-click to remove files.");
            this.SelectedFilesListView.UseCompatibleStateImageBehavior = false;
            this.SelectedFilesListView.View = View.Details;
            this.SelectedFilesListView.MouseDoubleClick += new MouseEventHandler(this.RemoveSelectedItem_DoubleClick);
            this.SelectedFilesListView.Resize += new EventHandler(this.SelectedFilesListViewResized);
            //
            // SelectedFilesColumn
            //
            this.SelectedFilesColumn.Text = "Data files";
            this.SelectedFilesColumn.Width = 207;
            //
            // OuterSplitContainer
            //
            this.OuterSplitContainer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.OuterSplitContainer.Location = new Point(12, 38);
            this.OuterSplitContainer.Name = "OuterSplitContainer";
            this.OuterSplitContainer.Panel1.Controls.Add(this.InnerSplitContainer);
            this.OuterSplitContainer.Panel2.Controls.Add(this.SelectedFilesPanel);
            this.OuterSplitContainer.Size = new Size(944, 438);
            this.OuterSplitContainer.SplitterDistance = 653;
            this.OuterSplitContainer.TabIndex = 3;
            //
            // SelectedFilesPanel
            //
            this.SelectedFilesPanel.Controls.Add(this.SelectedFilesListView);
            this.SelectedFilesPanel.Controls.Add(this.AddSelectionButton);
            this.SelectedFilesPanel.Controls.Add(this.RemoveSelectionButton);
            this.SelectedFilesPanel.Dock = DockStyle.Fill;
            this.SelectedFilesPanel.Location = new Point(0, 0);
            this.SelectedFilesPanel.Name = "SelectedFilesPanel";
            this.SelectedFilesPanel.Size = new Size(287, 438);
            this.SelectedFilesPanel.TabIndex = 5;
            //
            // AddSelectionButton
            //
            this.AddSelectionButton.ForeColor = Color.Black;
            this.AddSelectionButton.Location = new Point(3, 179);
            this.AddSelectionButton.Name = "AddSelectionButton";
            this.AddSelectionButton.Size = new Size(33, 23);
            this.AddSelectionButton.TabIndex = 0;
            this.AddSelectionButton.Text = "-->";
            this.FormTooltip.SetToolTip(this.AddSelectionButton, "Include");
            this.AddSelectionButton.UseVisualStyleBackColor = true;
            this.AddSelectionButton.Click += new EventHandler(this.AddSelectionButton_Click);
            //
            // RemoveSelectionButton
            //
            this.RemoveSelectionButton.ForeColor = Color.Black;
            this.RemoveSelectionButton.Location = new Point(3, 227);
            this.RemoveSelectionButton.Name = "RemoveSelectionButton";
            this.RemoveSelectionButton.Size = new Size(33, 23);
            this.RemoveSelectionButton.TabIndex = 1;
            this.RemoveSelectionButton.Text = "<--";
            this.FormTooltip.SetToolTip(this.RemoveSelectionButton, "Exclude");
            this.RemoveSelectionButton.UseVisualStyleBackColor = true;
            this.RemoveSelectionButton.Click += new EventHandler(this.RemoveSelectionButton_Click);
            //
            // FileTypeComboBox
            //
            this.FileTypeComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.FileTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.FileTypeComboBox.FormattingEnabled = true;
            this.FileTypeComboBox.Location = new Point(472, 12);
            this.FileTypeComboBox.Name = "FileTypeComboBox";
            this.FileTypeComboBox.Size = new Size(337, 21);
            this.FileTypeComboBox.TabIndex = 1;
            this.FormTooltip.SetToolTip(this.FileTypeComboBox, "Display only files matching the selected type.");
            this.FileTypeComboBox.SelectedIndexChanged += new EventHandler(this.FileTypeChanged);
            //
            // ClearListButton
            //
            this.ClearListButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ClearListButton.Location = new Point(815, 9);
            this.ClearListButton.Name = "ClearListButton";
            this.ClearListButton.Size = new Size(141, 23);
            this.ClearListButton.TabIndex = 2;
            this.ClearListButton.Text = "Clear list";
            this.ClearListButton.UseVisualStyleBackColor = true;
            this.ClearListButton.Click += new EventHandler(this.ClearAllSelectionsButton_Click);
            //
            // Cancel_Button
            //
            this.Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.Cancel_Button.DialogResult = DialogResult.Cancel;
            this.Cancel_Button.Location = new Point(844, 484);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new Size(112, 23);
            this.Cancel_Button.TabIndex = 6;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            this.Cancel_Button.Click += new EventHandler(this.Cancel_Button_Click);
            //
            // OkButton
            //
            this.OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.OkButton.Location = new Point(726, 484);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new Size(112, 23);
            this.OkButton.TabIndex = 5;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new EventHandler(this.OkButton_Click);
            //
            // AnalyzeFilesSeparatelyCheckbox
            //
            this.AnalyzeFilesSeparatelyCheckbox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.AnalyzeFilesSeparatelyCheckbox.AutoSize = true;
            this.AnalyzeFilesSeparatelyCheckbox.Location = new Point(12, 488);
            this.AnalyzeFilesSeparatelyCheckbox.Name = "AnalyzeFilesSeparatelyCheckbox";
            this.AnalyzeFilesSeparatelyCheckbox.Size = new Size(167, 17);
            this.AnalyzeFilesSeparatelyCheckbox.TabIndex = 4;
            this.AnalyzeFilesSeparatelyCheckbox.Text = "Separate analysis for each file";
            this.AnalyzeFilesSeparatelyCheckbox.UseVisualStyleBackColor = true;
            //
            // FileNameLabel
            //
            this.FileNameLabel.AutoSize = true;
            this.FileNameLabel.Location = new Point(12, 15);
            this.FileNameLabel.Name = "FileNameLabel";
            this.FileNameLabel.Size = new Size(52, 13);
            this.FileNameLabel.TabIndex = 0;
            this.FileNameLabel.Text = "File name";
            //
            // AddNewFavoriteContextMenu
            //
            this.AddNewFavoriteContextMenu.Items.AddRange(new ToolStripItem[] { this.AddFolderToFavoritesToolStripMenuItem });
            this.AddNewFavoriteContextMenu.Name = "FolderTreeViewContextMenu";
            this.AddNewFavoriteContextMenu.Size = new Size(193, 26);
            //
            // AddFolderToFavoritesToolStripMenuItem
            //
            this.AddFolderToFavoritesToolStripMenuItem.Name = "AddFolderToFavoritesToolStripMenuItem";
            this.AddFolderToFavoritesToolStripMenuItem.Size = new Size(192, 22);
            this.AddFolderToFavoritesToolStripMenuItem.Text = "Add folder to favorites";
            this.AddFolderToFavoritesToolStripMenuItem.Click += new EventHandler(this.AddFolderToFavoritesToolStripMenuItem_Click);
            //
            // RemoveFavoriteContextMenu
            //
            this.RemoveFavoriteContextMenu.Items.AddRange(new ToolStripItem[] { this.RenameFavoriteToolStripMenuItem, this.RemoveFavoriteToolStripMenuItem });
            this.RemoveFavoriteContextMenu.Name = "RemoveFavoriteContextMenu";
            this.RemoveFavoriteContextMenu.Size = new Size(229, 48);
            //
            // RenameFavoriteToolStripMenuItem
            //
            this.RenameFavoriteToolStripMenuItem.Name = "RenameFavoriteToolStripMenuItem";
            this.RenameFavoriteToolStripMenuItem.Size = new Size(228, 22);
            this.RenameFavoriteToolStripMenuItem.Text = "Rename";
            this.RenameFavoriteToolStripMenuItem.Click += new EventHandler(this.RenameFavoriteToolStripMenuItem_Click);
            //
            // RemoveFavoriteToolStripMenuItem
            //
            this.RemoveFavoriteToolStripMenuItem.Name = "RemoveFavoriteToolStripMenuItem";
            this.RemoveFavoriteToolStripMenuItem.Size = new Size(228, 22);
            this.RemoveFavoriteToolStripMenuItem.Text = "Remove folder from favorites";
            this.RemoveFavoriteToolStripMenuItem.Click += new EventHandler(this.RemoveFavoriteToolStripMenuItem_Click);
            //
            // FileSelection
            //
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new Size(968, 519);
            this.Controls.Add(this.FileNameLabel);
            this.Controls.Add(this.AnalyzeFilesSeparatelyCheckbox);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.ClearListButton);
            this.Controls.Add(this.FileTypeComboBox);
            this.Controls.Add(this.OuterSplitContainer);
            this.Controls.Add(this.CurrentPathTextBox);
            this.DoubleBuffered = true;
            this.MinimumSize = new Size(764, 381);
            this.Name = "FileSelection";
            this.Text = "Select data files";
            this.InnerSplitContainer.Panel1.ResumeLayout(false);
            this.InnerSplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.InnerSplitContainer).EndInit();
            this.InnerSplitContainer.ResumeLayout(false);
            this.TreeSplitContainer.Panel1.ResumeLayout(false);
            this.TreeSplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.TreeSplitContainer).EndInit();
            this.TreeSplitContainer.ResumeLayout(false);
            this.OuterSplitContainer.Panel1.ResumeLayout(false);
            this.OuterSplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)this.OuterSplitContainer).EndInit();
            this.OuterSplitContainer.ResumeLayout(false);
            this.SelectedFilesPanel.ResumeLayout(false);
            this.AddNewFavoriteContextMenu.ResumeLayout(false);
            this.RemoveFavoriteContextMenu.ResumeLayout(false);
            this.Load += new EventHandler(this.LoadForm);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// RemoveAll drops every designer tooltip, including those on both list views and the type
        /// box, so only the three set here remain. Node and item tooltips are switched on so the
        /// full paths stored in ToolTipText appear. Focus goes to the path box so the user can type
        /// a path at once.
        /// </summary>
        public void LoadForm(object s, EventArgs e)
        {
            FormTooltip.RemoveAll();
            FormTooltip.SetToolTip(CurrentPathTextBox, TorroTec_Resources.Resources.Search);
            FormTooltip.SetToolTip(AddSelectionButton, TorroTec_Resources.Resources.Include);
            FormTooltip.SetToolTip(RemoveSelectionButton, TorroTec_Resources.Resources.Exclude);
            FavoritesTreeView.ShowNodeToolTips = true;
            FolderBrowserTreeView.ShowNodeToolTips = true;
            FileListView.ShowItemToolTips = true;
            SelectedFilesListView.ShowItemToolTips = true;
            ActiveControl = CurrentPathTextBox;
        }

        /// <summary>
        /// Replaces the designer's English captions with resource strings for the window, label,
        /// buttons, menu items and column headers.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.SelectDataFiles;
            FileNameLabel.Text = TorroTec_Resources.Resources.Filename2;
            ClearListButton.Text = TorroTec_Resources.Resources.ClearList;
            AddFolderToFavoritesToolStripMenuItem.Text = TorroTec_Resources.Resources.AddFolderToFavorites;
            RenameFavoriteToolStripMenuItem.Text = TorroTec_Resources.Resources.Rename1;
            RemoveFavoriteToolStripMenuItem.Text = TorroTec_Resources.Resources.RemoveFolderFromFavorites;
            NameColumn.Text = TorroTec_Resources.Resources.Name;
            LastModified.Text = TorroTec_Resources.Resources.LastModified;
            SizeColumn.Text = TorroTec_Resources.Resources.Size;
            SelectedFilesColumn.Text = TorroTec_Resources.Resources.DataFiles;
            AnalyzeFilesSeparatelyCheckbox.Text = TorroTec_Resources.Resources.SeparateAnalysisForEachFile;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>
        /// Guards FileTypeChanged. Setting SelectedIndex in the constructor raises
        /// SelectedIndexChanged before any folder is loaded, so this stays false until construction
        /// ends.
        /// </summary>
        private bool FormInitialized { get; set; }
        /// <summary>
        /// Folder whose files are listed. Null until the first successful navigation; updated by
        /// FolderClicked and by typed searches.
        /// </summary>
        private DirectoryInfo CurrentDirectory { get; set; }
        /// <summary>
        /// Text of the placeholder child that gives an unscanned node an expand sign; a node whose
        /// only child has this text has not been listed yet.
        /// </summary>
        private const string DirNotScanned = "}$Not-Scanned${";
        /// <summary>
        /// One-shot wildcard taken from a typed path such as a folder followed by "*.csv"; the next
        /// FolderClicked uses it instead of the combo filter and clears it.
        /// </summary>
        private string TempSearchPattern { get; set; }
        /// <summary>
        /// Set for the EARSNetCAESAR format; AddIndividualFile then adds files without checking
        /// their contents.
        /// </summary>
        private bool TessyOrEarss { get; set; }
        /// <summary>
        /// Passed to the dBASE validity check when deciding whether a non-database file can be
        /// selected.
        /// </summary>
        private bool RequireOrganismField { get; set; }

        /// <summary>
        /// Order matters: the combo must be filled and its index set before HandleUserSearch,
        /// because selecting a folder reads the combo's SelectedItem as the file pattern.
        /// </summary>
        public FileSelection(FileNameInfo[] initialFileSelections, string fileFormat, string startDirectory,
                             string labName, string labCode, bool separateFileUser,
                             bool showAnalyzeFilesSeparatelyCheckbox, bool requireOrganismField_, List<Tuple<string, string>> dataFileFavoriteLocations)
        {
            // This method is required by the Windows Form Designer.
            InitializeComponent();

            RequireOrganismField = requireOrganismField_;

            // A null favorites list becomes empty so InitializeFavoritesTreeView has nothing to
            // loop over.
            if (dataFileFavoriteLocations == null)
            {
                dataFileFavoriteLocations = new List<Tuple<string, string>>();
            }

            // File Type Combobox
            var anyFileType = new Tuple<string, string>(TorroTec_Resources.Resources.AllFiles + " (*.*)", "*.*");
            // Each item is a Tuple of (display text, wildcard pattern); Item1 is shown and Item2
            // is passed to GetFiles.
            FileTypeComboBox.DisplayMember = "Item1";
            FileTypeComboBox.ValueMember = "Item2";
            // A null format is treated as empty, which selects the database file list below.
            string selectedFormat = fileFormat ?? "";
            // For CALNEVIO or an unspecified format, the lab-code patterns come first only when both
            // lab name and code are given, so index 0 is the lab-specific filter.
            if (selectedFormat == "" || selectedFormat == (DataFileFormats.CALNEVIO ?? ""))
            {
                // Example with lab code "XYZ": the entries map to patterns "*XYZ*", "*XYZ*.sqlite"
                // and "*.XYZ". Without both lab name and code, .sqlite becomes the first entry.
                if (!string.IsNullOrEmpty(labName) && !string.IsNullOrEmpty(labCode))
                {
                    // "Lab name (*labcode*)"
                    var labNameAndCodeFileType = new Tuple<string, string>(labName + string.Format(" (*{0}*)", labCode), string.Format("*{0}*", labCode));
                    FileTypeComboBox.Items.Add(labNameAndCodeFileType);

                    // lab code (*labcode*.sqlite)"
                    var sqliteLabCodeFileType = new Tuple<string, string>(labCode + string.Format(" (*{0}*.sqlite)", labCode), string.Format("*{0}*.sqlite", labCode));
                    FileTypeComboBox.Items.Add(sqliteLabCodeFileType);

                    // "lab code (*.labcode)"
                    var labCodeFileType = new Tuple<string, string>(labCode + string.Format(" (*.{0})", labCode), string.Format("*.{0}", labCode));
                    FileTypeComboBox.Items.Add(labCodeFileType);
                }

                // .sqlite
                var sqliteFileType = new Tuple<string, string>(Properties.Resources.NonTranslatedResources.SQLite + " (*.sqlite)", "*.sqlite");
                // .dbf
                var dbfFileType = new Tuple<string, string>(TorroTec_Resources.Resources.dBASEFiles + " (*.dbf)", "*.dbf");
                // .accdb
                var accdbFileType = new Tuple<string, string>(Properties.Resources.NonTranslatedResources.Access + " (*.accdb)", "*.accdb");
                // The all-files entry goes last so it is never the default.
                FileTypeComboBox.Items.AddRange(new object[] { sqliteFileType, dbfFileType, accdbFileType,
                                                               anyFileType });
            }
            else if (selectedFormat == (DataFileFormats.EARSNetCAESAR ?? ""))
            {
                // .csv
                var csvFileType = new Tuple<string, string>(TorroTec_Resources.Resources.TextFiles + " (*.csv)", "*.csv");
                // CSV first and all files second; the flag below also turns off content validation
                // for this format.
                FileTypeComboBox.Items.AddRange(new object[] { csvFileType, anyFileType });
                TessyOrEarss = true;
            }

            // The first entry becomes the default filter: the lab-specific pattern, .sqlite, or
            // .csv depending on the branch taken above.
            FileTypeComboBox.SelectedIndex = 0;
            InitializeFavoritesTreeView(dataFileFavoriteLocations);
            InitializeFileSystemTreeView();
            // An existing directory selects its tree node and lists its files; an empty string
            // does nothing here because CurrentDirectory is still null.
            HandleUserSearch(startDirectory);

            // Skip the file found at the initial filename info (FIRST slot), as that one is not included in the user selections
            for (int fileCounter = 1; fileCounter <= initialFileSelections.Length - 1; fileCounter++)
            {
                var currentFileInfo = initialFileSelections[fileCounter];
                // Paths that no longer exist or cannot be read are skipped silently. These items
                // have only the name column, so AddIndividualFile does not strip any subitems from
                // them.
                try
                {
                    var fileInfo = new FileInfo(currentFileInfo.FullPath);
                    if (fileInfo.Exists)
                    {
                        var currentFile = new ListViewItem(fileInfo.Name, (int)IconIndexes.File)
                        { Tag = fileInfo.FullName, Name = fileInfo.FullName };
                        AddIndividualFile(currentFile, ScreenFont);
                    }
                }
                catch (Exception)
                {
                    // file doesn't exist
                }
            }

            // The checkbox may be hidden, but its checked state is still set and still returned by
            // RetrieveFormOptions.
            AnalyzeFilesSeparatelyCheckbox.Visible = showAnalyzeFilesSeparatelyCheckbox;
            AnalyzeFilesSeparatelyCheckbox.Checked = separateFileUser;

            FileListView.SmallImageList = ImageListControl;
            // FileListView_ColumnClicked casts this sorter, so it must stay a
            // FileSelectionListViewSorter.
            FileListView.ListViewItemSorter = new FileSelectionListViewSorter();
            FormInitialized = true;
        }

        /// <summary>
        /// Slot 0 is null, matching the constructor skipping slot 0 of its input. Each selected
        /// item's Tag path splits into name and folder with a trailing separator. For example,
        /// "C:\data\a.dbf" becomes ("a.dbf", "C:\data\"). The last path changes only when a
        /// folder-browser node is selected and still exists. Selecting a favorite clears that node,
        /// so the caller's value is kept. Favorites come back from the root nodes as (label, full
        /// path), the same shape the constructor takes, so renamed labels persist.
        /// </summary>
        public void RetrieveFormOptions(ref FileNameInfo[] g_AnalysisFiles_, ref string sessionLastPathSelected,
                                        ref bool separateFileUser, ref List<Tuple<string, string>> dataFileFavoriteLocations)
        {
            var selectedFilesList = new List<FileNameInfo> { null };
            foreach (object fileItem in SelectedFilesListView.Items)
            {
                var fileInfo = new FileInfo(((ListViewItem)fileItem).Tag.ToString());
                selectedFilesList.Add(new FileNameInfo(fileInfo.Name, fileInfo.DirectoryName + Path.DirectorySeparatorChar));
            }

            g_AnalysisFiles_ = selectedFilesList.ToArray();
            separateFileUser = AnalyzeFilesSeparatelyCheckbox.Checked;

            if (FolderBrowserTreeView.SelectedNode != null)
            {
                DirectoryInfo selectedDirectory = (DirectoryInfo)FolderBrowserTreeView.SelectedNode.Tag;
                if (selectedDirectory.Exists)
                {
                    sessionLastPathSelected = selectedDirectory.FullName;
                    if (!sessionLastPathSelected.EndsWith(Path.DirectorySeparatorChar.ToString()))
                    {
                        sessionLastPathSelected += Path.DirectorySeparatorChar;
                    }
                }
            }

            dataFileFavoriteLocations = new List<Tuple<string, string>>();
            foreach (TreeNode favoriteFolder in FavoritesTreeView.Nodes)
            {
                DirectoryInfo favorite_DirectoryInfo = (DirectoryInfo)favoriteFolder.Tag;
                dataFileFavoriteLocations.Add(new Tuple<string, string>(favoriteFolder.Text, favorite_DirectoryInfo.FullName));
            }
        }

        /// <summary>
        /// Any double-click in the file list adds every currently selected row, not only the one
        /// under the mouse.
        /// </summary>
        private void FileSelected(object s, MouseEventArgs e)
        {
            var selection = ((ListView)s).SelectedItems;
            AddSelections(selection);
        }

        private void AddSelectionButton_Click(object sender, EventArgs e)
        {
            var selection = FileListView.SelectedItems;
            AddSelections(selection);
        }

        /// <summary>
        /// Double-clicking in the selection list removes every selected entry.
        /// </summary>
        private void RemoveSelectedItem_DoubleClick(object s, MouseEventArgs e)
        {
            var selection = ((ListView)s).SelectedItems;
            RemoveSelectedFiles(selection);
        }

        private void RemoveSelectionButton_Click(object sender, EventArgs e)
        {
            var selection = SelectedFilesListView.SelectedItems;
            RemoveSelectedFiles(selection);
        }

        /// <summary>
        /// Removes every selection without confirmation.
        /// </summary>
        private void ClearAllSelectionsButton_Click(object sender, EventArgs e)
        {
            SelectedFilesListView.Items.Clear();
        }

        /// <summary>
        /// Computed once for the type and used to reject typed text before any file system call.
        /// </summary>
        private static char[] InvalidChars { get; set; } = Path.GetInvalidPathChars();

        /// <summary>
        /// Acts only on Enter. On success the box is cleared and the key is suppressed so it goes
        /// no further. On failure the text stays so the user can correct it.
        /// </summary>
        private void SearchKeyPressed(object s, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                TextBox txtBox = (TextBox)s;
                var userSearchString = txtBox.Text.Trim();
                if (userSearchString.IndexOfAny(InvalidChars) >= 0)
                {
                    MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotAValidFileName);
                    return;
                }

                if (HandleUserSearch(userSearchString))
                {
                    txtBox.Clear();
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                }
            }
        }

        /// <summary>
        /// Tries each case in turn. An existing file, or a bare name inside CurrentDirectory, is
        /// added to the selection and its folder opened. An existing folder is selected in the
        /// tree. A path ending in a wildcard opens the folder with that pattern. A bare wildcard
        /// filters CurrentDirectory. An empty string reselects the current folder. The result tells
        /// the caller whether to clear the box.
        /// </summary>
        private bool HandleUserSearch(string userSearchString)
        {
            // "C:" becomes "C:\" so it names the drive root rather than the drive's working
            // directory.
            if (userSearchString.EndsWith(":"))
            {
                userSearchString += Path.DirectorySeparatorChar;
            }

            if (File.Exists(userSearchString) ||
                (!userSearchString.Contains(Path.DirectorySeparatorChar) &&
                 CurrentDirectory != null &&
                 File.Exists(CurrentDirectory.FullName.TrimDirectorySeparator() + Path.DirectorySeparatorChar + userSearchString)))
            {
                // We explicitly search if the string combined with the current directory is a valid file
                // in case the user typed just the name of a file in the current directory

                FileInfo fileInfo;
                // Rechecks which of the two conditions matched to choose the full path or the name
                // joined to CurrentDirectory.
                if (File.Exists(userSearchString))
                {
                    fileInfo = new FileInfo(userSearchString);
                }
                else
                {
                    fileInfo = new FileInfo(CurrentDirectory.FullName.TrimDirectorySeparator() + Path.DirectorySeparatorChar + userSearchString);
                }
                // The file's folder becomes current before the recursive call navigates the tree
                // to it.
                CurrentDirectory = fileInfo.Directory;

                var currentFile = new ListViewItem(fileInfo.Name, (int)IconIndexes.File) { Tag = fileInfo.FullName };
                // Builds date and size subitems in the same shape as LoadFiles; AddIndividualFile
                // strips them again before adding.
                ListViewItem.ListViewSubItem[] currentFileSubItems = { new ListViewItem.ListViewSubItem(currentFile, fileInfo.LastWriteTime.ToString()) { Tag = fileInfo.LastWriteTime }, new ListViewItem.ListViewSubItem(currentFile, FormatFileSize(fileInfo.Length)) { Tag = fileInfo.Length } };

                currentFile.SubItems.AddRange(currentFileSubItems);
                AddIndividualFile(currentFile);
                // Calling again with the folder path takes the directory branch, so the result
                // reports whether the folder's tree node was found.
                return HandleUserSearch(fileInfo.Directory.FullName);
            }
            else
            {
                if (Directory.Exists(userSearchString))
                {
                    // Exceptions from building the DirectoryInfo are swallowed and leave searchDir
                    // null, which skips navigation.
                    DirectoryInfo searchDir = null;
                    try
                    {
                        searchDir = new DirectoryInfo(userSearchString);
                    }
                    catch (Exception)
                    {
                    }

                    if (searchDir != null && searchDir.Exists)
                    {
                        CurrentDirectory = searchDir;
                        // Returns false when no tree root matches the folder's drive, for example
                        // a drive that was not ready at start.
                        return SelectDirectory(FolderBrowserTreeView, searchDir);
                    }
                }
                else if (!string.IsNullOrEmpty(userSearchString))
                {
                    // Might not exist even if the search string ends with Path.DirectorySeparatorChar
                    // (we assume there must be some filter string used at the end of a path, but it could also be just a directory ending with the char,
                    // so we check here whether the search string minus the last Path.DirectorySeparatorChar is a valid directory)
                    var currentSearch = userSearchString;
                    // Example: "C:\data\*.csv" splits into folder "C:\data\" and pattern "*.csv".
                    // The result of SelectDirectory is not returned, so this case ends at the
                    // final return false and the text stays in the box.
                    if (currentSearch.Contains(Path.DirectorySeparatorChar))
                    {
                        string dirBeforeLastSeparator = currentSearch.Substring(0, currentSearch.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                        currentSearch = currentSearch.Substring(currentSearch.LastIndexOf(Path.DirectorySeparatorChar) + 1);
                        if (Directory.Exists(dirBeforeLastSeparator))
                        {
                            var searchDir = new DirectoryInfo(dirBeforeLastSeparator);

                            CurrentDirectory = searchDir;
                            TempSearchPattern = currentSearch;
                            SelectDirectory(FolderBrowserTreeView, searchDir);
                        }
                        else
                        {
                            MessageBox.Show(TorroTec_Resources.Resources.TheFolderWasNotFound);
                        }
                    }
                    else
                    {
                        try
                        {
                            // A bare pattern such as "*.dbf" is matched only within
                            // CurrentDirectory.
                            var foundFiles = CurrentDirectory.GetFiles(currentSearch);
                            // The file list is replaced even when nothing matched; a beep then
                            // signals the empty result.
                            LoadFiles(foundFiles);
                            if (foundFiles.Length > 0)
                            {
                                return true;
                            }
                            else
                            {
                                System.Media.SystemSounds.Beep.Play();
                            }
                        }
                        catch (UnauthorizedAccessException)
                        {
                            MessageBox.Show(TorroTec_Resources.Resources.AccessDenied);
                        }
                    }
                }
                else
                {
                    // An empty search string re-selects the current directory. When no current
                    // directory is set yet, nothing is selected.
                    return CurrentDirectory != null && SelectDirectory(FolderBrowserTreeView, CurrentDirectory);
                }
            }

            // Reached for folder-plus-pattern input, no matches, missing folders and access
            // errors.
            return false;
        }

        #region Folder Browser Tab

        /// <summary>
        /// Keeps a selection in at most one tree. RetrieveFormOptions reads the browser's
        /// selection, and a cleared node raises AfterSelect again when clicked later.
        /// </summary>
        private void RemoveOpposingSelection(object s, EventArgs e)
        {
            if (s == FolderBrowserTreeView)
            {
                FavoritesTreeView.SelectedNode = null;
            }
            else // Is FavoritesTreeView
            {
                FolderBrowserTreeView.SelectedNode = null;
            }
        }

        /// <summary>
        /// Lists the clicked folder's files using the pending typed pattern once, otherwise the
        /// combo's pattern. CurrentDirectory changes only after GetFiles succeeds, so access denied
        /// keeps the previous folder and file list.
        /// </summary>
        private void FolderClicked(object s, TreeViewEventArgs e)
        {
            DirectoryInfo selectedDirectory = (DirectoryInfo)e.Node.Tag;
            FileListView.Tag = selectedDirectory;
            string searchString;
            if (!string.IsNullOrEmpty(TempSearchPattern))
            {
                searchString = TempSearchPattern;
                TempSearchPattern = string.Empty;
            }
            else
            {
                searchString = ((Tuple<string, string>)FileTypeComboBox.SelectedItem).Item2;
            }

            try
            {
                var foundFiles = selectedDirectory.GetFiles(searchString);
                CurrentDirectory = selectedDirectory;
                LoadFiles(foundFiles);
            }
            catch (UnauthorizedAccessException)
            {
                MessageBox.Show(TorroTec_Resources.Resources.AccessDenied);
            }
        }

        /// <summary>
        /// Lazy loading: the placeholder is removed and the real subfolders are added, sorted by
        /// name. The text check matters because a folder with one real subfolder also has exactly
        /// one child. On access denied the node is left with no children, which removes its expand
        /// sign.
        /// </summary>
        private void FolderExpanded(object s, TreeViewCancelEventArgs e)
        {
            TreeNode expandedNode = e.Node;

            if (expandedNode.Nodes.Count == 1) // may not have been scanned.
            {
                if (expandedNode.Nodes[0].Text == DirNotScanned)
                {
                    expandedNode.Nodes.Clear();
                    DirectoryInfo searchDir = (DirectoryInfo)expandedNode.Tag;
                    DirectoryInfo[] subDirs = Array.Empty<DirectoryInfo>();
                    try
                    {
                        subDirs = searchDir.GetDirectories().OrderBy(d => d.Name).ToArray();
                    }
                    catch (UnauthorizedAccessException)
                    {
                        // Could be more than just the protected folders - e.g., missing read permissions. Just ignore.
                    }
                    if (subDirs.Length != 0)
                    {
                        AddSubdirectoriesToNode(subDirs, expandedNode);
                    }
                }
            }
        }

        /// <summary>
        /// Reapplies the new pattern to CurrentDirectory. On access denied the empty array is still
        /// loaded, so the file list is cleared.
        /// </summary>
        private void FileTypeChanged(object s, EventArgs e)
        {
            if (FormInitialized)
            {
                Tuple<string, string> selectedFileType = (Tuple<string, string>)((ComboBox)s).SelectedItem;
                FileInfo[] foundFiles = Array.Empty<FileInfo>();
                try
                {
                    foundFiles = CurrentDirectory.GetFiles(selectedFileType.Item2);
                }
                catch (UnauthorizedAccessException)
                {
                    MessageBox.Show(TorroTec_Resources.Resources.AccessDenied);
                }
                LoadFiles(foundFiles);
            }
        }

        #endregion

        /// <summary>
        /// Splits the width as one half, one third and the remainder. Width 601 gives 300, 200 and
        /// 101, so integer-division leftovers go to the size column.
        /// </summary>
        private void FileListViewResized(object s, EventArgs e)
        {
            ListView listView = (ListView)s;
            int controlWidth = listView.ClientRectangle.Width;
            listView.Columns[0].Width = controlWidth / 2;
            listView.Columns[1].Width = controlWidth / 3;
            listView.Columns[2].Width = controlWidth - listView.Columns[0].Width - listView.Columns[1].Width;
        }

        /// <summary>
        /// The single path column fills the whole list.
        /// </summary>
        private void SelectedFilesListViewResized(object s, EventArgs e)
        {
            ListView listView = (ListView)s;
            listView.Columns[0].Width = listView.ClientRectangle.Width;
        }

        /// <summary>
        /// Sets the result explicitly before closing. The designer also makes this the form's
        /// CancelButton, so Escape triggers it.
        /// </summary>
        private void Cancel_Button_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Sets OK before closing so the caller knows to read RetrieveFormOptions.
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// The header's Tag stores its current order. An untagged or descending column switches to
        /// ascending, and an ascending one to descending, with a matching arrow. The sorter gets
        /// the column and order before Sort runs, and every other header loses its arrow.
        /// </summary>
        private void FileListView_ColumnClicked(object s, ColumnClickEventArgs e)
        {
            ListView listViewObj = (ListView)s;
            ColumnHeader colObj = listViewObj.Columns[e.Column];

            // Set the Sort Order - first time always Ascending.
            if (colObj.Tag == null || (SortOrder)colObj.Tag == SortOrder.Descending)
            {
                colObj.Tag = SortOrder.Ascending;
                colObj.ImageIndex = (int)IconIndexes.UpArrow;
            }
            else
            {
                colObj.Tag = SortOrder.Descending;
                colObj.ImageIndex = (int)IconIndexes.DownArrow;
            }

            // Tell the ListViewItemComparer that it should sort using this column index and sort order
            // It will do that on the next compare (whenever we sort).
            ((FileSelectionListViewSorter)listViewObj.ListViewItemSorter).ChangeSortOrder(e.Column, (SortOrder)colObj.Tag);
            listViewObj.Sort();

            // Clear the headerimage and Alignment for any other column to indicate the Sort Column
            foreach (ColumnHeader columnHeader in listViewObj.Columns)
            {
                // Are we dealing with the clicked column or not...
                if (columnHeader != colObj)
                {
                    columnHeader.ImageKey = string.Empty;
                    columnHeader.ImageIndex = -1;
                    columnHeader.TextAlign = columnHeader.TextAlign;
                }
            }
        }

        /// <summary>
        /// Shows a wait cursor while each file is validated, which may open a database.
        /// </summary>
        private void AddSelections(ListView.SelectedListViewItemCollection selectedFiles)
        {
            this.Cursor = Cursors.WaitCursor;
            foreach (ListViewItem file in selectedFiles)
            {
                AddIndividualFile(file);
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Clones the item because a ListViewItem can belong to only one ListView at a time.
        /// </summary>
        private void AddIndividualFile(ListViewItem file, Font itemFont = null)
        {
            ListViewItem itemClone = (ListViewItem)file.Clone();
            // Rows from the file list have exactly three subitems. Index 2 is removed before 1 so
            // the second index is still valid.
            if (itemClone.SubItems.Count > 1)
            {
                itemClone.SubItems.RemoveAt(2);
                itemClone.SubItems.RemoveAt(1);
            }

            if (itemFont != null)
            {
                itemClone.Font = itemFont;
            }

            // Duplicates are detected by exact, case-sensitive comparison of the full path in Tag.
            bool fileSelected = false;
            foreach (ListViewItem selection in SelectedFilesListView.Items)
            {
                if ((selection.Tag.ToString() ?? "") == (itemClone.Tag.ToString() ?? ""))
                {
                    fileSelected = true;
                    break;
                }
            }
            if (!fileSelected)
            {
                var fileInfo = new FileInfo(itemClone.Tag.ToString());
                // Checks the file by kind: EARSNet files are added unchecked, Access and SQLite
                // files must contain the isolates table, and anything else goes through the dBASE
                // check.
                if (TessyOrEarss)
                {
                    SelectedFilesListView.Items.Add(itemClone);
                }
                else if (itemClone.Tag.ToString().IsAccess())
                {
                    // check that it's a valid CALNEVIO AMR Access file
                    if (Is_ValidAccessFile(fileInfo))
                    {
                        SelectedFilesListView.Items.Add(itemClone);
                    }
                    else
                    {
                        MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotAValidCALNEVIODataFile);
                    }
                }
                else if (itemClone.Tag.ToString().IsSQLite())
                {
                    // check that it's a valid CALNEVIO AMR SQLite file
                    if (Is_ValidSQLiteFile(fileInfo))
                    {
                        SelectedFilesListView.Items.Add(itemClone);
                    }
                    else
                    {
                        MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotAValidCALNEVIODataFile);
                    }
                }
                else
                {
                    // check that it's a valid dBASE AMR_Data.dbf file
                    DataField[] associatedDataFields = null;
                    // Invalid files get a dBASE message when they end in .dbf and a generic
                    // data-file message otherwise. Any status not handled here adds nothing and
                    // shows nothing.
                    switch (dBASE_Library.IsValid_dBASE(fileInfo.FullName, ref associatedDataFields, RequireOrganismField))
                    {
                        case dBASE_Library.dBASE_FileStatus.Valid:
                            SelectedFilesListView.Items.Add(itemClone);
                            break;
                        case dBASE_Library.dBASE_FileStatus.Invalid:
                            if (itemClone.Tag.ToString().EndsWith(".dbf", StringComparison.InvariantCultureIgnoreCase))
                            {
                                MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotaValidDbaseFile + Environment.NewLine + fileInfo.FullName);
                            }
                            else
                            {
                                MessageBox.Show(TorroTec_Resources.Resources.ThisIsNotAValidCALNEVIODataFile + Environment.NewLine + fileInfo.FullName);
                            }
                            break;
                        case dBASE_Library.dBASE_FileStatus.Open:
                            MessageBox.Show(TorroTec_Resources.Resources.TheFileIsAlreadyOpenPleaseCloseTheFileAndTryAgain + Environment.NewLine + fileInfo.FullName);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Removes each given item from the selection list.
        /// </summary>
        private void RemoveSelectedFiles(ListView.SelectedListViewItemCollection selectedFiles)
        {
            foreach (ListViewItem file in selectedFiles)
            {
                SelectedFilesListView.Items.Remove(file);
            }
        }

        #region Initializers

        /// <summary>
        /// Item1 is the label and Item2 the folder path. Blank or missing folders are skipped, so
        /// they drop out of the list that RetrieveFormOptions returns.
        /// </summary>
        private void InitializeFavoritesTreeView(List<Tuple<string, string>> dataFileFavoriteLocations)
        {
            foreach (Tuple<string, string> currentFullPathData in dataFileFavoriteLocations)
            {
                if (!string.IsNullOrWhiteSpace(currentFullPathData.Item2) && Directory.Exists(currentFullPathData.Item2)) // only include valid paths
                {
                    var currentDirInfo = new DirectoryInfo(currentFullPathData.Item2);
                    var folderNode = new TreeNode(currentFullPathData.Item1, (int)IconIndexes.Favorite, (int)IconIndexes.Favorite) { Tag = currentDirInfo };
                    folderNode.Nodes.Add(DirNotScanned);
                    folderNode.Collapse();
                    folderNode.ToolTipText = currentDirInfo.FullName;
                    FavoritesTreeView.Nodes.Add(folderNode);
                }
            }
        }

        /// <summary>
        /// Desktop and Documents come first, then each ready drive. Drives that are not ready, or
        /// that throw while queried, are left out. SelectDirectory matches roots by drive root
        /// path, so typed navigation goes through the drive nodes rather than Desktop or Documents.
        /// </summary>
        private void InitializeFileSystemTreeView()
        {
            var desktop = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory));
            var desktopNode1 = new TreeNode(TorroTec_Resources.Resources.Desktop, (int)IconIndexes.Desktop, (int)IconIndexes.Desktop) { Tag = desktop };

            desktopNode1.Nodes.Add(DirNotScanned);
            desktopNode1.Collapse();
            desktopNode1.ToolTipText = desktop.FullName;
            FolderBrowserTreeView.Nodes.Add(desktopNode1);

            var documents = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Personal));
            var documentsNode = new TreeNode(TorroTec_Resources.Resources.Documents, (int)IconIndexes.Document, (int)IconIndexes.Document) { Tag = documents };

            documentsNode.Nodes.Add(DirNotScanned);
            documentsNode.Collapse();
            documentsNode.ToolTipText = documents.FullName;
            FolderBrowserTreeView.Nodes.Add(documentsNode);

            foreach (DriveInfo drive in DriveInfo.GetDrives())
            {
                try
                {
                    if (drive.IsReady)
                    {
                        var node = new TreeNode(drive.RootDirectory.FullName, (int)IconIndexes.HardDrive, (int)IconIndexes.HardDrive) { Tag = drive.RootDirectory };
                        node.Nodes.Add(DirNotScanned);
                        node.Collapse();
                        node.ToolTipText = drive.RootDirectory.FullName;
                        FolderBrowserTreeView.Nodes.Add(node);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        #endregion

        /// <summary>
        /// Finds the root node whose path equals the target's drive root, ignoring case, then
        /// descends from it. For "D:\data\2020" that is the "D:\" node. Returns false when the
        /// target is missing or its drive is not in the tree.
        /// </summary>
        private bool SelectDirectory(TreeView tree, DirectoryInfo targetDirectory)
        {
            if (targetDirectory.Exists)
            {
                DirectoryInfo parentDirectory = targetDirectory.Root;
                foreach (TreeNode rootNode in tree.Nodes)
                {
                    if (((DirectoryInfo)rootNode.Tag).FullName.Equals(parentDirectory.FullName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        return SearchTreeForDirectory(tree, rootNode, targetDirectory);
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Clearing first drops the placeholder. Each new child gets its own placeholder so it can
        /// be scanned when expanded.
        /// </summary>
        private void AddSubdirectoriesToNode(DirectoryInfo[] subDirs, TreeNode nodeToAddTo)
        {
            nodeToAddTo.Nodes.Clear();
            foreach (DirectoryInfo subDir in subDirs)
            {
                var newNode = new TreeNode(subDir.Name, (int)IconIndexes.Folder, (int)IconIndexes.Folder) { Tag = subDir, ImageKey = "FolderIcon.ico" };
                newNode.Nodes.Add(DirNotScanned);
                newNode.Collapse();
                newNode.ToolTipText = subDir.FullName;
                nodeToAddTo.Nodes.Add(newNode);
            }
        }

        /// <summary>
        /// Walks down the path, scanning unscanned nodes directly so the branch need not be
        /// expanded. A scan error shows its message and stops the walk with false.
        /// </summary>
        private bool SearchTreeForDirectory(TreeView tree, TreeNode thisNode, DirectoryInfo targetDirectory)
        {
            DirectoryInfo thisDirectory = (DirectoryInfo)thisNode.Tag;
            if (thisNode.Nodes.Count == 1) // may not have been scanned.
            {
                if (thisNode.Nodes[0].Text == DirNotScanned)
                {
                    DirectoryInfo[] subDirs = null;
                    string errorMessage = string.Empty;
                    try
                    {
                        subDirs = thisDirectory.GetDirectories().OrderBy(d => d.Name).ToArray();
                    }
                    catch (Exception e)
                    {
                        subDirs = null;
                        errorMessage = e.Message;
                    }
                    if (subDirs != null)
                    {
                        AddSubdirectoriesToNode(subDirs, thisNode);
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            MessageBox.Show(errorMessage);
                        }
                        else
                        {
                            MessageBox.Show(TorroTec_Resources.Resources.TheFolderWasNotFound);
                        }
                        return false;
                    }
                }
            }
            // Trailing separators are trimmed on both sides, so "C:\data\" and "C:\data" match.
            if (thisDirectory.FullName.TrimDirectorySeparator().Equals(targetDirectory.FullName.TrimDirectorySeparator(), StringComparison.InvariantCultureIgnoreCase))
            {
                thisNode.EnsureVisible();
                // Setting SelectedNode to the node already selected raises no AfterSelect.
                // FolderClicked is then called directly so the list refreshes and any pending
                // pattern is used.
                if (tree.SelectedNode == thisNode)
                {
                    FolderClicked(tree, new TreeViewEventArgs(tree.SelectedNode));
                }
                else
                {
                    tree.SelectedNode = thisNode;
                }
                ActiveControl = tree;
                return true;
            }

            foreach (TreeNode childNode in thisNode.Nodes)
            {
                DirectoryInfo childDirectory = (DirectoryInfo)childNode.Tag;
                // Appending a separator to both paths stops prefix matches. For target
                // "C:\data2\x", the child "C:\data" becomes "C:\DATA\", which is not contained in
                // "C:\DATA2\X\".
                if ((targetDirectory.FullName.TrimDirectorySeparator() + Path.DirectorySeparatorChar).ToUpperInvariant().Contains(childDirectory.FullName.TrimDirectorySeparator().ToUpperInvariant() + "\\"))
                {
                    return SearchTreeForDirectory(tree, childNode, targetDirectory);
                }
            }

            return false;
        }

        /// <summary>
        /// Date and size subitems keep the raw DateTime and byte count in Tag so the sorter
        /// compares values, not display text.
        /// </summary>
        private void LoadFiles(FileInfo[] files)
        {
            FileListView.Items.Clear();

            foreach (FileInfo fileInfo in files)
            {
                var currentFile = new ListViewItem(fileInfo.Name, (int)IconIndexes.File)
                { Tag = fileInfo.FullName, Name = fileInfo.FullName };

                ListViewItem.ListViewSubItem[] currentFileSubItems =
                { new ListViewItem.ListViewSubItem(currentFile, fileInfo.LastWriteTime.ToString()) { Tag = fileInfo.LastWriteTime }, new ListViewItem.ListViewSubItem(currentFile, FormatFileSize(fileInfo.Length)) { Tag = fileInfo.Length } };

                currentFile.SubItems.AddRange(currentFileSubItems);
                currentFile.ToolTipText = fileInfo.FullName;
                FileListView.Items.Add(currentFile);
            }
        }

        /// <summary>
        /// Uses binary units and rounds to whole numbers. 500 gives "500 B", 1800 gives 1.76 and so
        /// "2 KB", and 3,145,728 gives "3 MB". Anything from 2^40 bytes up is shown in TB.
        /// </summary>
        private string FormatFileSize(long byteCount)
        {
            double kiloByte = Math.Pow(2, 10);
            double megaByte = Math.Pow(2, 20);
            double gigaByte = Math.Pow(2, 30);
            double teraByte = Math.Pow(2, 40);
            if (byteCount < kiloByte)
            {
                return string.Format("{0} B", byteCount);
            }
            else if (byteCount < megaByte)
            {
                return string.Format("{0:0} KB", byteCount / kiloByte);
            }
            else if (byteCount < gigaByte)
            {
                return string.Format("{0:0} MB", byteCount / megaByte);
            }
            else if (byteCount < teraByte)
            {
                return string.Format("{0:0} GB", byteCount / gigaByte);
            }
            return string.Format("{0:0} TB", byteCount / teraByte);
        }

        /// <summary>
        /// Valid only when the schema table has exactly one row named after the isolates table. Any
        /// exception, such as an unreadable or non-Access file, yields false.
        /// </summary>
        private bool Is_ValidAccessFile(FileInfo fileInfo)
        {
            try
            {
                // Fetch the named isolates table or views from the database; for a valid CALNEVIO data file, we expect one or the other.
                using (DataTable dt = DatabaseHelper.GetTables(fileInfo.FullName))
                {
                    using (DataView view = new DataView(dt))
                    {
                        view.RowFilter = string.Format("[TABLE_NAME] = '{0}'", DatabaseHelper.IsolatesTableName.EscapeRowFilterTerm());

                        return view.Count == 1;
                    }
                }
            }
            catch (Exception)
            {
            }

            return false;
        }

        /// <summary>
        /// Same test as the Access check, against the SQLite schema table; any exception yields
        /// false.
        /// </summary>
        private bool Is_ValidSQLiteFile(FileInfo fileInfo)
        {
            try
            {
                // Fetch the named isolates table or views from the database; for a valid CALNEVIO data file, we expect one or the other.
                using (DataTable dt = SQLite_Database.GetTables(fileInfo.FullName))
                {
                    using (DataView view = new DataView(dt))
                    {
                        view.RowFilter = string.Format("[TABLE_NAME] = '{0}'", DatabaseHelper.IsolatesTableName);

                        return view.Count == 1;
                    }
                }
            }
            catch (Exception)
            {
            }

            return false;
        }

        #region Favorites Methods

        /// <summary>
        /// Right-click handler on both trees. On the browser the menu is offset down by the
        /// favorites pane height plus the splitter, because the browser sits below it. On the
        /// favorites tree, root nodes return early because they already are favorites, while their
        /// subfolders can still be added. The node is selected first because the menu item reads
        /// SelectedNode, and the menu's Tag records which tree it came from.
        /// </summary>
        private void AddFavorite(object s, TreeNodeMouseClickEventArgs e)
        {
            TreeView selectedTree = (TreeView)s;
            if (e.Button == MouseButtons.Right)
            {
                int xAdjustment = 0;
                int yAdjustment = 0;
                if (selectedTree == FolderBrowserTreeView) // add to favorites
                {
                    xAdjustment = FavoritesTreeView.Location.X;
                    yAdjustment = FavoritesTreeView.Height + TreeSplitContainer.SplitterWidth;
                }
                else if (e.Node.Level == 0) // do not allow this more than once
                {
                    return;
                }
                if (!e.Node.IsSelected)
                {
                    selectedTree.SelectedNode = e.Node;
                }
                AddNewFavoriteContextMenu.Tag = selectedTree;
                AddNewFavoriteContextMenu.Show(this, new Point(OuterSplitContainer.Location.X + xAdjustment + e.X, OuterSplitContainer.Location.Y + yAdjustment + e.Y));
            }
        }

        /// <summary>
        /// A folder already present is ignored, compared by exact, case-sensitive full path. New
        /// favorites are labelled with the folder's own name, collapsed and selected.
        /// </summary>
        private void AddFolderToFavoritesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DirectoryInfo selectedDir = (DirectoryInfo)((TreeView)AddNewFavoriteContextMenu.Tag).SelectedNode.Tag;

            // verify we are not replicating an existing favorite
            foreach (TreeNode favoriteNode in FavoritesTreeView.Nodes)
            {
                DirectoryInfo favoritesDirectoryInfo = (DirectoryInfo)favoriteNode.Tag;
                if ((selectedDir.FullName ?? "") == (favoritesDirectoryInfo.FullName ?? ""))
                {
                    return;
                }
            }

            var favoriteNew = new TreeNode(selectedDir.Name, (int)IconIndexes.Favorite, (int)IconIndexes.Favorite) { Tag = selectedDir };
            favoriteNew.Nodes.Add(DirNotScanned);
            favoriteNew.Collapse();
            favoriteNew.ToolTipText = selectedDir.FullName;
            FavoritesTreeView.Nodes.Add(favoriteNew);
            FavoritesTreeView.CollapseAll();
            FavoritesTreeView.SelectedNode = favoriteNew;
        }

        /// <summary>
        /// Also wired to the favorites tree, alongside AddFavorite: root nodes get the
        /// rename/remove menu, subfolders get the add menu.
        /// </summary>
        private void RemoveFavorite(object s, TreeNodeMouseClickEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                if (!e.Node.IsSelected)
                {
                    FavoritesTreeView.SelectedNode = e.Node;
                }

                if (e.Node.Level == 0) // Root
                {
                    RemoveFavoriteContextMenu.Show(this, new Point(OuterSplitContainer.Location.X + e.X, OuterSplitContainer.Location.Y + e.Y));
                }
            }
        }

        /// <summary>
        /// GetNodeCount(false) counts only root favorites. After removal the same index is
        /// reselected, clamped to the end. With three favorites, removing index 2 leaves two and
        /// selects index 1.
        /// </summary>
        private void RemoveFavoriteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DirectoryInfo selectedDir = (DirectoryInfo)FavoritesTreeView.SelectedNode.Tag;
            int nodeCount = FavoritesTreeView.GetNodeCount(false);
            for (int nodeCounter = 0; nodeCounter <= nodeCount - 1; nodeCounter++)
            {
                if ((((DirectoryInfo)FavoritesTreeView.Nodes[nodeCounter].Tag).FullName ?? "") == (selectedDir.FullName ?? ""))
                {
                    int selectedIndex = FavoritesTreeView.SelectedNode.Index;
                    FavoritesTreeView.Nodes.Remove(FavoritesTreeView.SelectedNode);
                    int newNodeCount = nodeCount - 1;
                    if (newNodeCount == 0)
                    {
                        return;
                    }
                    else if (selectedIndex >= newNodeCount)
                    {
                        selectedIndex = newNodeCount - 1;
                    }
                    FavoritesTreeView.SelectedNode = FavoritesTreeView.Nodes[selectedIndex];
                    return;
                }
            }
        }

        /// <summary>
        /// Label editing is enabled only for this one edit and switched off again when it
        /// completes.
        /// </summary>
        private void RenameFavoriteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FavoritesTreeView.LabelEdit = true;
            FavoritesTreeView.SelectedNode.BeginEdit();
        }

        /// <summary>
        /// Turning editing off again stops clicks from starting a rename; the new label becomes
        /// Item1 in RetrieveFormOptions.
        /// </summary>
        private void FavoritesNameEditCompleted(object s, NodeLabelEditEventArgs e)
        {
            FavoritesTreeView.LabelEdit = false;
        }

        #endregion

        /// <summary>
        /// Column 1 compares the DateTime in the subitem Tag and column 2 the byte count; any other
        /// column compares display text. Descending order negates the result. Rows must carry the
        /// subitem tags that LoadFiles sets.
        /// </summary>
        private class FileSelectionListViewSorter : ListViewItemComparer
        {
            public override int Compare(object x, object y)
            {
                ListViewItem listX = (ListViewItem)x;
                ListViewItem listY = (ListViewItem)y;
                int compareResult;

                switch (ColumnIndex)
                {
                    case 1: // Date Modified Column
                        DateTime dateX = (DateTime)listX.SubItems[ColumnIndex].Tag;
                        DateTime dateY = (DateTime)listY.SubItems[ColumnIndex].Tag;
                        compareResult = DateTime.Compare(dateX, dateY);
                        break;
                    case 2: // Size Column
                        long sizeX = (long)listX.SubItems[ColumnIndex].Tag;
                        long sizeY = (long)listY.SubItems[ColumnIndex].Tag;
                        compareResult = sizeX.CompareTo(sizeY);
                        break;
                    default:
                        string stringX = listX.SubItems[ColumnIndex].Text;
                        string stringY = listY.SubItems[ColumnIndex].Text;
                        compareResult = string.Compare(stringX, stringY);
                        break;
                }

                // Determine the sort order
                if (Order == SortOrder.Ascending)
                {
                    return compareResult;
                }
                else
                {
                    return -compareResult;
                }
            }
        }

        /// <summary>
        /// Values match the key order set on ImageListControl in InitializeComponent, FolderIcon at
        /// 0 through FavoriteStar at 7, so reordering the images requires updating these.
        /// </summary>
        private enum IconIndexes
        {
            Folder = 0,
            File = 1,
            HardDrive = 2,
            Desktop = 3,
            Document = 4,
            UpArrow = 5,
            DownArrow = 6,
            Favorite = 7
        }
    }
}
