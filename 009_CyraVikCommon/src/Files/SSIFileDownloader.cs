/*
 * Fetches a file from a URL or copies it from a local path, and reports percent progress. The
 * online path starts WebClient's asynchronous download with no synchronization context. It then
 * blocks the calling thread, spinning on a volatile flag that the completion handler sets, and the
 * completion arguments stored by that handler decide success. Progress events update the injected
 * indicator and raise DownloadProgressReported. Per-download state lives in instance fields that
 * each online call resets, so one instance cannot run two downloads at once.
 */
using CyraVik.Common;
using CyraVik.Common.FileServices;
using CyraVik.Common.Logging;
using CyraVik.Common.Updates;
using CyraVik.WaitIndicator;
using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Threading;
using System.Windows;

namespace CyraVik.Common.Files
{
    public class SSIFileDownloader : ISSIFileDownloader
    {
        #region Fields

        private ISSILogger _logger;
        /// <summary>
        /// The constructor configures this indicator as a determinate bar with maximum 100, so
        /// e.ProgressPercentage can be written to Value directly.
        /// </summary>
        private readonly IProgressCallback _progressIndicator;
        private int _downloadProgressPercent;
        /// <summary>
        /// Written by the completion handler on another thread and read by the spinning thread;
        /// volatile makes that write visible to the spin loop.
        /// </summary>
        private volatile bool _pass;
        /// <summary>
        /// Completion result of the latest online download; it is read after the spin ends to
        /// decide success.
        /// </summary>
        private AsyncCompletedEventArgs _completedArgs;

        #endregion Fields

        #region Events

        public event EventHandler<int> DownloadProgressReported;

        #endregion Events

        #region Properties

        public int DownloadProgressPercent => _downloadProgressPercent;

        #endregion Properties

        #region Constructors

        /// <summary>
        /// progressIndicator must not be null, because its properties are set here.
        /// </summary>
        public SSIFileDownloader(ISSILogger logger, IProgressCallback progressIndicator)
        {
            _logger = logger;
            _progressIndicator = progressIndicator;
            _progressIndicator.IsIndeterminate = false;
            _progressIndicator.Max = 100;
        }

        #endregion Constructors

        #region Methods

        [STAThread]
        public bool DownloadFileOnline(string DownloadUrl, string DownloadDestinationFullName, bool ShowProgressBar = false)
        {
            var downloadSucceeded = false;
            _downloadProgressPercent = 0;
            // Must start false, or the spin below would return at once on a previous download's
            // flag.
            _pass = false;

            _logger.Log($"Attempting to download a file." +
                $"\nDownloadUrl= " + DownloadUrl +
                $"\nDestinationPath= " + DownloadDestinationFullName);

            // Creates any missing folders of the destination. This call sits outside the try, so
            // its exceptions, such as those for a null path, reach the caller.
            Directory.CreateDirectory(Path.GetDirectoryName(DownloadDestinationFullName));
            if (Directory.Exists(Path.GetDirectoryName(DownloadDestinationFullName)))
            {
                // Each call uses a fresh WebClient, so the handlers below need no unsubscribing;
                // the client is disposed after the wait.
                using (WebClient wc = new WebClient())
                {
                    wc.DownloadProgressChanged += Wc_DownloadProgressChanged;
                    wc.DownloadFileCompleted += Wc_DownloadFileCompleted;
                    try
                    {
                        ServicePointManager.Expect100Continue = true;
                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                        wc.Headers.Add("User-Agent", "SSI-Tools (+https://addins.example)");
                        // The text uses the file name from the URL as passed in, because the next
                        // line rewrites DownloadUrl.
                        _progressIndicator.Text = $"Downloading {Path.GetFileName(DownloadUrl)}...";
                        DownloadUrl = BRASATECUpdatesHelper.AssignRandomNumberToUrl(DownloadUrl);
                        if (ShowProgressBar)
						{
                            // Shows the indicator through Invoke on the application dispatcher and
                            // starts the download inside the callback given to ShowIndicator.
                            // Without a current WPF Application this throws, and the catch below
                            // turns it into a false result.
                            Application.Current.Dispatcher.Invoke(() => 
                                WaitIndicator.WaitIndicator.ShowIndicator((callback) =>
                                {
                                callback.Text = $"Downloading. Please wait...";
                                    StartDownload(wc, DownloadUrl, DownloadDestinationFullName);
                                }, _progressIndicator));
						}
						else
						{
                            StartDownload(wc, DownloadUrl, DownloadDestinationFullName);
						}

                        // There is no timeout: this blocks until Wc_DownloadFileCompleted runs,
                        // which WebClient raises on success, error and cancellation alike.
                        SpinWait.SpinUntil(() => _pass);

                        if (_pass)
                        {
                            // Subscribers get a final 100 once completion has been signalled.
                            DownloadProgressReported?.Invoke(this, 100);
                        }
                        if (ShowProgressBar)
						{
                            WaitIndicator.WaitIndicator.HideIndicator();
						}

                        // The completion arguments decide whether the download succeeded.
                        if (_completedArgs == null || _completedArgs.Cancelled || _completedArgs.Error != null)
                        {
                            _logger.Log($"Download failed, the webclient could not download the file.\nError Message= {_completedArgs?.Error?.Message ?? "Cancelled"}");
                            downloadSucceeded = false;
                        }
                        else
                        {
                            _logger.Log($"Download succeeded");
                            downloadSucceeded = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        _logger.Log($"Download failed, the webclient could not download the file.\nError Message= {ex.Message}");
                        downloadSucceeded = false;
                    }
                }
            }
            else
            {
                _logger.Log($"Download failed, the destination directory does not exist.");
                downloadSucceeded = false;
            }

            return downloadSucceeded;
        }

        /// <summary>
        /// Runs on a thread-pool thread because StartDownload cleared the context. _completedArgs
        /// is stored before the volatile write of _pass, so the waiting thread sees it once the
        /// flag is true.
        /// </summary>
        private void Wc_DownloadFileCompleted(object sender, AsyncCompletedEventArgs e)
        {
            _completedArgs = e;
            _pass = true;
        }

        /// <summary>
        /// Starts the download without a synchronization context, so its events do not need the
        /// waiting thread.
        /// </summary>
        private static void StartDownload(WebClient wc, string url, string destination)
        {
            // WebClient captures the current synchronization context when an asynchronous download
            // starts and posts its events there. With the caller blocked in SpinUntil, events
            // posted to its thread would never run. The finally block restores the caller's
            // context even if DownloadFileAsync throws.
            var previousContext = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(null);
            try
            {
                wc.DownloadFileAsync(new Uri(url), destination);
            }
            finally
            {
                SynchronizationContext.SetSynchronizationContext(previousContext);
            }
        }

        /// <summary>
        /// For the same reason this runs off the UI thread, so the indicator and
        /// DownloadProgressReported handlers are called from a pool thread.
        /// </summary>
        private void Wc_DownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            _downloadProgressPercent = e.ProgressPercentage;
            if (_progressIndicator != null)
            {
                _progressIndicator.Value = e.ProgressPercentage;
            }
            ReportProgress();
        }

        /// <summary>
        /// Pass along the percent of download progress.
        /// </summary>
        private void ReportProgress()
        {
            DownloadProgressReported?.Invoke(this, _downloadProgressPercent);
        }

        public bool DownloadFileLocally(string DownloadLocalPath, string DestinationPath)
        {
            // Both paths must pass FileHelper.IsPathSafe; a rejection returns false before any
            // logging or file access.
            if (!FileHelper.IsPathSafe(DownloadLocalPath))
            {
                return false;
            }

            if (!FileHelper.IsPathSafe(DestinationPath))
            {
                return false;
            }

            _logger.Log($"Attempting to locally download file.\nDownloadLocalPath= " + DownloadLocalPath + " \nDestinationPath= " + DestinationPath);

            if (File.Exists(DownloadLocalPath))
            {
                if (!string.IsNullOrEmpty(DestinationPath))
                {
                    if (!Directory.Exists(Path.GetDirectoryName(DestinationPath)))
                    {
                        _logger.Log($"Created new directory: {Path.GetDirectoryName(DestinationPath)}");
                        Directory.CreateDirectory(Path.GetDirectoryName(DestinationPath));
                    }
                    try
                    {
                        // Overwrites an existing destination; copy errors are logged, not thrown.
                        File.Copy(DownloadLocalPath, DestinationPath, true);
                    }
                    catch (Exception e)
                    {
                        _logger.Log($"File could not be copied to destination '{DestinationPath}'\nError Message= {e.Message}");
                    }
                }
                else
                {
                    _logger.Log($"Destination path for file was null");
                }
            }
            else
            {
                _logger.Log($"File at {DownloadLocalPath} does not exist.");
            }

            // The result depends only on whether the destination exists after the attempt; on
            // true, progress jumps to 100 with a single event.
            if (File.Exists(DestinationPath))
            {
                _logger.Log($"Local download successful.");
                _downloadProgressPercent = 100;
                ReportProgress();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Disposes the injected logger, so a logger shared with other objects is disposed as well.
        /// </summary>
        public void Dispose()
        {
            _logger.Dispose();
        }

        #endregion Methods
    }
}
