/*
 * Shows a non-modal WPF window bound to a view model, runs a caller-supplied action on a
 * thread-pool thread once the window has loaded, and closes the window when HideIndicator is
 * called. The action receives an IProgressCallback; ProgressBarCallback marshals its text and
 * value updates onto the application dispatcher and raises change notifications for binding. Only
 * one window is tracked, held in static fields.
 */
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Windows.Media.Animation;

namespace CyraVik.WaitIndicator
{
    /// <summary>
    /// https://stackoverflow.com/questions/66103131/c-sharp-wpf-application-async-loading-indicator
    /// </summary>
    internal class WindowViewModel : vmBase
    {
        public IProgressCallback Callback { get; set; }
        public Action<IProgressCallback> TimeConsumingTask { get; }
        public WindowViewModel(IProgressCallback callback, Action<IProgressCallback> timeConsumingTask)
        {
            this.Callback = callback;
            this.TimeConsumingTask = timeConsumingTask;
        }
    }

    public class WaitIndicator
    {
        /// <summary>
        /// Only the most recent window is kept: a second ShowIndicator call overwrites this field
        /// and the view model, so HideIndicator then closes only the newer window.
        /// </summary>
        private static Window window;
        private static WindowViewModel windowViewModel;

        [STAThread]
        public static void ShowIndicator(Action<IProgressCallback> timeConsumingTask, IProgressCallback callback, WindowStartupLocation startLocation = WindowStartupLocation.CenterScreen, Window owner = null)
        {
            windowViewModel = new WindowViewModel(callback, timeConsumingTask);
            window = new Window();
            window.Owner = owner;
            window.WindowStartupLocation = startLocation;
            window.DataContext = windowViewModel;
            // Work starts from Loaded rather than here, so the window is on screen before the
            // action begins.
            window.Loaded += Window_Loaded;
            window.Show();
        }

        private static async void Window_Loaded(object sender, RoutedEventArgs e)
        {
            var thisWindow = (sender as Window);
            var context = thisWindow.DataContext as WindowViewModel;
            await RunInBackgroundWorker(context.TimeConsumingTask, context.Callback);
        }

        public static Task RunInBackgroundWorker(Action<IProgressCallback> action, IProgressCallback callback)
        {
            return Task.Run(() =>
            {
                action(callback);
            });
        }

        public static void HideIndicator()
        {
            if (window != null)
            {
                // Invoke runs the close on the dispatcher's thread and waits for it, so this can
                // be called from inside the background action. When window is null the call does
                // nothing.
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    window.Close();
                    window = null;
                    windowViewModel = null;
                }));
            }
        }
    }


    public class ProgressBarCallback : vmBase, IProgressCallback
    {
        public ProgressBarCallback() { }

        public Task UpdateAsync(string text, int value)
        {
            // The returned task completes only after the dispatcher has applied both values.
            return Task.Run(
            () => {
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.Text = text;
                    this.Value = value;
                }));
            });
        }

        public void Update(string text, int value)
        {
            // Blocks the caller until the UI thread has set Text and Value.
            Application.Current.Dispatcher.Invoke(new Action(() =>
            {
                this.Text = text;
                this.Value = value;
            }));
        }
        private string text;
        public string Text
        {
            get { return text; }
            // Setters raise the notification on every assignment, even when the value is
            // unchanged.
            set { text = value; OnPropertyChanged("Text"); }
        }

        private int _value;
        public int Value
        {
            get { return _value; }
            set { _value = value; OnPropertyChanged("Value"); }
        }

        private bool isIndertminate;
        public bool IsIndeterminate
        {
            get { return isIndertminate; }
            set { isIndertminate = value; OnPropertyChanged("IsIndeterminate"); }
        }

        private int max;
        public int Max
        {
            get { return max; }
            set { max = value; OnPropertyChanged("Max"); }
        }

        public void Close()
        {
            // does nothing currently
        }
    }
}
