/*
 * Downloads a zip archive, checks its hash, extracts it and records the folder holding the tool's
 * batch file in the settings, while showing progress in a small modal dialog. Loading the form
 * starts the WebClient download. Its completion handler then starts a BackgroundWorker that runs
 * the verify-and-extract step off the UI thread. The worker's completion handler reports the
 * result string and closes the dialog, with an empty result setting DialogResult to OK. Closing
 * the form detaches the handlers from any stage still running and requests its cancellation.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO.Properties;
using TorroTec;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    public class InstallAMASSType : FormTemplate
    {
        internal ProgressBar DownloadProgressBar;
        internal Button Cancel_Button;
        internal Label StatusLabel;
        /// <summary>
        /// Temporary download target. It is deleted before each download and again after each
        /// install attempt.
        /// </summary>
        private string AMASS_ZipFile { get; set; } = $"{Globals.TemporaryFilesPath}AMASS.zip";
        private const string AmassV31Url = "https://appserver.example/appserv/AMASS3.1.zip";
        /// <summary>
        /// Expected archive hash, compared without regard to case against
        /// FileHashing.ComputeFileHash in the install step. A mismatch is reported as a download
        /// error.
        /// </summary>
        private const string AmassV31Hash = "e421b1cb49a844787459dce7e9f2563ab6cce2a420a666d4dcc4448fca804889";
        /// <summary>
        /// Restarted when the download begins and stopped on completion. Its elapsed time drives
        /// the speed and remaining-time figures.
        /// </summary>
        private readonly Stopwatch _downloadTimer = new Stopwatch();
        /// <summary>
        /// Kept so the closing handler can detach from and cancel a download that is still running.
        /// </summary>
        private WebClient _downloadZipClient;
        private BackgroundWorker _installerWorker;
        
        public InstallAMASSType()
        {
            InitializeComponent();
        }
        protected override void ApplyTranslations()
        {
            Text = Resources.InstallingAMASS;
            StatusLabel.Text = Resources.Initializing;
            Cancel_Button.Text = Resources.Cancel1;
        }
        private void LoadForm(object s, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;
            // Loading starts the download at once, so no user step comes between opening the
            // dialog and downloading.
            DownloadAMASS();
        }
        private void DownloadProgressHandler(object s, DownloadProgressChangedEventArgs e)
        {
            // The bar and label update only when the whole-number percentage changes. The
            // remaining time is bytes left divided by the average speed so far. With 6,000,000 of
            // 10,000,000 bytes after 3 s, the speed is 2,000,000 B/s and the estimate is 2 s.
            if (DownloadProgressBar != null && DownloadProgressBar.Value != e.ProgressPercentage)
            {
                // eta
                var timeRemaining = (e.TotalBytesToReceive - e.BytesReceived) / (e.BytesReceived / _downloadTimer.Elapsed.TotalSeconds);
                DownloadProgressBar.Value = e.ProgressPercentage;
                // The percentage is divided by 100 because the P0 format multiplies by 100, so 42
                // becomes 0.42 and displays as forty-two percent.
                StatusLabel.Text = string.Format("{0:P0} - {1} - {2:0}s", e.ProgressPercentage / 100d, Misc.FormatTransmissionSpeed(e.BytesReceived, _downloadTimer.Elapsed.TotalSeconds), timeRemaining);
            }
        }
        private void DownloadCompletedHandler(object s, AsyncCompletedEventArgs e)
        {
            _downloadTimer.Stop();
            // A cancelled download closes without a message. An error is shown to the user and
            // passed to the shared error handler before the form closes.
            if (e.Cancelled)
            {
                Close();
            }
            else
            {
                if (e.Error != null)
                {
                    MessageBox.Show(Resources.DownloadError);
                    var unused = false;
                    modMiscellaneous.SystemErrorHandler(e.Error, "DownloadCompletedHandler", "InstallAMASSType", false, ref unused, true);
                    Close();
                }
                else if (File.Exists(AMASS_ZipFile))
                {
                    StatusLabel.Text = Resources.InstallingAMASS;
                    // The hash check and extraction run on a worker thread so the dialog keeps
                    // repainting. Cancellation support lets the closing handler call CancelAsync.
                    _installerWorker = new BackgroundWorker(){WorkerSupportsCancellation = true};
                    _installerWorker.DoWork += InstallAMASS;
                    _installerWorker.RunWorkerCompleted += InstallerWorkerCompleted;
                    _installerWorker.RunWorkerAsync();
                }
            }
        }
        private void CloseOrCancel(object sender, FormClosingEventArgs e)
        {
            if (_downloadZipClient != null && _downloadZipClient.IsBusy)
            {
                // Handlers are detached before cancelling, so the cancelled completion does not
                // reach DownloadCompletedHandler while the form closes.
                _downloadZipClient.DownloadProgressChanged -= DownloadProgressHandler;
                _downloadZipClient.DownloadFileCompleted -= DownloadCompletedHandler;
                _downloadZipClient.CancelAsync();
            }
            if (_installerWorker != null && _installerWorker.IsBusy)
            {
                _installerWorker.DoWork -= InstallAMASS;
                _installerWorker.RunWorkerCompleted -= InstallerWorkerCompleted;
                _installerWorker.CancelAsync();
            }
        }
        private void InstallerWorkerCompleted(object s, RunWorkerCompletedEventArgs e)
        {
            if (!e.Cancelled)
            {
                // An exception's message takes precedence over the worker's result. A blank result
                // means success, and any other string is shown as the failure message.
                string result = e.Error != null ? e.Error.Message : (string)e.Result;
                if (string.IsNullOrWhiteSpace(result))
                {
                    MessageBox.Show(Resources.AMASS_HasBeenInstalledSuccessfully);
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    MessageBox.Show(result);
                }
                Close();
            }
        }
        private void DownloadAMASS()
        {
            // A leftover archive is removed first, so an old file is not taken for a new download
            // by the existence checks that follow.
            if (File.Exists(AMASS_ZipFile))
            {
                File.Delete(AMASS_ZipFile);
            }
            using (var downloadZipClient = new WebClient())
            {
                _downloadZipClient = downloadZipClient;
                downloadZipClient.DownloadProgressChanged += DownloadProgressHandler;
                downloadZipClient.DownloadFileCompleted += DownloadCompletedHandler;
                downloadZipClient.Headers.Add("User-Agent", "Mozilla/4.0 (compatible; MSIE 8.0)");
                _downloadTimer.Restart();
                // DownloadFileAsync returns at once. Progress and completion arrive through the
                // handlers attached above.
                downloadZipClient.DownloadFileAsync(new Uri(AmassV31Url), AMASS_ZipFile);
            }
        }

        private void InstallAMASS(object s, DoWorkEventArgs e)
        {
            if (File.Exists(AMASS_ZipFile))
            {
                // Both sides are upper-cased and then compared ignoring case, so a hash string
                // from ComputeFileHash in any hex casing matches.
                if (string.Compare(FileHashing.ComputeFileHash(AMASS_ZipFile).ToUpperInvariant(), AmassV31Hash.ToUpperInvariant(), StringComparison.OrdinalIgnoreCase) != 0)
                {
                    e.Result = Resources.DownloadError;
                }
                else if (SevenZipCompression.Extract(Globals.ApplicationPath, AMASS_ZipFile, AMASS.DefaultAMASS_3_1_Path))
                {
                    // The batch file is searched for in all subfolders, since it can sit at any
                    // depth below the extraction folder. Exactly one match is required, because
                    // zero or several matches give no single folder to record.
                    IEnumerable<string> amassFiles = Directory.EnumerateFiles(AMASS.DefaultAMASS_3_1_Path, AMASS.AMASS_BatchFileName, SearchOption.AllDirectories);
                    if (amassFiles.Count() == 1)
                    {
                        // The folder of the single match gets a trailing separator before being
                        // saved, e.g. a match at X\sub\file yields X\sub\.
                        string amassDirectory = Path.GetDirectoryName(amassFiles.ElementAtOrDefault(0));
                        if (!amassDirectory.EndsWith(Conversions.ToString(Path.DirectorySeparatorChar)))
                        {
                            amassDirectory += Conversions.ToString(Path.DirectorySeparatorChar);
                        }
                        Settings.Default.AMASS_3_1_Path = amassDirectory;
                        // Clearing both older path settings lets the about dialog's constructor
                        // show the found path instead of the update notice.
                        Settings.Default.AMASS3_Path = string.Empty;
                        Settings.Default.AMASS_Path = string.Empty;
                        Settings.Default.Save();
                        e.Result = string.Empty;
                    }
                    else
                    {
                        e.Result = Resources.ThereWasAProblemExtractingTheArchive;
                    }
                }
                else
                {
                    e.Result = Resources.ThereWasAProblemExtractingTheArchive;
                }
                // The archive is deleted once it has been checked, whatever the outcome, including
                // a hash mismatch or a failed extraction.
                File.Delete(AMASS_ZipFile);
            }
            else
            {
                e.Result = Resources.DownloadError;
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            DownloadProgressBar = new ProgressBar();
            Cancel_Button = new Button();
            StatusLabel = new Label();
            SuspendLayout();
            DownloadProgressBar.Anchor = (AnchorStyles)(AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right);
            DownloadProgressBar.Location = new System.Drawing.Point(12, 12);
            DownloadProgressBar.Name = "DownloadProgressBar";
            DownloadProgressBar.Size = new System.Drawing.Size(405, 23);
            DownloadProgressBar.TabIndex = 0;
            Cancel_Button.Anchor = (AnchorStyles)(AnchorStyles.Right | AnchorStyles.Bottom);
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Location = new System.Drawing.Point(286, 45);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new System.Drawing.Size(131, 23);
            Cancel_Button.TabIndex = 2;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            StatusLabel.Anchor = (AnchorStyles)(AnchorStyles.Left | AnchorStyles.Bottom);
            StatusLabel.AutoSize = true;
            StatusLabel.Location = new System.Drawing.Point(12, 50);
            StatusLabel.Name = "StatusLabel";
            StatusLabel.Size = new System.Drawing.Size(52, 13);
            StatusLabel.TabIndex = 3;
            StatusLabel.Text = "Initializing";
            CancelButton = Cancel_Button;
            ClientSize = new System.Drawing.Size(429, 80);
            Controls.Add(StatusLabel);
            Controls.Add(Cancel_Button);
            Controls.Add(DownloadProgressBar);
            MaximizeBox = false;
            MinimizeBox = false;
            MinimumSize = new System.Drawing.Size(445, 119);
            Name = "InstallAMASS";
            Text = "Install AMASS";
            Load += LoadForm;
            FormClosing += CloseOrCancel;
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
