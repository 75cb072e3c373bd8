using CyraVik.WPF.Core;
using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// A TextBlock meant for use with CyraVik
    /// Allows for themeding and making a string
    /// into a hyperlink.
    /// </summary>
    public class BRASATECTextBlock : TextBlock, ISSIControl
    {
        /// <summary>
        /// The is hyperlink property
        /// </summary>
        public static readonly DependencyProperty IsHyperlinkProperty =
            DependencyProperty.Register("IsHyperlink", typeof(bool), typeof(BRASATECTextBlock), new PropertyMetadata(false, new PropertyChangedCallback(IsHyperlinkPropertyChanged)));

        /// <summary>
        /// The override style property
        /// </summary>
        public static readonly DependencyProperty OverrideStyleProperty =
            DependencyProperty.Register("OverrideStyle", typeof(bool), typeof(BRASATECTextBlock), new PropertyMetadata(false));

        /// <summary>
        /// The override style when theme is property
        /// </summary>
        public static readonly DependencyProperty OverrideStyleWhenThemeIsProperty =
            DependencyProperty.Register("OverrideStyleWhenThemeIs", typeof(Theme_e), typeof(BRASATECTextBlock), new PropertyMetadata(Theme_e.Light));

        /// <summary>
        /// The overriding style property
        /// </summary>
        public static readonly DependencyProperty OverridingStyleProperty =
            DependencyProperty.Register("OverridingStyle", typeof(Style), typeof(BRASATECTextBlock), new PropertyMetadata(null));

        /// <summary>
        /// The theme property
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e),
            typeof(BRASATECTextBlock), new PropertyMetadata(Theme_e.Default, new PropertyChangedCallback(OnThemePropertyChanged)));

        /// <summary>
        /// The windows 11 style property
        /// </summary>
        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(bool),
            typeof(BRASATECTextBlock), new PropertyMetadata(true));

        /// <summary>
        /// The parent tool tip
        /// </summary>
        private ToolTip parentToolTip;

        /// <summary>
        /// The current theme
        /// </summary>
        private static Theme_e _currentTheme = Theme_e.Default;

        /// <summary>
        /// Gets or sets a value indicating whether [windows11 style].
        /// </summary>
        /// <value><c>true</c> if [windows11 style]; otherwise, <c>false</c>.</value>
        public bool Windows11Style
        {
            get => (bool)GetValue(Windows11StyleProperty);
            set => SetValue(Windows11StyleProperty, value);
        }

        /// <summary>
        /// Called when [is hyperlink property changed].
        /// </summary>
        /// <param name="d">The d.</param>
        /// <param name="e">The e.</param>
        private static void IsHyperlinkPropertyChanged(DependencyObject d, System.Windows.DependencyPropertyChangedEventArgs e)
        {
            BRASATECTextBlock me = d as BRASATECTextBlock;

            // Setting IsHyperlink to false removes every text decoration, including any set
            // independently.
            if (me.IsHyperlink)
            {
                me.TextDecorations = System.Windows.TextDecorations.Underline;
            }
            else
            {
                me.TextDecorations = null;
            }
        }

        /// <summary>
        /// Called when the theme is changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        private static void OnThemePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // No ".Black" style is looked up; Black shares the Dark style for text blocks.
            Style sL = Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style;
            Style sD = Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style;

            // BRASATECTextBlock.Dark
            // BRASATECTextBlock.Light

            BRASATECTextBlock ss = sender as BRASATECTextBlock;

            if (ss.Theme == Theme_e.Light || ss.Theme == Theme_e.Office_2015)
            {
                if (sL != null)
                {
                    ss.Style = sL;
                }
            }

            else if (ss.Theme == Theme_e.Dark || ss.Theme == Theme_e.Black)
            {
                if (sD != null)
                {
                    ss.Style = sD;
                }
            }

            else if (ss.Theme == Theme_e.Office_2019 || ss.Theme == Theme_e.O365Enterprise)
            {
                if (sL != null)
                {
                    ss.Style = sL;
                }
            }

            // The override runs last so it replaces whatever theme style was chosen above, but
            // only for the one theme named in OverrideStyleWhenThemeIs and only when a style is
            // supplied.
            if (ss.OverrideStyle && ss.Theme == ss.OverrideStyleWhenThemeIs && ss.OverridingStyle != null)
            {
                ss.Style = ss.OverridingStyle;
            }
        }

        /// <summary>
        /// Raises the <see cref="FrameworkElement.Initialized" /> event. This method is invoked whenever <see cref="FrameworkElement.IsInitialized" /> is set to true internally.
        /// </summary>
        /// <param name="e">The <see cref="RoutedEventArgs" /> that contains the event data.</param>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);

            Theme_e ofdv = SSIOfficeThemeManager.GetThemeFromOfficeVersion(Extension.GetOfficeApplicationVersion());
            if (Theme != ofdv)
            {
                Theme = ofdv;
            }
        }



        /// <summary>
        /// Finds the tool tip parent
        /// </summary>
        /// <param name="child">The child.</param>
        /// <returns>ToolTip.</returns>
        private ToolTip GetToolTipParent(BRASATECTextBlock child)
        {
            // Walks up the visual tree starting from the element itself and returns the first
            // ToolTip found, or null if there is none.
            for (DependencyObject obj = child; obj != null; obj = VisualTreeHelper.GetParent(obj))
            {
                if (obj is ToolTip)
                {
                    return (ToolTip)obj;
                }
            }

            return null;
        }

        /// <summary>
        /// The isparent tooltip
        /// </summary>
        private bool isparentTooltip = true;

        /// <summary>
        /// Initializes a new instance of the <see cref="BRASATECTextBlock"/> class.
        /// </summary>
        public BRASATECTextBlock()
        {
            // Only the foreground changes on click; no navigation happens here.
            this.MouseLeftButtonDown += BRASATECTextBlock_MouseLeftButtonDown;
        }

        /// <summary>
        /// Attaches this instance.
        /// </summary>
        public void Attach()
        {
        }

        /// <summary>
        /// Handles the MouseLeftButtonDown event of the BRASATECTextBlock control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="MouseButtonEventArgs"/> instance containing the event data.</param>
        private void BRASATECTextBlock_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            BRASATECTextBlock stb = sender as BRASATECTextBlock;
            if (stb.IsHyperlink)
            {
                Brush b = null;
                switch (stb.Theme)
                {
                    // Default has no clicked colour, so the foreground is left unchanged.
                    case Theme_e.Default: break;
                    case Theme_e.Light:
                        b = Application.Current.TryFindResource("BRASATECTextBlock.Clicked.Foreground.Light") as Brush;
                        if (b != null)
                        {
                            stb.Foreground = b;
                        }
                        break;

                    case Theme_e.Black:
                        b = Application.Current.TryFindResource("BRASATECTextBlock.Clicked.Foreground.Black") as Brush;
                        if (b != null)
                        {
                            stb.Foreground = b;
                        }
                        break;

                    // Office_2015, Office_2019 and O365Enterprise use the Dark clicked brush here,
                    // even though their normal style is Light.
                    case Theme_e.Office_2015:
                    case Theme_e.Dark:
                    case Theme_e.Office_2019:
                    case Theme_e.O365Enterprise:
                        b = Application.Current.TryFindResource("BRASATECTextBlock.Clicked.Foreground.Dark") as Brush;
                        if (b != null)
                        {
                            stb.Foreground = b;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is hyperlink.
        /// </summary>
        /// <value><c>true</c> if this instance is hyperlink; otherwise, <c>false</c>.</value>
        public bool IsHyperlink
        {
            get
            {
                return (bool)this.GetValue(IsHyperlinkProperty);
            }
            set
            {
                this.SetValue(IsHyperlinkProperty, value);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [override style].
        /// </summary>
        /// <value><c>true</c> if [override style]; otherwise, <c>false</c>.</value>
        public bool OverrideStyle
        {
            get { return (bool)this.GetValue(OverrideStyleProperty); }
            set { this.SetValue(OverrideStyleProperty, value); }
        }

        /// <summary>
        /// Gets or sets the override style when theme is.
        /// </summary>
        /// <value>The override style when theme is.</value>
        public Theme_e OverrideStyleWhenThemeIs
        {
            get { return (Theme_e)this.GetValue(OverrideStyleWhenThemeIsProperty); }
            set { this.SetValue(OverrideStyleWhenThemeIsProperty, value); }
        }

        /// <summary>
        /// Gets or sets the overriding style.
        /// </summary>
        /// <value>The overriding style.</value>
        public Style OverridingStyle
        {
            get { return (Style)this.GetValue(OverridingStyleProperty); }
            set { this.SetValue(OverridingStyleProperty, value); }
        }

        /// <summary>
        /// Gets or sets the theme.
        /// </summary>
        /// <value>The theme.</value>
        public Theme_e Theme
        {
            get => (Theme_e)GetValue(ThemeProperty);
            set => SetValue(ThemeProperty, value);
        }
    }
}
