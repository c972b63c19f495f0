/*
 * Folder picker shown as a modal child form: a tree of the drives and their folders, opened at the
 * start folder, with an optional button that makes a new folder below the selected one.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace TorroTec
{
    /// <summary>
    /// The caller shows this form modally and then reads SelectedPath. Each tree node keeps its
    /// full path in Tag, and a node's folders are read from disk only when it is first expanded.
    /// </summary>
    public class SelectFolderDialog : Form
    {
        private readonly TreeView _folderTree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private readonly Label _descriptionLabel = new Label { Dock = DockStyle.Top, AutoSize = false, Height = 36 };
        /// <summary>
        /// Right-to-left flow puts the first control added at the right edge, so Cancel ends up
        /// rightmost, with OK and then the optional New Folder button to its left.
        /// </summary>
        private readonly FlowLayoutPanel _buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
        // The last folder selected: Mono's tree has no selected node once its window is gone.
        private string _chosenPath = string.Empty;

        /// <summary>
        /// If startPath is null, blank or missing, nothing is selected and SelectedPath returns an
        /// empty string.
        /// </summary>
        public SelectFolderDialog(string startPath, string description = "", bool allowNewFolder = true)
        {
            Text = TorroTec_Resources.Resources.Folder;
            Size = new Size(420, 480);
            StartPosition = FormStartPosition.CenterParent;
            _descriptionLabel.Text = description;

            var okButton = new Button { Text = TorroTec_Resources.Resources.OK1, DialogResult = DialogResult.OK };
            var cancelButton = new Button { Text = TorroTec_Resources.Resources.Cancel1, DialogResult = DialogResult.Cancel };
            _buttonPanel.Controls.Add(cancelButton);
            _buttonPanel.Controls.Add(okButton);
            if (allowNewFolder)
            {
                var newFolderButton = new Button { Text = TorroTec_Resources.Resources.CreateANewFolder, AutoSize = true };
                newFolderButton.Click += NewFolderButton_Click;
                _buttonPanel.Controls.Add(newFolderButton);
            }
            AcceptButton = okButton;
            CancelButton = cancelButton;

            // Docking is laid out from the last control added back to the first. The bottom panel
            // and the top label therefore take their edges first, and the tree fills the space
            // left.
            Controls.Add(_folderTree);
            Controls.Add(_descriptionLabel);
            Controls.Add(_buttonPanel);

            // BeforeExpand fires before the child nodes are drawn, so the placeholder is replaced
            // by real folders in time. AfterSelect copies each selection into _chosenPath.
            _folderTree.BeforeExpand += (sender, e) => LoadChildren(e.Node);
            _folderTree.AfterSelect += (sender, e) => _chosenPath = e.Node?.Tag as string ?? string.Empty;
            // Drives that are not ready still get a node; reading their folders fails inside
            // LoadChildren, and the node is left with no children.
            foreach (DriveInfo drive in DriveInfo.GetDrives())
                _folderTree.Nodes.Add(NewNode(drive.RootDirectory.FullName, drive.Name));
            SelectPath(startPath);
        }

        /// <summary>
        /// The chosen folder with a trailing separator; the start folder until another is chosen.
        /// </summary>
        public string SelectedPath
        {
            get
            {
                string path = _folderTree.SelectedNode?.Tag as string ?? _chosenPath;
                // Adds a separator only when there is none. On Unix, /data becomes /data/, the
                // root / stays as it is, and an empty path stays empty.
                return path.Length == 0 || path.EndsWith(Path.DirectorySeparatorChar.ToString()) ? path : path + Path.DirectorySeparatorChar;
            }
        }

        private static TreeNode NewNode(string fullPath, string text)
        {
            var node = new TreeNode(text) { Tag = fullPath };
            // A placeholder child makes the node expandable until its folders are read.
            node.Nodes.Add(new TreeNode());
            return node;
        }

        private static void LoadChildren(TreeNode node)
        {
            // Loads only while the single child is the placeholder, whose Tag is null. Later calls
            // return at once, and a folder with no subfolders loses its expand mark.
            if (node.Nodes.Count != 1 || node.Nodes[0].Tag != null)
                return;
            node.Nodes.Clear();
            try
            {
                foreach (string directory in Directory.GetDirectories((string)node.Tag))
                    node.Nodes.Add(NewNode(directory, Path.GetFileName(directory)));
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                // An unreadable folder shows no subfolders.
            }
        }

        /// <summary>
        /// Opens the tree down to the folder; a folder that does not exist selects nothing.
        /// </summary>
        private void SelectPath(string path)
        {
            if (string.IsNullOrWhiteSpace(path) || !Directory.Exists(path))
                return;
            // Trailing separators are trimmed so that both spellings compare equal. On Unix the
            // root / trims to an empty string, and so does the root node's Tag.
            string target = Path.GetFullPath(path).TrimEnd(Path.DirectorySeparatorChar);
            TreeNodeCollection nodes = _folderTree.Nodes;
            TreeNode found = null;
            bool descended = true;
            // Each pass scans one tree level, takes the first node that is the target or an
            // ancestor of it, and descends into it. The loop ends at the target or at a level
            // where no node matches.
            while (descended)
            {
                descended = false;
                foreach (TreeNode node in nodes)
                {
                    string nodePath = ((string)node.Tag).TrimEnd(Path.DirectorySeparatorChar);
                    bool isTarget = string.Equals(nodePath, target, StringComparison.OrdinalIgnoreCase);
                    // Appending the separator keeps /data from matching /database. An empty
                    // nodePath, which is the Unix root, matches every target, so every search
                    // passes through it.
                    if (isTarget || target.StartsWith(nodePath + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) || nodePath.Length == 0)
                    {
                        found = node;
                        if (!isTarget)
                        {
                            // Children are loaded before Expand so that the next pass can search
                            // them. The BeforeExpand call that Expand triggers then finds them
                            // loaded and returns.
                            LoadChildren(node);
                            node.Expand();
                            nodes = node.Nodes;
                            descended = true;
                        }
                        break;
                    }
                }
            }
            // If no deeper node matches, for example because a folder's listing failed, found is
            // the deepest matching ancestor, and that node is selected.
            if (found != null)
            {
                _folderTree.SelectedNode = found;
                _chosenPath = (string)found.Tag;
            }
        }

        private void NewFolderButton_Click(object sender, EventArgs e)
        {
            TreeNode parent = _folderTree.SelectedNode;
            if (parent == null)
                return;
            string name = Microsoft.VisualBasic.Interaction.InputBox(TorroTec_Resources.Resources.CreateANewFolder, Text, string.Empty);
            // InputBox returns an empty string when cancelled, so Cancel ends here, just as a
            // blank name does.
            if (string.IsNullOrWhiteSpace(name))
                return;
            try
            {
                DirectoryInfo created = Directory.CreateDirectory(Path.Combine((string)parent.Tag, name));
                LoadChildren(parent);
                TreeNode node = NewNode(created.FullName, created.Name);
                parent.Nodes.Add(node);
                parent.Expand();
                // Selecting the new node fires AfterSelect, which stores its path in _chosenPath.
                _folderTree.SelectedNode = node;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException)
            {
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
