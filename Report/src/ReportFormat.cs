using System;
using System.Globalization;
using Autodesk.AECC.Interop.Land;

namespace Report
{
	/// <summary>
	/// Formats report values as the drawing's settings ask: a number of decimals, a way of
	/// rounding, a sign style, an optional unit mark; grades as percent, decimal or run:rise;
	/// angles in degrees-minutes-seconds, degrees or radians. The decimal mark is a point.
	/// </summary>
	public class ReportFormat
	{
		public static double Round(double value, int precision, AeccRoundingType rounding)
		{
			double scale = Math.Pow(10, precision);
			switch (rounding)
			{
				case AeccRoundingType.aeccRoundingUp:
					return Math.Ceiling(Math.Round(value * scale, 9)) / scale;
				case AeccRoundingType.aeccRoundingTruncate:
					return Math.Truncate(Math.Round(value * scale, 9)) / scale;
				default:
					return Math.Round(value, precision, MidpointRounding.AwayFromZero);
			}
		}

		public static string RoundVal(double value, int precision, AeccRoundingType rounding)
		{
			return Round(value, precision, rounding).ToString("F" + Math.Max(0, precision), CultureInfo.InvariantCulture);
		}

		private static string Signed(double value, string text, AeccSignType sign)
		{
			if (sign == AeccSignType.aeccSignTypeNoSign)
				return text.TrimStart('-');
			if (sign == AeccSignType.aeccSignTypeAlwaysSign && value > 0)
				return "+" + text;
			return text;
		}

		public static string FormatDistance(double value, AeccCoordinateUnitType unit, int precision, AeccRoundingType rounding, AeccSignType sign, bool unitIndicator)
		{
			string text = Signed(value, RoundVal(value, precision, rounding), sign);
			if (unitIndicator)
				text += unit == AeccCoordinateUnitType.aeccCoordinateUnitMeter ? "m" : "'";
			return text;
		}

		public static string FormatGrade(double grade, AeccGradeSlopeFormatType format, int precision, AeccRoundingType rounding, AeccSignType sign)
		{
			switch (format)
			{
				case AeccGradeSlopeFormatType.aeccGradeSlopeFormatDecimal:
					return Signed(grade, RoundVal(grade, precision, rounding), sign);
				case AeccGradeSlopeFormatType.aeccGradeSlopeFormatRunRise:
					return grade == 0 ? "0" : Signed(grade, (grade < 0 ? "-" : "") + RoundVal(1 / Math.Abs(grade), precision, rounding) + ":1", sign);
				default:
					return Signed(grade, RoundVal(grade * 100, precision, rounding), sign) + "%";
			}
		}

		/// <summary>An angle given in radians; in degrees-minutes-seconds the precision counts the
		/// digits after the degrees (two for minutes, two for seconds, the rest seconds' decimals).</summary>
		public static string FormatAngle(double radians, AeccAngleUnitType unit, int precision, AeccRoundingType rounding, AeccFormatType format, AeccSignType sign)
		{
			double degrees = radians * 180 / Math.PI;
			if (unit == AeccAngleUnitType.aeccAngleUnitTypeRadian)
				return Signed(radians, RoundVal(radians, precision, rounding), sign);
			if (unit == AeccAngleUnitType.aeccAngleUnitTypeDegree)
				return Signed(degrees, RoundVal(degrees, precision, rounding), sign);
			int decimals = Math.Max(0, precision - 4);
			double seconds = Round(Math.Abs(degrees) * 3600, decimals, rounding);
			int whole = (int)Math.Floor(seconds / 3600);
			int minutes = (int)Math.Floor((seconds - whole * 3600) / 60);
			seconds -= whole * 3600 + minutes * 60;
			string text = string.Format(CultureInfo.InvariantCulture, "{0}°{1:00}'{2}\"", whole, minutes, seconds.ToString((decimals > 0 ? "00." + new string('0', decimals) : "00"), CultureInfo.InvariantCulture));
			return Signed(degrees, (degrees < 0 ? "-" : "") + text, sign);
		}
	}
}
