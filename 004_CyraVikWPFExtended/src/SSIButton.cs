using FontAwesome.WPF;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// An extended WPF Button control.
    /// </summary>
    public class SSIButton : Button, ISSIControl, IFocusable
    {
        /// <summary>
        /// The FontAwesomeButtonAware DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty FontAwesomeButtonAwareProperty = DependencyProperty.Register("FontAwesomeButtonAware", typeof(bool), typeof(SSIButton), new PropertyMetadata(false));
        /// <summary>
        /// Gets or sets the boolean value for the FontAwesomeButtonAware type.
        /// </summary>
        public bool FontAwesomeButtonAware
        {
            get { return (bool)GetValue(FontAwesomeButtonAwareProperty); }
            set { SetValue(FontAwesomeButtonAwareProperty, value); }
        }

        /// <summary>
        /// The FontAwesomeIconName DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty FontAwesomeIconNameProperty = DependencyProperty.Register("FontAwesomeIconName", typeof(FontAwesomeIcon), typeof(SSIButton), new PropertyMetadata(FontAwesomeIcon.None));
        /// <summary>
        /// Gets or sets the FontAwesomeIcon name.
        /// </summary>
        public FontAwesomeIcon FontAwesomeIconName
        {
            get { return (FontAwesomeIcon)GetValue(FontAwesomeIconNameProperty); }
            set { SetValue(FontAwesomeIconNameProperty, value); }
        }

        /// <summary>
        /// The W11 apperance DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIButton), new PropertyMetadata(true));
        /// <summary>
        /// Gets or sets the boolean value for the W11 style appearance.
        /// </summary>
        public bool Windows11Style
        {
            get { return (bool)GetValue(Windows11StyleProperty); }
            set { SetValue(Windows11StyleProperty, value); }
        }

        /// <summary>
        /// The Holidays Colors DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty EnableHolidaysColorsProperty = DependencyProperty.Register("EnableHolidaysColors", typeof(bool), typeof(SSIButton), new PropertyMetadata(false));
        /// <summary>
        /// Gets or sets the boolean value for the holidays colors appearance.
        /// </summary>
        public bool EnableHolidaysColors
        {
            get { return (bool)GetValue(EnableHolidaysColorsProperty); }
            set { SetValue(EnableHolidaysColorsProperty, value); }
        }

        /// <summary>
        /// The StrokeDashArray DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty StrokeDashArrayProperty = DependencyProperty.Register("StrokeDashArray", typeof(DoubleCollection), typeof(SSIButton), new PropertyMetadata(new DoubleCollection()));
        /// <summary>
        /// Gets or sets the stroke dash array.
        /// </summary>
        public DoubleCollection StrokeDashArray
        {
            get { return (DoubleCollection)GetValue(StrokeDashArrayProperty); }
            set { SetValue(StrokeDashArrayProperty, value); }
        }

        /// <summary>
        /// The WidthAndHeightCombined DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty WidthAndHeightCombinedProperty = DependencyProperty.Register("WidthAndHeightCombined", typeof(double?), typeof(SSIButton), new PropertyMetadata(null));
        /// <summary>
        /// Gets or sets the double value for the combined width and height values.
        /// </summary>
        public double? WidthAndHeightCombined
        {
            get { return (double?)GetValue(WidthAndHeightCombinedProperty); }
            set { SetValue(WidthAndHeightCombinedProperty, value); }
        }

        /// <summary>
        /// The AnimationVisibilityProperty DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty AnimationVisibilityProperty = DependencyProperty.Register("AnimationVisibility", typeof(Visibility), typeof(SSIButton), new PropertyMetadata(Visibility.Collapsed));
        /// <summary>
        /// Gets or sets the Visibility value for the animation appearance.
        /// </summary>
        public Visibility AnimationVisibility
        {
            get { return (Visibility)GetValue(AnimationVisibilityProperty); }
            set { SetValue(AnimationVisibilityProperty, value); }
        }

        /// <summary>
        /// The theme DependencyProperty.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIButton), new PropertyMetadata(Theme_e.Dark, new PropertyChangedCallback(OnThemePropertyChanged)));
        /// <summary>
        /// Gets or sets the theme type.
        /// </summary>
        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(ThemeProperty); }
            set { SetValue(ThemeProperty, value); }
        }
        /// <summary>
        /// OnInitialized event method.
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            // Setting Theme here may replace the style before the size-tracking values below are
            // first computed.
            Theme_e theme = Office.SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (Theme != theme)
            {
                Theme = theme;
            }
            else
            {
                OnThemePropertyChanged(this, new DependencyPropertyChangedEventArgs(ThemeProperty, theme, theme));
            }

            // Detaching before attaching keeps exactly one handler even if initialisation runs
            // again on the same instance.
            this.SizeChanged -= SSIButton_SizeChanged;
            this.SizeChanged += SSIButton_SizeChanged;

            // Width and Height are the declared sizes and are NaN when not set in markup, so both
            // values below start as NaN until the first SizeChanged. Example: Width 100 and Height
            // 40 give a dash length of 70 and a combined value of 140.
            StrokeDashArray = new DoubleCollection { (Width + Height) * 0.5d };

            WidthAndHeightCombined = Width + Height;
        }

        /// <summary>
        /// Keeps the outline values in step with the rendered size, using ActualWidth and
        /// ActualHeight, which are always real numbers. Example: a button laid out at 120 by 30
        /// gets a dash length of 75 and a combined value of 150.
        /// </summary>
        private void SSIButton_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // A new collection is assigned each time instead of modifying the existing one, so the
            // property change is raised and bindings pick up the new value.
            StrokeDashArray = new DoubleCollection { (ActualWidth + ActualHeight) * 0.5d };

            WidthAndHeightCombined = ActualWidth + ActualHeight;
        }
        /// <summary>
        /// Sets the focus on the control.
        /// </summary>
        public void GainFocus()
        {
            // Focus is requested only when the control allows it.
            if (Focusable)
            {
                Focus();
            }
        }

        /// <summary>
        /// Method called when the Theme property changes. Used to update the style.
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Style keys come from the runtime type name, so a subclass needs its own keyed
            // styles.
            var light = Application.Current.TryFindResource($"{sender.GetType().Name}.Light") as Style;
            var dark = Application.Current.TryFindResource($"{sender.GetType().Name}.Dark") as Style;
            var black = Application.Current.TryFindResource($"{sender.GetType().Name}.Black") as Style;

            SSIButton control = sender as SSIButton;

            // A style is applied only when its resource is found; otherwise, or for a theme
            // matching no branch, the current Style stays.
            if ((control.Theme == Theme_e.Light || control.Theme == Theme_e.MacLight) && light != null)
            {
                control.Style = light;
            }
            else if ((control.Theme == Theme_e.Dark || control.Theme == Theme_e.MacDark) && dark != null)
            {
                control.Style = dark;
            }
            else if ((control.Theme == Theme_e.Black || control.Theme == Theme_e.MacBlack) && black != null)
            {
                control.Style = black;
            }
            else if ((control.Theme == Theme_e.MacVIP || control.Theme == Theme_e.OfficeVIP) && light != null)
            {
                control.Style = light;
            }
        }
    }
}
