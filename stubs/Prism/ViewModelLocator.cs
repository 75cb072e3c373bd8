// Stands in for Prism (Prism.Wpf ViewModelLocator): a view marked AutoWireViewModel="True" gets its view model,
// found by the naming convention (…Views.X -> …ViewModels.XViewModel) and built by the container, as DataContext.
using System.Windows;
using Prism.Ioc;

namespace Prism.Mvvm
{
    public static class ViewModelLocator
    {
        public static readonly DependencyProperty AutoWireViewModelProperty = DependencyProperty.RegisterAttached("AutoWireViewModel", typeof(bool), typeof(ViewModelLocator),
            new PropertyMetadata(false, (d, e) => { if ((bool)e.NewValue) AutoWire(d); }));

        public static bool GetAutoWireViewModel(DependencyObject obj) => (bool)obj.GetValue(AutoWireViewModelProperty);

        public static void SetAutoWireViewModel(DependencyObject obj, bool value) => obj.SetValue(AutoWireViewModelProperty, value);

        static void AutoWire(object view)
        {
            var viewType = view.GetType();
            var viewModelType = viewType.Assembly.GetType(viewType.FullName.Replace(".Views.", ".ViewModels.") + "ViewModel");
            if (viewModelType != null) viewType.GetProperty("DataContext")?.SetValue(view, ContainerLocator.Container.Resolve(viewModelType));
        }
    }
}
