/*
 * Tells a laboratory that uses the breakpoints of its own configuration (not the interpretation
 * engine's) that a newer breakpoint table revision is available. Yes reloads the drugs' default
 * breakpoints (UpdateBreakpoints); "Ask me in one month" and No only record the answer. Each answer
 * stores the revision year and number seen, so ReadConfigurationFile shows the notice again only
 * for a newer revision or, after "Ask me in one month", once that date is reached.
 */
using System;
using System.Windows.Forms;

namespace CALNEVIO
{
    /// <summary>The layout of DynamicBreakpointsNotification (the same prompt with Yes, No and "Ask me in one month"), other answers.</summary>
    public class LegacyBreakpointsNotification : DynamicBreakpointsNotification
    {
        public LegacyBreakpointsNotification(bool modifyLab) : base(modifyLab)
        {
            this.Name = "LegacyBreakpointsNotification";
        }
        protected override void ApplyTranslations()
        {
            base.ApplyTranslations();
            UserPromptLabel.Text = TorroTec.TorroTec_Resources.Resources.ThereAreNewAntibioticBreakpointsAvailable + " " + TorroTec.TorroTec_Resources.Resources.DoYouWantToUpdateTheAntibioticBreakpoints;
        }
        protected override void YesButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            modConfigurationRoutines.UpdateBreakpoints();
            SaveAnswer(DateTime.MaxValue);
            this.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.Close();
        }

        protected override void PostponeOnCancel(object s, EventArgs e)
        {
            if (DialogResult == System.Windows.Forms.DialogResult.Cancel)
            {
                this.Cursor = Cursors.WaitCursor;
                modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
                SaveAnswer(DateTime.Now.AddMonths(1).Date);
            }
        }

        protected override void NoButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            SaveAnswer(DateTime.MaxValue);
            this.DialogResult = System.Windows.Forms.DialogResult.No;
            this.Close();
        }

        /// <summary>Records the revision seen and the date from which to ask again, and saves the configuration.</summary>
        private void SaveAnswer(DateTime askAgainDate)
        {
            Globals.Laboratory.LegacyBreakpointsNotificationYear = AMRIE.Library.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = AMRIE.Library.Constants.BreakpointTableRevisionMinorChangeNumber;
            Globals.Laboratory.LegacyBreakpointsNotificationDate = askAgainDate;
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
        }
    }
}
