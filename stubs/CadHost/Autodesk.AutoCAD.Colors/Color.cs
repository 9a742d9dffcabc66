// Stand-in for the CAD program's entity colour (Autodesk.AutoCAD.Colors.Color).
using System;

namespace Autodesk.AutoCAD.Colors
{
    [Serializable]
    public sealed class Color
    {
        private Color(System.Drawing.Color colorValue) { ColorValue = colorValue; }

        public System.Drawing.Color ColorValue { get; private set; }

        public static Color FromColor(System.Drawing.Color value) { return new Color(value); }
    }
}
