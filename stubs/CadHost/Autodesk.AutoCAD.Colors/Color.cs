// Stand-in for the CAD program's entity colour (Autodesk.AutoCAD.Colors.Color): a true colour or
// an index of the 256-colour palette (1 red ... 7 white, 10-249 hues in shades, 250-255 greys).
using System;

namespace Autodesk.AutoCAD.Colors
{
    /// <summary>
    /// Only the true-colour and palette methods exist in this stub; AutoCAD's ColorMethod also has
    /// ByLayer, ByBlock and other members.
    /// </summary>
    public enum ColorMethod { ByColor = 194, ByAci = 195 }

    [Serializable]
    public sealed class Color
    {
        private Color(System.Drawing.Color colorValue, ColorMethod method, short index)
        {
            ColorValue = colorValue;
            ColorMethod = method;
            ColorIndex = index;
        }

        public System.Drawing.Color ColorValue { get; private set; }

        public ColorMethod ColorMethod { get; private set; }

        public byte Red { get { return ColorValue.R; } }
        public byte Green { get { return ColorValue.G; } }
        public byte Blue { get { return ColorValue.B; } }

        /// <summary>The palette index (the nearest one for a true colour).</summary>
        public short ColorIndex { get; private set; }

        public static Color FromColor(System.Drawing.Color value) { return new Color(value, ColorMethod.ByColor, Nearest(value)); }

        public static Color FromRgb(byte red, byte green, byte blue) { return FromColor(System.Drawing.Color.FromArgb(red, green, blue)); }

        public static Color FromColorIndex(ColorMethod colorMethod, short colorIndex)
        {
            return new Color(colorIndex >= 1 && colorIndex <= 255 ? Palette(colorIndex) : System.Drawing.Color.White, colorMethod, colorIndex);
        }

        /// <summary>The palette's colour for an index from 1 to 255.</summary>
        internal static System.Drawing.Color Palette(int index)
        {
            switch (index)
            {
                case 1: return System.Drawing.Color.FromArgb(255, 0, 0);
                case 2: return System.Drawing.Color.FromArgb(255, 255, 0);
                case 3: return System.Drawing.Color.FromArgb(0, 255, 0);
                case 4: return System.Drawing.Color.FromArgb(0, 255, 255);
                case 5: return System.Drawing.Color.FromArgb(0, 0, 255);
                case 6: return System.Drawing.Color.FromArgb(255, 0, 255);
                case 7: return System.Drawing.Color.FromArgb(255, 255, 255);
                case 8: return System.Drawing.Color.FromArgb(128, 128, 128);
                case 9: return System.Drawing.Color.FromArgb(192, 192, 192);
            }
            if (index >= 250)
            {
                int[] greys = { 51, 80, 105, 130, 190, 255 };
                int g = greys[index - 250];
                return System.Drawing.Color.FromArgb(g, g, g);
            }
            // 24 hues 15 degrees apart, each in five values, full and half saturation.
            int hue = (index - 10) / 10, shade = (index - 10) % 10;
            double[] values = { 255, 204, 153, 127, 76 };
            double v = values[shade / 2], saturation = shade % 2 == 0 ? 1 : 0.5;
            double h = hue * 15 / 60.0, c = v * saturation, x = c * (1 - Math.Abs(h % 2 - 1)), m = v - c;
            double r, gr, b;
            switch ((int)h)
            {
                case 0: r = c; gr = x; b = 0; break;
                case 1: r = x; gr = c; b = 0; break;
                case 2: r = 0; gr = c; b = x; break;
                case 3: r = 0; gr = x; b = c; break;
                case 4: r = x; gr = 0; b = c; break;
                default: r = c; gr = 0; b = x; break;
            }
            return System.Drawing.Color.FromArgb((int)Math.Round(r + m), (int)Math.Round(gr + m), (int)Math.Round(b + m));
        }

        private static short Nearest(System.Drawing.Color value)
        {
            short best = 1;
            double bestDistance = double.MaxValue;
            for (short i = 1; i <= 255; i++)
            {
                System.Drawing.Color p = Palette(i);
                double d = Math.Pow(p.R - value.R, 2) + Math.Pow(p.G - value.G, 2) + Math.Pow(p.B - value.B, 2);
                if (d < bestDistance)
                {
                    bestDistance = d;
                    best = i;
                }
            }
            return best;
        }
    }
}
