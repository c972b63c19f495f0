using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public partial class ErrorDialog
    {
        #region Windows Form Designer generated code
        internal System.Windows.Forms.Button OkButton;
        internal System.Windows.Forms.Button YesButton;
        internal System.Windows.Forms.LinkLabel SendEmailLinkLabel;
        internal System.Windows.Forms.Panel CancelAnalysisPanel;
        internal System.Windows.Forms.Label DoYouWantToCancelLabel;
        internal System.Windows.Forms.TextBox ErrorTextBox;
        internal System.Windows.Forms.Label PleaseIncludeConfigLabel;
        internal System.Windows.Forms.Label ConfigFilePathLabel;
        internal System.Windows.Forms.Label ErrorLogFileNameLabel;
        internal System.Windows.Forms.Button OpenSystemFolderButton;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.OkButton = new System.Windows.Forms.Button();
            this.YesButton = new System.Windows.Forms.Button();
            this.SendEmailLinkLabel = new System.Windows.Forms.LinkLabel();
            this.SendEmailLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.SendEmailLinkLabel_LinkClicked);
            this.CancelAnalysisPanel = new System.Windows.Forms.Panel();
            this.DoYouWantToCancelLabel = new System.Windows.Forms.Label();
            this.ErrorTextBox = new System.Windows.Forms.TextBox();
            this.PleaseIncludeConfigLabel = new System.Windows.Forms.Label();
            this.ConfigFilePathLabel = new System.Windows.Forms.Label();
            this.ErrorLogFileNameLabel = new System.Windows.Forms.Label();
            this.OpenSystemFolderButton = new System.Windows.Forms.Button();
            this.OpenSystemFolderButton.Click += new System.EventHandler(this.OpenSystemFolderButton_Click);
            this.CancelAnalysisPanel.SuspendLayout();
            this.SuspendLayout();
            //
            //OkButton
            //
            this.OkButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.OkButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.OkButton.Location = new System.Drawing.Point(518, 488);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(131, 23);
            this.OkButton.TabIndex = 4;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            //
            //YesButton
            //
            this.YesButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.YesButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.YesButton.Location = new System.Drawing.Point(3, 26);
            this.YesButton.Name = "YesButton";
            this.YesButton.Size = new System.Drawing.Size(131, 23);
            this.YesButton.TabIndex = 0;
            this.YesButton.Text = "&Yes";
            this.YesButton.UseVisualStyleBackColor = true;
            //
            //SendEmailLinkLabel
            //
            this.SendEmailLinkLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.SendEmailLinkLabel.Location = new System.Drawing.Point(9, 405);
            this.SendEmailLinkLabel.Name = "SendEmailLinkLabel";
            this.SendEmailLinkLabel.Size = new System.Drawing.Size(207, 13);
            this.SendEmailLinkLabel.TabIndex = 1;
            this.SendEmailLinkLabel.TabStop = true;
            this.SendEmailLinkLabel.Text = "Report this error message.";
            //
            //CancelAnalysisPanel
            //
            this.CancelAnalysisPanel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.CancelAnalysisPanel.Controls.Add(this.DoYouWantToCancelLabel);
            this.CancelAnalysisPanel.Controls.Add(this.YesButton);
            this.CancelAnalysisPanel.Location = new System.Drawing.Point(12, 462);
            this.CancelAnalysisPanel.Name = "CancelAnalysisPanel";
            this.CancelAnalysisPanel.Size = new System.Drawing.Size(500, 52);
            this.CancelAnalysisPanel.TabIndex = 3;
            //
            //DoYouWantToCancelLabel
            //
            this.DoYouWantToCancelLabel.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.DoYouWantToCancelLabel.Location = new System.Drawing.Point(3, 5);
            this.DoYouWantToCancelLabel.Name = "DoYouWantToCancelLabel";
            this.DoYouWantToCancelLabel.Size = new System.Drawing.Size(494, 18);
            this.DoYouWantToCancelLabel.TabIndex = 2;
            this.DoYouWantToCancelLabel.Text = "Do you want to cancel the analysis?";
            //
            //ErrorTextBox
            //
            this.ErrorTextBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | (System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.ErrorTextBox.CausesValidation = false;
            this.ErrorTextBox.ForeColor = System.Drawing.Color.Black;
            this.ErrorTextBox.Location = new System.Drawing.Point(12, 12);
            this.ErrorTextBox.Multiline = true;
            this.ErrorTextBox.Name = "ErrorTextBox";
            this.ErrorTextBox.ReadOnly = true;
            this.ErrorTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.ErrorTextBox.ShortcutsEnabled = false;
            this.ErrorTextBox.Size = new System.Drawing.Size(637, 390);
            this.ErrorTextBox.TabIndex = 0;
            //
            //PleaseIncludeConfigLabel
            //
            this.PleaseIncludeConfigLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.PleaseIncludeConfigLabel.Location = new System.Drawing.Point(222, 405);
            this.PleaseIncludeConfigLabel.Name = "PleaseIncludeConfigLabel";
            this.PleaseIncludeConfigLabel.Size = new System.Drawing.Size(427, 15);
            this.PleaseIncludeConfigLabel.TabIndex = 4;
            this.PleaseIncludeConfigLabel.Text = "Please attach these files if you report this error by email.";
            //
            //ConfigFilePathLabel
            //
            this.ConfigFilePathLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.ConfigFilePathLabel.Location = new System.Drawing.Point(222, 420);
            this.ConfigFilePathLabel.Name = "ConfigFilePathLabel";
            this.ConfigFilePathLabel.Size = new System.Drawing.Size(427, 15);
            this.ConfigFilePathLabel.TabIndex = 5;
            this.ConfigFilePathLabel.Text = "C:\\CALNEVIO\\LABWHO.TST";
            //
            //ErrorLogFileNameLabel
            //
            this.ErrorLogFileNameLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.ErrorLogFileNameLabel.Location = new System.Drawing.Point(222, 435);
            this.ErrorLogFileNameLabel.Name = "ErrorLogFileNameLabel";
            this.ErrorLogFileNameLabel.Size = new System.Drawing.Size(427, 15);
            this.ErrorLogFileNameLabel.TabIndex = 6;
            this.ErrorLogFileNameLabel.Text = "C:\\CALNEVIO\\ErrorLog.txt";
            //
            //OpenSystemFolderButton
            //
            this.OpenSystemFolderButton.Location = new System.Drawing.Point(12, 421);
            this.OpenSystemFolderButton.Name = "OpenSystemFolderButton";
            this.OpenSystemFolderButton.Size = new System.Drawing.Size(204, 23);
            this.OpenSystemFolderButton.TabIndex = 2;
            this.OpenSystemFolderButton.Text = "Open the system folder";
            this.OpenSystemFolderButton.UseVisualStyleBackColor = true;
            //
            //ErrorDialog
            //
            this.CancelButton = (System.Windows.Forms.IButtonControl)OkButton;
            this.ClientSize = new System.Drawing.Size(661, 526);
            this.ControlBox = false;
            this.Controls.Add(this.OpenSystemFolderButton);
            this.Controls.Add(this.ErrorLogFileNameLabel);
            this.Controls.Add(this.ConfigFilePathLabel);
            this.Controls.Add(this.PleaseIncludeConfigLabel);
            this.Controls.Add(this.ErrorTextBox);
            this.Controls.Add(this.CancelAnalysisPanel);
            this.Controls.Add(this.SendEmailLinkLabel);
            this.Controls.Add(this.OkButton);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ErrorDialog";
            this.Text = "Error";
            this.CancelAnalysisPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
