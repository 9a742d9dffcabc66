// Stand-in for the CAD program's unit conversions (Autodesk.AutoCAD.Runtime.Converter,
// AngularUnitFormat, UnitsConverter): angles (radians, counter-clockwise from east) to text in
// decimal degrees, degrees-minutes-seconds or quadrant bearings and back; factors between
// length units.
using System;
using System.Globalization;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>
    /// Turns angles in radians, measured counter-clockwise from east, into text and back, and gives
    /// factors between length units. AngleToString wraps the degrees into 0 up to 360, then writes
    /// decimal degrees, degrees-minutes-seconds rounded as the precision sets, or a quadrant
    /// bearing taken from the azimuth 90 minus the angle, with a bare N, E, S or W when it rounds
    /// onto an axis. StringToAngle reads those forms and turns a bearing back through that azimuth
    /// into radians. GetConversionFactor divides one unit's meters by the other's: feet to inches
    /// gives 0.3048 / 0.0254 = 12.
    /// </summary>
    public enum AngularUnitFormat { Degrees = 0, DegreesMinutesSeconds = 1, SurveyorUnits = 4, Bearing = SurveyorUnits }

    public static partial class Converter
    {
        /// <summary>Precision counts decimals for degrees; for minutes and seconds 0 shows degrees,
        /// 1-2 minutes, 3-4 seconds and more gives decimals of seconds.</summary>
        public static string AngleToString(double value, AngularUnitFormat format, int precision)
        {
            double degrees = value * 180 / Math.PI;
            switch (format)
            {
                case AngularUnitFormat.DegreesMinutesSeconds:
                    return Dms(Normal(degrees), precision);
                case AngularUnitFormat.SurveyorUnits:
                    {
                        double azimuth = Normal(90 - degrees);
                        string[] axes = { "N", "E", "S", "W", "N" };
                        for (int i = 0; i < axes.Length; i++)
                            if (Dms(Math.Abs(azimuth - 90 * i), precision) == Dms(0, precision))
                                return axes[i];
                        if (azimuth < 90) return "N " + Dms(azimuth, precision) + " E";
                        if (azimuth < 180) return "S " + Dms(180 - azimuth, precision) + " E";
                        if (azimuth < 270) return "S " + Dms(azimuth - 180, precision) + " W";
                        return "N " + Dms(360 - azimuth, precision) + " W";
                    }
                default:
                    return Normal(degrees).ToString("F" + precision, CultureInfo.InvariantCulture);
            }
        }

        private static double Normal(double degrees)
        {
            degrees %= 360;
            return degrees < 0 ? degrees + 360 : degrees;
        }

        private static string Dms(double degrees, int precision)
        {
            if (precision <= 0)
                return Math.Round(degrees).ToString(CultureInfo.InvariantCulture) + "d";
            if (precision <= 2)
            {
                double minutes = Math.Round(degrees * 60);
                return Math.Floor(minutes / 60).ToString(CultureInfo.InvariantCulture) + "d" + (minutes % 60).ToString(CultureInfo.InvariantCulture) + "'";
            }
            int decimals = Math.Max(0, precision - 4);
            double seconds = Math.Round(degrees * 3600, decimals);
            double whole = Math.Floor(seconds / 3600), minute = Math.Floor((seconds - whole * 3600) / 60);
            double second = Math.Round(seconds - whole * 3600 - minute * 60, decimals);
            return whole.ToString(CultureInfo.InvariantCulture) + "d" + minute.ToString(CultureInfo.InvariantCulture) + "'"
                + second.ToString("F" + decimals, CultureInfo.InvariantCulture) + "\"";
        }

        /// <summary>Reads an angle in decimal degrees, in degrees, minutes and seconds (45d30'15")
        /// or as a quadrant bearing (N 45d30'15" E); returns radians counter-clockwise from east.</summary>
        public static double StringToAngle(string value, AngularUnitFormat format)
        {
            string text = value.Trim().ToUpperInvariant();
            Match bearing = Regex.Match(text, "^([NS])\\s*(.*?)\\s*([EW])$");
            if (bearing.Success)
            {
                double angle = Degrees(bearing.Groups[2].Value);
                string quadrant = bearing.Groups[1].Value + bearing.Groups[3].Value;
                double azimuth = quadrant == "NE" ? angle : quadrant == "SE" ? 180 - angle : quadrant == "SW" ? 180 + angle : 360 - angle;
                return Normal(90 - azimuth) * Math.PI / 180;
            }
            switch (text)
            {
                case "N": return Math.PI / 2;
                case "S": return 3 * Math.PI / 2;
                case "E": return 0;
                case "W": return Math.PI;
            }
            return Degrees(text) * Math.PI / 180;
        }

        private static double Degrees(string text)
        {
            Match dms = Regex.Match(text, "^(-?[0-9.]+)D(?:\\s*([0-9.]+)')?(?:\\s*([0-9.]+)\")?$");
            if (!dms.Success)
                return double.Parse(text, CultureInfo.InvariantCulture);
            double degrees = double.Parse(dms.Groups[1].Value, CultureInfo.InvariantCulture);
            double minutes = dms.Groups[2].Success ? double.Parse(dms.Groups[2].Value, CultureInfo.InvariantCulture) : 0;
            double seconds = dms.Groups[3].Success ? double.Parse(dms.Groups[3].Value, CultureInfo.InvariantCulture) : 0;
            return degrees + Math.Sign(degrees == 0 ? 1 : degrees) * (minutes / 60 + seconds / 3600);
        }
    }

    public static class UnitsConverter
    {
        private static double Meters(UnitsValue unit)
        {
            switch (unit)
            {
                case UnitsValue.Inches: return 0.0254;
                case UnitsValue.Feet: return 0.3048;
                case UnitsValue.Miles: return 1609.344;
                case UnitsValue.Millimeters: return 0.001;
                case UnitsValue.Centimeters: return 0.01;
                case UnitsValue.Meters: return 1;
                case UnitsValue.Kilometers: return 1000;
                case UnitsValue.Yards: return 0.9144;
                case UnitsValue.Decimeters: return 0.1;
                default: throw new Exception(ErrorStatus.InvalidInput);
            }
        }

        /// <summary>The factor that turns a length in the first unit into the second.</summary>
        public static double GetConversionFactor(UnitsValue from, UnitsValue to) { return Meters(from) / Meters(to); }
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum UnitsValue { Undefined = 0, Inches = 1, Feet = 2, Miles = 3, Millimeters = 4, Centimeters = 5, Meters = 6, Kilometers = 7, Yards = 10, Decimeters = 14 }
}
