/*
 * Lets the user pick the encoding an existing configuration file was written in, then has that
 * file upgraded through ConfigurationHelper. The constructor stores the file path and the two
 * default Windows encodings and fills the origin list. On Load the origin is set to its second
 * entry, which fills the character-set list; each character-set change rereads the whole file with
 * that encoding and shows only the lines that hold characters outside printable ASCII. The upgrade
 * button passes the file and the chosen encoding on, then closes the form with OK.
 */
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public partial class ConfigurationFileUpgrade
    {
        /// <summary>
        /// Tab, space and the printable 7-bit ASCII characters; a preview line is shown only if it
        /// has at least one character not in this set.
        /// </summary>
        private const string USAscii7BitPrintableChars = @"	 !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~";

        private string ConfigFile { get; set; }
        private bool ConversionCompleted { get; set; }
        private Encoding WindowsDefaultOemEncoding { get; set; }
        private Encoding WindowsDefaultAnsiEncoding { get; set; }
        /// <summary>
        /// Set as the last step of the constructor; CodePageChanged does nothing while it is false.
        /// </summary>
        private bool Initialized { get; set; }

        public ConfigurationFileUpgrade(string configFile_, Encoding windowsDefaultOemEncoding_, Encoding windowsDefaultAnsiEncoding_)
        {
            InitializeComponent();

            ConfigFile = configFile_;
            WindowsDefaultOemEncoding = windowsDefaultOemEncoding_;
            WindowsDefaultAnsiEncoding = windowsDefaultAnsiEncoding_;

            // With these members, SelectedValue yields each entry's integer CodePage, which
            // CodePageChanged and UpgradeButton_Click cast back to int.
            CodePageComboBox.DisplayMember = "DisplayName";
            CodePageComboBox.ValueMember = "CodePage";

            // The order of these three entries must match the case numbers in FileOriginChanged.
            FileOriginComboBox.Items.Add("DOS (ASCII)");
            FileOriginComboBox.Items.Add("Windows (ANSI)");
            FileOriginComboBox.Items.Add("Unicode");

            var li_ = new LinkLabel.Link(0, AdditionalInformationLinkLabel.Text.Length, "https://software-docs.example/ConfigurationEncoding.html");
            AdditionalInformationLinkLabel.Links.Add(li_);
            Initialized = true;
        }

        private void LoadHandler(object s, System.EventArgs e)
        {
            // Selecting the ANSI entry raises FileOriginChanged, so the form opens with the ANSI
            // list and its preview already filled.
            FileOriginComboBox.SelectedIndex = 1;
        }

        protected override void ApplyTranslations()
        {
            Text = Resources.ConfigurationFileUpgrade;
            InstructionsLabel.Text = Resources.TheFileIncludesLettersThatAreNotInTheStandardLatinAlphabetForEnglish;
            AdditionalInformationLinkLabel.Text = Resources.Additionalinformation;
            UpgradeButton.Text = Resources.Upgrade;
            FileOriginLabel.Text = Resources.FileOrigin;
            CodePageLabel.Text = Resources.CharacterSet;
            Cancel_Button.Text = Resources.Cancel1;
        }

        private void FileOriginChanged(object s, System.EventArgs e)
        {
            // Each branch swaps in the encoding list for that origin and preselects its default
            // code page; the resulting selection change reaches CodePageChanged, which rereads the
            // preview.
            switch (((ComboBox)s).SelectedIndex)
            {
                case 0:
                    {
                        CodePageComboBox.DataSource = EncodingHelper.DOS_Encodings.ToList();
                        CodePageComboBox.SelectedValue = WindowsDefaultOemEncoding.CodePage;
                        break;
                    }

                case 1:
                    {
                        CodePageComboBox.DataSource = EncodingHelper.ANSI_Encodings.ToList();
                        CodePageComboBox.SelectedValue = WindowsDefaultAnsiEncoding.CodePage;
                        break;
                    }

                case 2:
                    {
                        CodePageComboBox.DataSource = EncodingHelper.Unicode_Encodings.ToList();
                        CodePageComboBox.SelectedValue = Encoding.UTF8.CodePage;
                        break;
                    }
            }
        }

        private void CodePageChanged(object s, System.EventArgs e)
        {
            if (!Initialized)
            {
                return;
            }
            int codePage_ = (int)CodePageComboBox.SelectedValue;
            // Decodes the whole file with the chosen code page on every change. Example: with a
            // line Name=Smith and a line City=Zürich, only the second is kept, since ü is outside
            // the set; a file of pure ASCII gives an empty preview.
            var lines_ = System.IO.File.ReadAllLines(ConfigFile, Encoding.GetEncoding(codePage_)).Where(l => l.Any(c => !USAscii7BitPrintableChars.Contains(c.ToString())));
            string text_ = string.Join(System.Environment.NewLine, lines_);
            SampleText.Text = text_;
        }

        private void UpgradeButton_Click(object sender, System.EventArgs e)
        {
            int codePage_ = (int)CodePageComboBox.SelectedValue;
            // Hands the path and the encoding chosen in the preview to ConfigurationHelper; the
            // flag, message and OK result follow only if this call returns without throwing.
            ConfigurationHelper.UpgradeConfigurationFileToUTF8(ConfigFile, Encoding.GetEncoding(codePage_));
            ConversionCompleted = true;
            MessageBox.Show(Resources.TheConversionHasBeenCompleted);
            DialogResult = DialogResult.OK;
            Close();
        }

        private void MoreInformationLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            e.Link.Visited = true;
            // Starts the address stored as LinkData on the link added in the constructor.
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString());
        }
    }
}
