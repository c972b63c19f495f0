/*
 * Creates a subfolder under a given parent directory from a name the user types. The constructor
 * stores the parent and shows its path; the OK handler checks the trimmed name, rejects an
 * existing folder, creates it, exposes it through NewDirectory and closes with DialogResult.OK.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
    partial class CreateNewDirectoryDialog : FormTemplate
    {
        /// <summary>
        /// Separators are removed from the invalid set, so a name like "a/b" passes the check and
        /// yields nested folders.
        /// </summary>
        private static char[] InvalidChars { get; set; } = Path.GetInvalidFileNameChars()
            .Where(c => c != Path.DirectorySeparatorChar && c != Path.AltDirectorySeparatorChar).ToArray();

        public CreateNewDirectoryDialog(DirectoryInfo parentDir)
        {
            InitializeComponent();
            ParentDirectory = parentDir;
            RootDirectoryLabel.Text = parentDir.FullName;
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.CreateANewFolder;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        private DirectoryInfo ParentDirectory { get; set; }
        public DirectoryInfo NewDirectory { get; set; }
        
        private void OkButton_Click(object sender, EventArgs e)
        {
            var newDirectoryName = NewDirectoryTextBox.Text.Trim();

            // A blank or whitespace-only entry trims to empty and is rejected here.
            if (string.IsNullOrEmpty(newDirectoryName) || newDirectoryName.IndexOfAny(InvalidChars) >= 0)
            {
                MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
                return;
            }

            var newLocation = new DirectoryInfo(ParentDirectory.FullName + Path.DirectorySeparatorChar + newDirectoryName);
            if (newLocation.Exists)
            {
                MessageBox.Show(TorroTec_Resources.Resources.ThisFolderAlreadyExists);
                return;
            }

            // Create also builds any missing intermediate folders from a nested name.
            newLocation.Create();
            NewDirectory = new DirectoryInfo(newLocation.FullName);
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
