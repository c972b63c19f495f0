/*
 * Shows a dialog for locating or installing an external tool and reports the folder stored in the
 * AMASS_3_1_Path setting. The constructor picks the status text from Settings.Default, and the
 * browse, reset and install handlers keep that label and the install button's enabled state in
 * step with the settings. The install dialog writes the settings itself. When it returns OK, this
 * dialog closes instead of refreshing its label.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO.Properties;
using TorroTec;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    public class AMASS_AboutForm : FormTemplate
    {
        internal Button OkButton;
        internal Label MainDescriptionLabel;
        internal LinkLabel AMASS_HomepageLinkLabel;
        internal Label AMASS_PathLabel;
        internal Button InstallAMASS_Button;
        internal Button BrowseForAMASS_FolderButton;
        internal Label AMASS_Label;
        internal Button ResetAMASS_PreferencesButton;
        
        public AMASS_AboutForm()
        {
            InitializeComponent();
            // There are three states. A blank or nonexistent 3.1 folder asks the user to install
            // or browse. A valid 3.1 folder while either older path setting is still non-blank
            // shows an update notice and leaves install enabled. Otherwise the stored path is
            // shown and install is disabled. For example, AMASS_3_1_Path pointing at an existing
            // folder while AMASS3_Path is non-blank lands in the second branch.
            if (string.IsNullOrWhiteSpace(Settings.Default.AMASS_3_1_Path) || !Directory.Exists(Settings.Default.AMASS_3_1_Path))
            {
                AMASS_PathLabel.Text = Resources.IfYouHaveAlreadyInstalledAMASS;
            }
            else if (!string.IsNullOrWhiteSpace(Settings.Default.AMASS_Path) || !string.IsNullOrWhiteSpace(Settings.Default.AMASS3_Path))
            {
                AMASS_PathLabel.Text = Resources.AnUpdateIsRequiredToContinueUsingAMASS;
            }
            else
            {
                InstallAMASS_Button.Enabled = false;
                AMASS_PathLabel.Text = Settings.Default.AMASS_3_1_Path;
            }
            // The link covers the label's whole text length. Its LinkData, not the label text, is
            // what the click handler later starts.
            LinkLabel.Link link = new LinkLabel.Link(0, AMASS_HomepageLinkLabel.Text.Length, "https://amass.website/infobox.aspx");
            AMASS_HomepageLinkLabel.Links.Add(link);
        }
        protected override void ApplyTranslations()
        {
            Text = TorroTec.Properties.Resources.NonTranslatedResources.AMASS;
            MainDescriptionLabel.Text = Resources.AMASS_Description;
            InstallAMASS_Button.Text = Resources.Install;
            BrowseForAMASS_FolderButton.Text = Resources.Browse1;
            OkButton.Text = Resources.OK1;
        }
        private void AMASS_HomepageLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            e.Link.Visited = true;
            // The link data is converted to a string and passed to Process.Start, which asks the
            // shell to open it.
            Process.Start(e.Link.LinkData.ToString());
        }
        private void InstallAMASS_Button_Click(object sender, EventArgs e)
        {
            using (var installAmassForm = new InstallAMASSType())
            {
                // Only an OK result closes this form. Cancelling the installer leaves this dialog
                // open with its label unchanged.
                if (FormHelper.ShowModalChild(this, installAmassForm, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    Close();
                }
            }
        }
        private void BrowseForAMASS_FolderButton_Click(object sender, EventArgs e)
        {
            string text;
            // The folder dialog starts at the stored path only while that folder still exists;
            // otherwise it starts at the application folder.
            if (!string.IsNullOrWhiteSpace(Settings.Default.AMASS_3_1_Path) && Directory.Exists(Settings.Default.AMASS_3_1_Path))
            {
                text = Settings.Default.AMASS_3_1_Path;
            }
            else
            {
                text = Globals.ApplicationPath;
            }
            try
            {
                // The finally block resets the cursor, so an exception from the dialog does not
                // leave the wait cursor showing.
                Cursor = Cursors.WaitCursor;
                using (var selectFolderDialog = new SelectFolderDialog(text, TorroTec.Properties.Resources.NonTranslatedResources.AMASS, false))
                {
                    if (FormHelper.ShowModalChild(this, selectFolderDialog, false, FormStartPosition.CenterParent) == DialogResult.OK)
                    {
                        string selectedPath = selectFolderDialog.SelectedPath;
                        // A trailing separator is appended so the saved path has the same form the
                        // installer saves, e.g. C:\Tools becomes C:\Tools\.
                        if (!selectedPath.EndsWith(Conversions.ToString(Path.DirectorySeparatorChar)))
                        {
                            selectedPath += Conversions.ToString(Path.DirectorySeparatorChar);
                        }
                        // Only an existing folder is saved; otherwise the setting and label stay
                        // as they were. Unlike the constructor, this branch does not change the
                        // install button's state.
                        if (Directory.Exists(selectedPath))
                        {
                            Settings.Default.AMASS_3_1_Path = selectedPath;
                            Settings.Default.Save();
                            AMASS_PathLabel.Text = selectedPath;
                        }
                    }
                }   
            }
            finally
            {
                Cursor = Cursors.Arrow;
            }
        }
        private void ResetAMASS_PreferencesButton_Click(object sender, EventArgs e)
        {
            // Nothing happens when the path is already empty. Only the 3.1 setting is cleared; the
            // older path settings are left as they are.
            if (!string.IsNullOrEmpty(Settings.Default.AMASS_3_1_Path))
            {
                Settings.Default.AMASS_3_1_Path = string.Empty;
                Settings.Default.Save();
                AMASS_PathLabel.Text = Resources.IfYouHaveAlreadyInstalledAMASS;
                InstallAMASS_Button.Enabled = true;
            }
        }
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            OkButton = new Button();
            MainDescriptionLabel = new Label();
            AMASS_HomepageLinkLabel = new LinkLabel();
            AMASS_HomepageLinkLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(AMASS_HomepageLinkLabel_LinkClicked);
            AMASS_PathLabel = new Label();
            InstallAMASS_Button = new Button();
            InstallAMASS_Button.Click += new EventHandler(InstallAMASS_Button_Click);
            BrowseForAMASS_FolderButton = new Button();
            BrowseForAMASS_FolderButton.Click += new EventHandler(BrowseForAMASS_FolderButton_Click);
            AMASS_Label = new Label();
            ResetAMASS_PreferencesButton = new Button();
            ResetAMASS_PreferencesButton.Click += new EventHandler(ResetAMASS_PreferencesButton_Click);
            SuspendLayout();
            OkButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            OkButton.DialogResult = DialogResult.Cancel;
            OkButton.Location = new System.Drawing.Point(621, 157);
            OkButton.Name = "OkButton";
            OkButton.Size = new System.Drawing.Size(120, 23);
            OkButton.TabIndex = 3;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            MainDescriptionLabel.Anchor = (AnchorStyles)(AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right | AnchorStyles.Bottom);
            MainDescriptionLabel.Location = new System.Drawing.Point(12, 30);
            MainDescriptionLabel.Name = "MainDescriptionLabel";
            MainDescriptionLabel.Size = new System.Drawing.Size(729, 93);
            MainDescriptionLabel.TabIndex = 1;
            MainDescriptionLabel.Text = "The \"AutoMated tool for ...";
            AMASS_HomepageLinkLabel.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Bottom);
            AMASS_HomepageLinkLabel.Location = new System.Drawing.Point(369, 162);
            AMASS_HomepageLinkLabel.Name = "AMASS_HomepageLinkLabel";
            AMASS_HomepageLinkLabel.Size = new System.Drawing.Size(246, 18);
            AMASS_HomepageLinkLabel.TabIndex = 2;
            AMASS_HomepageLinkLabel.TabStop = true;
            AMASS_HomepageLinkLabel.Text = "https://amass.website/infobox.aspx";
            AMASS_HomepageLinkLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
            AMASS_PathLabel.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            AMASS_PathLabel.AutoSize = true;
            AMASS_PathLabel.Location = new System.Drawing.Point(240, 133);
            AMASS_PathLabel.Name = "AMASS_PathLabel";
            AMASS_PathLabel.Size = new System.Drawing.Size(307, 13);
            AMASS_PathLabel.TabIndex = 4;
            AMASS_PathLabel.Text = "If you have already installed AMASS, please browse to locate it.";
            InstallAMASS_Button.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            InstallAMASS_Button.Location = new System.Drawing.Point(12, 99);
            InstallAMASS_Button.Name = "InstallAMASS_Button";
            InstallAMASS_Button.Size = new System.Drawing.Size(222, 23);
            InstallAMASS_Button.TabIndex = 0;
            InstallAMASS_Button.Text = "Install";
            InstallAMASS_Button.UseVisualStyleBackColor = true;
            BrowseForAMASS_FolderButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Left);
            BrowseForAMASS_FolderButton.Location = new System.Drawing.Point(12, 128);
            BrowseForAMASS_FolderButton.Name = "BrowseForAMASS_FolderButton";
            BrowseForAMASS_FolderButton.Size = new System.Drawing.Size(222, 23);
            BrowseForAMASS_FolderButton.TabIndex = 1;
            BrowseForAMASS_FolderButton.Text = "&Browse";
            BrowseForAMASS_FolderButton.UseVisualStyleBackColor = true;
            AMASS_Label.AutoSize = true;
            AMASS_Label.Location = new System.Drawing.Point(12, 9);
            AMASS_Label.Name = "AMASS_Label";
            AMASS_Label.Size = new System.Drawing.Size(44, 13);
            AMASS_Label.TabIndex = 7;
            AMASS_Label.Text = "AMASS";
            ResetAMASS_PreferencesButton.Location = new System.Drawing.Point(12, 157);
            ResetAMASS_PreferencesButton.Name = "ResetAMASS_PreferencesButton";
            ResetAMASS_PreferencesButton.Size = new System.Drawing.Size(222, 23);
            ResetAMASS_PreferencesButton.TabIndex = 8;
            ResetAMASS_PreferencesButton.Text = "Reset AMASS settings";
            ResetAMASS_PreferencesButton.UseVisualStyleBackColor = true;
            CancelButton = OkButton;
            ClientSize = new System.Drawing.Size(753, 192);
            Controls.Add(ResetAMASS_PreferencesButton);
            Controls.Add(AMASS_Label);
            Controls.Add(BrowseForAMASS_FolderButton);
            Controls.Add(InstallAMASS_Button);
            Controls.Add(AMASS_PathLabel);
            Controls.Add(AMASS_HomepageLinkLabel);
            Controls.Add(MainDescriptionLabel);
            Controls.Add(OkButton);
            MaximizeBox = false;
            MinimizeBox = false;
            MinimumSize = new System.Drawing.Size(522, 201);
            Name = "AMASS_AboutForm";
            Text = "AMASS";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
