/*
 * Collects a parent organisational unit UID and level, up to three data output file paths and one
 * metadata file path, then writes them back into an Options object. The constructor fills the
 * controls from the given options or from fallback parent values. It disables the data-file panels
 * beyond the requested count and links each Browse button to its text box through Tag, so the
 * shared GetNewFileName handler can serve all four. OkButton_Click checks the input before closing
 * with OK. The caller then uses RetrieveFormOptions, which resolves relative paths and adds
 * missing extensions.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using TorroTec.DHIS2;

#endregion

namespace TorroTec
{
    public class DHIS2AdditionalInputDialog : FormTemplate
    {
        internal NumericUpDown ParentLevelNumericUpDown;
        internal Label ParentLevelNumberLabel;
        internal Button MetadataBrowseButton;
        internal Label MetadataOutputFileLabel;
        internal TextBox MetadataOutputFileTextBox;
        internal Button OutputFile1BrowseButton;
        internal TextBox OutputFile1TextBox;
        internal Label OutputFile1Label;
        internal TextBox ParentOrgUnitUIDTextBox;
        internal Label OrgUnitLabel;
        internal Button OkButton;
        internal Button Cancel_Button;
        internal Button OutputFile2BrowseButton;
        internal TextBox OutputFile2TextBox;
        internal Label OutputFile2Label;
        internal Button OutputFile3BrowseButton;
        internal TextBox OutputFile3TextBox;
        internal Label OutputFile3Label;
        /// <summary>
        /// Used both as the save dialog's start folder and as a plain string prefix for relative
        /// names in FixMissingPathOrExtension, so it needs a trailing separator for joined names to
        /// land inside it.
        /// </summary>
        private string DefaultOutputPath { get; set; }

        /// <summary>
        /// Whether this panel is enabled decides whether OkButton_Click requires and compares file
        /// 2.
        /// </summary>
        internal Panel OutputDataFile2Panel;

        internal Panel OutputDataFile3Panel;
        /// <summary>
        /// Stored without the dot; the methods below add the dot themselves.
        /// </summary>
        private const string CsvExtension = "csv";
        private const string JsonExtension = "json";

        /// <summary>
        /// Builds the controls. The four Browse buttons share GetNewFileName, and OK is wired to
        /// OkButton_Click. Cancel is the form's CancelButton with DialogResult.Cancel, so Escape
        /// closes the dialog without any validation. The level control accepts only 1 to 10, and
        /// the UID box takes at most 11 characters.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            ParentLevelNumericUpDown = new NumericUpDown();
            ParentLevelNumberLabel = new Label();
            MetadataBrowseButton = new Button();
            MetadataBrowseButton.Click += new EventHandler(GetNewFileName);
            MetadataOutputFileLabel = new Label();
            MetadataOutputFileTextBox = new TextBox();
            OutputFile1BrowseButton = new Button();
            OutputFile1BrowseButton.Click += new EventHandler(GetNewFileName);
            OutputFile1TextBox = new TextBox();
            OutputFile1Label = new Label();
            ParentOrgUnitUIDTextBox = new TextBox();
            OrgUnitLabel = new Label();
            OkButton = new Button();
            OkButton.Click += new EventHandler(OkButton_Click);
            Cancel_Button = new Button();
            OutputFile2BrowseButton = new Button();
            OutputFile2BrowseButton.Click += new EventHandler(GetNewFileName);
            OutputFile2TextBox = new TextBox();
            OutputFile2Label = new Label();
            OutputFile3BrowseButton = new Button();
            OutputFile3BrowseButton.Click += new EventHandler(GetNewFileName);
            OutputFile3TextBox = new TextBox();
            OutputFile3Label = new Label();
            OutputDataFile2Panel = new Panel();
            OutputDataFile3Panel = new Panel();
            ((System.ComponentModel.ISupportInitialize)(ParentLevelNumericUpDown)).BeginInit();
            OutputDataFile2Panel.SuspendLayout();
            OutputDataFile3Panel.SuspendLayout();
            SuspendLayout();
            // 
            // ParentLevelNumericUpDown
            // 
            ParentLevelNumericUpDown.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            ParentLevelNumericUpDown.Location = new System.Drawing.Point(356, 38);
            ParentLevelNumericUpDown.Maximum = new decimal(new int[] { 10, 0, 0, 0 });
            ParentLevelNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            ParentLevelNumericUpDown.Name = "ParentLevelNumericUpDown";
            ParentLevelNumericUpDown.Size = new System.Drawing.Size(106, 20);
            ParentLevelNumericUpDown.TabIndex = 1;
            ParentLevelNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // ParentLevelNumberLabel
            // 
            ParentLevelNumberLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            ParentLevelNumberLabel.Location = new System.Drawing.Point(12, 40);
            ParentLevelNumberLabel.Name = "ParentLevelNumberLabel";
            ParentLevelNumberLabel.Size = new System.Drawing.Size(338, 18);
            ParentLevelNumberLabel.TabIndex = 5;
            ParentLevelNumberLabel.Text = "Parent organisational unit level";
            // 
            // MetadataBrowseButton
            // 
            MetadataBrowseButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            MetadataBrowseButton.Location = new System.Drawing.Point(468, 246);
            MetadataBrowseButton.Name = "MetadataBrowseButton";
            MetadataBrowseButton.Size = new System.Drawing.Size(106, 23);
            MetadataBrowseButton.TabIndex = 7;
            MetadataBrowseButton.Text = "&Browse";
            MetadataBrowseButton.UseVisualStyleBackColor = true;
            // 
            // MetadataOutputFileLabel
            // 
            MetadataOutputFileLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            MetadataOutputFileLabel.Location = new System.Drawing.Point(12, 227);
            MetadataOutputFileLabel.Name = "MetadataOutputFileLabel";
            MetadataOutputFileLabel.Size = new System.Drawing.Size(562, 18);
            MetadataOutputFileLabel.TabIndex = 0;
            MetadataOutputFileLabel.Text = "Metadata file output";
            // 
            // MetadataOutputFileTextBox
            // 
            MetadataOutputFileTextBox.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            MetadataOutputFileTextBox.Location = new System.Drawing.Point(12, 248);
            MetadataOutputFileTextBox.Name = "MetadataOutputFileTextBox";
            MetadataOutputFileTextBox.Size = new System.Drawing.Size(450, 20);
            MetadataOutputFileTextBox.TabIndex = 6;
            // 
            // OutputFile1BrowseButton
            // 
            OutputFile1BrowseButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            OutputFile1BrowseButton.Location = new System.Drawing.Point(468, 81);
            OutputFile1BrowseButton.Name = "OutputFile1BrowseButton";
            OutputFile1BrowseButton.Size = new System.Drawing.Size(106, 23);
            OutputFile1BrowseButton.TabIndex = 3;
            OutputFile1BrowseButton.Text = "&Browse";
            OutputFile1BrowseButton.UseVisualStyleBackColor = true;
            // 
            // OutputFile1TextBox
            // 
            OutputFile1TextBox.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile1TextBox.Location = new System.Drawing.Point(12, 83);
            OutputFile1TextBox.Name = "OutputFile1TextBox";
            OutputFile1TextBox.Size = new System.Drawing.Size(450, 20);
            OutputFile1TextBox.TabIndex = 2;
            // 
            // OutputFile1Label
            // 
            OutputFile1Label.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile1Label.Location = new System.Drawing.Point(12, 61);
            OutputFile1Label.Name = "OutputFile1Label";
            OutputFile1Label.Size = new System.Drawing.Size(562, 19);
            OutputFile1Label.TabIndex = 3;
            OutputFile1Label.Text = "Data file output";
            // 
            // ParentOrgUnitUIDTextBox
            // 
            ParentOrgUnitUIDTextBox.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            ParentOrgUnitUIDTextBox.Location = new System.Drawing.Point(356, 12);
            ParentOrgUnitUIDTextBox.MaxLength = 11;
            ParentOrgUnitUIDTextBox.Name = "ParentOrgUnitUIDTextBox";
            ParentOrgUnitUIDTextBox.Size = new System.Drawing.Size(106, 20);
            ParentOrgUnitUIDTextBox.TabIndex = 0;
            // 
            // OrgUnitLabel
            // 
            OrgUnitLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OrgUnitLabel.Location = new System.Drawing.Point(12, 15);
            OrgUnitLabel.Name = "OrgUnitLabel";
            OrgUnitLabel.Size = new System.Drawing.Size(338, 18);
            OrgUnitLabel.TabIndex = 0;
            OrgUnitLabel.Text = "Parent organisational unit UID";
            // 
            // OkButton
            // 
            OkButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            OkButton.Location = new System.Drawing.Point(356, 278);
            OkButton.Name = "OkButton";
            OkButton.Size = new System.Drawing.Size(106, 23);
            OkButton.TabIndex = 8;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            Cancel_Button.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Location = new System.Drawing.Point(468, 278);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new System.Drawing.Size(106, 23);
            Cancel_Button.TabIndex = 9;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // OutputFile2BrowseButton
            // 
            OutputFile2BrowseButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            OutputFile2BrowseButton.Location = new System.Drawing.Point(465, 26);
            OutputFile2BrowseButton.Name = "OutputFile2BrowseButton";
            OutputFile2BrowseButton.Size = new System.Drawing.Size(106, 23);
            OutputFile2BrowseButton.TabIndex = 1;
            OutputFile2BrowseButton.Text = "&Browse";
            OutputFile2BrowseButton.UseVisualStyleBackColor = true;
            // 
            // OutputFile2TextBox
            // 
            OutputFile2TextBox.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile2TextBox.Location = new System.Drawing.Point(9, 28);
            OutputFile2TextBox.Name = "OutputFile2TextBox";
            OutputFile2TextBox.Size = new System.Drawing.Size(450, 20);
            OutputFile2TextBox.TabIndex = 0;
            // 
            // OutputFile2Label
            // 
            OutputFile2Label.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile2Label.Location = new System.Drawing.Point(9, 6);
            OutputFile2Label.Name = "OutputFile2Label";
            OutputFile2Label.Size = new System.Drawing.Size(562, 19);
            OutputFile2Label.TabIndex = 10;
            OutputFile2Label.Text = "Data file output";
            // 
            // OutputFile3BrowseButton
            // 
            OutputFile3BrowseButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            OutputFile3BrowseButton.Location = new System.Drawing.Point(465, 25);
            OutputFile3BrowseButton.Name = "OutputFile3BrowseButton";
            OutputFile3BrowseButton.Size = new System.Drawing.Size(106, 23);
            OutputFile3BrowseButton.TabIndex = 1;
            OutputFile3BrowseButton.Text = "&Browse";
            OutputFile3BrowseButton.UseVisualStyleBackColor = true;
            // 
            // OutputFile3TextBox
            // 
            OutputFile3TextBox.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile3TextBox.Location = new System.Drawing.Point(9, 27);
            OutputFile3TextBox.Name = "OutputFile3TextBox";
            OutputFile3TextBox.Size = new System.Drawing.Size(450, 20);
            OutputFile3TextBox.TabIndex = 0;
            // 
            // OutputFile3Label
            // 
            OutputFile3Label.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputFile3Label.Location = new System.Drawing.Point(9, 5);
            OutputFile3Label.Name = "OutputFile3Label";
            OutputFile3Label.Size = new System.Drawing.Size(562, 19);
            OutputFile3Label.TabIndex = 13;
            OutputFile3Label.Text = "Data file output";
            // 
            // OutputDataFile2Panel
            // 
            OutputDataFile2Panel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputDataFile2Panel.Controls.Add(OutputFile2Label);
            OutputDataFile2Panel.Controls.Add(OutputFile2TextBox);
            OutputDataFile2Panel.Controls.Add(OutputFile2BrowseButton);
            OutputDataFile2Panel.Location = new System.Drawing.Point(3, 110);
            OutputDataFile2Panel.Name = "OutputDataFile2Panel";
            OutputDataFile2Panel.Size = new System.Drawing.Size(580, 54);
            OutputDataFile2Panel.TabIndex = 4;
            // 
            // OutputDataFile3Panel
            // 
            OutputDataFile3Panel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            OutputDataFile3Panel.Controls.Add(OutputFile3Label);
            OutputDataFile3Panel.Controls.Add(OutputFile3TextBox);
            OutputDataFile3Panel.Controls.Add(OutputFile3BrowseButton);
            OutputDataFile3Panel.Location = new System.Drawing.Point(3, 170);
            OutputDataFile3Panel.Name = "OutputDataFile3Panel";
            OutputDataFile3Panel.Size = new System.Drawing.Size(580, 54);
            OutputDataFile3Panel.TabIndex = 5;
            // 
            // DHIS2AdditionalInputDialog
            // 
            CancelButton = Cancel_Button;
            ClientSize = new System.Drawing.Size(586, 313);
            Controls.Add(OutputDataFile3Panel);
            Controls.Add(OutputDataFile2Panel);
            Controls.Add(OutputFile1Label);
            Controls.Add(OutputFile1TextBox);
            Controls.Add(OutputFile1BrowseButton);
            Controls.Add(Cancel_Button);
            Controls.Add(OkButton);
            Controls.Add(MetadataBrowseButton);
            Controls.Add(ParentLevelNumericUpDown);
            Controls.Add(MetadataOutputFileLabel);
            Controls.Add(MetadataOutputFileTextBox);
            Controls.Add(ParentLevelNumberLabel);
            Controls.Add(OrgUnitLabel);
            Controls.Add(ParentOrgUnitUIDTextBox);
            MinimumSize = new System.Drawing.Size(602, 352);
            Name = "DHIS2AdditionalInputDialog";
            Text = "DHIS2";
            ((System.ComponentModel.ISupportInitialize)(ParentLevelNumericUpDown)).EndInit();
            OutputDataFile2Panel.ResumeLayout(false);
            OutputDataFile2Panel.PerformLayout();
            OutputDataFile3Panel.ResumeLayout(false);
            OutputDataFile3Panel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Any number of data files other than 1, 2 or 3 throws ArgumentException after the
        /// controls are already built. Empty label arguments keep the designer text.
        /// </summary>
        public DHIS2AdditionalInputDialog(Options initialOptions,
                                          int numberOfOutputDataFiles,
                                          string defaultOutputPath_,
                                          string fileNameOneLabel = "",
                                          string fileNameTwoLabel = "",
                                          string fileNameThreeLabel = "",
                                          string fallbackParentOrganisationalUnitUID = "",
                                          int fallbackParentOrgUnitLevel = -1)
        {
            InitializeComponent();
            // Use renamed outputs if not empty
            if (!string.IsNullOrEmpty(fileNameOneLabel))
            {
                OutputFile1Label.Text = fileNameOneLabel;
            }
            if (!string.IsNullOrEmpty(fileNameTwoLabel))
            {
                OutputFile2Label.Text = fileNameTwoLabel;
            }
            if (!string.IsNullOrEmpty(fileNameThreeLabel))
            {
                OutputFile3Label.Text = fileNameThreeLabel;
            }
            // Parent org Unit
            if (!String.IsNullOrWhiteSpace(initialOptions.ParentOrgUnitID))
            {
                ParentOrgUnitUIDTextBox.Text = initialOptions.ParentOrgUnitID;
                // NumericUpDown rejects values outside its 1 to 10 range, so the stored level must
                // lie within it.
                ParentLevelNumericUpDown.Value = initialOptions.ParentOrgUnitLevel;
            }
            else if (!String.IsNullOrWhiteSpace(fallbackParentOrganisationalUnitUID))
            {
                ParentOrgUnitUIDTextBox.Text = fallbackParentOrganisationalUnitUID;
                // The default of -1 works only while the fallback UID is blank, because this
                // branch is then skipped.
                ParentLevelNumericUpDown.Value = fallbackParentOrgUnitLevel;
            }
            // Output data files
            OutputFile1TextBox.Text = initialOptions.OutputFileName1;
            OutputFile2TextBox.Text = initialOptions.OutputFileName2;
            OutputFile3TextBox.Text = initialOptions.OutputFileName3;
            // Metadata file
            MetadataOutputFileTextBox.Text = initialOptions.MetadataFileName;
            // For example, 2 disables only panel 3. Its text box is still filled above and is
            // still read by RetrieveFormOptions.
            switch (numberOfOutputDataFiles)
            {
                case 1:
                    OutputDataFile2Panel.Enabled = false;
                    OutputDataFile3Panel.Enabled = false;
                    break;
                case 2:
                    OutputDataFile3Panel.Enabled = false;
                    break;
                case 3:
                    break;
                default:
                    throw new ArgumentException(TorroTec_Resources.Resources.InvalidEntry);
            }
            DefaultOutputPath = defaultOutputPath_;
            // GetNewFileName reads Tag to find which text box receives the chosen path.
            OutputFile1BrowseButton.Tag = OutputFile1TextBox;
            OutputFile2BrowseButton.Tag = OutputFile2TextBox;
            OutputFile3BrowseButton.Tag = OutputFile3TextBox;
            MetadataBrowseButton.Tag = MetadataOutputFileTextBox;
        }

        /// <summary>
        /// Only the title and the two buttons are replaced. Field labels keep the designer or
        /// constructor text.
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Dialog title
            Text = TorroTec.Properties.Resources.NonTranslatedResources.DHIS2;
            // Buttons
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>
        /// Checks run in order and stop at the first failure: the UID must match
        /// Library.ValidUidRegex, every enabled file box must be non-empty, and all enabled paths
        /// must differ. The comparison trims the text and ignores case.
        /// </summary>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Cross check output files path are all different *and* outputFileName1TextBox is not empty.
            var outputFileNamesHashSet = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
            if (!Library.ValidUidRegex.IsMatch(ParentOrgUnitUIDTextBox.Text))
            {
                MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
                return;
            }
            if (String.IsNullOrEmpty(OutputFile1TextBox.Text)
                || OutputDataFile2Panel.Enabled && String.IsNullOrEmpty(OutputFile2TextBox.Text)
                || OutputDataFile3Panel.Enabled && String.IsNullOrEmpty(OutputFile3TextBox.Text)
                || String.IsNullOrEmpty(MetadataOutputFileTextBox.Text))
            {
                MessageBox.Show(TorroTec_Resources.Resources.DataFile);
                return;
            }
            // Data file 1 and the metadata file are always counted, and each enabled panel adds
            // one.
            var enabledFilesCount = 2;
            _ = outputFileNamesHashSet.Add(OutputFile1TextBox.Text.Trim());
            _ = outputFileNamesHashSet.Add(MetadataOutputFileTextBox.Text.Trim());
            if (OutputDataFile2Panel.Enabled)
            {
                enabledFilesCount++;
                _ = outputFileNamesHashSet.Add(OutputFile2TextBox.Text.Trim());
            }
            if (OutputDataFile3Panel.Enabled)
            {
                enabledFilesCount++;
                _ = outputFileNamesHashSet.Add(OutputFile3TextBox.Text.Trim());
            }
            // A set smaller than the count means two paths collided. For example, "Out.csv" and "
            // out.CSV" collapse to one entry, giving 1 against 2, so the dialog stays open.
            if (enabledFilesCount != outputFileNamesHashSet.Count)
            {
                MessageBox.Show(TorroTec_Resources.Resources.DataFile);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }
        /// <summary>
        /// Meant to follow an OK result. All three data paths are copied, including those in
        /// disabled panels.
        /// </summary>
        public void RetrieveFormOptions(ref Options options)
        {
            options.ParentOrgUnitID = ParentOrgUnitUIDTextBox.Text;
            options.ParentOrgUnitLevel = Convert.ToInt32(ParentLevelNumericUpDown.Value);
            options.OutputFileName1 = FixMissingPathOrExtension(OutputFile1TextBox.Text, CsvExtension);
            options.OutputFileName2 = FixMissingPathOrExtension(OutputFile2TextBox.Text, CsvExtension);
            options.OutputFileName3 = FixMissingPathOrExtension(OutputFile3TextBox.Text, CsvExtension);
            options.MetadataFileName = FixMissingPathOrExtension(MetadataOutputFileTextBox.Text, JsonExtension);
        }

        /// <summary>
        /// The metadata box gets json and every other box gets csv.
        /// </summary>
        private void GetNewFileName(object s, EventArgs e)
        {
            var currentReceiver = (TextBox)((Button)s).Tag;
            string fileExtension;
            if ((object)currentReceiver == MetadataOutputFileTextBox)
            {
                fileExtension = JsonExtension;
            }
            else
            {
                fileExtension = CsvExtension;
            }

            try
            {
                Cursor = Cursors.WaitCursor;
                using (var saveFileDialog = new SaveFileDialog())
                {
                    // For csv this gives "CSV (*.csv)|*.csv".
                    saveFileDialog.Filter = $@"{fileExtension.ToUpperInvariant()} (*.{fileExtension.ToLowerInvariant()})|*.{fileExtension.ToLowerInvariant()}";
                    saveFileDialog.AddExtension = true;
                    var currentPath = currentReceiver.Text.Trim();
                    // Don't set directory if text is unrooted.
                    if (!string.IsNullOrWhiteSpace(currentPath) && Path.IsPathRooted(currentPath))
                    {
                        // A rooted path reopens its own folder. Blank or relative text starts in
                        // DefaultOutputPath.
                        saveFileDialog.InitialDirectory = Path.GetDirectoryName(currentPath);
                    }
                    else
                    {
                        // Else use current Context Path
                        saveFileDialog.InitialDirectory = DefaultOutputPath;
                    }
                    if (!string.IsNullOrWhiteSpace(currentPath))
                    {
                        saveFileDialog.FileName = currentPath;
                    }
                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        currentReceiver.Text = saveFileDialog.FileName;
                        // The extension is added only if it is absent, ignoring case. "report"
                        // becomes "report.csv", while "A.CSV" is kept.
                        if (!currentReceiver.Text.EndsWith("." + fileExtension, StringComparison.InvariantCultureIgnoreCase))
                        {
                            currentReceiver.Text = currentReceiver.Text + @"." + fileExtension;
                        }
                    }

                    // The finally block still runs, so the wait cursor is reset on every exit,
                    // including when the dialog throws.
                    return;
                }
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }
        private string FixMissingPathOrExtension(string fullFilePath, string defaultExtension)
        {
            // Blank input returns the trimmed blank unchanged.
            fullFilePath = fullFilePath.Trim();
            if (!string.IsNullOrWhiteSpace(fullFilePath))
            {
                if (!Path.IsPathRooted(fullFilePath))
                {
                    // For example, DefaultOutputPath "C:\out\" and "sub\..\data" become
                    // "C:\out\data". GetFullPath also resolves the "..".
                    fullFilePath = Path.GetFullPath(DefaultOutputPath + fullFilePath);
                }

                // Only a missing extension is filled in, so "data" becomes "data.csv" but
                // "data.txt" is left as is.
                if (!Path.HasExtension(fullFilePath))
                {
                    fullFilePath += $@".{defaultExtension}";
                }
            }
            return fullFilePath;
        }
    }
}
