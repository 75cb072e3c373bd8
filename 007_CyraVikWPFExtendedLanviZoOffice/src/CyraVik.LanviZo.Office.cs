/*
 * Builds colour palettes from an Office theme colour. It unpacks the colour's integer RGB into a
 * WPF brush for the main colour, then fills the palette with lighter tints and/or darker shades,
 * as chosen by PaletteColorType. MockThemeColor packs a WPF brush into a ThemeColorMock, so a
 * plain brush can take the same path. The static factor arrays are read front to back, so their
 * order sets the palette order.
 */
namespace CyraVik.WPF.Extended.LanviZoOffice {
    using Microsoft.Office.Core;
    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Media;
    
    
    public static class Helper {
        
        /// <summary>
        /// Each tint factor moves every channel that fraction of the way toward 255, so 0.8 gives
        /// the lightest entry first.
        /// </summary>
        private static double[] tints = new double[] {
                0.8,
                0.6,
                0.4};
        
        private static double[] tintsForDark = new double[] {
                0.5,
                0.35,
                0.25,
                0.15,
                0.05};
        
        /// <summary>
        /// Each shade factor multiplies every channel, so 0.75 keeps three quarters of the
        /// brightness.
        /// </summary>
        private static double[] shades = new double[] {
                0.75,
                0.5};
        
        private static double[] shadesForLight = new double[] {
                0.95,
                0.85,
                0.75,
                0.65,
                0.5};
        
        public static ThemeColor MockThemeColor(SolidColorBrush c) {
            ThemeColorMock result = new ThemeColorMock();
            result.RGB = RGBtoInt(c.Color.R, c.Color.G, c.Color.B);
            return result;
        }
        
        private static int RGBtoInt(int r, int g, int b) {
            // Red goes in the low byte, green in the next and blue in the third. For example,
            // r=255, g=0, b=0 gives 255. GetPaletteFromOfficeColor relies on this layout when it
            // unpacks the value.
            return ((r | (g << 8)) | (b << 16));
        }
        
        public static BRASATECColorPalette GetPaletteFromOfficeColor(ThemeColor officeColor, PaletteColorType type) {
            BRASATECColorPalette palette = null;
            palette = new BRASATECColorPalette();
            BRASATECColor themeMainColor = new BRASATECColor();
            // On little-endian machines, GetBytes returns the low byte first, so rgb[0] is red and
            // the fourth byte is ignored.
            byte[] rgb = BitConverter.GetBytes(officeColor.RGB);
            Color c = Color.FromRgb(rgb[0], rgb[1], rgb[2]);
            themeMainColor.Value = new SolidColorBrush(c);
            themeMainColor.Name = c.ToString();
            palette.MainColor = themeMainColor;
            List<BRASATECColor> colors = new List<BRASATECColor>();
            // Generic yields three tints then two shades, five entries in all. Unknown, or any
            // unlisted value, matches no case, so Palette is never assigned and only MainColor is
            // set.
            switch (type) {
                case PaletteColorType.Generic:
                    for (int iTint = 0; (iTint < tints.Length); iTint = (iTint + 1)) {
                        colors.Add(TintColor(tints[iTint], themeMainColor));
                    }
                    for (int iShade = 0; (iShade < shades.Length); iShade = (iShade + 1)) {
                        colors.Add(ShadeColor(shades[iShade], themeMainColor));
                    }
                    palette.Palette = colors.ToArray();
                    break;
                case PaletteColorType.Dark:
                    for (int iTint = 0; (iTint < tintsForDark.Length); iTint = (iTint + 1)) {
                        colors.Add(TintColor(tintsForDark[iTint], themeMainColor));
                    }
                    palette.Palette = colors.ToArray();
                    break;
                case PaletteColorType.Light:
                    for (int iShade = 0; (iShade < shadesForLight.Length); iShade = (iShade + 1)) {
                        colors.Add(ShadeColor(shadesForLight[iShade], themeMainColor));
                    }
                    palette.Palette = colors.ToArray();
                    break;
            }
            return palette;
        }
        
        private static BRASATECColor TintColor(double tint, BRASATECColor sourceColor) {
            byte[] toTint = new byte[] {
                    sourceColor.Value.Color.R,
                    sourceColor.Value.Color.G,
                    sourceColor.Value.Color.B};
            for (int i = 0; (i < toTint.Length); i = (i + 1)) {
                // Adding a fraction of the gap to 255 keeps the result within 0 to 255 for factors
                // up to 1. For example, a channel of 100 at tint 0.4 becomes 100 + 155 × 0.4 =
                // 162, and the cast truncates any fraction.
                toTint[i] = ((byte)(toTint[i] + ((255 - toTint[i]) * tint)));
            }
            Color tintedColor = Color.FromRgb(toTint[0], toTint[1], toTint[2]);
            return new BRASATECColor {
                Value = new SolidColorBrush(tintedColor),
                Name = tintedColor.ToString()};
        }
        
        private static BRASATECColor ShadeColor(double shade, BRASATECColor sourceColor) {
            // Factors no greater than 1 keep the product in byte range. For example, a channel of
            // 200 at shade 0.75 becomes 150, and the cast truncates rather than rounds.
            byte shadedR = ((byte)((sourceColor.Value.Color.R * shade)));
            byte shadedG = ((byte)((sourceColor.Value.Color.G * shade)));
            byte shadedB = ((byte)((sourceColor.Value.Color.B * shade)));
            SolidColorBrush shadedColor = new SolidColorBrush(Color.FromRgb(shadedR, shadedG, shadedB));
            return new BRASATECColor {
                Value = shadedColor,
                Name = shadedColor.ToString()};
        }
    }
    
    /// <summary>
    /// Only RGB holds data. Every other member throws NotImplementedException, so code given this
    /// object should read RGB alone.
    /// </summary>
    internal class ThemeColorMock : ThemeColor, _IMsoDispObj {
        
        public object Application {
            get {
                throw new System.NotImplementedException();
            }
        }
        
        public int Creator {
            get {
                throw new System.NotImplementedException();
            }
        }
        
        public int RGB {
            get;
            set;
        }
        
        public object Parent {
            get {
                throw new System.NotImplementedException();
            }
        }
        
        public MsoThemeColorSchemeIndex ThemeColorSchemeIndex {
            get {
                throw new System.NotImplementedException();
            }
        }
    }
    
    public enum PaletteColorType {
        
        Unknown = 0,
        
        Generic = 1,
        
        Dark = 2,
        
        Light = 3,
    }
}
