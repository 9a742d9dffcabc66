// Stand-in for the map add-on's utility library (Autodesk.Gis.Utility): DataConversion, numbers
// typed in the user's locale read as doubles (NaN when the text is no number) and doubles written
// in the invariant form; colours as the style documents write them (AARRGGBB hexadecimal, with or without
// 0x; six digits are opaque).
using System.Drawing;
using System.Globalization;

namespace Autodesk.Gis.Utility
{
    public static class DataConversion
    {
        public static double LocaleSpecificStringToDouble(string text)
        {
            double value;
            return double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out value) ? value : double.NaN;
        }

        public static string DoubleToLocaleIndependentString(double value)
        {
            return value.ToString("R", CultureInfo.InvariantCulture);
        }

        /// <summary>The colour a style value writes; Color.Empty when it is none (an expression, a parameter, empty).</summary>
        public static Color StringToColor(string text)
        {
            string hex = (text ?? "").Trim();
            if (hex.StartsWith("0x", System.StringComparison.OrdinalIgnoreCase))
                hex = hex.Substring(2);
            uint argb;
            if ((hex.Length != 8 && hex.Length != 6) || !uint.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
                return Color.Empty;
            if (hex.Length == 6)
                argb |= 0xff000000;
            return Color.FromArgb((int)argb);
        }

        public static string ColorToString(Color color)
        {
            return string.Format(CultureInfo.InvariantCulture, "0x{0:X2}{1:X2}{2:X2}{3:X2}", color.A, color.R, color.G, color.B);
        }
    }
}
