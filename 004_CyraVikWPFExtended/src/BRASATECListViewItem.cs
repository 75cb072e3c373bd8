/*
 * A ListViewItem container whose Style follows its Theme property. Each change of Theme looks up
 * light, dark and black styles in application resources and assigns the one the new theme maps to.
 * Initialization only defers to the base class, so the style changes only when Theme is set from
 * outside.
 */
#region Using

using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;

using CyraVik.WPF.Extended.Office;
using CyraVik.WPF.Extensions;
using CyraVik.WPF.Core;


#endregion

namespace CyraVik.WPF.Extended
{
    public class BRASATECListViewItem : ListViewItem, ISSIControl
    {
        #region Dependency Properties

        public static readonly DependencyProperty Windows11StyleProperty = DependencyProperty.Register("Windows11Style", typeof(Boolean), typeof(BRASATECListViewItem), new PropertyMetadata(true));

        public bool Windows11Style
        {
            get { return (bool)GetValue(BRASATECListViewItem.Windows11StyleProperty); }
            set
            {
                SetValue(BRASATECListViewItem.Windows11StyleProperty, value);
            }
        }

        /// <summary>
        /// The default, Office, has no branch in the callback, and the callback runs only on a
        /// change. An item never assigned a Theme keeps its original Style.
        /// </summary>
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register("Theme", typeof(Theme_e), typeof(BRASATECListViewItem), new PropertyMetadata(Theme_e.Office, new PropertyChangedCallback(OnThemePropertyChanged)));

        public Theme_e Theme
        {
            get { return (Theme_e)GetValue(BRASATECListViewItem.ThemeProperty); }
            set
            {
                SetValue(BRASATECListViewItem.ThemeProperty, value);
            }
        }

        /// <summary>
        /// Keys are built from the runtime type name, for example "BRASATECListViewItem.Dark".
        /// </summary>
        private static void OnThemePropertyChanged(System.Windows.DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            var light = (Application.Current.TryFindResource(sender.GetType().Name + ".Light") as Style);
            var dark = (Application.Current.TryFindResource(sender.GetType().Name + ".Dark") as Style);
            var black = (Application.Current.TryFindResource(sender.GetType().Name + ".Black") as Style);

            var OBJ = sender as BRASATECListViewItem;

            // Default, Light and Custom pick the light style, SemiDark and VeryDark the dark one,
            // and Blackout the black one. A null lookup or an unmapped theme leaves Style as it
            // was.
            switch (OBJ.Theme)
            {
                case Theme_e.Default:
                case Theme_e.Light:
                case Theme_e.Custom:
                    if (light != null)
                    {
                        OBJ.Style = light;
                    }
                    break;
                case Theme_e.SemiDark:
                case Theme_e.VeryDark:
                    if (dark != null)
                    {
                        OBJ.Style = dark;
                    }
                    break;
                case Theme_e.Blackout:
                    if (black != null)
                    {
                        OBJ.Style = black;
                    }
                    break;
                default:
                    break;
            }
        }

        #endregion


        /// <summary>
        /// No theme is derived at initialization, so Theme stays Office until something assigns it.
        /// </summary>
        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
        }
    }
}
