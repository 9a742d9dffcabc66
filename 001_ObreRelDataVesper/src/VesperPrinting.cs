/*
 * Adds AsString overrides to three element classes for readable dumps. Each one starts with the
 * base class text, then adds one "Label : value" line per field, or a count followed by one
 * indexed line per entry. Every line ends with "\n".
 */
namespace ObreRel.Data.Vesper {
	/////////////////////////////////////////////////////////////////////////
	// VesperTagCivil3DCorridorFeatureLine
	public partial class VesperTagCivil3DCorridorFeatureLine {
		public override string AsString() {
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append(base.AsString());
			// AppendFormat without a provider formats with the current culture, so 12.5 prints as
			// "12,5" under a comma-decimal culture.
			sb.AppendFormat("Total Knot Count : {0}\n", TotalKnotCount);
			sb.AppendFormat("Point Code : {0}\n", PointCode);
			sb.AppendFormat("BaseLine Type : {0}\n", BaseLineType);
			sb.AppendFormat("BaseLine Index : {0}\n", BaseLineIndex);
			sb.AppendFormat("Offset BaseLine Index : {0}\n", OffsetBaseLineIndex);
			sb.AppendFormat("Region Index : {0}\n", RegionIndex);
			sb.AppendFormat("Assembly Name : {0}\n", AssemblyName);
			sb.AppendFormat("Corridor Handle : {0}\n", CorridorHandle);
			sb.AppendFormat("Corridor Name : {0}\n", CorridorName);
			sb.AppendFormat("Layer Name : {0}\n", LayerName);
			sb.AppendFormat("User Top Code : {0}\n", UserTopCode);
			sb.AppendFormat("User Datum Code : {0}\n", UserDatumCode);

			sb.AppendFormat("Region Start Station : {0}\n", RegionStartStation);
			sb.AppendFormat("Region End Station : {0}\n", RegionEndStation);

			return sb.ToString();
		}
	}

	/////////////////////////////////////////////////////////////////////////
	// VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations
	public partial class VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations {
		/// <summary>
		/// Two entries print the count line, a blank line, then "[0] x, y, z" and "[1] x, y, z"
		/// with the station, offset and elevation components.
		/// </summary>
		public override string AsString() {
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat(System.Globalization.CultureInfo.CurrentCulture, "Total SOE Count : {0}\n\n", _soe.Count);
			for (int i = 0; i < _soe.Count; i++) {
				sb.AppendFormat(System.Globalization.CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}\n", i, _soe[i].X, _soe[i].Y, _soe[i].Z);
			}
			return sb.ToString();
		}
	}

	/////////////////////////////////////////////////////////////////////////
	// VesperTagCivil3DCorridorSurfacePointCodes
	public partial class VesperTagCivil3DCorridorSurfacePointCodes {
		/// <summary>
		/// A null code formats as an empty string after its index, so a null entry does not throw.
		/// </summary>
		public override string AsString() {
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat("Total Codes Count : {0}\n\n", _codes.Count);
			for (int i = 0; i < _codes.Count; i++) {
				sb.AppendFormat("[{0}] {1}\n", i, _codes[i]);
			}
			return sb.ToString();
		}
	}
}
