/*
 * A repeat button that derives its Theme from the Office application version at initialization and
 * swaps its Style whenever Theme changes. It also keeps two size-derived dependency properties: a
 * one-entry dash array holding half of width plus height, and width plus height itself. Both are
 * first set from Width and Height, then refreshed from the actual size on every SizeChanged.
 * GainFocus gives focus only when the button is focusable.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;

namespace CyraVik.WPF.Extended
{
    public class BRASATECRepeatButton : RepeatButton, ISSIControl, IFocusable
    {
        public static readonly DependencyProperty Windows11StyleProperty =
            DependencyProperty.Register(
            "Windows11Style",
            typeof(bool),
            typeof(BRASATECRepeatButton),
            new PropertyMetadata(true)
        );
        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty); 
            set => SetValue(Windows11StyleProperty, value);
        }
        
        public static readonly DependencyProperty EnableHolidaysColorsProperty =
            DependencyProperty.Register(
            "EnableHolidaysColors",
            typeof(bool),
            typeof(BRASATECRepeatButton),
            new PropertyMetadata(false)
        );

        public bool EnableHolidaysColors
        {
            get => (bool)GetValue(EnableHolidaysColorsProperty);
            set => SetValue(EnableHolidaysColorsProperty, value);
        }

        /// <summary>
        /// The default DoubleCollection is created once in the metadata and shared by all instances
        /// until OnInitialized gives each button its own collection.
        /// </summary>
        public static readonly DependencyProperty StrokeDashArrayProperty =
            DependencyProperty.Register(
                "StrokeDashArray",
                typeof(DoubleCollection),
                typeof(BRASATECRepeatButton),
                new PropertyMetadata(new DoubleCollection())
                );

        public DoubleCollection StrokeDashArray
        {
            get => (DoubleCollection)GetValue(StrokeDashArrayProperty);
            set => SetValue(StrokeDashArrayProperty, value);
        }

        /// <summary>
        /// The value is null until OnInitialized, and afterwards it is width plus height, so 40 x
        /// 24 gives 64.
        /// </summary>
        public static readonly DependencyProperty WidthAndHeightCombinedProperty =
            DependencyProperty.Register(
                "WidthAndHeightCombined",
                typeof(double?),
                typeof(BRASATECRepeatButton),
                new PropertyMetadata(null)
                );

        public double? WidthAndHeightCombined
        {
            get => (double?)GetValue(WidthAndHeightCombinedProperty);
            set => SetValue(WidthAndHeightCombinedProperty, value);
        }

        public static readonly DependencyProperty AnimationVisibilityProperty =
            DependencyProperty.Register(
                "AnimationVisibility",
                typeof(Visibility),
                typeof(BRASATECRepeatButton),
                new PropertyMetadata(Visibility.Collapsed)
                );

        public Visibility AnimationVisibility
        {
            get => (Visibility)GetValue(AnimationVisibilityProperty);
            set => SetValue(AnimationVisibilityProperty, value);
        }

        public static readonly DependencyProperty ThemeProperty =
            DependencyProperty.Register(
            "Theme",
            typeof(Theme_e),
            typeof(BRASATECRepeatButton),
            new PropertyMetadata(Theme_e.Follow_Application, OnThemePropertyChanged)
        );
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty); 
            set => SetValue(ThemeProperty, value);
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            // This runs after markup-set properties, so a Theme set in XAML is overwritten
            // whenever it differs from the derived theme, and that change triggers
            // OnThemePropertyChanged.
            Theme_e refreshedTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if(Theme != refreshedTheme)
            {
                Theme = refreshedTheme;
            }

            // Removing the handler before adding it keeps a single subscription if OnInitialized
            // runs more than once.
            SizeChanged -= BRASATECRepeatButton_SizeChanged;
            SizeChanged += BRASATECRepeatButton_SizeChanged;

            // Width and Height are NaN unless set explicitly, so both derived values start as NaN
            // and become numbers at the first SizeChanged. For 40 x 24, the dash entry is (40 +
            // 24) * 0.5 = 32.
            StrokeDashArray = new System.Windows.Media.DoubleCollection() {  (Width + Height) * 0.5};

            WidthAndHeightCombined = Width + Height;
        }
        private void BRASATECRepeatButton_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // ActualWidth and ActualHeight reflect layout. The collection is replaced rather than
            // edited in place, so the dependency property value actually changes.
            StrokeDashArray = new System.Windows.Media.DoubleCollection() { (ActualWidth + ActualHeight) * 0.5 };

            WidthAndHeightCombined = ActualWidth + ActualHeight;
        }
       
        public void GainFocus()
        {
            // A non-focusable button is left as is, and the call does nothing.
            if (Focusable)
                Focus();
        }
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Keys are the runtime type name plus .Light, .Dark or .Black, and a missing resource
            // keeps the current Style.
            var lightStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            var darkStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            var blackStyle = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;
            var ctrl = sender as BRASATECRepeatButton;
            
                // Light, Office_2013, Office_2010 and Colorful all use the light style.
                // Follow_Application matches no branch, so the style is left untouched.
                if ((ctrl as ISSIControl).Theme == Theme_e.Light || (ctrl as ISSIControl).Theme == Theme_e.Office_2013)
                {
                    if (lightStyle != null) { ctrl.Style = lightStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Dark)
                {
                    if (darkStyle != null) { ctrl.Style = darkStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Black)
                {
                    if (blackStyle != null) { ctrl.Style = blackStyle; }
                }
                else if ((ctrl as ISSIControl).Theme == Theme_e.Office_2010 || (ctrl as ISSIControl).Theme == Theme_e.Colorful)
                {
                    if (lightStyle != null) { ctrl.Style = lightStyle; }
                }

        }

    }
}
