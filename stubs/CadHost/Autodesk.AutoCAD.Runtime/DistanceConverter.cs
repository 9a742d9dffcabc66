// Stand-in for the CAD program's unit conversions: distances to text in the drawing's units (the
// stand-in's drawings use decimal units).
using System.Globalization;

namespace Autodesk.AutoCAD.Runtime
{
    public enum DistanceUnitFormat { Current = -1, Scientific = 1, Decimal = 2 }

    public static partial class Converter
    {
        public static string DistanceToString(double value, DistanceUnitFormat format, int precision)
        {
            return value.ToString((format == DistanceUnitFormat.Scientific ? "E" : "F") + precision, CultureInfo.CurrentCulture);
        }
    }
}
