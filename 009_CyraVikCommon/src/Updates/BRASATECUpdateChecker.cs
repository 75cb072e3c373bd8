/*
 * Fetches an app's update-info file over HTTP or from a local folder and passes its text to the
 * injected reader for parsing. Both paths end in ReturnData, which returns null when no stream was
 * opened, so the caller sees any fetch failure as a null result.
 */
using CyraVik.Common.Logging;
using System;
using System.IO;
using System.Net;

namespace CyraVik.Common.Updates
{
    internal class BRASATECUpdateChecker : ISSIUpdateChecker
    {
        private readonly ISSIUpdatesFileReader _reader;
        private readonly ISSILogger _logger;

        public BRASATECUpdateChecker(ISSIUpdatesFileReader Reader, ISSILogger logger)
        {
            _reader = Reader;
            _logger = logger;
        }
        public BRASATECUpdateInfo CheckForUpdatesOnline(AldeTixName BRASATECAppName)
        {
            // The helper appends ?Random=n, so each request URL differs. An unknown app gives a
            // null URL, which the helper turns into an empty string.
            var updateUrl = BRASATECUpdatesHelper.AssignRandomNumberToUrl(BRASATECUpdatesHelper.GetUpdateFileUrl(BRASATECAppName));
            StreamReader sr;

            using (WebClient webClient = new WebClient())
            {
                try
                {
                    // These ServicePointManager settings are process-wide and stay in force for
                    // later connections made by the process.
                    ServicePointManager.Expect100Continue = true;
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                    webClient.Headers.Add("User-Agent", "BRASATEC-Tools (+https://vendor.example)");

                    _logger.Log("Attempting to check for updates online from: \n " + updateUrl);

                    // Any exception while opening the stream, such as an HTTP error status, is
                    // logged and leads to a null result.
                    sr = new StreamReader(webClient.OpenRead(updateUrl));
                    _logger.Log("Successfully able to check for updates online");
                }
                catch (Exception ex)
                {
                    _logger.Log("Attempt to check for updates online failed");
                    _logger.Log(ex.Message);
                    sr = null;
                }
            }

            return ReturnData(sr);
        }

        public BRASATECUpdateInfo CheckForUpdatesLocally(AldeTixName BRASATECAppName, Uri LocalPath)
        {
            // Example: folder D:\Updates with the project app gives
            // D:\Updates\NoClickOnceElvaZaUpdateInfo.json.
            var updateUri = new Uri(Path.Combine(LocalPath.LocalPath, BRASATECUpdatesHelper.GetUpdateFileName(BRASATECAppName)));

            StreamReader sr = null;
            // A missing file returns null without logging anything.
            if (File.Exists(updateUri.LocalPath))
            {
                try
                {
                    _logger.Log($"Attempting to check for updates locally from: \n {updateUri}");
                    sr = new StreamReader(updateUri.LocalPath);
                    _logger.Log("Successfully able to check for updates locally");
                }
                catch (Exception ex)
                {
                    _logger.Log("Attempt to check for updates locally failed");
                    _logger.Log(ex.Message);
                }
            }

            return ReturnData(sr);
        }

        private BRASATECUpdateInfo ReturnData(StreamReader sr)
        {
            if (sr != null)
            {
                // The whole text is logged before parsing, and exceptions from the reader are not
                // caught here.
                var info = sr.ReadToEnd();

                _logger.Log("Update info: \n " + info);

                return _reader.ReadUpdateInfoFile(info);
            }
            else
            {
                //Something went wrong and the file could not be read
                return null;
            }
        }
    }
}
