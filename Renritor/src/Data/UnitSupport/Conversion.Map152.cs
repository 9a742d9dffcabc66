using System;

namespace Renritor.Data.UnitSupport
{
    /// <summary>The units a connection's values are kept in.</summary>
    public enum MeasuringUnit
    {
        Undefined,
        Radian,
        Degree,
        Grad,
        Meter,
        Unknown,
        Millimeter,
        /// <summary>A length of one pixel at one pixel per inch (an inch): a length in it times the dots per inch gives pixels.</summary>
        Pixel,
        /// <summary>The name the web plot library (156) gives radians.</summary>
        RADIANs = Radian
    }

    /// <summary>What a unit measures.</summary>
    public enum MeasuringUnitType
    {
        Azimuth,
        Length,
        /// <summary>The names the web plot library (156) gives angles and lengths.</summary>
        Angle = Azimuth,
        Distance = Length
    }

    /// <summary>Conversions between the units and angle conventions of the data and the CAD program.</summary>
    public static partial class Conversion
    {
        /// <summary>An angle in unit as radians; an undefined unit is taken as radians.</summary>
        public static double ToRadians(double angle, MeasuringUnit unit)
        {
            switch (unit)
            {
                case MeasuringUnit.Degree:
                    return angle * Math.PI / 180.0;
                case MeasuringUnit.Grad:
                    return angle * Math.PI / 200.0;
                default:
                    return angle;
            }
        }

        /// <summary>
        /// Turns an azimuth of the data (clockwise from north, in unit, or in defaultUnit when unit is
        /// undefined) into a CAD angle (counter-clockwise in radians): north lies at northAngle, and
        /// offset is added.
        /// </summary>
        public static double BetweenAzimuths(double azimuth, MeasuringUnit unit, double northAngle, MeasuringUnit defaultUnit, double offset)
        {
            if (unit == MeasuringUnit.Undefined)
                unit = defaultUnit;
            return northAngle - ToRadians(azimuth, unit) + offset;
        }
    }
}
