/*
 * Asks a yes/no question whose only outcome is the dialog result: Yes returns OK and No returns
 * Cancel, and Enter and Escape map to them.
 */
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Asked when the user cancels a conversion: OK keeps the isolates converted so far in an
    /// output file marked incomplete; Cancel writes no output.
    /// </summary>
    internal class GeneratePartialOutputOnCancel : FormTemplate
    {
        private readonly Label QuestionLabel = new Label { Dock = DockStyle.Fill, Padding = new Padding(8) };
        private readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        private readonly Button YesButton = new Button { DialogResult = DialogResult.OK };
        private readonly Button NoButton = new Button { DialogResult = DialogResult.Cancel };

        public GeneratePartialOutputOnCancel()
        {
            ClientSize = new Size(420, 140);
            // Right-to-left flow puts the first added control at the right edge, so No sits to the
            // right of Yes.
            ButtonPanel.Controls.Add(NoButton);
            ButtonPanel.Controls.Add(YesButton);
            Controls.Add(QuestionLabel);
            Controls.Add(ButtonPanel);
            AcceptButton = YesButton;
            CancelButton = NoButton;
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.Incomplete;
            // Unlike the other captions, the question is fixed English text and not taken from the
            // resources.
            QuestionLabel.Text = "Create an output file with the isolates converted so far?";
            YesButton.Text = TorroTec_Resources.Resources.Yes;
            NoButton.Text = TorroTec_Resources.Resources.No;
        }
    }
}
