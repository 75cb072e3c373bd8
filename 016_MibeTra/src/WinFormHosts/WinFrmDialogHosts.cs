/*
 * The base form sizes the window, binds the view to an IDialogAware view model and wires closing
 * in both directions. It then calls OnDialogOpened with empty parameters. Each subclass passes a
 * title, a new view and a view model resolved from the Prism container, and offers a static
 * ShowForm.
 */
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using Prism.Ioc;
using Prism.Services.Dialogs;
using MibeTra.ViewModels.MultiProject;
using MibeTra.ViewModels.ScheduleRisk;
using MibeTra.Views.MultiProject;
using MibeTra.Views.ScheduleRisk;

namespace MibeTra.WinFormHosts
{
    /// <summary>
    /// A Windows Forms window, owned by the host's window, showing one WPF tool view with its
    /// dialog view model; the view model's close request closes the window.
    /// </summary>
    public class WinFrmDialogHost : Form
    {
        protected WinFrmDialogHost(string title, FrameworkElement view, IDialogAware viewModel)
        {
            Text = title;
            Width = 1100;
            Height = 750;
            view.DataContext = viewModel;
            Controls.Add(new ElementHost { Dock = DockStyle.Fill, Child = view });
            // Any close request closes the form, and the DialogResult passed with it is ignored.
            viewModel.RequestClose += r => Close();
            // OnDialogClosed runs after the form closes, whether the close came from the view
            // model or from the user closing the window.
            FormClosed += (s, e) => viewModel.OnDialogClosed();
            // OnDialogOpened is called last, once the view is hosted and closing is wired. The
            // view model receives no parameters.
            viewModel.OnDialogOpened(new DialogParameters());
        }
    }

    public class WinFrmSSIScheduleRiskTool : WinFrmDialogHost
    {
        private WinFrmSSIScheduleRiskTool() : base("Schedule Risk Analysis", new SSIScheduleRiskToolView(), ContainerLocator.Container.Resolve<BRASATECScheduleRiskToolViewModel>()) { }

        /// <summary>
        /// Show is modeless with the given owner. Each call builds a new window and resolves the
        /// view model again.
        /// </summary>
        public static void ShowForm(IWin32Window owner) => new WinFrmSSIScheduleRiskTool().Show(owner);
    }

    public class WinFrmExternalDependencyIdentifier : WinFrmDialogHost
    {
        private WinFrmExternalDependencyIdentifier() : base("External Dependency Identifier", new ExternalDependencyIdentifier(), ContainerLocator.Container.Resolve<ExternalDependencyIdentifierViewModel>()) { }

        public static void ShowForm(IWin32Window owner) => new WinFrmExternalDependencyIdentifier().Show(owner);
    }
}
