using System;
using System.Windows.Forms;

namespace CALNEVIO
{

    public class DynamicBreakpointsNotification : TorroTec.FormTemplate
    {
        internal System.Windows.Forms.Button AskMeLaterButton;
        internal System.Windows.Forms.Button NoButton;
        internal System.Windows.Forms.Button YesButton;
        internal System.Windows.Forms.Label UserPromptLabel;
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.AskMeLaterButton = new System.Windows.Forms.Button();
            this.NoButton = new System.Windows.Forms.Button();
            this.NoButton.Click += new System.EventHandler(this.NoButton_Click);
            this.YesButton = new System.Windows.Forms.Button();
            this.YesButton.Click += new System.EventHandler(this.YesButton_Click);
            this.UserPromptLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // AskMeLaterButton
            // 
            this.AskMeLaterButton.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.AskMeLaterButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.AskMeLaterButton.Location = new System.Drawing.Point(356, 54);
            this.AskMeLaterButton.Name = "AskMeLaterButton";
            this.AskMeLaterButton.Size = new System.Drawing.Size(391, 23);
            this.AskMeLaterButton.TabIndex = 7;
            this.AskMeLaterButton.Text = "Ask me in one month.";
            this.AskMeLaterButton.UseVisualStyleBackColor = true;
            // 
            // NoButton
            // 
            this.NoButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.NoButton.Location = new System.Drawing.Point(184, 54);
            this.NoButton.Name = "NoButton";
            this.NoButton.Size = new System.Drawing.Size(166, 23);
            this.NoButton.TabIndex = 6;
            this.NoButton.Text = "&No";
            this.NoButton.UseVisualStyleBackColor = true;
            // 
            // YesButton
            // 
            this.YesButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.YesButton.Location = new System.Drawing.Point(12, 54);
            this.YesButton.Name = "YesButton";
            this.YesButton.Size = new System.Drawing.Size(166, 23);
            this.YesButton.TabIndex = 5;
            this.YesButton.Text = "&Yes";
            this.YesButton.UseVisualStyleBackColor = true;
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
            this.UserPromptLabel.Text = "A new antibiotic breakpoint guideline year is available. Would you like to use to" +
    " the latest-available antibiotic breakpoints?";
            // 
            // DynamicBreakpointsNotification
            // 
            this.CancelButton = this.AskMeLaterButton;
            this.ClientSize = new System.Drawing.Size(759, 89);
            this.Controls.Add(this.AskMeLaterButton);
            this.Controls.Add(this.NoButton);
            this.Controls.Add(this.YesButton);
            this.Controls.Add(this.UserPromptLabel);
            this.Name = "DynamicBreakpointsNotification";
            this.Text = "Antibiotic breakpoint updates";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PostponeOnCancel);
            this.ResumeLayout(false);
        }
        protected bool ModifyLabMode { get; set; }
        public DynamicBreakpointsNotification(bool modifyLab)
        {
            InitializeComponent();
            this.ModifyLabMode = modifyLab;
        }
        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.AntibioticBreakpointUpdates;
            UserPromptLabel.Text = TorroTec.TorroTec_Resources.Resources.ANewAntibioticBreakpointGuidelineYear;
            YesButton.Text = TorroTec.TorroTec_Resources.Resources.Yes1;
            AskMeLaterButton.Text = TorroTec.TorroTec_Resources.Resources.AskMeInOneMonth;
            NoButton.Text = TorroTec.TorroTec_Resources.Resources.No1;
        }
        protected virtual void YesButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            Globals.Laboratory.AMR_EngineConfig.GuidelineYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.DynamicBreakpointsNotificationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.DynamicBreakpointsNotificationDate = DateTime.MaxValue;
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            this.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.Close();
        }

        protected virtual void PostponeOnCancel(object s, EventArgs e)
        {
            if (DialogResult == System.Windows.Forms.DialogResult.Cancel)
            {
                this.Cursor = Cursors.WaitCursor;
                modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
                Globals.Laboratory.DynamicBreakpointsNotificationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
                Globals.Laboratory.DynamicBreakpointsNotificationDate = DateTime.Now.AddMonths(1).Date;
                modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            }
        }

        protected virtual void NoButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            Globals.Laboratory.DynamicBreakpointsNotificationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.DynamicBreakpointsNotificationDate = DateTime.MaxValue;
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            this.DialogResult = System.Windows.Forms.DialogResult.No;
            this.Close();
        }
    }
}
