/*
 * Defines an attached bool, FilterApplied, that can be placed on any DependencyObject, default
 * false, through the usual Get/Set accessor pair. Its change callback does nothing, so setting the
 * flag only stores a value for bindings or styles to read.
 */
using System.Windows;

namespace CyraVik.WPF.Extended
{
    public static class BRASATECDataGridColumnHeaderHelper
    {
        public static readonly DependencyProperty FilterAppliedProperty =
          DependencyProperty.RegisterAttached(
            "FilterApplied",
            typeof(bool),
            typeof(BRASATECDataGridColumnHeaderHelper),
            new PropertyMetadata(false, OnFilterAppliedChanged));

        // Gets the FilterApplied attached dependency property.
        public static bool GetFilterApplied(DependencyObject obj)
        {
            return (bool)obj.GetValue(FilterAppliedProperty);
        }

        // Sets the FilterApplied attached dependency property.
        public static void SetFilterApplied(DependencyObject obj, bool value)
        {
            obj.SetValue(FilterAppliedProperty, value);
        }

        // Called when FilterAppliedProperty changes.
        private static void OnFilterAppliedChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }
    }


}
