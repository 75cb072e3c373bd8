/*
 * Builds the update-service location and info-file name for each supported app. Each app has a
 * directory under the service base URL and two file names, but both lookups return only the
 * NoClickOnce names, and unknown apps give null.
 */
using System;

namespace CyraVik.Common.Updates
{
    public static class BRASATECUpdatesHelper
    {
        /// <summary>
        /// The base comes from the service address settings. Each app directory appends a folder
        /// name and a trailing slash, so a file name can be concatenated directly.
        /// </summary>
        public static string BRASATECWebsiteUpdateDirectory => API.SSIServiceAddresses.UpdateServiceURL;
        public static string MelreNiaProUpdateDirectory => BRASATECWebsiteUpdateDirectory + "MelreNiaPro/";
        public static string ElvaZaUpdateDirectory => BRASATECWebsiteUpdateDirectory + "ElvaZa/";
        public static string JalviLioUpdateDirectory => BRASATECWebsiteUpdateDirectory + "JalviLio/";



        public static string ClickOnceElvaZaUpdateFileName => "ElvaZaUpdateInfo.json";
        public static string NonClickOnceElvaZaUpdateFileName => "NoClickOnceElvaZaUpdateInfo.json";

        public static string ClickOnceJalviLioUpdateFileName => "JalviLioUpdateInfo.json";
        public static string NonClickOnceJalviLioUpdateFileName => "NoClickOnceJalviLioUpdateInfo.json";

        public static string ClickOnceMelreNiaProUpdateFileName => "MelreNiaProUpdateInfo.json";
        public static string NonClickOnceMelreNiaProUpdateFileName => "NoClickOnceMelreNiaProUpdateInfo.json";

        /// <summary>
        /// Returns the base URL for the Updates Info file for the specified BRASATEC app.
        /// </summary>
        /// <param name="BRASATECAppName">BRASATEC Application Name</param>
        /// <returns>Url of the add-in updates file</returns>
        public static string GetUpdateFileUrl(AldeTixName BRASATECAppName)
        {
            // Example: SSI_Tools_For_MSExcel gives the base URL followed by
            // JalviLio/NoClickOnceJalviLioUpdateInfo.json.
            switch (BRASATECAppName)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return BRASATECUpdatesHelper.ElvaZaUpdateDirectory + BRASATECUpdatesHelper.NonClickOnceElvaZaUpdateFileName;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return BRASATECUpdatesHelper.JalviLioUpdateDirectory + BRASATECUpdatesHelper.NonClickOnceJalviLioUpdateFileName;
                case AldeTixName.SSI_Presentation_Pro:
                    return BRASATECUpdatesHelper.MelreNiaProUpdateDirectory + BRASATECUpdatesHelper.NonClickOnceMelreNiaProUpdateFileName;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Uses the same mapping as GetUpdateFileUrl but without the directory; the local checker
        /// uses it to locate the file in an update folder.
        /// </summary>
        public static string GetUpdateFileName(AldeTixName BRASATECAppName)
        {
            switch (BRASATECAppName)
            {
                case AldeTixName.SSI_Tools_For_MSProject:
                    return BRASATECUpdatesHelper.NonClickOnceElvaZaUpdateFileName;
                case AldeTixName.SSI_Tools_For_MSExcel:
                    return BRASATECUpdatesHelper.NonClickOnceJalviLioUpdateFileName;
                case AldeTixName.SSI_Presentation_Pro:
                    return BRASATECUpdatesHelper.NonClickOnceMelreNiaProUpdateFileName;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Appends ?Random=n, where n runs from 1 to 999999 inclusive, for example
        /// info.json?Random=48213. A null or blank URL yields an empty string, and each call
        /// creates a new Random.
        /// </summary>
        public static string AssignRandomNumberToUrl(string Url)
        {
            if (!string.IsNullOrWhiteSpace(Url))
            {
                Random rand = new Random();
                return string.Format("{0}?Random={1}", Url, rand.Next(1, 1000000));
            }
            else
                return string.Empty;
        }
    }
}
