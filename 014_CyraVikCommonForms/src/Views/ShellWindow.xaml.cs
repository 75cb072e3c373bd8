/*
 * Once loaded, hands its view model a CloseAction that closes this window; a left-button press
 * drags the window.
 */
using CyraVik.Common.Forms.ViewModels;
using System.Windows;
using System.Windows.Input;

namespace CyraVik.Common.Forms.Views
{
    public partial class ShellWindow : Window
    {
        public ShellWindow()
        {
            InitializeComponent();

            this.Loaded += ShellWindow_Loaded;
        }

        private void ShellWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Any other DataContext type leaves CloseAction unset.
            if (this.DataContext is ShellWindowViewModel viewModel)
            {
                viewModel.CloseAction = new System.Action(() => { this.Close(); });
            }
        }

        private void Window_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove throws unless the left button is pressed, hence both checks.
            if (e.ChangedButton == MouseButton.Left && e.ButtonState == MouseButtonState.Pressed)
            {
                DragMove();
            }
        }
    }
}
