using System.Drawing;
using System.Windows.Forms;

namespace TorroTec
{
    public partial class CheckForUpdates
    {
        internal Label                CurrentVersionLabel;
        internal Label                CurrentBuildNumberLabel;
        internal Label                LatestVersionLabel;
        internal Label                AvailableBuildNumberLabel;
        internal StatusStrip          StatusBar;
        internal ToolStripProgressBar DownloadProgressBar;
        internal ToolStripStatusLabel ProgressPercentageLabel;
        internal Button               Cancel_Button;
        internal LinkLabel            DownloadUpdateLink;

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            CurrentVersionLabel       = new Label();
            CurrentBuildNumberLabel   = new Label();
            LatestVersionLabel        = new Label();
            AvailableBuildNumberLabel = new Label();
            StatusBar                 = new StatusStrip();
            DownloadProgressBar       = new ToolStripProgressBar();
            ProgressPercentageLabel   = new ToolStripStatusLabel();
            Cancel_Button             = new Button();
            DownloadUpdateLink        = new LinkLabel();
            DownloadUpdateLink.LinkClicked += InitiateUpdatePackageDownload;
            StatusBar.SuspendLayout();
            SuspendLayout();
            //
            // CurrentVersionLabel
            //
            CurrentVersionLabel.AutoSize = true;
            CurrentVersionLabel.Location = new Point(12, 9);
            CurrentVersionLabel.Name     = "CurrentVersionLabel";
            CurrentVersionLabel.Size     = new Size(78, 13);
            CurrentVersionLabel.TabIndex = 2;
            CurrentVersionLabel.Text     = "Current version";
            //
            // CurrentBuildNumberLabel
            //
            CurrentBuildNumberLabel.AutoSize = true;
            CurrentBuildNumberLabel.Location = new Point(245, 9);
            CurrentBuildNumberLabel.Name     = "CurrentBuildNumberLabel";
            CurrentBuildNumberLabel.Size     = new Size(31, 13);
            CurrentBuildNumberLabel.TabIndex = 3;
            CurrentBuildNumberLabel.Text     = "0.0.0";
            //
            // LatestVersionLabel
            //
            LatestVersionLabel.AutoSize = true;
            LatestVersionLabel.Location = new Point(12, 26);
            LatestVersionLabel.Name     = "LatestVersionLabel";
            LatestVersionLabel.Size     = new Size(81, 13);
            LatestVersionLabel.TabIndex = 4;
            LatestVersionLabel.Text     = "Latest available";
            //
            // AvailableBuildNumberLabel
            //
            AvailableBuildNumberLabel.AutoSize = true;
            AvailableBuildNumberLabel.Location = new Point(245, 26);
            AvailableBuildNumberLabel.Name     = "AvailableBuildNumberLabel";
            AvailableBuildNumberLabel.Size     = new Size(31, 13);
            AvailableBuildNumberLabel.TabIndex = 5;
            AvailableBuildNumberLabel.Text     = "0.0.0";
            //
            // StatusBar
            //
            StatusBar.Items.AddRange(new ToolStripItem[] { DownloadProgressBar, ProgressPercentageLabel });
            StatusBar.Location = new Point(0, 87);
            StatusBar.Name     = "StatusBar";
            StatusBar.Size     = new Size(369, 22);
            StatusBar.TabIndex = 8;
            StatusBar.Text     = "StatusStrip1";
            StatusBar.Visible  = false;
            //
            // DownloadProgressBar
            //
            DownloadProgressBar.Name = "DownloadProgressBar";
            DownloadProgressBar.Size = new Size(100, 16);
            //
            // ProgressPercentageLabel
            //
            ProgressPercentageLabel.Name = "ProgressPercentageLabel";
            ProgressPercentageLabel.Size = new Size(23, 17);
            ProgressPercentageLabel.Text = "0%";
            //
            // Cancel_Button
            //
            Cancel_Button.Anchor                  = AnchorStyles.Bottom | AnchorStyles.Right;
            Cancel_Button.DialogResult            = DialogResult.Cancel;
            Cancel_Button.Location                = new Point(259, 61);
            Cancel_Button.Name                    = "Cancel_Button";
            Cancel_Button.Size                    = new Size(109, 23);
            Cancel_Button.TabIndex                = 10;
            Cancel_Button.Text                    = "Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            //
            // DownloadUpdateLink
            //
            DownloadUpdateLink.Anchor   = AnchorStyles.Bottom | AnchorStyles.Left;
            DownloadUpdateLink.AutoSize = true;
            DownloadUpdateLink.Location = new Point(12, 66);
            DownloadUpdateLink.Name     = "DownloadUpdateLink";
            DownloadUpdateLink.Size     = new Size(167, 13);
            DownloadUpdateLink.TabIndex = 7;
            DownloadUpdateLink.TabStop  = true;
            DownloadUpdateLink.Text     = "Click here to download CALNEVIO";
            //
            // CheckForUpdates
            //
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode       = AutoScaleMode.Font;
            CancelButton        = Cancel_Button;
            ClientSize          = new Size(380, 109);
            Controls.Add(Cancel_Button);
            Controls.Add(StatusBar);
            Controls.Add(DownloadUpdateLink);
            Controls.Add(AvailableBuildNumberLabel);
            Controls.Add(LatestVersionLabel);
            Controls.Add(CurrentBuildNumberLabel);
            Controls.Add(CurrentVersionLabel);
            MinimumSize = new Size(396, 148);
            Name        = "CheckForUpdates";
            Text        = "Check for updates";
            StatusBar.ResumeLayout(false);
            StatusBar.PerformLayout();
            Load        += LoadForm;
            FormClosing += CloseOrCancel;
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
