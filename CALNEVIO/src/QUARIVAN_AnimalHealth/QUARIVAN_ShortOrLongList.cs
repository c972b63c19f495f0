/*
 * A dialog with a Yes/No answer to a translated question. Yes means the short list of data fields,
 * and it is preselected. The caller reads FullConfigurationRequested after the dialog closes, and
 * it is true only if No was picked.
 */
using System;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.QUARIVAN_AnimalHealth
{
    /// <summary>
    /// Asks whether the laboratory wants the short list of QUARIVAN data fields (Yes, the default)
    /// or all of them (No). OK confirms the answer, Cancel stops the configuration.
    /// </summary>
    internal class QUARIVAN_ShortOrLongList : FormTemplate
    {
        private readonly Label QuestionLabel = new Label();
        private readonly RadioButton ShortListRadioButton = new RadioButton();
        private readonly RadioButton FullListRadioButton = new RadioButton();
        private readonly Button OK_Button = new Button();
        private readonly Button Cancel_Button = new Button();

        public QUARIVAN_ShortOrLongList()
        {
            QuestionLabel.SetBounds(12, 12, 300, 32);
            ShortListRadioButton.SetBounds(24, 50, 200, 20);
            // One answer is always selected from the start, so OK never returns without a choice.
            ShortListRadioButton.Checked = true;
            FullListRadioButton.SetBounds(24, 74, 200, 20);
            OK_Button.SetBounds(12, 106, 100, 23);
            OK_Button.DialogResult = DialogResult.OK;
            Cancel_Button.SetBounds(212, 106, 100, 23);
            Cancel_Button.DialogResult = DialogResult.Cancel;

            // Both radio buttons sit directly on the form, so Windows Forms treats them as one
            // group and ticking one clears the other.
            Controls.AddRange(new Control[] { QuestionLabel, ShortListRadioButton, FullListRadioButton, OK_Button, Cancel_Button });
            AcceptButton = OK_Button;
            CancelButton = Cancel_Button;
            // A height of 141 is the button top (106) plus the button height (23) plus a 12-pixel
            // margin.
            ClientSize = new System.Drawing.Size(324, 141);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = nameof(QUARIVAN_ShortOrLongList);
        }

        protected override void ApplyTranslations()
        {
            Text = Resources.DataFields;
            QuestionLabel.Text = Resources.PleaseIndicateWhetherYouWouldLikeARelativelyShortListOfDataFields;
            // The buttons answer the question, so Yes stands for the short list and No for the
            // full one.
            ShortListRadioButton.Text = Resources.Yes;
            FullListRadioButton.Text = Resources.No;
            OK_Button.Text = Resources.OK;
            Cancel_Button.Text = Resources.Cancel;
        }

        /// <summary>
        /// True when the full list of data fields was chosen.
        /// </summary>
        public bool FullConfigurationRequested() => FullListRadioButton.Checked;
    }
}
