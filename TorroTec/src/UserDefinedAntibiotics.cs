/*
 * Handles entry of one user-defined antibiotic: a code made of X plus a number, a name and a disk
 * potency. The caller fills the form with InitializeForm, shows it, then reads the result with
 * RetrieveFormOptions. OkButton_Click validates the name and code and copies the box contents into
 * the private fields that RetrieveFormOptions returns, while Cancel_Button_Click only sets the
 * cancel flag. The code box keeps an X as its first character and mirrors its text into the name
 * box.
 */
using System;
using System.Windows.Forms;

namespace TorroTec
{
    internal partial class UserDefinedAntibiotics
    {
        public void InitializeForm(string TheDrugCode, string TheDrugName, string TheDiskPotency, int TheTestMethod)
        {
            _cancelAbx = false;
            _antibioticCode = TheDrugCode;
            // Setting this text raises TextChanged, which forces a leading X and copies the code
            // into the name box, so the name must be assigned after it.
            AntibioticCodeTextBox.Text = TheDrugCode;
            AntibioticNameTextBox.Text = TheDrugName;
            AntibioticNameTextBox.Enabled = false;
            AntibioticNameTextBox.BackColor = BackColor;
            DiskPotencyTextBox.Text = TheDiskPotency;
            // A test method of 0 is the only case in which the potency can be edited; otherwise
            // the box is disabled and painted like the form.
            if (TheTestMethod == 0)
            {
                DiskPotencyTextBox.Enabled = true;
            }
            else
            {
                DiskPotencyTextBox.Enabled = false;
                DiskPotencyTextBox.BackColor = BackColor;
            }
        }

        /// <summary>
        /// Returns false after Cancel, handing back only the code held from InitializeForm;
        /// otherwise returns the values stored by OkButton_Click, with underscores turned into
        /// spaces.
        /// </summary>
        public bool RetrieveFormOptions(ref string TheDrugCode, ref string TheDrugName, ref string TheDiskPotency)
        {
            if ((!_cancelAbx))
            {
                TheDrugCode = _antibioticCode;
                TheDrugName = _antibioticName.Replace("_", " ");
                TheDiskPotency = _diskPotency.Replace("_", " ");
                return true;
            }
            else
            {
                TheDrugCode = _antibioticCode;
                return false;
            }
        }

        private string _antibioticName;
        private string _antibioticCode;
        private string _diskPotency;
        private bool _cancelAbx;
        private void Cancel_Button_Click(object eventSender, System.EventArgs eventArgs)
        {
            // Cancel_Button is also the form's CancelButton, so pressing Escape runs this handler
            // and sets the flag too.
            _cancelAbx = true;
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void OkButton_Click(object eventSender, System.EventArgs eventArgs)
        {
            if (string.IsNullOrWhiteSpace(AntibioticNameTextBox.Text))
            {
                MessageBox.Show(TorroTec_Resources.Resources.YouMustEnterTheNameOfTheAntibiotic);
                AntibioticNameTextBox.Focus();
                return;
            }

            string drugCode = AntibioticCodeTextBox.Text;
            bool validCode = false;
            // Form X_n: the third character must parse to a number above 0, so X_5 passes while
            // X_0 and X_ fail.
            if (drugCode != null && drugCode.Length >= 2 && drugCode[1] == '_')
            {
                if (double.TryParse(drugCode.Length >= 3 ? drugCode.Substring(2, 1) : "", out var value) && value > 0)
                {
                    validCode = true;
                }
            }
            else if (drugCode != null && drugCode.Length >= 2)
            {
                // Form Xnn: the one or two characters after X must parse to a positive number
                // whose text reads back unchanged, so X12 passes, X05 and X+5 fail because 5 reads
                // back differently, and X7 passes and is stored as X_7.
                string codeNumber = drugCode.Substring(1, Math.Min(2, drugCode.Length - 1));
                if (double.TryParse(codeNumber, out var value) && value > 0 && codeNumber == value.ToString())
                {
                    if (drugCode.Length == 2)
                        drugCode = string.Format("{0}_{1}", drugCode[0], drugCode[1]);
                    validCode = true;
                }
            }

            if (!validCode)
            {
                MessageBox.Show(TorroTec_Resources.Resources.YouMustEnterACodeBetweenX_1AndX99);
                AntibioticCodeTextBox.Focus();
                return;
            }

            _antibioticCode = drugCode;
            _antibioticName = AntibioticNameTextBox.Text.Replace("_", " ");
            _diskPotency = DiskPotencyTextBox.Text.Replace("_", " ");
            DialogResult = DialogResult.OK;
            Close();
        }

        private void AntibioticCodeTextBox_TextChanged(object eventSender, System.EventArgs eventArgs)
        {
            var loc_AntibioticCodeTextBox = AntibioticCodeTextBox;
            // The check ignores case, so a lowercase x is kept; otherwise the whole text is
            // replaced by X and the caret put after it. That assignment raises this event once
            // more, which then finds X and stops.
            if (loc_AntibioticCodeTextBox.Text.Length == 0 || loc_AntibioticCodeTextBox.Text.Substring(0, 1).ToUpperInvariant() != "X")
            {
                loc_AntibioticCodeTextBox.Text = "X";
                loc_AntibioticCodeTextBox.SelectionStart = loc_AntibioticCodeTextBox.Text.Length;
            }

            // Runs on every change, including the one made by InitializeForm, so the name box
            // holds the code text until another value is assigned to it.
            AntibioticNameTextBox.Text = loc_AntibioticCodeTextBox.Text;
        }

        private void AntibioticCodeTextBox_Enter(object eventSender, System.EventArgs eventArgs)
        {
            var loc_AntibioticCodeTextBox = AntibioticCodeTextBox;
            // Moves the caret to the end of the text when the box gains focus, so typing continues
            // after the existing code.
            loc_AntibioticCodeTextBox.SelectionStart = loc_AntibioticCodeTextBox.Text.Length;
        }
    }
}
