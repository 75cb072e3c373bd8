/*
 * A freezable that holds any object in DataSource. As a resource it can take part in data binding,
 * so elements outside the visual tree can reach a view model through it.
 */
using System.Windows;

namespace MibeTra.ViewModels
{
    public class ViewModelProxyInstance : Freezable
    {
        public static readonly DependencyProperty DataSourceProperty =
            DependencyProperty.Register("DataSource", typeof(object), typeof(ViewModelProxyInstance), new UIPropertyMetadata());

 
        public object DataSource
        {

            get { return GetValue(DataSourceProperty); }
            set { SetValue(DataSourceProperty, value); }
        }


        protected override Freezable CreateInstanceCore()
        {
            return new ViewModelProxyInstance();
        }
    }
}
