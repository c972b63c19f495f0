using System;
using System.Windows.Forms;

namespace CALNEVIO
{
    /// <summary>
    /// Shown by ReadConfigurationFile to a laboratory that keeps static (legacy) breakpoints when the
    /// breakpoint table has a newer revision than the one the laboratory last answered. Each answer
    /// records the current revision in the configuration file: Update and Keep with no end date,
    /// "ask me in one month" with a date one month ahead.
    /// </summary>
    public class LegacyBreakpointsNotification : TorroTec.FormTemplate
    {
        internal System.Windows.Forms.Button AskMeLaterButton;
        internal System.Windows.Forms.Button KeepBreakpointsButton;
        internal System.Windows.Forms.Button UpdateBreakpointsButton;
        internal System.Windows.Forms.Label UserPromptLabel;
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.AskMeLaterButton = new System.Windows.Forms.Button();
            this.KeepBreakpointsButton = new System.Windows.Forms.Button();
            this.KeepBreakpointsButton.Click += new System.EventHandler(this.KeepBreakpointsButton_Click);
            this.UpdateBreakpointsButton = new System.Windows.Forms.Button();
            this.UpdateBreakpointsButton.Click += new System.EventHandler(this.UpdateBreakpointsButton_Click);
            this.UserPromptLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // AskMeLaterButton
            // 
            this.AskMeLaterButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.AskMeLaterButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.AskMeLaterButton.Location = new System.Drawing.Point(500, 54);
            this.AskMeLaterButton.Name = "AskMeLaterButton";
            this.AskMeLaterButton.Size = new System.Drawing.Size(247, 23);
            this.AskMeLaterButton.TabIndex = 7;
            this.AskMeLaterButton.Text = "Ask me in one month.";
            this.AskMeLaterButton.UseVisualStyleBackColor = true;
            // 
            // KeepBreakpointsButton
            // 
            this.KeepBreakpointsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.KeepBreakpointsButton.Location = new System.Drawing.Point(184, 54);
            this.KeepBreakpointsButton.Name = "KeepBreakpointsButton";
            this.KeepBreakpointsButton.Size = new System.Drawing.Size(310, 23);
            this.KeepBreakpointsButton.TabIndex = 6;
            this.KeepBreakpointsButton.Text = "Use the breakpoints from my laboratory configuration";
            this.KeepBreakpointsButton.UseVisualStyleBackColor = true;
            // 
            // UpdateBreakpointsButton
            // 
            this.UpdateBreakpointsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.UpdateBreakpointsButton.Location = new System.Drawing.Point(12, 54);
            this.UpdateBreakpointsButton.Name = "UpdateBreakpointsButton";
            this.UpdateBreakpointsButton.Size = new System.Drawing.Size(166, 23);
            this.UpdateBreakpointsButton.TabIndex = 5;
            this.UpdateBreakpointsButton.Text = "Update breakpoints";
            this.UpdateBreakpointsButton.UseVisualStyleBackColor = true;
            // 
            // UserPromptLabel
            // 
            this.UserPromptLabel.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.UserPromptLabel.Location = new System.Drawing.Point(12, 9);
            this.UserPromptLabel.Name = "UserPromptLabel";
            this.UserPromptLabel.Size = new System.Drawing.Size(735, 42);
            this.UserPromptLabel.TabIndex = 4;
            this.UserPromptLabel.Text = "There are new antibiotic breakpoints available.";
            // 
            // LegacyBreakpointsNotification
            // 
            this.CancelButton = this.AskMeLaterButton;
            this.ClientSize = new System.Drawing.Size(759, 89);
            this.Controls.Add(this.AskMeLaterButton);
            this.Controls.Add(this.KeepBreakpointsButton);
            this.Controls.Add(this.UpdateBreakpointsButton);
            this.Controls.Add(this.UserPromptLabel);
            this.Name = "LegacyBreakpointsNotification";
            this.Text = "Antibiotic breakpoint updates";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PostponeOnCancel);
            this.ResumeLayout(false);
        }
        private bool ModifyLabMode { get; set; }
        public LegacyBreakpointsNotification(bool modifyLab)
        {
            InitializeComponent();
            this.ModifyLabMode = modifyLab;
        }
        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.AntibioticBreakpointUpdates;
            UserPromptLabel.Text = TorroTec.TorroTec_Resources.Resources.ThereAreNewAntibioticBreakpointsAvailable;
            UpdateBreakpointsButton.Text = TorroTec.TorroTec_Resources.Resources.UpdateBreakpoints1;
            KeepBreakpointsButton.Text = TorroTec.TorroTec_Resources.Resources.UseTheBreakpointsFromMyLaboratoryConfiguration;
            AskMeLaterButton.Text = TorroTec.TorroTec_Resources.Resources.AskMeInOneMonth;
        }

        /// <summary>
        /// The configuration is read again as stored (modify mode, no breakpoint prompts), the
        /// answer is recorded with the current breakpoint table revision, and the file is saved.
        /// </summary>
        private void SaveAnswer(DateTime askAgainDate, bool updateBreakpoints)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, suppressBreakpointCheck: true);
            if (updateBreakpoints)
            {
                modConfigurationRoutines.UpdateBreakpoints();
            }
            Globals.Laboratory.LegacyBreakpointsNotificationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = AMR_Engine.Constants.BreakpointTableRevisionMinorChangeNumber;
            Globals.Laboratory.LegacyBreakpointsNotificationDate = askAgainDate;
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
        }

        private void UpdateBreakpointsButton_Click(object sender, EventArgs e)
        {
            SaveAnswer(DateTime.MaxValue, true);
            this.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.Close();
        }

        private void PostponeOnCancel(object s, EventArgs e)
        {
            if (DialogResult == System.Windows.Forms.DialogResult.Cancel)
            {
                SaveAnswer(DateTime.Now.AddMonths(1).Date, false);
            }
        }

        private void KeepBreakpointsButton_Click(object sender, EventArgs e)
        {
            SaveAnswer(DateTime.MaxValue, false);
            this.DialogResult = System.Windows.Forms.DialogResult.No;
            this.Close();
        }
    }
}
