/*
 * Shows the completion message in a label filling the window and the output file's full path as a
 * link above an OK button. Clicking the link opens the folder that holds that file.
 * ApplyTranslations sets the title and button text from the translated resources.
 */
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Reports a finished conversion (time, number of isolates) with a link that opens the folder
    /// of the output file.
    /// </summary>
    internal class ConversionCompletedForm : FormTemplate
    {
        private readonly Label MessageLabel = new Label { Dock = DockStyle.Fill, Padding = new Padding(8) };
        private readonly LinkLabel OutputFileLinkLabel = new LinkLabel { Dock = DockStyle.Bottom, Height = 40, Padding = new Padding(8) };
        private readonly Button OkButton = new Button { Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };

        public ConversionCompletedForm(string completionMessage, string outputFileWithPath)
        {
            ClientSize = new Size(480, 220);
            // The fill label goes in first so that the two bottom-docked controls, laid out from
            // the last added, take their strips before it fills the rest.
            Controls.Add(MessageLabel);
            Controls.Add(OutputFileLinkLabel);
            Controls.Add(OkButton);
            AcceptButton = OkButton;
            MessageLabel.Text = completionMessage;
            OutputFileLinkLabel.Text = outputFileWithPath;
            OutputFileLinkLabel.LinkClicked += (s, e) => Process.Start(Path.GetDirectoryName(outputFileWithPath));
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.TheConversionHasBeenCompleted;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
        }
    }
}
