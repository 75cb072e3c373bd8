/*
 * Attached IsPressed flag that swaps an SSIButton's Content between the application resources
 * "Minus" when true and "Plus" when false.
 */
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;

namespace ElvaZa.IPMDAR.Views
{
    public class SSIButtonHelper : DependencyObject
    {
        public static bool GetIsPressed(DependencyObject obj)
        {
            return (bool)obj.GetValue(IsPressedProperty);
        }

        public static void SetIsPressed(DependencyObject obj, bool value)
        {
            obj.SetValue(IsPressedProperty, value);
        }

        public static readonly DependencyProperty IsPressedProperty =
           DependencyProperty.RegisterAttached("IsPressed", typeof(bool), typeof(SSIButtonHelper), new PropertyMetadata(false, OnIsPressedPropertyChanged));

        /// <summary>
        /// Runs only when the value actually changes, so the default false sets no content at
        /// first. The target must be an SSIButton and both resource keys must exist, since
        /// FindResource throws when a key is missing.
        /// </summary>
        private static void OnIsPressedPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var button = d as SSIButton;
            if ((bool)e.NewValue == true)
                button.Content = Application.Current.FindResource("Minus");
            else
                button.Content = Application.Current.FindResource("Plus");
        }
    }
}
