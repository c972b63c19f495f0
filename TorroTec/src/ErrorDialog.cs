/*
 * Shows an error text read-only together with the paths of the configuration file and the error
 * log, plus a mail link and a button that opens the program's folder. The constructor fills the
 * controls and records the ask-cancel choice, which ApplyTranslations later reads to label the
 * bottom-right button No or OK. In ask-cancel mode the caller receives DialogResult.OK for Yes,
 * and Cancel for No or Escape.
 */
using System;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;
using System.Reflection;
using System.Diagnostics;
using System.IO;

namespace TorroTec
{
    public partial class ErrorDialog : FormTemplate
    {
        /// <summary>
        /// Set once in the constructor. It picks No or OK as the text of the button that returns
        /// Cancel.
        /// </summary>
        private bool AskCancelMode { get; set; }

        public ErrorDialog(string errorText,
                           string errorFileName,
                           string configFile,
                           bool askCancel)
        {
            this.InitializeComponent();

            this.ErrorTextBox.Text = errorText;

            // Clears the selection so the read-only error text does not open highlighted.
            this.ErrorTextBox.SelectionStart = 0;
            this.ErrorTextBox.SelectionLength = 0;

            this.ConfigFilePathLabel.Text = configFile;
            this.ErrorLogFileNameLabel.Text = errorFileName;

            // A single link covers the whole label text from index 0 and carries the mailto string
            // as its data, which the click handler starts.
            this.SendEmailLinkLabel.Links.Add(0,
                                              this.SendEmailLinkLabel.Text.Length,
                                              $"mailto:help@support.example?subject=Error report&body={Resources.PleaseAttachTheseFiles + "  " + configFile + "  " + errorFileName}");

            this.AskCancelMode = askCancel;

            // Without ask-cancel mode, the panel holding the Yes button is hidden and disabled,
            // leaving only the Cancel button.
            if (!askCancel)
            {
                this.CancelAnalysisPanel.Enabled = false;
                this.CancelAnalysisPanel.Visible = false;
            }
        }

        protected override void ApplyTranslations()
        {
            this.Text = Resources._Error;
            this.SendEmailLinkLabel.Text = Resources.ReportThisErrorMessage;
            // The link was added with the length of the text at construction. Resetting it here
            // keeps it spanning the whole translated text.
            this.SendEmailLinkLabel.Links[0].Length = this.SendEmailLinkLabel.Text.Length;
            this.PleaseIncludeConfigLabel.Text = Resources.PleaseAttachTheseFilesIfYouReportThisErrorByEmail;
            this.DoYouWantToCancelLabel.Text = Resources.DoYouWantToCancelTheAnalysis;
            this.YesButton.Text = Resources.Yes1;

            if (this.AskCancelMode)
            {
                this.OkButton.Text = Resources.No1;
            }
            else
            {
                this.OkButton.Text = Resources.OK1;
            }
        }

        #region EVENT HANDLERS

        private void SendEmailLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            e.Link.Visited = true;
            Process.Start(e.Link.LinkData.ToString());
        }

        private void OpenSystemFolderButton_Click(object sender, EventArgs e)
        {
            // Mono opens a folder only through a desktop's file opener (xdg-open); without one it throws
            try
            {
                Process.Start(Path.GetDirectoryName(Assembly.GetEntryAssembly().Location));
            }
            catch (Exception ex)
            {
                // Any failure is shown with its message under this dialog's title instead of being
                // thrown.
                MessageBox.Show(ex.Message, Text);
            }
        }
        #endregion
    }
}
