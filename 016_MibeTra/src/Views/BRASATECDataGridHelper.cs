/*
 * Lets an SSIDataGrid delete its selected row with the Delete key while the attached
 * CanUserDeleteRecords property is true. Setting the property to true attaches a PreviewKeyDown
 * handler, and setting it to false detaches it. The handler looks for a public method on the
 * grid's ItemsSource whose name ends in "Remove" and calls it with the selected item.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using CyraVik.WPF.Extended;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace MibeTra.Views
{
    /// <summary>
    /// The datagrid item source needs to implement the Remove function to enable this (windows control problem).
    /// </summary>
    public class BRASATECDataGridHelper : DependencyObject, IDisposable
    {
        /// <summary>
        /// Static map shared by all grids; it keeps the delegate attached to each grid so a later
        /// false value detaches that same delegate.
        /// </summary>
        public static Dictionary<SSIDataGrid, KeyEventHandler> Controls { get; set; } = new Dictionary<SSIDataGrid, System.Windows.Input.KeyEventHandler>();
        // Using a DependencyProperty as the backing store for CanUserDeleteRecords.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty CanUserDeleteRecordsProperty =
            DependencyProperty.RegisterAttached("CanUserDeleteRecords", typeof(bool), typeof(SSIDataGrid), new PropertyMetadata(
                new PropertyChangedCallback(OnCanUserDeleteRecordsChanged)));

        public static bool GetCanUserDeleteRecords(DependencyObject obj) {
            return (bool)obj.GetValue(CanUserDeleteRecordsProperty);
        }

        public static void SetCanUserDeleteRecords(DependencyObject obj, bool value) {
            obj.SetValue(CanUserDeleteRecordsProperty, value);
        }

        /// <summary>
        /// WPF calls this only when the value actually changes, so setting true twice does not
        /// attach the handler twice.
        /// </summary>
        private static void OnCanUserDeleteRecordsChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) {
            SSIDataGrid dg = d as SSIDataGrid;
            bool newValue = (bool)e.NewValue;

            if (!Controls.ContainsKey(dg)) Controls.Add(dg, Control_KeyDown);
            KeyEventHandler keyHandle = Controls[dg];

            if (!newValue) dg.PreviewKeyDown -= keyHandle;
            if (newValue) dg.PreviewKeyDown += keyHandle;
        }

        private static void Control_KeyDown(object sender, KeyEventArgs e) {
            // Nothing happens for any other key, when no row is selected, or when the grid has no
            // ItemsSource.
            if (e.Key != Key.Delete) return;
            SSIDataGrid dg = sender as SSIDataGrid;
            object rowToDelete = dg.SelectedItem;
            if (rowToDelete == null) return;
            IEnumerable source = dg.ItemsSource;
            if (source == null) return;
            // For example, an ObservableCollection<T> source matches through its Remove(T) method,
            // and the row disappears from the grid through collection notification. A source
            // without such a method makes the key press do nothing.
            MethodInfo mi = source.GetType().GetMethods().FirstOrDefault(x => x.Name.EndsWith("Remove"));
            if (mi == default(MethodInfo)) return;
            mi?.Invoke(source, new object[] { rowToDelete });
        }

        public void Dispose() {
        }
    }
}
