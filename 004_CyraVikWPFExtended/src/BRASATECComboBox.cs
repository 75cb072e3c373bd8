/*
 * Combo box that picks its style from a Theme value and adds keyboard handling for editable mode.
 * Initialization sets Theme from the Office application version and hooks PreviewKeyDown. In an
 * editable box, each key press opens the drop-down and makes sure a text-changed handler sits on
 * the template's editable text box, and Return compares the typed text with the items. Theme
 * changes select one of three resource styles keyed by the runtime type name plus ".Light",
 * ".Black" or ".Dark".
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System.Collections;
using System.Windows;
using System.Windows.Input;

namespace CyraVik.WPF.Extended
{
    public class BRASATECComboBox : System.Windows.Controls.ComboBox, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty =
        DependencyProperty.Register("Windows11Style", typeof(bool), typeof(BRASATECComboBox), new PropertyMetadata(true));

        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        public static readonly DependencyProperty PlaceHolderTextProperty =
      DependencyProperty.Register("PlaceHolderText", typeof(string), typeof(System.Windows.Controls.ComboBox), new PropertyMetadata("Make a selection..."));

        public string PlaceHolderText
        {
            get { return (string)GetValue(PlaceHolderTextProperty); }
            set { SetValue(PlaceHolderTextProperty, value); }
        }

        public static readonly DependencyProperty EnableTextTrimmingProperty =
       DependencyProperty.Register("EnableTextTrimming", typeof(bool), typeof(BRASATECComboBox), new PropertyMetadata(false));

        public bool EnableTextTrimming
        {
            get { return (bool)GetValue(EnableTextTrimmingProperty); }
            set { SetValue(EnableTextTrimmingProperty, value); }
        }

        public static readonly DependencyProperty ThemeProperty =
         DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECComboBox), new PropertyMetadata(Theme_e.WINDOWS, OnThemePropertyChanged));
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }

        /// <summary>
        /// Same theme detection as the border control: Theme is set only when it differs, so its
        /// callback fires only then.
        /// </summary>
        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e theme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(
                Extension.GetOfficeApplicationVersion()
                );

            if (Theme != theme)
            {
                Theme = theme;
            }

            // Hooked once here. The handler returns straight away unless the box is editable.
            this.PreviewKeyDown += BRASATECComboBox_PreviewKeyDown;
        }


        /// <summary>
        /// Looks up PART_EditableTextBox in the applied template, so it relies on a template that
        /// defines a part with that name and type.
        /// </summary>
        void BRASATECComboBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (!IsEditable)
            {
                return;
            }

            var comboBox = (BRASATECComboBox)sender;
            comboBox.IsDropDownOpen = true;

            var tb = comboBox.Template.FindName("PART_EditableTextBox", comboBox) as System.Windows.Controls.TextBox;
            // Removing the handler before adding it keeps exactly one subscription, even though
            // this runs on every key press.
            tb.TextChanged -= Textbox_TextChanged;
            tb.TextChanged += Textbox_TextChanged;

            // A match is a case-insensitive, whole-string comparison with each item's ToString(),
            // taken from ItemsSource or else Items. The first match moves the caret to the end,
            // scrolls and refocuses the text box; no selection is changed here.
            if (e.Key == Key.Return)
            {
                var newText = tb.Text;
                IEnumerable colItems = ItemsSource ?? Items;
                if (colItems != null)
                {
                    foreach (var item in colItems)
                    {
                        if (item.ToString().Equals(newText, System.StringComparison.OrdinalIgnoreCase))
                        {
                            //perfect match
                            tb.CaretIndex = tb.Text.Length;
                            tb.ScrollToEnd();
                            tb.Focus();
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Acts only while the drop-down is open on an editable box. It walks the items in order,
        /// testing whether each item's ToString() starts with the text, case-insensitively,
        /// counting the misses. At the first prefix match it looks up the PART_Popup template part
        /// and stops.
        /// </summary>
        private void Textbox_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            var textBox = sender as System.Windows.Controls.TextBox;
            var newText = textBox.Text;
            if (IsDropDownOpen && IsEditable)
            {
                var count = 0;

                IEnumerable colItems = ItemsSource ?? Items;
                if (colItems != null)
                {
                    foreach (var item in colItems)
                    {
                        if (item.ToString().StartsWith(newText, System.StringComparison.OrdinalIgnoreCase))
                        {
                            //match found
                            System.Windows.Controls.Primitives.Popup popup = (System.Windows.Controls.Primitives.Popup)this.Template.FindName("PART_Popup", this);
                            break;
                        }
                        count++;
                    }
                }
            }
        }

        /// <summary>
        /// Each branch returns right after assigning its style. When the resource for the chosen
        /// theme is missing, the method falls through and Style stays unchanged. WINDOWS_DARK maps
        /// to the ".Light" style.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Style LightTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style DarkTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style BlackTheme = System.Windows.Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            BRASATECComboBox control = sender as BRASATECComboBox;

            // now set the right theme...
            if (control.Theme == Theme_e.WINDOWS || control.Theme == Theme_e.WINDOWS_DARK)
            {
                if (LightTheme != null)
                {
                    control.Style = LightTheme;

                    return;
                }
            }

            // then BLACK
            else if (control.Theme == Theme_e.BLACK)
            {
                if (BlackTheme != null)
                {
                    control.Style = BlackTheme;

                    return;
                }
            }

            // then DARK
            else if (control.Theme == Theme_e.DARK)
            {
                if (DarkTheme != null)
                {
                    control.Style = DarkTheme;

                    return;
                }
            }

            // fallback to light theme for UNDEFINED value
            else if (control.Theme == Theme_e.UNDEFINED || control.Theme == Theme_e.LIGHT)
            {
                if (LightTheme != null)
                {
                    control.Style = LightTheme;

                    return;
                }
            }
        }
    }
}
