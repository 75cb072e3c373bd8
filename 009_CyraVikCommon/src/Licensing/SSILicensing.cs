using CyraVik.Common.API;
using CyraVik.Common.Files;
using CyraVik.Common.Registry;
using CyraVik.Common.TextServices;
using System;
using System.Diagnostics;
using System.Globalization;

namespace CyraVik.Common.Licensing
{
    /// <summary>
    /// The activation result; the lowercase names are the licensing service's JSON fields.
    /// </summary>
    public class SSIActivationDetails : ISSIAccountActivationDetails
    {
        public bool activated { get; set; }
        public string message { get; set; }
        public string status { get; set; }
    }

    /// <summary>
    /// Activates keys through the licensing service; only an activated answer stores the key.
    /// </summary>
    public class SSILicenser : ISSILicenser
    {
        private readonly ISSIWebAPIService _webApiService;

        public SSILicenser(ISSIWebAPIService webApiService)
        {
            _webApiService = webApiService;
        }

        public IAldeTix SSIApp { get; set; }

        public ISSIActivationDetails ActivateUser(string LicenseKeyValue, string UserEmail)
        {
            SSIActivationDetails details;
            try
            {
                details = _webApiService.GetAPIData<SSIActivationDetails>(_webApiService.CreateLicensingAPIUrl(UserEmail, LicenseKeyValue, SSIApp.ProductID))
                          ?? new SSIActivationDetails { message = "The license server gave no answer." };
            }
            catch (Exception ex)
            {
                SSIApp.Logger?.Log("License activation failed: " + ex.Message);
                return new SSIActivationDetails { activated = false, message = "The license server could not be reached. Please check your connection and try again." };
            }

            if (details.activated)
            {
                if (SSITrialHelper.IsKeyATrialKey(LicenseKeyValue))
                    SSIApp.UserInfo.TrialLicenseKey = LicenseKeyValue;
                else
                    SSIApp.UserInfo.LicenseKey = LicenseKeyValue;
                SSIApp.UserInfo.UserEmail = UserEmail;
            }
            return details;
        }

        /// <summary>
        /// Opens a license key request e-mail in the user's mail program; false when none opens.
        /// </summary>
        public bool RequestLicenseKeyByEmail()
        {
            try
            {
                Process.Start($"mailto:support@vendor.example?subject={Uri.EscapeDataString("License key request: " + SSIApp.Name.DescriptionAttr())}");
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }

    /// <summary>
    /// Trial rules: a trial runs TrialPeriodDays days from the first use date, and only once a
    /// trial key has been activated and stored for the add-in.
    /// </summary>
    public static class SSITrialHelper
    {
        public const int TrialPeriodDays = 30;
        private const string TrialKeyPrefix = "CYRAVIKTRIAL";

        public static string TrialKeyActivationEmail { get; } = "trial@vendor.example";

        public static bool IsKeyATrialKey(string LicenseKeyValue)
        {
            return !string.IsNullOrWhiteSpace(LicenseKeyValue) && LicenseKeyValue.Trim().StartsWith(TrialKeyPrefix, StringComparison.OrdinalIgnoreCase);
        }

        public static bool IsUserIsWithinTrialPeriod(AldeTixName appName)
        {
            string trialKey = RegistryHelper.GetRegistryKeyValue<string>(SSIRegistryHelper.Paths.GetSSIAppBasePath(appName), AldeTixRegistryValue.TrialLicenseKey.ToString(), string.Empty);
            return !string.IsNullOrWhiteSpace(trialKey) && GetDaysLeftInTrialPeriod(appName) >= 0;
        }

        /// <summary>
        /// Days left after today; 0 on the last trial day, negative once the trial is over.
        /// </summary>
        public static int GetDaysLeftInTrialPeriod(AldeTixName appName)
        {
            string stored = RegistryHelper.GetRegistryKeyValue<string>(SSIRegistryHelper.Paths.GetSSIAppBasePath(appName), AldeTixRegistryValue.FirstUseDate.ToString(), string.Empty);
            if (!DateTime.TryParseExact(stored, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var firstUse))
                return -1;
            return (firstUse.Date.AddDays(TrialPeriodDays - 1) - DateTime.Today).Days;
        }
    }

    public static class SSIProductIDHelper
    {
        /// <summary>
        /// The product the add-in is licensed under: the bundle when all three add-ins are
        /// installed, else the package, else the add-in's own product.
        /// </summary>
        public static SSIProductID GetSSIProductID(AldeTixName appName)
        {
            if (SSIFileHelper.UserHasSSIBundle()) return SSIProductID.CYRAVIKBUNDLE;
            if (SSIFileHelper.UserHasJalvelinPackage()) return SSIProductID.SSIHARRISPACKAGE;
            switch (appName)
            {
                case AldeTixName.SSI_Tools_For_MSExcel: return SSIProductID.CYRAVIKFORMICROSOFTEXCEL;
                case AldeTixName.SSI_Presentation_Pro: return SSIProductID.MILEVO;
                default: return SSIProductID.CYRAVIKFORMICROSOFTPROJECT;
            }
        }
    }
}
