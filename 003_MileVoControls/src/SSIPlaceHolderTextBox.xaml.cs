/*
 * Wraps an inner text box, ContentSource, with a placeholder element that is shown whenever the
 * box holds no visible text. It also picks a light, dark or black look from the Office theme. Text
 * and focus changes on the inner box drive the placeholder's visibility through handlers that
 * share the same emptiness test. At initialization the Theme property is set from the Office
 * version. Its change callback then looks up named styles in application resources and applies
 * them to both the control and the inner box.
 */
using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace MileVo.Controls
{
    /// <summary>
    /// Logique d'interaction pour SSIPlaceHolderTextBox.xaml
    /// </summary>
    public partial class SSIPlaceHolderTextBox : UserControl, ISSIControl
    {
        #region DependencyProperty

        public static readonly DependencyProperty PlaceHolderTextForegroundProperty = DependencyProperty.Register("PlaceHolderTextForeground", typeof(SolidColorBrush), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(Brushes.Transparent));

        public static readonly DependencyProperty PlaceHolderTextProperty = DependencyProperty.Register("PlaceHolderText", typeof(String), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(null));

        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(String), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(null));

        public static readonly DependencyProperty HorizontalScrollBarVisibilityProperty = DependencyProperty.Register("HorizontalScrollBarVisibility", typeof(ScrollBarVisibility), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(ScrollBarVisibility.Auto));

        public static readonly DependencyProperty TextWrappingProperty = DependencyProperty.Register("TextWrapping", typeof(TextWrapping), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(TextWrapping.NoWrap));

        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(true));

        /// <summary>
        /// Starts as Undefined so that the first real theme assigned in OnInitialized counts as a
        /// change and runs OnThemePropertyChanged, since WPF calls the callback only when the value
        /// actually differs.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(SSIPlaceHolderTextBox), new PropertyMetadata(Theme_e.Undefined, new PropertyChangedCallback(OnThemePropertyChanged)));


        #endregion
     
        public SSIPlaceHolderTextBox()
        {
            InitializeComponent();

            // Handlers are attached after InitializeComponent because ContentSource exists only
            // once the XAML has been loaded.
            this.ContentSource.TextChanged +=new TextChangedEventHandler(ContentSource_TextChanged);

            this.ContentSource.GotFocus +=new RoutedEventHandler(ContentSource_GotFocus);
            this.ContentSource.LostFocus +=new RoutedEventHandler(ContentSource_LostFocus);

            this.ContentSource.IsKeyboardFocusedChanged +=new DependencyPropertyChangedEventHandler(ContentSource_IsKeyboardFocusedChanged);
        }

        private void ContentSource_IsKeyboardFocusedChanged(object sender, DependencyPropertyChangedEventArgs e)
        {

        }

        /// <summary>
        /// On leaving the box the placeholder comes back only if the text is null, empty or
        /// whitespace, so a box holding "   " still shows the hint.
        /// </summary>
        private void ContentSource_LostFocus(object sender, RoutedEventArgs e)
        {
            if (String.IsNullOrWhiteSpace(this.ContentSource.Text))
            {
                this.PlaceHolder.Visibility = Visibility.Visible;
            }
            else
            {
                this.PlaceHolder.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Hides the placeholder on focus whatever the content, so an empty box shows no hint while
        /// the user is in it.
        /// </summary>
        private void ContentSource_GotFocus(object sender, RoutedEventArgs e)
        {
            this.PlaceHolder.Visibility = Visibility.Hidden;
        }

        /// <summary>
        /// Runs on every edit, focused or not. Deleting the last character while focused makes the
        /// placeholder visible again, undoing the hiding done in ContentSource_GotFocus, and text
        /// set from code updates it too.
        /// </summary>
        private void ContentSource_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (String.IsNullOrWhiteSpace(this.ContentSource.Text))
            {
                this.PlaceHolder.Visibility = Visibility.Visible;
            }
            else
            {
                this.PlaceHolder.Visibility = Visibility.Hidden;
            }
        }

        public SolidColorBrush PlaceHolderTextForeground
        {
            get { return (SolidColorBrush)GetValue(PlaceHolderTextForegroundProperty); }
            set { SetValue(PlaceHolderTextForegroundProperty, value); }
        }


        public String PlaceHolderText
        {
            get { return (String)GetValue(PlaceHolderTextProperty); }
            set { SetValue(PlaceHolderTextProperty, value); }
        }


        public String Text
        {
            get { return (String)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        public ScrollBarVisibility HorizontalScrollBarVisibility
        {
            get { return (ScrollBarVisibility)GetValue(HorizontalScrollBarVisibilityProperty); }
            set { SetValue(HorizontalScrollBarVisibilityProperty, value); }
        }

        public TextWrapping TextWrapping
        {
            get { return (TextWrapping)GetValue(TextWrappingProperty); }
            set { SetValue(TextWrappingProperty, value); }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);


            // Maps the Office application version to a theme. The comparison avoids a redundant
            // set, and if the mapped theme is Undefined no style is ever applied.
            Theme_e eTheme = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());

            if (this.Theme != eTheme)
            {
                this.Theme = eTheme;
            }
        }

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

        /// <summary>
        /// Looks up all six candidate styles on every change, though only one pair is used. Control
        /// style keys are the runtime type name plus ".Light", ".Dark" or ".Black", such as
        /// "SSIPlaceHolderTextBox.Light". Inner box keys are fixed, such as
        /// "SSIPlaceHolderTextBox.ContentSource.Light".
        /// </summary>
        public static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Style stContentSourceLight = Application.Current.TryFindResource("SSIPlaceHolderTextBox.ContentSource.Light") as Style;
            Style stContentSourceDark = Application.Current.TryFindResource("SSIPlaceHolderTextBox.ContentSource.Dark") as Style;
            Style stContentSourceBlack = Application.Current.TryFindResource("SSIPlaceHolderTextBox.ContentSource.Black") as Style;

            Style stControlLight = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style stControlDark = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;
            Style stControlBlack = Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style;

            SSIPlaceHolderTextBox thisControl = sender as SSIPlaceHolderTextBox;

            // Colorful and Light share the light styles. Only the control style's presence is
            // checked, so a missing control style leaves everything unchanged, while a missing
            // inner box style sets ContentSource.Style to null. Undefined and any other value
            // change nothing.
            if (thisControl.Theme == Theme_e.Colorful || thisControl.Theme == Theme_e.Light)
            {
                if (stControlLight != null)
                {
                    // Foreground is set as a local value, which in WPF outranks any Foreground
                    // setter in the style applied just after.
                    thisControl.Foreground = Brushes.Black;
                    thisControl.ContentSource.Style = stContentSourceLight;
                    thisControl.Style = stControlLight;
                }
            }
            else if (thisControl.Theme == Theme_e.Dark)
            {
                if (stControlDark != null)
                {
                    thisControl.Foreground = Brushes.Black;
                    thisControl.ContentSource.Style = stContentSourceDark;
                    thisControl.Style = stControlDark;
                }
            }
            else if (thisControl.Theme == Theme_e.Black)
            {
                if (stControlBlack != null)
                {
                    // The Black theme is the only branch that switches the foreground to white.
                    thisControl.Foreground = Brushes.White;
                    thisControl.ContentSource.Style = stContentSourceBlack;
                    thisControl.Style = stControlBlack;
                }
            }
        }
    }
}
