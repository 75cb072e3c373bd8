/*
 * Converts a hex color string into the integer color form used by Project, with red in the low
 * byte.
 */
using System;
using System.Windows.Media;

namespace MSProjectUtilities
{
    public class MSPColorService
    {
        public MSPColorService()
        {
        }

        public static int GetMSPColorIntFromHex(string hexCode)
        {
            BrushConverter converter = new BrushConverter();
            SolidColorBrush brush = (SolidColorBrush)converter.ConvertFrom(hexCode);
            // Red, green, blue and a zero byte are read as one int. On a little-endian machine,
            // #FF8000 gives bytes 255,128,0,0, which read as 33023.
            return BitConverter.ToInt32(new byte[] { brush.Color.R, brush.Color.G, brush.Color.B, 0 }, 0);
        }
    }
}
