/*
 * Checks a remote text file for the newest build, compares it with the running build, and if it is
 * newer lets the user download and launch the installer. Loading the form starts an async download
 * of the version file into a temp file. Its completion handler parses the file and stores the
 * installer address in the link's data. Clicking the link starts a second download, which reports
 * progress to the status bar and on completion offers to run the installer and exit. Closing the
 * form detaches and cancels any running package download.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public partial class CheckForUpdates : FormTemplate
    {
        /// <summary>
        /// Concatenated directly in front of the package file name with no separator added, so it
        /// must end with a path separator for the file to land inside that folder.
        /// </summary>
        private string TemporaryFilesPath { get; set; }
        /// <summary>
        /// Path.GetTempFileName creates an empty file when the form is constructed; the version
        /// download overwrites it and the completion handler deletes it.
        /// </summary>
        private string UpdateTempFile { get; set; } = Path.GetTempFileName();

        private string UpdatePackageFileName
        {
            get
            {
                // For example, a path of "C:\Temp\" and a run id of "abc" give
                // "C:\Temp\CALNEVIO_Automatic_Update_abc.exe".
                return string.Format("{0}CALNEVIO_Automatic_Update_{1}.exe", TemporaryFilesPath, UpdateRunId);
            }
        }

        /// <summary>
        /// Generated once per form as 32 hex digits without hyphens, so the delete, download,
        /// existence check and Process.Start all use the same package name.
        /// </summary>
        private string UpdateRunId { get; } = Guid.NewGuid().ToString("N");

        /// <summary>
        /// Elapsed seconds feed the speed and time-remaining figures shown during the package
        /// download.
        /// </summary>
        private readonly Stopwatch _downloadTimer = new Stopwatch();


        /// <summary>
        /// One of these four endpoints is chosen in CheckForUpdate by the beta flag and the process
        /// bitness.
        /// </summary>
        private const string UpdateFileUrl32BitProduction      = "https://updates.example/Automatic_Updates.txt";
        private const string UpdateFileUrl64BitProduction      = "https://updates.example/Automatic_Updates_x64.txt";
        private const string UpdateFileUrl32BitBeta            = "https://updates.example/Automatic_Updates_Beta.txt";
        private const string UpdateFileUrl64BitBeta            = "https://updates.example/Automatic_Updates_x64_Beta.txt";
        /// <summary>
        /// Seconds per minute, used to split the remaining time into minutes and seconds.
        /// </summary>
        private const int    Sixty                             = 60;
        
        /// <summary>
        /// Called with an empty string just before Environment.Exit so the host can shut down
        /// first.
        /// </summary>
        private readonly Action<string> _closeApplication;

        private const string CalnevioUserAgent                   = "CALNEVIO Automatic Updates";
        /// <summary>
        /// Holds the package download client so CloseOrCancel can cancel it; it stays null until
        /// the link is clicked.
        /// </summary>
        private WebClient    _downloadUpdateClient;

        public CheckForUpdates(string temporaryFilesPath_, Action<string> closeApplication_)
        {
            // Controls must exist before the path and callback are stored, since later handlers
            // use both.
            InitializeComponent();
            TemporaryFilesPath = temporaryFilesPath_;
            _closeApplication  = closeApplication_;
        }

        protected override void ApplyTranslations()

        {
            // The link shows a wait message until the version check finishes and replaces it.
            Text                    = Resources.CheckForUpdates;
            CurrentVersionLabel.Text = Resources.CurrentVersion;
            LatestVersionLabel.Text  = Resources.LatestAvailable;
            DownloadUpdateLink.Text  = Resources.PleaseWait;
            Cancel_Button.Text       = Resources.Cancel;
        }
        private void LoadForm(object s, EventArgs e)
        {
            Cursor                        = Cursors.WaitCursor;
            AvailableBuildNumberLabel.Text = string.Empty;
            // Disabled so the link cannot be clicked before an address has been attached to it.
            DownloadUpdateLink.Enabled    = false;
            CurrentBuildNumberLabel.Text   = SystemInfo.GetShortBuildNumber();
            CheckForUpdate();
        }

        /// <summary>
        /// Downloads the file that contains the latest CALNEVIO build number.
        /// Provides automatic updates to CALNEVIO 2020.
        /// </summary>
        public void CheckForUpdate()
        {
            // Exceptions raised while starting the request are swallowed; a failed transfer
            // instead arrives as e.Error in the completion handler.
            try
            {
                using (WebClient client = new WebClient())
                {
                    client.DownloadFileCompleted += CheckForUpdatesCompletedHandler;
                    // ServicePointManager is static, so this sets the protocol for the whole
                    // process before the request.
                    ServicePointManager.SecurityProtocol = TransportSecurityProtocol;
                    client.Headers.Add("User-Agent", CalnevioUserAgent);
                    // For example, a 64-bit process whose name ends in "-Beta" fetches the x64
                    // beta list.
                    if (IsBetaVersion())
                    {
                        if (Environment.Is64BitProcess)
                        {
                            client.DownloadFileAsync(new Uri(UpdateFileUrl64BitBeta), UpdateTempFile);
                        }
                        else
                        {
                            client.DownloadFileAsync(new Uri(UpdateFileUrl32BitBeta), UpdateTempFile);
                        }
                    }
                    else 
                    {
                        if (Environment.Is64BitProcess)
                        {
                            client.DownloadFileAsync(new Uri(UpdateFileUrl64BitProduction), UpdateTempFile);
                        }
                        else
                        {
                            client.DownloadFileAsync(new Uri(UpdateFileUrl32BitProduction), UpdateTempFile);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Parses the material downloaded from the host website and displays the latest build number.
        /// </summary>
        private void CheckForUpdatesCompletedHandler(object s, AsyncCompletedEventArgs e)
        {
            // Restores the cursor whatever the outcome of the check.
            Cursor = Cursors.Arrow;
            if (e.Error == null)
            {
                if (File.Exists(UpdateTempFile))
                {
                    string latestBuildNumber = string.Empty;
                    string updateUrl         = string.Empty;

                    // ParseUpdateFile leaves the address empty when the line has no address part
                    // or the build is not newer.
                    ParseUpdateFile(UpdateTempFile, ref latestBuildNumber, ref updateUrl);
                    AvailableBuildNumberLabel.Text = latestBuildNumber;

                    if (!string.IsNullOrEmpty(updateUrl))
                    {
                        DownloadUpdateLink.Text = Resources.ClickHereToDownloadCALNEVIO;
                        // The link covers the whole text and carries the address as LinkData,
                        // which InitiateUpdatePackageDownload reads back.
                        DownloadUpdateLink.Links.Add(0, Resources.ClickHereToDownloadCALNEVIO.Length, updateUrl);
                        DownloadUpdateLink.Enabled = true;
                    }
                    else
                    {
                        // The link stays disabled here, since it was disabled on load.
                        DownloadUpdateLink.Text = Resources.TheLatestCALNEVIOIsAlreadyInstalled;
                    }
                }
            }
            else
            {
                DownloadUpdateLink.Text = Resources.UnableToCheckForUpdates;
                MessageBox.Show(Resources.ThereWasAProblemDownloadingTheUpdatePleaseVisitOurWebsite);
            }

            // The temp file is removed on every path, success or error.
            if (File.Exists(UpdateTempFile))
            {
                File.Delete(UpdateTempFile);
            }
        }

        private void InitiateUpdatePackageDownload(object s, LinkLabelLinkClickedEventArgs e)
        {
            DownloadUpdateLink.Enabled    = false;
            DownloadProgressBar.Value    = 0;
            // Starts the label at zero percent and the speed of zero bytes over one second.
            ProgressPercentageLabel.Text = string.Format("{0:P0} - {1}", 0, Misc.FormatTransmissionSpeed(0, 1));
            StatusBar.Visible            = true;

            string update_url = e.Link.LinkData.ToString();

            // Removes any file with the same name before downloading.
            if (File.Exists(UpdatePackageFileName))
            {
                File.Delete(UpdatePackageFileName);
            }

            using (WebClient client = new WebClient())
            {
                _downloadUpdateClient = client;
                client.DownloadProgressChanged       += DownloadProgressHandler;
                client.DownloadFileCompleted         += DownloadCompletedHandler;
                ServicePointManager.SecurityProtocol = TransportSecurityProtocol;
                client.Headers.Add("User-Agent", CalnevioUserAgent);
                // Restarted just before the request so elapsed time covers only this transfer.
                _downloadTimer.Restart();
                client.DownloadFileAsync(new Uri(update_url), UpdatePackageFileName);
            }
        }

        private void DownloadProgressHandler(object s, DownloadProgressChangedEventArgs e)
        {
            if (DownloadProgressBar != null)
            {
                // Updates only when the whole percentage changes, which limits label redraws.
                if (DownloadProgressBar.Value != e.ProgressPercentage)
                {
                    DownloadProgressBar.Value = e.ProgressPercentage;

                    // Remaining bytes divided by the average rate so far: 6,000,000 of 10,000,000
                    // bytes after 3 s gives 2,000,000 B/s and 4,000,000 / 2,000,000 = 2 seconds.
                    int seconds = Convert.ToInt32((e.TotalBytesToReceive - e.BytesReceived) / (e.BytesReceived / _downloadTimer.Elapsed.TotalSeconds));
                    string time_remaining;
                    if (seconds <= Sixty)
                    {
                        time_remaining = string.Format("{0:0} {1}", seconds, Resources.Seconds);
                    }
                    else
                    {
                        // More than a minute shows as m:ss, so 135 seconds becomes "2:15"; exactly
                        // 60 still shows as seconds.
                        time_remaining = string.Format("{0:0}:{1:00}", seconds / Sixty, seconds % Sixty);
                    }
                    // The percentage is divided by 100 because the P0 format multiplies by 100, so
                    // 45 becomes 0.45 and prints as 45 %.
                    ProgressPercentageLabel.Text = string.Format("{0:P0} - {1} - {2} {3}", e.ProgressPercentage / 100.0, Misc.FormatTransmissionSpeed(e.BytesReceived, _downloadTimer.Elapsed.TotalSeconds), Resources.TimeRemainingColon, time_remaining);
                }
            }
        }

        private void DownloadCompletedHandler(object s, AsyncCompletedEventArgs e)
        {
            _downloadTimer.Stop();

            // A cancelled download re-enables the link so the user can try again.
            if (e.Cancelled)
            {
                DownloadUpdateLink.Enabled = true;
                return;
            }

            if ((e.Error == null) && File.Exists(UpdatePackageFileName))
            {
                // On Yes the installer starts, the host callback runs and the process exits with
                // code 0, so Close below is reached only on No.
                if (MessageBox.Show( Resources.WouldYouLikeToInstallTheUpdateNow, Resources.InstallTheUpdate, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    Process.Start(UpdatePackageFileName);

                    _closeApplication(string.Empty);
                    Environment.Exit(0);
                }

                Close();
            }
            else
            {
                MessageBox.Show(Resources.ThereWasAProblemDownloadingTheUpdatePleaseVisitOurWebsite);
                Close();
            }
        }

        /// <summary>
        /// Reads only the first line, expected as "build|address", for example "2.5.1|x" gives
        /// build 2.5.1 and address x.
        /// </summary>
        private void ParseUpdateFile(string updateTempFile, ref string latestBuildNumber, ref string updateUrl)
        {
            string   updateText = string.Empty;
            using(StreamReader reader = new StreamReader(updateTempFile))
            {
                updateText = reader.ReadLine();
            }
            // An empty file gives a null line, turned into an empty string, so the split yields
            // one empty build and no address.
            string[] updateParts = (updateText ?? string.Empty).Split('|');
            latestBuildNumber    = updateParts[0];
            if (updateParts.Length < 2)
            {
                updateUrl = string.Empty;
                return;
            }
            updateUrl            = updateParts[1];

            // The address is cleared unless the build is strictly newer, so equal or older builds
            // show the already-installed message.
            if (!CompareBuildNumbers(latestBuildNumber))
            {
                updateUrl = string.Empty;
            }
        }

        /// <summary>
        /// Compares build numbers: Major.Minor.Patch
        /// </summary>
        /// <param name="newBuildNumber"></param>
        /// <returns>True if available build number is greater than the current build number.</returns>
        private bool CompareBuildNumbers(string newBuildNumber)
        {
            // Compares major, minor and patch in order and the first differing part decides:
            // current 2.4.9 against 2.5.0 has equal majors, then 4 < 5, so it returns true. A part
            // that fails to parse on either side is skipped.
            string[] version_parts   = SystemInfo.GetShortBuildNumber().Split('.');
            string[] newbuild_parts = newBuildNumber.Split('.');
            for (int i = 0; i <= 2; i++)  // Numbers: Major.Minor.Patch
            {
                if (int.TryParse(version_parts[i],  out int ver) && int.TryParse(newbuild_parts[i], out int newver))
                {
                    if (ver < newver)
                    {
                        return true;      // Update is available
                    }
                    else if (ver > newver)
                    {
                        return false;     // The current version is greater
                    }
                }
            }

            return false; // They're the same
        }

        /// <summary>
        /// Enables the user to cancel the download.
        /// </summary>
        private void CloseOrCancel(object sender, FormClosingEventArgs e)
        {
            // Acts only while a package download is running; the form still closes.
            if((_downloadUpdateClient != null) && _downloadUpdateClient.IsBusy)
            {
                // Prevent crash when update check already showing result i.e., _downloadUpdateClient 
                // is no longer available, by removing event handling first.
                _downloadUpdateClient.DownloadProgressChanged -= DownloadProgressHandler;
                // Handlers are detached before CancelAsync so the cancelled completion does not
                // run DownloadCompletedHandler on a closing form.
                _downloadUpdateClient.DownloadFileCompleted   -= DownloadCompletedHandler;
                _downloadUpdateClient.CancelAsync();
            }

        }

        /// <summary>
        /// Detects the beta versions, for which the auto updates are set to come from the alternate repositories.
        /// </summary>
        private bool IsBetaVersion()
        {
            // A case-sensitive suffix check on the running process name.
            return Process.GetCurrentProcess().ProcessName.EndsWith("-Beta");
        }

        /// <summary>
        /// Static, so it is shared by all instances and assigned to ServicePointManager before each
        /// request.
        /// </summary>
        private static SecurityProtocolType TransportSecurityProtocol { get; set; } = SecurityProtocolType.Tls12;
    }
}
