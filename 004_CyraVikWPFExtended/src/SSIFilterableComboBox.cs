/*
 * ComboBox that filters its drop-down list by text entered in the template's
 * PART_FilterableTextBox. Opening the drop-down snapshots the current items into initialCollection
 * and then focuses the text box. Each FilterableText change sets ItemsSource to the snapshot items
 * whose display text contains the filter, and empty text restores the original source. Closing the
 * drop-down clears the text box. At initialization the theme comes from the Office version and
 * selects a style named after the type.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Threading;

namespace CyraVik.WPF.Extended
{
    public class SSIFilterableComboBox : BRASATECComboBox, ISSIControl
    {
        public static readonly DependencyProperty ThemeProperty
            = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIFilterableComboBox), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        public static readonly DependencyProperty Windows11StyleProperty
            = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIFilterableComboBox), new PropertyMetadata(true));

        /// <summary>
        /// Starts empty. Every change, including a change back to empty, runs
        /// OnFilterableTextPropertyChanged.
        /// </summary>
        public static readonly DependencyProperty FilterableTextProperty
            = DependencyProperty.Register(nameof(FilterableText), typeof(string), typeof(SSIFilterableComboBox), new PropertyMetadata(string.Empty, OnFilterableTextPropertyChanged));

        /// <summary>
        /// Snapshot of the unfiltered items that every filter draws from. It is rebuilt each time
        /// the drop-down opens, so items added to the source while it is open are only offered
        /// after it reopens.
        /// </summary>
        private ObservableCollection<object> initialCollection;

        /// <summary>
        /// This Handles the Theming logic.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var lightTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var control = sender as SSIFilterableComboBox;
            // Classic, Light, OSDefault and OSDefaultDark use the Light style. Office, any other
            // unlisted value, or a missing resource leaves the current Style in place.
            if (control.Theme == Theme_e.Classic || control.Theme == Theme_e.Light)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
            else if (control.Theme == Theme_e.Black)
            {
                if (blackTheme != null)
                {
                    control.Style = blackTheme;
                }
            }
            else if (control.Theme == Theme_e.Dark)
            {
                if (darkTheme != null)
                {
                    control.Style = darkTheme;
                }
            }
            else if (control.Theme == Theme_e.OSDefault || control.Theme == Theme_e.OSDefaultDark)
            {
                if (lightTheme != null)
                {
                    control.Style = lightTheme;
                }
            }
        }

        #region Dependency Properties

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        #endregion Dependency Properties

        #region Methods & Events

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);

            // Setting Theme here raises OnThemePropertyChanged, so the style follows the
            // Office-derived theme from initialization on.
            var theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != theme)
            {
                Theme = theme;
            }
        }

        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        public string FilterableText
        {
            get { return (string)GetValue(FilterableTextProperty); }
            set { SetValue(FilterableTextProperty, value); }
        }

        private static void OnFilterableTextPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var control = d as SSIFilterableComboBox;
            if (control is null)
            {
                return;
            }
            if (control.Items is null)
            {
                return;
            }
            // If the text changes before the drop-down has ever opened, the snapshot is taken
            // here. This path needs ItemsSource to be set, whereas OnDropDownOpened falls back to
            // Items.
            if (control.initialCollection == null)
            {
                control.initialCollection = new ObservableCollection<object>(control.ItemsSource.Cast<object>());
            }
            if (string.IsNullOrEmpty(control.FilterableText))
            {
                // Empty text restores the bound source, or else the snapshot itself, as ItemsSource.
                var itemsSourceBinding = BindingOperations.GetBindingExpressionBase(control, ItemsSourceProperty);
                // UpdateTarget re-reads the bound source value and replaces the filtered sequence.
                // This works because SetCurrentValue left the binding in place.
                if (itemsSourceBinding != null)
                {
                    itemsSourceBinding.UpdateTarget();
                }
                else
                {
                    control.SetCurrentValue(ItemsSourceProperty, control.initialCollection as IEnumerable);
                }
            }
            else
            {
                // Matching is a case-insensitive substring test on ToString2 text, so enum items
                // are matched by their Description. Only the filter is trimmed, so ' ab' matches
                // 'Cab' and 'ABC'. The lazy Where reads FilterableText each time it is enumerated.
                control.SetCurrentValue(ItemsSourceProperty, control.initialCollection.Where(i => i.ToString2().ToLower().Contains(control.FilterableText.ToLower().Trim())) as IEnumerable);
            }
        }

        private void SetTextBoxFocus()
        {
            if (Template.FindName("PART_FilterableTextBox", this) is TextBox filterableTextBox)
            {
                // Focusing is queued at Input priority instead of run at once, so it happens after
                // the current event handling. The caret is then placed after any text already in
                // the box.
                this.Dispatcher.BeginInvoke(DispatcherPriority.Input, new System.Action(
                    () =>
                    {
                        filterableTextBox.Focus();
                        filterableTextBox.SelectionStart = filterableTextBox.Text.Length;
                    }));
            }
        }

        protected override void OnDropDownClosed(System.EventArgs e)
        {
            base.OnDropDownClosed(e);
            var filterableTextBox = Template.FindName("PART_FilterableTextBox", this) as TextBox;
            if (filterableTextBox != null)
            {
                // Clearing the text on close leaves the filter box empty when the drop-down next
                // opens.
                filterableTextBox.Text = string.Empty;
            }
        }

        protected override void OnDropDownOpened(System.EventArgs e)
        {
            base.OnDropDownOpened(e);
            // Uses ItemsSource when it is set and falls back to the Items collection when it is
            // not.
            initialCollection = new ObservableCollection<object>((this.ItemsSource ?? this.Items).Cast<object>());
            SetTextBoxFocus();
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            // The template must contain PART_FilterableTextBox, because the accesses to textBox
            // below would otherwise throw.
            var textBox = Template.FindName("PART_FilterableTextBox", this) as TextBox;

            // Up or Down pressed in the text box moves focus to the first list container and
            // selects it. Resetting SelectedIndex to -1 first means that setting 0 is a real
            // change even if the first item was already selected. No container yet means nothing
            // is selected.
            if (e.Key == Key.Down || e.Key == Key.Up)
            {
                if (textBox.IsFocused)
                {
                    this.SelectedIndex = -1;
                    var comboBoxItem = this.ItemContainerGenerator.ContainerFromIndex(0) as ComboBoxItem;
                    if (comboBoxItem != null)
                    {
                        comboBoxItem.Focus();
                        this.SelectedIndex = 0;
                    }
                }
            }
            else
            {
                if (!textBox.IsFocused)
                {
                    // Other keys pressed outside the text box are forwarded to it. Letters are
                    // appended as their key names, so pressing q adds 'Q', while digits and other
                    // keys are not appended; focus then returns to the box.
                    if (e.Key >= Key.A && e.Key <= Key.Z)
                    {
                        textBox.Text += e.Key.ToString();
                    }
                    SetTextBoxFocus();
                }
            }
        }

        #endregion Methods & Events
    }
}
