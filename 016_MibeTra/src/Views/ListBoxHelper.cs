/*
 * Adds two attached behaviours to BRASATECListBox: the Delete key removes the selected items from
 * ItemsSource, and a bindable list mirrors the selection. The static ListboxHelperEvents
 * dictionary keeps each box's key and collection handlers, so setting a property again reuses a
 * stored handler instead of stacking new ones. Setting SelectedItems pushes its items into the
 * control's selection. After that, every SelectionChanged replaces the attached value with a fresh
 * collection, which runs the change callback again. UnhookListboxEvents drops a box's entry from
 * the dictionary.
 */
using CyraVik.WPF.Extended;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace MibeTra.Views
{
    /// <summary>
    /// Attached properties that add Delete-key removal and a bindable selection list to
    /// BRASATECListBox. Handlers are tracked per list box in ListboxHelperEvents so they can be
    /// unhooked.
    /// </summary>
    public class ListBoxHelper : DependencyObject
    {
        public static readonly DependencyProperty CanUserRemoveProperty =
            DependencyProperty.RegisterAttached("CanUserRemove", typeof(bool), typeof(BRASATECListBox),
            new PropertyMetadata(false, OnCanUserRemovePropertyChanged));

        public static bool GetCanUserRemove(DependencyObject obj)
        {
            return (bool)obj.GetValue(CanUserRemoveProperty);
        }

        public static void SetCanUserRemove(DependencyObject obj, bool value)
        {
            obj.SetValue(CanUserRemoveProperty, value);
        }

        /// <summary>
        /// The dictionary is static, so each entry lives until UnhookListboxEvents removes it, even
        /// after the list box is gone.
        /// </summary>
        internal static Dictionary<BRASATECListBox, BRASATECListBoxEvents> ListboxHelperEvents = new Dictionary<BRASATECListBox, BRASATECListBoxEvents>();

        /// <summary>
        /// Only BRASATECListBox targets are handled; the cast throws for any other element.
        /// </summary>
        private static void OnCanUserRemovePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            BRASATECListBox listBox = (BRASATECListBox)d;
            // events stays null when neither attached property has made an entry for this box yet.
            ListboxHelperEvents.TryGetValue(listBox, out BRASATECListBoxEvents events);
            if ((bool)e.NewValue == true)
            {
                if (events?.KeyHandler is KeyEventHandler keyHandler)
                {
                    // The stored handler is removed before it is added again, so setting the
                    // property to true repeatedly still leaves exactly one KeyDown subscription.
                    keyHandler = ListboxHelperEvents[listBox].KeyHandler;
                    listBox.KeyDown -= keyHandler;
                    listBox.KeyDown += keyHandler;
                }
                else
                {
                    var listBoxKeyDown = new KeyEventHandler((sender, ee) =>
                    {
                        if (ee.Key == Key.Delete)
                        {
                            var itemSourceList = listBox.ItemsSource;
                            if (itemSourceList != null)
                            {
                                // The selection is copied first because each Remove on the source
                                // changes SelectedItems while the loop runs.
                                var copyOfSelectedItem = listBox.SelectedItems.Cast<object>().ToArray();
                                for (var i = 0; i < copyOfSelectedItem.Length; i++)
                                {
                                    // Remove is looked up by name on the runtime type of
                                    // ItemsSource. A source with no public Remove simply ignores
                                    // Delete.
                                    if (itemSourceList.GetType().GetMethod("Remove") is System.Reflection.MethodInfo removeMethod)
                                    {
                                        // For example, with two items selected, Remove is invoked
                                        // twice, once with each item.
                                        removeMethod.Invoke(itemSourceList, new[] { copyOfSelectedItem[i] });
                                    }
                                }
                            }
                        }
                    });

                    // If SelectedItems has already made an entry, the handler is stored on that
                    // entry; otherwise a new entry is added.
                    if (events == null)
                    {
                        ListboxHelperEvents.Add(listBox, new BRASATECListBoxEvents { KeyHandler = listBoxKeyDown });
                    }
                    else
                    {
                        events.KeyHandler = listBoxKeyDown;
                    }


                    listBox.KeyDown -= listBoxKeyDown;
                    listBox.KeyDown += listBoxKeyDown;
                }
            }
            else
            {
                // Setting the property to false only unsubscribes. The handler stays stored, so
                // setting true again reattaches the same delegate.
                if (events?.KeyHandler != null)
                {
                    listBox.KeyDown -= events.KeyHandler;
                }
            }
        }

        public static readonly DependencyProperty SelectedItemsProperty =
           DependencyProperty.RegisterAttached("SelectedItems", typeof(IList), typeof(ListBoxHelper),
           new PropertyMetadata(null, OnSelectedItemsPropertyChanged));

        public static IList GetSelectedItems(DependencyObject obj)
        {
            return (IList)obj.GetValue(SelectedItemsProperty);
        }

        public static void SetSelectedItems(DependencyObject obj, IList value)
        {
            obj.SetValue(SelectedItemsProperty, value);
        }

        private static void OnSelectedItemsPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var control = d as BRASATECListBox;
            if (control is null) return;


            // The bound list is only watched when it raises CollectionChanged, for example an
            // ObservableCollection.
            if (control.GetValue(SelectedItemsProperty) is INotifyCollectionChanged observableCollection)
            {

                ListboxHelperEvents.TryGetValue(control, out BRASATECListBoxEvents events);
                if (events == null)
                {
                    events = new BRASATECListBoxEvents();
                    ListboxHelperEvents.Add(control, events);
                }


                NotifyCollectionChangedEventHandler collectionChangedHandler;
                if (events.CollectionChangedHandler == null)
                {
                    collectionChangedHandler = new NotifyCollectionChangedEventHandler((sender, ee) =>
                    {
                        // A Reset, such as Clear on an ObservableCollection, empties the control's
                        // selection to match.
                        if (ee.Action == NotifyCollectionChangedAction.Reset)
                        {
                            if (control == null) return;
                            control.SelectedItems.Clear();
                        }
                    });
                }
                else
                {
                    collectionChangedHandler = events.CollectionChangedHandler;
                }

                // Removing before adding keeps at most one subscription of this handler on the
                // collection.
                observableCollection.CollectionChanged -= collectionChangedHandler;
                observableCollection.CollectionChanged += collectionChangedHandler;
            }

            // SelectionChanged is detached while items are pushed in. Otherwise each Add would
            // call Control_SelectionChanged, which replaces the attached value in the middle of
            // this loop.
            control.SelectionChanged -= Control_SelectionChanged;

            if (control.ItemsSource != null)
            {
                // Nothing is pushed when ItemsSource is empty or the attached list is null.
                if (control.ItemsSource.Cast<object>().Count() > 0 && GetSelectedItems(control) != null)
                {
                    // Items already selected are added again; a null collection adds nothing.
                    foreach (var i in GetSelectedItems(control))
                    {
                        control.SelectedItems.Add(i);
                    }
                }
            }

            // The handler is a static method, so the earlier -= has removed any previous copy and
            // this leaves one.
            control.SelectionChanged += Control_SelectionChanged;
        }

        private static void Control_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var ctrl = sender as BRASATECListBox;
            // A new collection is built on every change, so the property value always differs and
            // OnSelectedItemsPropertyChanged runs again with it.
            IList list = new ObservableCollection<object>();

            foreach (var i in ctrl.SelectedItems)
            {
                list.Add(i);
            }

            SetSelectedItems(ctrl, list);
        }

        /// <summary>
        /// This only clears and drops the dictionary entry for lst. Handlers already attached to
        /// KeyDown or to a collection stay subscribed.
        /// </summary>
        public static void UnhookListboxEvents(BRASATECListBox lst)
        {

            var result = ListboxHelperEvents.TryGetValue(lst, out BRASATECListBoxEvents events);
            if (result)
            {
                events.KeyHandler = null;
                events.CollectionChangedHandler = null;

                ListboxHelperEvents.Remove(lst);
            }


        }

    }
}
