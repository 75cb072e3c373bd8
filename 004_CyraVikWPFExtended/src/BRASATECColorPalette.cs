using System.Windows.Media;

namespace CyraVik.WPF.Extended
{
    /// <summary>
    /// A named colour of the colour picker's palettes.
    /// </summary>
    public class BRASATECColor
    {
        public string Name { get; set; }
        public SolidColorBrush Value { get; set; }

        /// <summary>Office RGB value: red in the low byte, then green, then blue.</summary>
        public int RGB => Value == null ? 0 : Value.Color.R | Value.Color.G << 8 | Value.Color.B << 16;
    }

    /// <summary>
    /// One palette of the colour picker: its main colour and the tints/shades built from it.
    /// </summary>
    public class BRASATECColorPalette
    {
        public BRASATECColor MainColor { get; set; }
        public BRASATECColor[] Palette { get; set; }
    }
}
