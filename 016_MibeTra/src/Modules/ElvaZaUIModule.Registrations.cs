/*
 * Registers with the Prism container the add-in's dialogs, each paired with its view model, and
 * the pages that region navigation can load. A dialog registered without a name is keyed by its
 * view's type name. Only two registrations pass an explicit name, so callers must use exactly that
 * string to open them. Pages are found by their type names. These registrations must be made
 * before any dialog or navigation request uses these keys, or the dialog service and region
 * manager cannot resolve them.
 */
using Prism.Ioc;
using CyraVik.WPF.Extended;
using MibeTra.ViewModels;
using MibeTra.ViewModels.BRASATECToolbox;
using MibeTra.ViewModels.ChangeTracking;
using MibeTra.ViewModels.ConnectingPath;
using MibeTra.ViewModels.DirectionalPath;
using MibeTra.ViewModels.Enterprise;
using MibeTra.ViewModels.MultiProject;
using MibeTra.ViewModels.ScheduleRisk;
using MibeTra.ViewModels.Universal;
using MibeTra.Views;
using MibeTra.Views.BRASATECAddInSettings;
using MibeTra.Views.BRASATECToolbox;
using MibeTra.Views.ChangeTracking;
using MibeTra.Views.ConnectingPath;
using MibeTra.Views.DirectionalPath;
using MibeTra.Views.Enterprise;
using MibeTra.Views.MultiProject;
using MibeTra.Views.ScheduleRisk;
using MibeTra.Views.Universal;

namespace MibeTra.Modules
{
    public partial class ElvaZaUIModule
    {
        /// <summary>
        /// Registers the dialogs the ribbon and the view models open by name, and the pages navigated to
        /// inside their regions.
        /// </summary>
        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // The explicit name is the same as the view's type name, so the key is what Prism
            // would use anyway. The view model is written with its namespace because no using
            // brings in ViewModels.BRASATECAddinSettings.
            containerRegistry.RegisterDialog<ElvaZaAddInSettings, ViewModels.BRASATECAddinSettings.ElvaZaAddinSettingsViewModel>("ElvaZaAddInSettings");
            // The key is "ScheduleSanitizer", the view's type name. The same rule holds for every
            // unnamed dialog below, so renaming one of these views changes the string its callers
            // must pass.
            containerRegistry.RegisterDialog<ScheduleSanitizer, ScheduleSanitizerViewModel>();
            // This dialog is opened by the name "SSIDatePicker", not by its type name. A caller
            // passing "BRASATECDatePicker" would find no dialog.
            containerRegistry.RegisterDialog<BRASATECDatePicker, BRASATECDatePickerViewModel>("SSIDatePicker");
            // No explicit name is given, so its config dialog is keyed "BRASATECDatePickerConfig",
            // unlike the picker above.
            containerRegistry.RegisterDialog<BRASATECDatePickerConfig, BRASATECDatePickerConfigViewModel>();
            containerRegistry.RegisterDialog<BRASATECOpenDialog, BRASATECOpenDialogViewModel>();
            containerRegistry.RegisterDialog<BRASATECWatchlistSettings, BRASATECWatchlistSettingsViewModel>();
            containerRegistry.RegisterDialog<DependencyTracerConfig, DependencyTracerConfigViewModel>();
            containerRegistry.RegisterDialog<TraceTools, TraceToolsViewModel>();
            containerRegistry.RegisterDialog<DirectionalPath, DirectionalPathViewModel>();
            containerRegistry.RegisterDialog<ConnectingPath, ConnectingPathViewModel>();
            containerRegistry.RegisterDialog<AddCommonDependency, AddCommonDependencyViewModel>();
            containerRegistry.RegisterDialog<SingleFieldSelector, SingleFieldSelectorViewModel>();
            containerRegistry.RegisterDialog<SetupEnterpriseFields, SetupEnterpriseFieldsViewModel>();
            containerRegistry.RegisterDialog<SetupEnterpriseDepartments, SetupEnterpriseDepartmentsViewModel>();
            containerRegistry.RegisterDialog<ServerFileDownloader, ServerFileDownloaderViewModel>();
            containerRegistry.RegisterDialog<ChangeRecorderOptions, ChangeRecorderOptionsViewModel>();
            containerRegistry.RegisterDialog<ChangeImporterOptions, ChangeImporterOptionsViewModel>();
            containerRegistry.RegisterDialog<FieldMapping, FieldMappingViewModel>();
            containerRegistry.RegisterDialog<IgnorableFieldSelection, IgnorableFieldSelectionViewModel>();
            containerRegistry.RegisterDialog<MismatchedResourceReplacer, MismatchedResourceReplacerViewModel>();
            containerRegistry.RegisterDialog<MultiProjectToolsCommonSettings, MultiProjectToolsCommonSettingsViewModel>();
            containerRegistry.RegisterDialog<HandoffIdentifier, HandoffIdentifierViewModel>();
            containerRegistry.RegisterDialog<MasterProjectLinker, MasterProjectLinkerViewModel>();
            containerRegistry.RegisterDialog<SyncRemoteProjects, SyncRemoteProjectsViewModel>();
            containerRegistry.RegisterDialog<IntegrateProjects, IntegrateProjectsViewModel>();
            containerRegistry.RegisterDialog<DistributeProjects, DistributeProjectsViewModel>();
            containerRegistry.RegisterDialog<ExternalDependencyConverter, ExternalDependencyConverterViewModel>();
            containerRegistry.RegisterDialog<ExternalDependencyIdentifier, ExternalDependencyIdentifierViewModel>();
            // The key is the view's type name, "SSIScheduleRiskToolView", not the BRASATEC prefix
            // of its view model.
            containerRegistry.RegisterDialog<SSIScheduleRiskToolView, BRASATECScheduleRiskToolViewModel>();
            containerRegistry.RegisterDialog<DistributionModeMap, DistributionModeMapViewModel>();
            // The view and view model are written with their FourteenPoint namespaces because no
            // using brings those in. The dialog key is "BRASATEC14PointAdditionalSettings".
            containerRegistry.RegisterDialog<Views.FourteenPoint.BRASATEC14PointAdditionalSettings, ViewModels.FourteenPoint.BRASATEC14PointAdditionalSettingsViewModel>();

            // Pages are registered with no name or view model, so navigation must use their type
            // names, such as "DirectionalPathOptions". Renaming a page class breaks any navigation
            // request that still uses the old string.
            containerRegistry.RegisterForNavigation<DirectionalPathOptions>();
            containerRegistry.RegisterForNavigation<DirectionalPathAnalysis>();
            containerRegistry.RegisterForNavigation<ConnectingPathOptions>();
            containerRegistry.RegisterForNavigation<ConnectingPathAnalysis>();
            containerRegistry.RegisterForNavigation<MultiPath>();
            containerRegistry.RegisterForNavigation<DrivingPathAnalysis>();
            containerRegistry.RegisterForNavigation<ChangeImporterIntroPage>();
            containerRegistry.RegisterForNavigation<ChangeImporterBrowsePage>();
            containerRegistry.RegisterForNavigation<ChangeImporterSummaryPage>();
            containerRegistry.RegisterForNavigation<ChangeImporterSingleChangePage>();
            containerRegistry.RegisterForNavigation<ChangeImporterTaskChangesPage>();
            containerRegistry.RegisterForNavigation<FieldMappingPage>();
            containerRegistry.RegisterForNavigation<FieldsToIgnorePage>();
            containerRegistry.RegisterForNavigation<SyncRemoteProjectsSubprojectList>();
            containerRegistry.RegisterForNavigation<SyncRemoteProjectsHandoffOptions>();
            containerRegistry.RegisterForNavigation<SyncRemoteProjectsHammockOptions>();
            containerRegistry.RegisterForNavigation<SyncRemoteProjectsOneToOneOptions>();
        }
    }
}
