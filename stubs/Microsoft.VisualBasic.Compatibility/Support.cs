// Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (the VB6 compatibility library),
// with the members the upgraded forms call: twips/pixel conversion, VB6 Format, font changes.
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public enum RasterOpConstants { vbCopyPen = 13 }

    [StandardModule]
    public static class Support
    {
        // VB6 measured in twips: 1440 to the inch, on a screen of 96 pixels to the inch.
        private const double TwipsPerPixel = 1440.0 / 96.0;

        public static double PixelsToTwipsX(double x) { return x * TwipsPerPixel; }
        public static double PixelsToTwipsY(double y) { return y * TwipsPerPixel; }
        public static double TwipsToPixelsX(double x) { return x / TwipsPerPixel; }
        public static double TwipsToPixelsY(double y) { return y / TwipsPerPixel; }

        // User scale units to pixels, as a VB6 ScaleLeft/ScaleWidth pair maps them.
        public static double ToPixelsUserX(double userX, double scaleLeft, double scaleWidth, double pixelWidth)
        {
            return (userX - scaleLeft) * pixelWidth / scaleWidth;
        }

        public static double ToPixelsUserY(double userY, double scaleTop, double scaleHeight, double pixelHeight)
        {
            return (userY - scaleTop) * pixelHeight / scaleHeight;
        }

        // VB6 Format coerces numeric text to a number before a numeric style is applied; other text
        // comes back as it was.
        public static string Format(object expression, string style = "",
            FirstDayOfWeek dayOfWeek = FirstDayOfWeek.Sunday, FirstWeekOfYear weekOfYear = FirstWeekOfYear.Jan1)
        {
            if (expression is string s && s.Length > 0)
            {
                if (!Information.IsNumeric(s)) return s;
                expression = Conversions.ToDouble(s);
            }
            return Strings.Format(expression, style);
        }

        public static Font FontChangeSize(Font font, float size) { return new Font(font.FontFamily, size, font.Style, font.Unit); }
        public static Font FontChangeBold(Font font, bool bold) { return ChangeStyle(font, FontStyle.Bold, bold); }
        public static Font FontChangeUnderline(Font font, bool underline) { return ChangeStyle(font, FontStyle.Underline, underline); }

        public static Font FontChangeName(Font font, string name)
        {
            return new Font(name, font.Size, font.Style, font.Unit);
        }

        private static Font ChangeStyle(Font font, FontStyle flag, bool on)
        {
            return new Font(font, on ? font.Style | flag : font.Style & ~flag);
        }

        public static string GetItemString(ListControl list, int index)
        {
            var combo = list as ComboBox;
            object item = combo != null ? combo.Items[index] : ((ListBox)list).Items[index];
            return list.GetItemText(item);
        }
    }
}
