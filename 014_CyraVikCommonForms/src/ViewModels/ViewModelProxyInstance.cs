/*
 * Freezable that holds any object in its DataSource dependency property. Freezables in resources
 * take part in binding, so a view can bind through this proxy to reach a view model from places
 * outside the visual tree.
 */
using System.Windows;

namespace CyraVik.Common.Forms.ViewModels
{
    public class ViewModelProxyInstance : Freezable
    {
        /// <summary>
        /// Freezable needs this factory to create clones and frozen copies.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new ViewModelProxyInstance();
        }

        public object DataSource
        {
            get { return (object)GetValue(DataSourceProperty); }
            set { SetValue(DataSourceProperty, value); }
        }

        public static readonly DependencyProperty DataSourceProperty =
            DependencyProperty.Register("DataSource", typeof(object), typeof(ViewModelProxyInstance), new UIPropertyMetadata(null));

    }
}
