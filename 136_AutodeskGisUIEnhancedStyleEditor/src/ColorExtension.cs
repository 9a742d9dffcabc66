/*
 * Converts a colour from either the WinForms or the WPF colour type into the symbol definition
 * text, through one shared formatter.
 */
using System.Globalization;

namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    /// <summary>
    /// Colours written as symbol definitions hold them: "0xAARRGGBB".
    /// </summary>
    public static class ColorExtension
    {
        public static string ToHexString(System.Drawing.Color color)
        {
            return ToHexString(color.A, color.R, color.G, color.B);
        }

        public static string ToHexString(System.Windows.Media.Color color)
        {
            return ToHexString(color.A, color.R, color.G, color.B);
        }

        private static string ToHexString(byte a, byte r, byte g, byte b)
        {
            // Each byte becomes two upper-case hex digits, alpha first, with the invariant
            // culture; opaque red (255, 255, 0, 0) gives "0xFFFF0000".
            return string.Format(CultureInfo.InvariantCulture, "0x{0:X2}{1:X2}{2:X2}{3:X2}", a, r, g, b);
        }
    }
}
