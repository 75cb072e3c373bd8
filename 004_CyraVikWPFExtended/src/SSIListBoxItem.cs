/*
 * ListBoxItem whose Style follows its Theme dependency property, using styles named after the
 * runtime type with .Light, .Dark or .Black. It reads no theme from Office at initialization, so
 * its style changes only when Theme is assigned from outside.
 */
using CyraVik.WPF.Core;
using System.Windows;
using System.Windows.Controls;

namespace CyraVik.WPF.Extended
{
    public class SSIListBoxItem : ListBoxItem, ISSIControl
    {
        public static readonly DependencyProperty Windows11StyleProperty
            = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIListBoxItem), new PropertyMetadata(true));

        /// <summary>
        /// The callback runs only when Theme actually changes, so an item whose Theme stays at the
        /// default value gets no themed style from it.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty
            = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIListBoxItem), new PropertyMetadata(default(Theme_e), OnThemePropertyChanged));

        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }

        private static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // For this class the keys are SSIListBoxItem.Light, .Dark and .Black. A resource that
            // cannot be found comes back null and leaves Style unchanged.
            var lightTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackTheme = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var control = sender as SSIListBoxItem;
            // Here OSDefaultDark maps to the Light style and OSDefault to the Dark style, whereas
            // the other themed controls send both to Light. Office and unlisted values keep the
            // current Style.
            switch (control.Theme)
            {
                default:
                    break;

                case Theme_e.Classic:
                case Theme_e.Light:
                case Theme_e.OSDefaultDark:
                    if (lightTheme != null)
                    {
                        control.Style = lightTheme;
                    }
                    break;

                case Theme_e.Dark:
                case Theme_e.OSDefault:
                    if (darkTheme != null)
                    {
                        control.Style = darkTheme;
                    }
                    break;

                case Theme_e.Black:
                    if (blackTheme != null)
                    {
                        control.Style = blackTheme;
                    }
                    break;
            }
        }

        protected override void OnInitialized(System.EventArgs e)
        {
            base.OnInitialized(e);
        }
    }
}
