// Stand-in for the map add-on's utility library (Autodesk.Gis.Utility): LengthConversion, lengths in
// the layer documents' units (plural names, and the style editor's singular ones) to and from metres.
using System;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.Utility
{
    public static class LengthConversion
    {
        /// <summary>The length of one unit in metres.</summary>
        private static double MetersPer(LengthUnit unit)
        {
            switch (unit)
            {
                case LengthUnit.Millimeters: case LengthUnit.Millimeter: return 0.001;
                case LengthUnit.Centimeters: case LengthUnit.Centimeter: return 0.01;
                case LengthUnit.Meters: case LengthUnit.Meter: return 1;
                case LengthUnit.Kilometers: case LengthUnit.Kiolmeter: return 1000;
                case LengthUnit.Inches: case LengthUnit.Inch: return 0.0254;
                case LengthUnit.Feet: case LengthUnit.Foot: return 0.3048;
                case LengthUnit.Yards: return 0.9144;
                case LengthUnit.Miles: case LengthUnit.Mile: return 1609.344;
                case LengthUnit.Points: return 0.0254 / 72;
            }
            throw new ArgumentOutOfRangeException("unit");
        }

        public static double MetersToUnit(LengthUnit unit, double meters)
        {
            return meters / MetersPer(unit);
        }

        public static double UnitToMeters(LengthUnit unit, double value)
        {
            return value * MetersPer(unit);
        }
    }
}
