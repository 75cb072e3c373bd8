// Stands in for Prism (Prism.Wpf dialog service). No WPF window is shown (WPF does not run here): the dialog's
// view model is opened with its parameters, and the result it raises through RequestClose goes to the callback.
using System;
using System.Collections.Generic;
using System.Linq;
using Prism.Common;
using Prism.Ioc;

namespace Prism.Services.Dialogs
{
    /// <summary>
    /// Prism also defines Abort = 3, Retry = 4 and Ignore = 5, which this stub lacks.
    /// </summary>
    public enum ButtonResult { None = 0, OK = 1, Cancel = 2, Yes = 6, No = 7 }

    public interface IDialogParameters
    {
        int Count { get; }
        void Add(string key, object value);
        T GetValue<T>(string key);
        bool TryGetValue<T>(string key, out T value);
    }

    public class DialogParameters : ParametersBase, IDialogParameters
    {
        public DialogParameters() { }

        public DialogParameters(string query) : base(query) { }
    }

    public interface IDialogResult
    {
        IDialogParameters Parameters { get; }
        ButtonResult Result { get; }
    }

    public class DialogResult : IDialogResult
    {
        public DialogResult() { }

        public DialogResult(ButtonResult result) { Result = result; }

        public DialogResult(ButtonResult result, IDialogParameters parameters) { Result = result; Parameters = parameters; }

        public IDialogParameters Parameters { get; private set; } = new DialogParameters();

        public ButtonResult Result { get; private set; }
    }

    /// <summary>
    /// Prism's IDialogAware also has a Title property, which this stub lacks.
    /// </summary>
    public interface IDialogAware
    {
        bool CanCloseDialog();
        void OnDialogClosed();
        void OnDialogOpened(IDialogParameters parameters);
        event Action<IDialogResult> RequestClose;
    }

    public interface IDialogWindow
    {
        /// <summary>
        /// Prism's IDialogWindow also carries the window members, such as Content, Owner, Show,
        /// ShowDialog and Close; here there is only Result.
        /// </summary>
        IDialogResult Result { get; set; }
    }

    public interface IDialogService
    {
        void Show(string name, IDialogParameters parameters, Action<IDialogResult> callback);
        void Show(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName);
        void ShowDialog(string name, IDialogParameters parameters, Action<IDialogResult> callback);
        void ShowDialog(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName);
    }

    public class DialogService : IDialogService
    {
        internal static readonly Dictionary<string, Type> ViewModelTypes = new Dictionary<string, Type>();

        protected IContainerExtension Container { get; }

        public DialogService(IContainerExtension containerExtension) { Container = containerExtension; }

        public void Show(string name, IDialogParameters parameters, Action<IDialogResult> callback) => ShowDialogInternal(name, parameters, callback, false, null);

        public void Show(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName) => ShowDialogInternal(name, parameters, callback, false, windowName);

        public void ShowDialog(string name, IDialogParameters parameters, Action<IDialogResult> callback) => ShowDialogInternal(name, parameters, callback, true, null);

        public void ShowDialog(string name, IDialogParameters parameters, Action<IDialogResult> callback, string windowName) => ShowDialogInternal(name, parameters, callback, true, windowName);

        protected virtual void ShowDialogInternal(string name, IDialogParameters parameters, Action<IDialogResult> callback, bool isModal, string windowName)
        {
            // isModal and windowName are ignored, and the call returns once OnDialogOpened does;
            // in Prism, ShowDialog blocks on a modal window, and windowName picks a window
            // registered with RegisterDialogWindow.
            var viewModel = ResolveViewModel(name);
            Action<IDialogResult> onClose = null;
            onClose = result =>
            {
                if (!viewModel.CanCloseDialog()) return;
                viewModel.RequestClose -= onClose;
                viewModel.OnDialogClosed();
                callback?.Invoke(result ?? new DialogResult());
            };
            viewModel.RequestClose += onClose;
            viewModel.OnDialogOpened(parameters ?? new DialogParameters());
        }

        // The view model registered with RegisterDialog<TView, TViewModel>, else the DataContext of the registered view.
        protected IDialogAware ResolveViewModel(string name)
        {
            object vm = ViewModelTypes.TryGetValue(name, out var type) || (type = ViewModelByConvention(name)) != null ? Container.Resolve(type) : null;
            if (vm == null)
            {
                var view = Container.Resolve(typeof(object), name);
                vm = view.GetType().GetProperty("DataContext")?.GetValue(view);
            }
            return vm as IDialogAware ?? throw new ArgumentException($"The ViewModel of dialog '{name}' must implement the IDialogAware interface.");
        }

        // Where the module naming the views could not run (no WPF under Mono), the dialog's view model is found by
        // Prism's naming convention: dialog (view) X -> view model XViewModel.
        static Type ViewModelByConvention(string name) => AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic)
            .SelectMany(a => { try { return a.GetTypes(); } catch (System.Reflection.ReflectionTypeLoadException e) { return e.Types.Where(t => t != null).ToArray(); } })
            .FirstOrDefault(t => t.Name == name + "ViewModel" && typeof(IDialogAware).IsAssignableFrom(t));
    }
}
