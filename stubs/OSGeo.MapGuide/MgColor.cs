// Stand-in for the map server platform API's color (MgColor): a color given as hex text, alpha first
// ("AARRGGBB", or "RRGGBB" opaque), handed back as given and split into its channels.
using System;
using System.Globalization;

namespace OSGeo.MapGuide
{
    public partial class MgColor : MgSerializable
    {
        public MgColor(string color)
        {
            string hex = (color ?? "").Trim();
            if (hex.Length != 6 && hex.Length != 8)
                throw new ArgumentException("Color '" + color + "' is not AARRGGBB or RRGGBB hex text.");
            uint v = uint.Parse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            Color = hex;
            Alpha = hex.Length == 8 ? (short)(v >> 24) : (short)255;
            Red = (short)((v >> 16) & 0xff);
            Green = (short)((v >> 8) & 0xff);
            Blue = (short)(v & 0xff);
        }

        public string Color { get; private set; }
        public short Red { get; private set; }
        public short Green { get; private set; }
        public short Blue { get; private set; }
        public short Alpha { get; private set; }
    }
}
