/*
 * A Prism module that registers the shared dialogs and the navigable licensing pages with the
 * container. Prism calls RegisterTypes before OnInitialized, and OnInitialized does nothing here,
 * so all the work of this module happens during registration.
 */
using CyraVik.Common.Forms.ViewModels;
using CyraVik.Common.Forms.Views;
using Prism.Ioc;
using Prism.Modularity;

namespace CyraVik.Common.Forms.Modules
{
    /// <summary>
    /// Registers the common dialogs, shown by name in the "DialogShell" window, and the licensing pages
    /// the shell window navigates between.
    /// </summary>
    public class BRASATECCommonUIModule : IModule
    {
        public void OnInitialized(IContainerProvider containerProvider) { }

        public void RegisterTypes(IContainerRegistry containerRegistry)
        {
            // This window is registered under the name "DialogShell". The dialog service hosts a
            // dialog in it only when the caller passes that window name.
            containerRegistry.RegisterDialogWindow<DialogShell>("DialogShell");
            // No name is given, so Prism keys each dialog by its view's type name, such as
            // "InputBox" or "SSIQuickUpdateAsker". Callers must pass exactly that string to show
            // it.
            containerRegistry.RegisterDialog<InputBox, InputBoxViewModel>();
            containerRegistry.RegisterDialog<FloatingProgressBar, FloatingProgressBarViewModel>();
            containerRegistry.RegisterDialog<MemoryYesNo, MemoryYesNoViewModel>();
            containerRegistry.RegisterDialog<SSIQuickUpdateAsker, SSIQuickUpdateAskerViewModel>();
            containerRegistry.RegisterDialog<AldeTixUpdaterForm, AldeTixUpdaterFormViewModel>();
            containerRegistry.RegisterDialog<DataSourceImporter, DataSourceImporterViewModel>();

            // Each page is registered for region navigation under its type name, with no view
            // model paired here.
            containerRegistry.RegisterForNavigation<SSIWelcomePage>();
            containerRegistry.RegisterForNavigation<SSIStartFreeTrialPage>();
            containerRegistry.RegisterForNavigation<SSIEnterLicenseKeyPage>();
            containerRegistry.RegisterForNavigation<SSIEnterLicenseKeyForm>();
            containerRegistry.RegisterForNavigation<SSIStartupSuccessPage>();
        }
    }
}
