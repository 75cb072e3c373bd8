/*
 * Holds the page for fields to ignore and an attached FieldType property. Setting that property on
 * the page forwards the value to the page's FieldsToIgnorePageViewModel<MSPField> DataContext.
 */
using MSProjectUtilities.Fields;
using MibeTra.ViewModels.ChangeTracking;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace MibeTra.Views.ChangeTracking
{
    /// <summary>
    /// Interaction logic for FieldsToIgnorePage.xaml
    /// </summary>
    public partial class FieldsToIgnorePage : CyraVik.WPF.Extended.SSIUserControl
    {
        public FieldsToIgnorePage()
        {
            InitializeComponent();
        }
    }

    public class FieldToIgnorePageHelper : DependencyObject
    {
        public static readonly DependencyProperty FieldTypeProperty =
         DependencyProperty.RegisterAttached("FieldType", typeof(FieldType),
         typeof(FieldsToIgnorePage), new PropertyMetadata(FieldType.Task, OnFieldTypePropertyChanged));

        public static FieldType GetFieldType(DependencyObject obj) {
            return (FieldType)obj.GetValue(FieldTypeProperty);
        }

        public static void SetFieldType(DependencyObject obj, FieldType value) {
            obj.SetValue(FieldTypeProperty, value);
        }

        /// <summary>
        /// Runs only when the value differs from the previous one, which starts at FieldType.Task.
        /// Setting Task explicitly on a fresh page therefore never reaches the view model. The
        /// target must be a FieldsToIgnorePage whose DataContext is already set when the value is
        /// applied.
        /// </summary>
        private static void OnFieldTypePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) {
            (((FieldsToIgnorePage)d).DataContext as FieldsToIgnorePageViewModel<MSPField>).FieldType = (FieldType)e.NewValue;
        }
    }
}
