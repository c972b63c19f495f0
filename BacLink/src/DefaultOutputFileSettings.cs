/*
 * Lets the user set the output file's name template and folder for the current configuration. Load
 * takes Globals.BaclinkConfig.ExportFile into a working value, fills an empty name or folder with
 * its default and shows both in text boxes. Browse replaces the folder from a folder dialog. OK
 * reads both text boxes back into the working value and assigns it to the configuration before
 * closing, while Cancel closes the window without that assignment.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// The default name and folder of the output file of a configuration (C# copy of the VB
    /// frmConfigNewDataFile). BacLink writes SQLite data files, so the name template defaults to
    /// "*.sqlite" and the folder to the input file's folder (else the data folder). OK stores both
    /// in BaclinkConfig.ExportFile.
    /// </summary>
    internal class DefaultOutputFileSettings : FormTemplate
    {
        private readonly Label FileNameLabel = new Label { Location = new Point(10, 14), Size = new Size(120, 20) };
        private readonly TextBox OutputFileNameTemplateTextBox = new TextBox { Location = new Point(140, 10), Size = new Size(330, 24) };
        private readonly Label FileLocationLabel = new Label { Location = new Point(10, 48), Size = new Size(120, 20) };
        private readonly TextBox DataFileLocationTextBox = new TextBox { Location = new Point(140, 44), Size = new Size(250, 24) };
        private readonly Button cmdBrowse = new Button { Location = new Point(396, 43), Size = new Size(74, 26) };
        private readonly Button OkButton = new Button { Location = new Point(140, 90), Size = new Size(150, 32) };
        private readonly Button Cancel_Button = new Button { Location = new Point(320, 90), Size = new Size(150, 32), DialogResult = DialogResult.Cancel };

        /// <summary>
        /// Working value shared by Load, Browse and OK; it is assigned back to the configuration
        /// only in OkButton_Click.
        /// </summary>
        private Type_ExportFileStructure _tempConfigExportFile;

        public DefaultOutputFileSettings()
        {
            ClientSize = new Size(484, 134);
            Controls.AddRange(new Control[] { FileNameLabel, OutputFileNameTemplateTextBox, FileLocationLabel, DataFileLocationTextBox, cmdBrowse, OkButton, Cancel_Button });
            // Escape and the Cancel button both end the dialog with DialogResult.Cancel, so
            // OkButton_Click does not run.
            CancelButton = Cancel_Button;
            Load += DefaultOutputFileSettings_Load;
            cmdBrowse.Click += cmdBrowse_Click;
            OkButton.Click += OkButton_Click;
        }

        protected override void ApplyTranslations()
        {
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
            cmdBrowse.Text = TorroTec_Resources.Resources.Browse1;
            FileLocationLabel.Text = TorroTec_Resources.Resources.FileLocation;
            FileNameLabel.Text = TorroTec_Resources.Resources.FileName;
            Text = TorroTec_Resources.Resources.NewDataFile;
        }

        private void DefaultOutputFileSettings_Load(object sender, EventArgs e)
        {
            _tempConfigExportFile = Globals.BaclinkConfig.ExportFile;
            if (string.IsNullOrEmpty(_tempConfigExportFile.DataFileName))
                _tempConfigExportFile.DataFileName = "*" + FileExtensions.SQLite;
            OutputFileNameTemplateTextBox.Text = _tempConfigExportFile.DataFileName;

            // An empty folder defaults to the input file's folder when one is set, else to the
            // data path as returned by UsePath, which takes its argument by ref and so is given a
            // local copy.
            if (string.IsNullOrEmpty(_tempConfigExportFile.DataFileLocation))
            {
                string dataPath = Globals.ApplicationDataPath;
                _tempConfigExportFile.DataFileLocation = !string.IsNullOrEmpty(Globals.BaclinkConfig.ImportFile.DataFileLocation)
                    ? Globals.BaclinkConfig.ImportFile.DataFileLocation
                    : MainModule.UsePath(ref dataPath);
            }
            DataFileLocationTextBox.Text = _tempConfigExportFile.DataFileLocation;
        }

        private void cmdBrowse_Click(object sender, EventArgs e)
        {
            // The folder dialog opens on the input file's folder, not on the output folder shown
            // in the text box.
            using (var selectFolderDlg = new SelectFolderDialog(Globals.BaclinkConfig.ImportFile.DataFileLocation, TorroTec_Resources.Resources.FileLocation, true))
            {
                // Only a confirmed choice changes the folder; cancelling the dialog keeps the
                // current value.
                if (FormHelper.ShowModalChild(this, selectFolderDlg, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    _tempConfigExportFile.DataFileLocation = selectFolderDlg.SelectedPath;
                    DataFileLocationTextBox.Text = _tempConfigExportFile.DataFileLocation;
                }
            }
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            // The text boxes win over the working value, so a folder typed after browsing is the
            // one kept; the name is stored as typed while the folder goes through FixPath.
            _tempConfigExportFile.DataFileName = OutputFileNameTemplateTextBox.Text;
            _tempConfigExportFile.DataFileLocation = MainModule.FixPath(DataFileLocationTextBox.Text);
            Globals.BaclinkConfig.ExportFile = _tempConfigExportFile;
            Close();
        }
    }
}
