/*
 * Configures the add-in's Prism container on top of BRASATECBoostrapper, calling the base first in
 * each override. RegisterTypes adds MS Project interop objects and a few services, and
 * ConfigureModuleCatalog appends the add-in's modules. OnInitialized then resolves IAldeTix,
 * initializes it with the product name, build date, version and a pre-update callback, and stores
 * it in BRASATECApp.
 */
using System;
using Prism.Ioc;
using Prism.Modularity;
using CyraVik.Common;
using CyraVik.Common.Application;
using CyraVik.Common.EPPlusExcelUtilities.Modules;
using MSProjectUtilities;
using MSProjectUtilities.Modules;
using TalteRo.Modules;
using TalteRo.StatusBar;
using MibeTra.Modules;
using ElvaZa.IPMDAR.Modules;
using ElvaZa.CS.Modules;
using ElvaZa.CS.Utilities;

namespace ElvaZa.Startup
{
    /// <summary>
    /// Builds the container of the MS Project add-in: the common modules of the base bootstrapper,
    /// then the MS Project helpers, the analysis logic, its views, the IPMDAR export and the task panes.
    /// </summary>
    public class ElvaZaBootstrapper : BRASATECBoostrapper
    {
        protected override void OnInitialized()
        {
            base.OnInitialized();
            // The version and build date are fixed strings passed to IAldeTix.Initialize.
            string buildVersion = "1.0.0";
            // ParseExact with the en-US culture reads the string as month, day, year regardless of
            // the machine's culture. A string that does not match the pattern throws
            // FormatException.
            DateTime buildDate = DateTime.ParseExact("11-05-2026", "MM-dd-yyyy", new System.Globalization.CultureInfo("en-US"));

            // Prism calls OnInitialized after the container is built and modules are initialized,
            // so IAldeTix can be resolved here.
            IAldeTix app = Container.Resolve<IAldeTix>();
            // The macro MPP files are closed before an update replaces them.
            app.Initialize(AldeTixName.SSI_Tools_For_MSProject, buildDate, buildVersion, UpdatesFilePlacer.CloseSSIMPPFiles);
            BRASATECApp = app;
        }

        protected override void RegisterTypes(IContainerRegistry containerRegistry)
        {
            base.RegisterTypes(containerRegistry);
            // The raw interop Application is registered as an instance and also wrapped in MSPApp
            // for IMSPApp, so both resolve to the same MS Project application.
            containerRegistry.RegisterInstance(Globals.ThisAddIn.Application);
            containerRegistry.RegisterInstance<IMSPApp>(new MSPApp(Globals.ThisAddIn.Application));
            // Prism singletons give one status bar and one ribbon settings object for the whole
            // add-in. Register, by contrast, is transient, so each resolve of
            // IProjectServerFileBrowser builds a new ProjectServerFileBrowser.
            containerRegistry.RegisterSingleton<ISSIStatusBar, BRASATECStatusBar>();
            containerRegistry.RegisterSingleton<TalteRo.Settings.ElvaZaRibbonSettings>();
            containerRegistry.Register<MibeTra.Models.IProjectServerFileBrowser, MibeTra.Models.ProjectServerFileBrowser>();
        }

        protected override void ConfigureModuleCatalog(IModuleCatalog moduleCatalog)
        {
            // The base modules go into the catalog first, and these follow in the order written,
            // ending with TaskPaneModule.
            base.ConfigureModuleCatalog(moduleCatalog);
            moduleCatalog.AddModule<ExcelUtilitiesModule>();
            moduleCatalog.AddModule<MSPUtilitiesModule>();
            moduleCatalog.AddModule<DependencyAnalysisModule>();
            moduleCatalog.AddModule<MultiProjectModule>();
            moduleCatalog.AddModule<RiskAssessmentsModule>();
            moduleCatalog.AddModule<SanitizerModule>();
            moduleCatalog.AddModule<ScheduleHealthModule>();
            moduleCatalog.AddModule<StatusingModule>();
            moduleCatalog.AddModule<ToolboxModule>();
            moduleCatalog.AddModule<ElvaZaUIModule>();
            moduleCatalog.AddModule<BRASATEC_IPMDAR_Module>();
            moduleCatalog.AddModule<TaskPaneModule>();
        }
    }
}
