/*
 * Lists the default culture and each folder under the program's Language\Static translations
 * folder whose name is a valid culture, and preselects the saved messages culture. OK installs the
 * chosen language's resources first. Only when that succeeds does it save the setting, switch the
 * UI culture and close the dialog with OK.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Chooses the language of BacLink's messages among English and the languages installed under
    /// "Language\Static translations" in the program folder. OK stores the choice
    /// (MessagesCultureCode), installs the language's resources and switches the interface.
    /// </summary>
    internal class LanguageSelectionForm : FormTemplate
    {
        private readonly ListBox LanguagesListBox = new ListBox { Dock = DockStyle.Fill };
        private readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        private readonly Button OkButton = new Button();
        private readonly Button Cancel_Button = new Button { DialogResult = DialogResult.Cancel };

        public LanguageSelectionForm()
        {
            ClientSize = new Size(320, 300);
            ButtonPanel.Controls.Add(Cancel_Button);
            ButtonPanel.Controls.Add(OkButton);
            Controls.Add(LanguagesListBox);
            Controls.Add(ButtonPanel);
            CancelButton = Cancel_Button;
            // The items are CultureInfo objects shown by their native name, so OK can read the
            // culture code back from the selection.
            LanguagesListBox.DisplayMember = nameof(CultureInfo.NativeName);

            string translations = Path.Combine(Globals.ApplicationPath + "Language", "Static translations");
            // Distinct drops a folder named like the default code. Names that are not valid
            // cultures become null and are filtered out, so the default stays first whenever its
            // own code is valid.
            var cultures = new[] { StaticTranslations.DefaultCultureCode }
                .Concat(Directory.Exists(translations) ? Directory.GetDirectories(translations).Select(Path.GetFileName) : Enumerable.Empty<string>())
                .Distinct()
                .Select(code => { try { return new CultureInfo(code); } catch (CultureNotFoundException) { return null; } })
                .Where(c => c != null)
                .ToList();
            foreach (CultureInfo culture in cultures)
                LanguagesListBox.Items.Add(culture);
            // If the saved code matches no listed culture, for example after its folder was
            // removed, the first entry is selected.
            LanguagesListBox.SelectedItem = cultures.FirstOrDefault(c => c.Name == Properties.Settings.Default.MessagesCultureCode) ?? cultures[0];
            OkButton.Click += OkButton_Click;
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.SelectLanguage;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel;
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            if (!(LanguagesListBox.SelectedItem is CultureInfo culture))
                return;
            // When EnableLanguage reports failure the dialog stays open and the saved setting is
            // left unchanged.
            if (!StaticTranslations.EnableLanguage(culture.Name, Globals.ApplicationPath))
                return;
            Properties.Settings.Default.MessagesCultureCode = culture.Name;
            Properties.Settings.Default.Save();
            // Only the calling thread's UI culture changes here; setting DialogResult closes the
            // modal dialog.
            Thread.CurrentThread.CurrentUICulture = culture;
            DialogResult = DialogResult.OK;
        }
    }
}
