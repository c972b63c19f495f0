using System;
using System.Windows.Forms;

namespace CALNEVIO
{

    public class DynamicBreakpointsRecommendation : TorroTec.FormTemplate
    {
        internal System.Windows.Forms.Button AskMeLaterButton;
        internal System.Windows.Forms.Button NoButton;
        internal System.Windows.Forms.Button YesButton;
        internal System.Windows.Forms.Label MessageOneLabel;
        internal System.Windows.Forms.Label MessageTwoLabel;
        internal System.Windows.Forms.LinkLabel LinkToWebPage;
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DynamicBreakpointsRecommendation));
            this.AskMeLaterButton = new System.Windows.Forms.Button();
            this.NoButton = new System.Windows.Forms.Button();
            this.NoButton.Click += new System.EventHandler(this.NoButton_Click);
            this.YesButton = new System.Windows.Forms.Button();
            this.YesButton.Click += new System.EventHandler(this.YesButton_Click);
            this.MessageOneLabel = new System.Windows.Forms.Label();
            this.MessageTwoLabel = new System.Windows.Forms.Label();
            this.LinkToWebPage = new System.Windows.Forms.LinkLabel();
            this.LinkToWebPage.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkToWebPage_LinkClicked);
            this.SuspendLayout();
            // 
            // AskMeLaterButton
            // 
            this.AskMeLaterButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.AskMeLaterButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.AskMeLaterButton.Location = new System.Drawing.Point(356, 148);
            this.AskMeLaterButton.Name = "AskMeLaterButton";
            this.AskMeLaterButton.Size = new System.Drawing.Size(390, 23);
            this.AskMeLaterButton.TabIndex = 7;
            this.AskMeLaterButton.Text = "Ask me in one month.";
            this.AskMeLaterButton.UseVisualStyleBackColor = true;
            // 
            // NoButton
            // 
            this.NoButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.NoButton.Location = new System.Drawing.Point(184, 148);
            this.NoButton.Name = "NoButton";
            this.NoButton.Size = new System.Drawing.Size(166, 23);
            this.NoButton.TabIndex = 6;
            this.NoButton.Text = "&No";
            this.NoButton.UseVisualStyleBackColor = true;
            // 
            // YesButton
            // 
            this.YesButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.YesButton.Location = new System.Drawing.Point(12, 148);
            this.YesButton.Name = "YesButton";
            this.YesButton.Size = new System.Drawing.Size(166, 23);
            this.YesButton.TabIndex = 5;
            this.YesButton.Text = "&Yes";
            this.YesButton.UseVisualStyleBackColor = true;
            // 
            // MessageOneLabel
            // 
            this.MessageOneLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.MessageOneLabel.Location = new System.Drawing.Point(12, 9);
            this.MessageOneLabel.Name = "MessageOneLabel";
            this.MessageOneLabel.Size = new System.Drawing.Size(958, 52);
            this.MessageOneLabel.TabIndex = 4;
            this.MessageOneLabel.Text = resources.GetString("MessageOneLabel.Text");
            // 
            // MessageTwoLabel
            // 
            this.MessageTwoLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.MessageTwoLabel.Location = new System.Drawing.Point(12, 61);
            this.MessageTwoLabel.MinimumSize = new System.Drawing.Size(958, 57);
            this.MessageTwoLabel.Name = "MessageTwoLabel";
            this.MessageTwoLabel.Size = new System.Drawing.Size(958, 57);
            this.MessageTwoLabel.TabIndex = 8;
            this.MessageTwoLabel.Text = resources.GetString("MessageTwoLabel.Text");
            // 
            // LinkToWebPage
            // 
            this.LinkToWebPage.AutoSize = true;
            this.LinkToWebPage.Location = new System.Drawing.Point(12, 118);
            this.LinkToWebPage.Name = "LinkToWebPage";
            this.LinkToWebPage.Size = new System.Drawing.Size(282, 16);
            this.LinkToWebPage.TabIndex = 9;
            this.LinkToWebPage.TabStop = true;
            this.LinkToWebPage.Text = "https://breakpoints.example/DataDrivenBreakpoints.html";
            // 
            // DynamicBreakpointsRecommendation
            // 
            this.CancelButton = this.AskMeLaterButton;
            this.ClientSize = new System.Drawing.Size(982, 183);
            this.Controls.Add(this.LinkToWebPage);
            this.Controls.Add(this.MessageTwoLabel);
            this.Controls.Add(this.AskMeLaterButton);
            this.Controls.Add(this.NoButton);
            this.Controls.Add(this.YesButton);
            this.Controls.Add(this.MessageOneLabel);
            this.Name = "DynamicBreakpointsRecommendation";
            this.Text = "Breakpoints";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PostponeOnCancel);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        private bool ModifyLabMode { get; set; }

        public DynamicBreakpointsRecommendation(bool modifyLab)
        {
            InitializeComponent();
            this.ModifyLabMode = modifyLab;
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.Breakpoints;
            MessageOneLabel.Text = TorroTec.TorroTec_Resources.Resources.BreakpointMethodologyUpgradeRecommendationMessage1;
            MessageTwoLabel.Text = TorroTec.TorroTec_Resources.Resources.BreakpointMethodologyUpgradeRecommendationMessage2;
            YesButton.Text = TorroTec.TorroTec_Resources.Resources.Yes1;
            AskMeLaterButton.Text = TorroTec.TorroTec_Resources.Resources.AskMeInOneMonth;
            NoButton.Text = TorroTec.TorroTec_Resources.Resources.No1;

            LinkLabel.Link link = new LinkLabel.Link(0, LinkToWebPage.Text.Length, "https://breakpoints.example/DataDrivenBreakpoints.html");
            this.LinkToWebPage.Links.Clear();
            this.LinkToWebPage.Links.Add(link);
        }

        private void YesButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            Globals.Laboratory.UseDynamicBreakpoints = true;
            if (Globals.Laboratory.AMR_EngineConfig is null)
            {
                Globals.Laboratory.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
            }
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            this.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.Close();
        }

        private void PostponeOnCancel(object s, EventArgs e)
        {
            if (DialogResult == System.Windows.Forms.DialogResult.Cancel)
            {
                this.Cursor = Cursors.WaitCursor;
                modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
                Globals.Laboratory.DynamicBreakpointsRecommendationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
                Globals.Laboratory.DynamicBreakpointsRecommendationDate = DateTime.Now.AddMonths(1).Date;
                modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            }
        }

        private void NoButton_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
            modConfigurationRoutines.ReadConfigurationFile(true, _LoadBreakpointsFromFile: true);
            Globals.Laboratory.DynamicBreakpointsRecommendationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
            Globals.Laboratory.DynamicBreakpointsRecommendationDate = DateTime.MaxValue;
            modConfigurationRoutines.SaveConfigurationFile(this.ModifyLabMode);
            this.DialogResult = System.Windows.Forms.DialogResult.No;
            this.Close();
        }

        private void LinkToWebPage_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            e.Link.Visited = true;

            System.Diagnostics.Process.Start(e.Link.LinkData.ToString());
        }
    }
}
