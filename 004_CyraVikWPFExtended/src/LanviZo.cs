/*
 * Builds a colour picker entirely in code, with a bordered swatch strip above a wrap panel of
 * buttons. A change to Palettes rebuilds every button from scratch. A click writes that button's
 * colour into CurrentColor, and its change callback repaints the swatch.
 */
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// Colour picker: a swatch of CurrentColor above one button per colour of Palettes (main colour,
    /// then its tints and shades); clicking a button makes its colour CurrentColor.
    /// </summary>
    public class LanviZo : UserControl
    {
        /// <summary>
        /// A null colour clears the swatch background.
        /// </summary>
        public static readonly DependencyProperty CurrentColorProperty = DependencyProperty.Register("CurrentColor", typeof(BRASATECColor), typeof(LanviZo), new PropertyMetadata(null, (d, e) => ((LanviZo)d).current.Background = ((BRASATECColor)e.NewValue)?.Value));

        private readonly Border current = new Border { Height = 16, BorderThickness = new Thickness(1), BorderBrush = Brushes.Gray };
        private readonly WrapPanel swatches = new WrapPanel();

        public LanviZo()
        {
            Content = new StackPanel { Children = { current, swatches } };
            // Only adding, removing or replacing palettes triggers a rebuild. Editing a palette's
            // MainColor or Palette after it is added does not.
            Palettes.CollectionChanged += (s, e) =>
            {
                swatches.Children.Clear();
                // Each palette gives its MainColor, then its Palette entries. A null Palette
                // counts as empty and null colours are skipped, so two palettes of 1+5 colours
                // make 12 buttons.
                foreach (var color in Palettes.SelectMany(p => new[] { p.MainColor }.Concat(p.Palette ?? new BRASATECColor[0])).Where(c => c != null))
                {
                    var button = new Button { Width = 14, Height = 14, Margin = new Thickness(1), Background = color.Value, ToolTip = color.Name };
                    // The handler captures this iteration's color, so each button sets its own
                    // colour.
                    button.Click += (o, a) => CurrentColor = color;
                    swatches.Children.Add(button);
                }
            };
        }

        public BRASATECColor CurrentColor
        {
            get { return (BRASATECColor)GetValue(CurrentColorProperty); }
            set { SetValue(CurrentColorProperty, value); }
        }

        public ObservableCollection<BRASATECColorPalette> Palettes { get; } = new ObservableCollection<BRASATECColorPalette>();
    }
}
