/*
 * Shows a text file in a read-only, scrollable box without word wrap, loaded once when the form is
 * built. If the file is missing, the box stays empty. The single button docks at the bottom and
 * closes the dialog with OK, Enter included.
 */
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>Shows the messages of the last conversion (Globals.BacLinkMessageFile).</summary>
    internal class frmViewTextFile : FormTemplate
    {
        private readonly TextBox FileTextBox = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false };
        private readonly Button CloseButton = new Button { Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };

        public frmViewTextFile()
        {
            ClientSize = new Size(640, 420);
            Controls.Add(FileTextBox);
            Controls.Add(CloseButton);
            AcceptButton = CloseButton;
            // The two parts are joined by plain concatenation, with no separator added between
            // them.
            string fileName = Globals.ApplicationPath + Globals.BacLinkMessageFile;
            if (File.Exists(fileName))
                FileTextBox.Text = File.ReadAllText(fileName);
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.Messages;
            CloseButton.Text = TorroTec_Resources.Resources.Close1;
        }
    }
}
