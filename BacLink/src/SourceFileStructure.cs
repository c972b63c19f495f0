using System;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TorroTec;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace BacLink
{
    /// <summary>
    /// The file-structure step of the configuration editor: the format of the laboratory's data
    /// file, its field delimiter and header line, the character set it was written in and the test
    /// methods its antibiotic results hold. Data fields opens the field matching (MatchDataFieldsType).
    /// Every choice is written straight into Globals.BaclinkConfig, which the editor saves.
    /// </summary>
    internal class SourceFileStructure : FormTemplate
    {
        private const string ModuleName = "SourceFileStructure";

        // Shown for the delimiter characters; a tab is written as "\t" in the configuration.
        private static readonly string[] s_delimiters = { "\t", ",", ";", "|" };

        internal ComboBox FileFormatComboBox;
        internal ComboBox FieldDelimiterComboBox;
        internal CheckBox HeaderCheckBox;
        internal ComboBox FileOriginComboBox;
        internal CheckBox DiskCheckBox;
        internal CheckBox MicCheckBox;
        internal CheckBox EtestCheckBox;
        internal Button DataFieldsButton;
        internal Button OKButton;
        private Label FileFormatLabel;
        private Label FieldDelimiterLabel;
        private Label FileOriginLabel;
        private Label TestMethodsLabel;

        public SourceFileStructure()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            FileFormatLabel = new Label { Location = new Point(12, 15), Size = new Size(180, 20) };
            FileFormatComboBox = new ComboBox { Location = new Point(200, 12), Size = new Size(300, 22), DropDownStyle = ComboBoxStyle.DropDownList };
            FieldDelimiterLabel = new Label { Location = new Point(12, 45), Size = new Size(180, 20) };
            FieldDelimiterComboBox = new ComboBox { Location = new Point(200, 42), Size = new Size(100, 22), DropDownStyle = ComboBoxStyle.DropDownList };
            HeaderCheckBox = new CheckBox { Location = new Point(12, 72), Size = new Size(488, 20) };
            FileOriginLabel = new Label { Location = new Point(12, 101), Size = new Size(180, 20) };
            FileOriginComboBox = new ComboBox { Location = new Point(200, 98), Size = new Size(300, 22), DropDownStyle = ComboBoxStyle.DropDownList };
            TestMethodsLabel = new Label { Location = new Point(12, 131), Size = new Size(180, 20) };
            DiskCheckBox = new CheckBox { Location = new Point(200, 128), Size = new Size(100, 20) };
            MicCheckBox = new CheckBox { Location = new Point(300, 128), Size = new Size(100, 20) };
            EtestCheckBox = new CheckBox { Location = new Point(400, 128), Size = new Size(100, 20) };
            DataFieldsButton = new Button { Location = new Point(12, 165), Size = new Size(180, 25) };
            OKButton = new Button { Location = new Point(368, 165), Size = new Size(132, 25) };

            foreach (var format in typeof(BacLinkInputFileFormats).GetProperties().Where(p => p.PropertyType == typeof(string) && !p.Name.StartsWith("DEPRECATED_")))
                FileFormatComboBox.Items.Add(format.GetValue(null));
            FieldDelimiterComboBox.Items.AddRange(new object[] { Resources.Tab, ",", ";", "|" });
            FileOriginComboBox.Items.AddRange(new object[] { "DOS (ASCII)", "Windows (ANSI)", "Unicode" });

            FileFormatComboBox.SelectedIndexChanged += FileFormatComboBox_SelectedIndexChanged;
            FieldDelimiterComboBox.SelectedIndexChanged += FieldDelimiterComboBox_SelectedIndexChanged;
            HeaderCheckBox.CheckedChanged += HeaderCheckBox_CheckedChanged;
            FileOriginComboBox.SelectedIndexChanged += FileOriginComboBox_SelectedIndexChanged;
            DiskCheckBox.CheckedChanged += TestMethodCheckBox_CheckedChanged;
            MicCheckBox.CheckedChanged += TestMethodCheckBox_CheckedChanged;
            EtestCheckBox.CheckedChanged += TestMethodCheckBox_CheckedChanged;
            DataFieldsButton.Click += DataFieldsButton_Click;
            OKButton.Click += OKButton_Click;
            Load += SourceFileStructure_Load;

            Controls.AddRange(new Control[] { FileFormatLabel, FileFormatComboBox, FieldDelimiterLabel, FieldDelimiterComboBox, HeaderCheckBox, FileOriginLabel, FileOriginComboBox, TestMethodsLabel, DiskCheckBox, MicCheckBox, EtestCheckBox, DataFieldsButton, OKButton });
            ClientSize = new Size(515, 205);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
        }

        protected override void ApplyTranslations()
        {
            Text = Resources.FileStructure;
            FileFormatLabel.Text = Resources.FileFormat;
            FieldDelimiterLabel.Text = Resources.FieldDelimiter;
            HeaderCheckBox.Text = Resources.DoesTheFirstRowOfTheDataFileHaveTheNamesOfTheDataFields_;
            FileOriginLabel.Text = Resources.FileOrigin;
            TestMethodsLabel.Text = Resources.TestMethods;
            DiskCheckBox.Text = Resources.Disk;
            MicCheckBox.Text = Resources.MIC;
            EtestCheckBox.Text = Resources.Etest;
            DataFieldsButton.Text = Resources.DataFields;
            OKButton.Text = Resources.OK;
        }

        private void SourceFileStructure_Load(object sender, EventArgs e)
        {
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            // A new configuration has no file origin yet: Windows (ANSI), as a configuration read
            // without one gets (FinishConfiguration).
            if (string.IsNullOrEmpty(config.ImportFile.FileOrigin))
                config.ImportFile.FileOrigin = EncodingHelper.FileTypes.ANSI;
            int codePage = config.ImportFile.CodePage;
            FileFormatComboBox.SelectedIndex = FileFormatComboBox.Items.IndexOf(config.ImportFile.FileFormat ?? string.Empty);
            FieldDelimiterComboBox.SelectedIndex = Array.IndexOf(s_delimiters, config.ImportFile.FieldDelimiter);
            HeaderCheckBox.Checked = config.ImportFile.Header;
            FileOriginComboBox.SelectedIndex = config.ImportFile.FileOrigin == EncodingHelper.FileTypes.ASCII ? 0 : config.ImportFile.FileOrigin == EncodingHelper.FileTypes.Unicode ? 2 : 1;
            // The code page read with the configuration stays; only a missing one takes the origin's.
            if (codePage != 0)
                config.ImportFile.CodePage = codePage;
            DiskCheckBox.Checked = config.ImportFile.MethodTested[(int)Drug.TestCodes.DD];
            MicCheckBox.Checked = config.ImportFile.MethodTested[(int)Drug.TestCodes.MIC];
            EtestCheckBox.Checked = config.ImportFile.MethodTested[(int)Drug.TestCodes.ETEST];
            FieldDelimiterComboBox.Enabled = BacLinkInputFileFormats.DelimitedFormats.Contains(config.ImportFile.FileFormat ?? string.Empty);
        }

        private void FileFormatComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (FileFormatComboBox.SelectedIndex < 0)
                return;
            // A format the user picks brings its preset (fields, dates and codes); the format read
            // with the configuration keeps the configuration's, taking only its fixed properties
            // (proprietary layout, dictionary names), as when a configuration is read.
            bool picked = (string)FileFormatComboBox.SelectedItem != Globals.BaclinkConfig.ImportFile.FileFormat;
            Globals.BaclinkConfig.ImportFile.FileFormat = (string)FileFormatComboBox.SelectedItem;
            ImportRoutines.GetImportFileFormatProperties(ref Globals.BaclinkConfig, picked);
            FieldDelimiterComboBox.Enabled = BacLinkInputFileFormats.DelimitedFormats.Contains(Globals.BaclinkConfig.ImportFile.FileFormat);
        }

        private void FieldDelimiterComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (FieldDelimiterComboBox.SelectedIndex >= 0)
                Globals.BaclinkConfig.ImportFile.FieldDelimiter = s_delimiters[FieldDelimiterComboBox.SelectedIndex];
        }

        private void HeaderCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            Globals.BaclinkConfig.ImportFile.Header = HeaderCheckBox.Checked;
        }

        /// <summary>
        /// The file origin and its code page: the country's DOS (OEM) or Windows (ANSI) code page,
        /// or UTF-8. The code page is always set, so the file is never read with code page 0 (the
        /// system's ANSI page under Windows, UTF-8 under Mono).
        /// </summary>
        private void FileOriginComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
            switch (FileOriginComboBox.SelectedIndex)
            {
                case 0:
                    config.ImportFile.FileOrigin = EncodingHelper.FileTypes.ASCII;
                    config.ImportFile.CodePage = MainModule.WindowsSystemDefaultOemEncoding(config.CountryCode).CodePage;
                    break;
                case 1:
                    config.ImportFile.FileOrigin = EncodingHelper.FileTypes.ANSI;
                    config.ImportFile.CodePage = MainModule.WindowsSystemDefaultAnsiEncoding(config.CountryCode).CodePage;
                    break;
                case 2:
                    config.ImportFile.FileOrigin = EncodingHelper.FileTypes.Unicode;
                    config.ImportFile.CodePage = Encoding.UTF8.CodePage;
                    break;
            }
        }

        private void TestMethodCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            bool[] methods = Globals.BaclinkConfig.ImportFile.MethodTested;
            methods[(int)Drug.TestCodes.DD] = DiskCheckBox.Checked;
            methods[(int)Drug.TestCodes.MIC] = MicCheckBox.Checked;
            methods[(int)Drug.TestCodes.ETEST] = EtestCheckBox.Checked;
        }

        private void DataFieldsButton_Click(object sender, EventArgs e)
        {
            try
            {
                using (var form = new MatchDataFieldsType())
                {
                    FormHelper.ShowModalChild(this, form);
                }
            }
            catch (Exception ex)
            {
                bool cancel = false;
                MainModule.SystemErrorHandler(ex, "DataFieldsButton_Click", ModuleName, false, ref cancel);
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
