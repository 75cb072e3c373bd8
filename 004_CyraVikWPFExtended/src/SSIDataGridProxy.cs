/*
 * Two proxies that each carry a name and an SSIDataGrid reference held in a dependency property:
 * one is a plain DependencyObject, the other an SSICheckBox. ToString returns the name, and
 * Dispose only clears the grid reference.
 */
using System;
using System.Windows;
using CyraVik.WPF.Extended;

namespace CyraVik.WPF.Extended
{
    public class HeaderProxy : DependencyObject, IDisposable
    {
        public HeaderProxy(string name)
        {
            Name = name;
        }

        public static readonly DependencyProperty OwningDataGridProperty =
            DependencyProperty.Register("OwningDataGrid", typeof(SSIDataGrid), typeof(HeaderProxy), new PropertyMetadata(null));

        public SSIDataGrid OwningDataGrid
        {
            get { return (SSIDataGrid)GetValue(OwningDataGridProperty); }
            set { SetValue(OwningDataGridProperty, value); }
        }

        public string Name { get; set; }

        public override string ToString()
        {
            return Name;
        }

        public void Dispose()
        {
            OwningDataGrid = null;
        }
    }

    public class HeaderCheckboxProxy : SSICheckBox, IDisposable
    {
        public HeaderCheckboxProxy(string name)
        {
            Name = name;
        }

        /// <summary>
        /// Marked new, this property hides the same-named base members only when reached through a
        /// HeaderCheckboxProxy reference.
        /// </summary>
        public static new readonly DependencyProperty OwningDataGridProperty =
            DependencyProperty.Register("OwningDataGrid", typeof(SSIDataGrid), typeof(HeaderCheckboxProxy), new PropertyMetadata(null));

        public new SSIDataGrid OwningDataGrid
        {
            get { return (SSIDataGrid)GetValue(OwningDataGridProperty); }
            set { SetValue(OwningDataGridProperty, value); }
        }

        public new string Name { get; set; }

        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// The class lists IDisposable again, so calls through IDisposable reach this method. A
        /// call through an SSICheckBox reference runs the base Dispose instead.
        /// </summary>
        public new void Dispose()
        {
            OwningDataGrid = null;
        }
    }
}
