/*
 * Builds a station-ordered table of report rows for a station range of an AECC profile and its
 * alignment. ExtractData first gathers candidate stations into cStationCollection through
 * SortStations: regular increments, alignment geometry points, then profile PVIs with their
 * vertical curve points, merging labels that fall on the same station. It then walks those
 * stations in ascending order, locates each on the alignment, and fills a ProfileData row with
 * formatted station, coordinates, elevation, distance from the range start, direction, labels and
 * radius. Rows land in the shared static DataDictionary, which each ExtractData call clears and
 * refills, so it should be read after that call returns.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;

namespace Report
{
	internal class DetailedGeometry_ExtractData
	{
		/// <summary>
		/// Keyed by raw station value, so enumerating it yields rows in ascending station order.
		/// </summary>
		public static SortedDictionary<double, ProfileData> DataDictionary {
			get { return m_oProfileDataDictionary; }
		}

		/// <summary>
		/// One report row; every field but PointIndex holds already formatted text, and PointIndex
		/// numbers only the stations that produced a row, starting at 1.
		/// </summary>
		public class ProfileData
		{
			public int PointIndex;
			public string Station;
			public string Easting;
			public string Northing;
			public string Elevation;
			public string Distance;
			public string Direction;
			public string Reference;
			public string Radius;
		}

		/// <summary>
		/// Column positions 0 to 8; nLastIndex equals the highest position, nIRadius.
		/// </summary>
		public const int nPtNumber = 0;
		public const int nStationIndex = 1;
		public const int nEastingIndex = 2;
		public const int nNorthingIndex = 3;
		public const int nElevationIndex = 4;
		public const int nCDistance = 5;
		public const int nReferenceIndex = 6;
		public const int nDirectionIndex = 7;

		public const int nIRadius = 8;
		public const int nLastIndex = 8;

		public static object[] g_oAlignDataArr;
		public double g_staInc;

		private static
		Autodesk.AECC.Interop.Land.IAeccProfile m_profile;

		private static SortedDictionary<double, ProfileData> m_oProfileDataDictionary = new SortedDictionary<double, ProfileData>();

		private const string HTML_SPACE = "&nbsp;";
		/// <summary>
		/// Per-call working set of stations and their labels; keys are unique, so a second label
		/// for a station is merged into the existing entry by SortStations.
		/// </summary>
		private static SortedDictionary<double, DataPair> cStationCollection = new SortedDictionary<double, DataPair>();
		public class DataPair
		{
			public double Station;
			public string Value;
		}
		private static double m_stationStart, m_stationEnd;
		/// <summary>
		/// Reads the drawing's general coordinate settings on each call and forces a leading minus
		/// sign for negative values.
		/// </summary>
		private static string FormatCoordSettings(double dCoor)
		{
			string result;

			Autodesk.AECC.Interop.Land.AeccSettingsCoordinate oCoordSettings = ReportApplication.AeccXDatabase.Settings.GeneralSettings.AmbientSettings.CoordinateSettings;

			result = ReportFormat.FormatDistance(dCoor, oCoordSettings.Unit.Value, oCoordSettings.Precision.Value, oCoordSettings.Rounding.Value, (Autodesk.AECC.Interop.Land.AeccSignType)Autodesk.AECC.Interop.Land.AeccSignType.aeccSignTypeNegativeSign, true);
			return result;
		}

		/// <summary>
		/// Unlike coordinates, elevation takes its unit, precision, rounding and sign from the
		/// profile ambient settings.
		/// </summary>
		private static string FormatElevSettings(double dDis)
		{
			string result;

			Autodesk.AECC.Interop.Land.AeccSettingsElevation oElevSettings = (ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings);

			result = ReportFormat.FormatDistance(dDis, oElevSettings.Unit.Value, oElevSettings.Precision.Value, oElevSettings.Rounding.Value, oElevSettings.Sign.Value, true);
			return result;
		}

		private static string FormatDistSettings(double dDis)
		{
			string result;

			Autodesk.AECC.Interop.Land.IAeccSettingsDistance oDisSettings = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.DistanceSettings;

			result = ReportFormat.FormatDistance(dDis, oDisSettings.Unit.Value, oDisSettings.Precision.Value, oDisSettings.Rounding.Value, oDisSettings.Sign.Value, true);
			return result;
		}

		/// <summary>
		/// Grade uses the profile grade/slope format type as well as precision, rounding and sign.
		/// </summary>
		private static string FormatGradSettings(double dGrad)
		{
			string result;
			Autodesk.AECC.Interop.Land.AeccSettingsGradeSlope oGradSettings = (ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.GradeSlopeSettings);
			result = ReportFormat.FormatGrade(dGrad, (Autodesk.AECC.Interop.Land.AeccGradeSlopeFormatType) (oGradSettings.Format.Value), oGradSettings.Precision.Value, oGradSettings.Rounding.Value, (Autodesk.AECC.Interop.Land.AeccSignType) (oGradSettings.Sign.Value));
			return result;
		}

		/// <summary>
		/// Returns true on every path; results are read from DataDictionary rather than the return
		/// value.
		/// </summary>
		public static bool ExtractData(Autodesk.AECC.Interop.Land.AeccProfile oProfile, double stationStart, double stationEnd, double stationInc)
		{
			// A null profile returns before the clear, so the previous call's rows stay in the
			// dictionary.
			if (oProfile == null) {
				return true;
			}

			// Clearing here keeps rows from an earlier profile or range from mixing into this one.
			m_oProfileDataDictionary.Clear();

			//Get the Profile PVI
			Autodesk.AECC.Interop.Land.AeccProfilePVIs oPVIs = oProfile.PVIs;
			Autodesk.AECC.Interop.Land.AeccAlignmentStations oStations;

			double x = 0.0; // easting of 2D location
			double y = 0.0; // northing of 2D location
			double z = 0.0; // bearing at 2D location
			int nPoint = 1;
			Autodesk.AECC.Interop.Land.AeccAlignment oAlignment = oProfile.Alignment;

			// Increment stations go in first with a blank HTML space as label, so later geometry
			// or PVI labels at the same station replace the placeholder instead of being appended
			// to it.
			oStations = oAlignment.GetStations(Autodesk.AECC.Interop.Land.AeccStationType.aeccStationTypeIncrement, stationInc, stationInc / 10);
			cStationCollection.Clear();
			foreach (Autodesk.AECC.Interop.Land.AeccAlignmentStation oStation in oStations) {
				if (oStation.Station >= stationStart & oStation.Station <= stationEnd)
					SortStations(oStation.Station, HTML_SPACE);
			}

			// Geometry points within the inclusive range are labelled with the text
			// GeometryPointString maps their type to.
			oStations = oAlignment.GetStations(Autodesk.AECC.Interop.Land.AeccStationType.aeccStationTypeGeometryPoint, stationInc, stationInc / 10);
			foreach (Autodesk.AECC.Interop.Land.AeccAlignmentStation oStation in oStations) {
				if (oStation.Station >= stationStart & oStation.Station <= stationEnd)
					SortStations(oStation.Station, GeometryPointString((int)oStation.GeometryPointType));
			}
			// Only PVIs inside the range are considered; their curve begin, end and high or low
			// point stations are added even when those fall outside the range.
			foreach (Autodesk.AECC.Interop.Land.AeccProfilePVI oPVI in oPVIs) {
				if (oPVI.Station >= stationStart & oPVI.Station <= stationEnd) {
					SortStations(oPVI.Station, "VPI");

					Autodesk.AECC.Interop.Land.AeccProfilePVICurve oVericalCurve = oPVI as Autodesk.AECC.Interop.Land.AeccProfilePVICurve;
					if (oVericalCurve != null) {
						SortStations(oVericalCurve.BeginStation, "Vertical TP");
						SortStations(oVericalCurve.EndStation, "Vertical TP");

						if (oVericalCurve.VerticalCurveType == Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccProfileVerticlCurveTypeAsymmetric)
							SortStations(oVericalCurve.HighPointStation, "High Point");
						else
							SortStations(oVericalCurve.LowPointStation, "Low Point");
					}
				}
			}

			g_oAlignDataArr = new object[cStationCollection.Count + 1];
			foreach (KeyValuePair<double, DataPair> de in cStationCollection) {
				ProfileData oData = new ProfileData();
				double dStation = de.Key;

				// Only stations for which PointLocationEx reports the first relationship get a
				// row; others are skipped without consuming a point number.
				if (oAlignment.PointLocationEx(dStation, 0, 0, out x, out y, out z) ==
				Autodesk.AECC.Interop.Land.AeccAlignmentReturnValue.aeccAlignmentReturnValue1stRelationship) {
					double elev;
					elev = oProfile.ElevationAt(dStation);

					oData = new ProfileData();
					oData.PointIndex = nPoint;

					oData.Station = oAlignment.GetStationStringWithEquations(dStation);
					oData.Easting = FormatCoordSettings(x);
					oData.Northing = FormatCoordSettings(y);
					oData.Elevation = FormatElevSettings(elev);
					// Distance is measured from the requested start, not the alignment start: with
					// stationStart 1000 and a station of 1250, 250 is formatted.
					oData.Distance = FormatDistSettings(dStation - stationStart);
					oData.Direction = ReportFormat.FormatAngle(z, Autodesk.AECC.Interop.Land.AeccAngleUnitType.aeccAngleUnitTypeDMSDeg, 6, Autodesk.AECC.Interop.Land.AeccRoundingType.aeccRoundToNearestWhole, Autodesk.AECC.Interop.Land.AeccFormatType.aeccFormatTypeNEZD, Autodesk.AECC.Interop.Land.AeccSignType.aeccSignTypeNegativeSign);
					oData.Reference = de.Value.Value;
					// Radii above 99999999.0 are shown as the text Infinity instead of a formatted
					// number.
					if (oAlignment.get_InstantaneousRadius(dStation) > 99999999.0) {
						oData.Radius = "Infinity";
					} else {
						oData.Radius = FormatDistSettings(oAlignment.get_InstantaneousRadius(dStation));
					}
					m_oProfileDataDictionary.Add(dStation, oData);
					nPoint++;
				}
			}

			return true;
		}

		/// <summary>
		/// Codes not listed here produce an empty label.
		/// </summary>
		private static string GeometryPointString(int geoPt)
		{
			string functionReturnValue = null;
			switch (geoPt) {
				case 0x101:
					functionReturnValue = "Begin of Alignment";
					break;
				case 0x102:
					functionReturnValue = "End of Alignment";
					break;
				case 0x103:
					functionReturnValue = "Line - Line";
					break;
				case 0x104:
					functionReturnValue = "Line - Curve";
					break;
				case 0x105:
					functionReturnValue = "Curve - Line";
					break;
				case 0x106:
					functionReturnValue = "Curve - Curve";
					break;
				case 0x107:
					functionReturnValue = "Curve - Curve";
					break;
				case 0x108:
					functionReturnValue = "Line - Transition";
					break;
				case 0x109:
					functionReturnValue = "Transition - Line";
					break;
				case 0x110:
					functionReturnValue = "Curve - Transition";
					break;
				case 0x111:
					functionReturnValue = "Transition - Curve";
					break;
				case 0x112:
					functionReturnValue = "Transition - Transition";
					break;
				case 0x113:
					functionReturnValue = "Transition - Transition";
					break;
				case 0x114:
					functionReturnValue = "PI";
					break;
				case 0x115:
					functionReturnValue = "CPI";
					break;
				case 0x116:
					functionReturnValue = "SPI";
					break;
				default:
					functionReturnValue = "";
					break;
			}
			return functionReturnValue;
		}

		/// <summary>
		/// Adds or merges a label for a station: with 100 already holding the space placeholder,
		/// adding VPI gives VPI, and adding Vertical TP afterwards gives VPI, Vertical TP.
		/// </summary>
		private static void SortStations(double dStation, string strType)
		{
			DataPair oPair = new DataPair();
			oPair.Station = dStation;
			oPair.Value = strType;
			if (cStationCollection.Count == 0) {
				cStationCollection.Add(dStation, oPair);
			} else if (!cStationCollection.ContainsKey(dStation)) {
				cStationCollection.Add(dStation, oPair);
			} else {
				DataPair olist = cStationCollection[dStation];

				// A binary comparison against the placeholder decides whether to append; a
				// placeholder is dropped instead of being kept in the joined text.
				if (Operators.CompareString(olist.Value, HTML_SPACE, false) != 0) {
					oPair.Value = olist.Value + ", " + strType;
				}
				cStationCollection[dStation] = oPair;
			}
		}

	}
}
