/*
 * Prism bootstrapper for the Excel add-in. It registers the running Excel Application and an
 * optimizer implementation in the container. After initialization, it resolves the application
 * service and initializes it with a build stamp and a callback that closes the add-in workbook. It
 * then stores the service on the base class and fills blank license and user details from the
 * registry.
 */
using Prism.Ioc;
using Prism.Modularity;
using CyraVik.Common.Application;
using CyraVik.Common.Files;
using CyraVik.Common.Registry;
using System;
using CyraVik.Common;
using CyraVik.MSExcel.Utilities;

namespace JalviLio.Utilities
{
    public class XlBootstrapper : BRASATECBoostrapper
    {
        public XlBootstrapper() : base()
        {

        }

        protected override void OnInitialized()
        {

            base.OnInitialized();
            string buildVersion = "2.0.27";
            // buildTime starts as the current time, but TryParseExact always overwrites its out
            // argument. It parses the fixed string as month-day-year in US culture, giving
            // DateTime.MinValue if that fails.
            DateTime buildTime = DateTime.Now;
            string buildDate = "11-05-2026";
            DateTime.TryParseExact(buildDate, "MM-dd-yyyy", new System.Globalization.CultureInfo("en-US"), System.Globalization.DateTimeStyles.None, out buildTime);

            IAldeTix app = Container.Resolve<IAldeTix>();
            // The lambda hands XlUpdateHelper.CloseXlam to the service as a callback.
            app.Initialize(AldeTixName.SSI_Tools_For_MSExcel, buildTime, buildVersion, () => XlUpdateHelper.CloseXlam());

            BRASATECApp = app;
            GetCyraVikForExcelRegistryInfo(app);
        }

        protected override void RegisterTypes(IContainerRegistry containerRegistry)
        {
            base.RegisterTypes(containerRegistry);
            // Registering the live Excel Application instance lets resolved types receive it as a
            // dependency.
            containerRegistry.RegisterInstance(Globals.ThisAddIn.Application);
            containerRegistry.Register<IMSEOptimizer, MSEOptimizer>();
        }

        protected override void ConfigureModuleCatalog(IModuleCatalog moduleCatalog)
        {
            base.ConfigureModuleCatalog(moduleCatalog);
        }

        /// <summary>
        /// Nothing is read unless the user has the bundle. Each of trial key, license key and email
        /// is read from the shared base registry path only when currently blank; an absent value
        /// yields the empty default, so the field stays blank.
        /// </summary>
        private void GetCyraVikForExcelRegistryInfo(IAldeTix ssiApp)
        {
            if (SSIFileHelper.UserHasSSIBundle())
            {
                if (string.IsNullOrWhiteSpace(ssiApp.UserInfo.TrialLicenseKey))
                {
                    string regKey = RegistryHelper.GetRegistryKeyValue(SSIRegistryHelper.Paths.SSIMSProjectBasePath, "TrialLicenseKey", string.Empty);
                    ssiApp.UserInfo.TrialLicenseKey = regKey;
                }
                if (string.IsNullOrWhiteSpace(ssiApp.UserInfo.LicenseKey))
                {
                    string regKey = RegistryHelper.GetRegistryKeyValue(SSIRegistryHelper.Paths.SSIMSProjectBasePath, "LicenseKey", string.Empty);
                    ssiApp.UserInfo.LicenseKey = regKey;
                }
                if (string.IsNullOrWhiteSpace(ssiApp.UserInfo.UserEmail))
                {
                    string regKey = RegistryHelper.GetRegistryKeyValue(SSIRegistryHelper.Paths.SSIMSProjectBasePath, "UserEmail", string.Empty);
                    ssiApp.UserInfo.UserEmail = regKey;
                }
            }
        }
    }
}
