/*
 * Shows which of three buttons the user pressed: each click handler stores a FormAction and closes
 * the form, and the caller reads it afterwards through RetrieveFormOptions. On load, two labels
 * are filled from shared globals with the laboratory name and the lower-cased data-entry file
 * name.
 */
using System;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    internal partial class FileStructureDifferenceNotificationForm
    {
        /// <summary>
        /// Stays NotSet if the form is closed without a button click, for example by the title-bar
        /// close box, so callers must handle NotSet as well as the three choices.
        /// </summary>
        private FormAction RequestedUserAction { get; set; } = FormAction.NotSet;

        public enum FormAction
        {
            NotSet = -1,
            ReviewTheDifferences = 0,
            ContinueWithDataEntry = 1,
            Cancel = 2
        }

        //----------------------------------------------------------------------------------------
        private void ReviewTheDifferencesButton_Click(object s, EventArgs e)
        {
            // The action is stored before Close so it is already set when the caller reads
            // RetrieveFormOptions after the dialog returns.
            RequestedUserAction = FormAction.ReviewTheDifferences;
            this.Close();
        }
        //----------------------------------------------------------------------------------------
        private void ContinueWithDataEntryButton_Click(object s, EventArgs e)
        {
            RequestedUserAction = FormAction.ContinueWithDataEntry;
            this.Close();
        }
        //----------------------------------------------------------------------------------------
        private void Cancel_Button_Click(object s, EventArgs e)
        {
            RequestedUserAction = FormAction.Cancel;
            this.Close();
        }
        //--------------------------------------------------------------------------------------------
        private void frmFileStructureWarning_Load(object eventSender, EventArgs eventArgs)
        {
            // Overwrites the placeholder texts that the designer and ApplyTranslations put on
            // these two labels.
            LabConfigFileNameLabel.Text = Globals.Laboratory.LaboratoryName;
            DataFileNameLabel.Text = Globals.s_dataEntryFileInfo.FileName.NullSafeLowerInvariant();
        }
    }
}
