/*
 * Holds one feature line point (coordinate, station, break flag, link points and region indices)
 * and serializes it to a binary stream. Read and Write use the same fixed order: the break flag, a
 * counted list of link points that each serialize themselves with the same precision flag, a
 * counted list of int regions, then the station and X, Y, Z. Read appends to the lists without
 * emptying them, so call Clear before reading into a reused instance. Any failure is rethrown as a
 * VesperException with the original as inner exception.
 */
using System.Collections.Generic;
using System.Globalization;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
	public class DumpCivil3DFeaturelinePoint {
		#region Public Properties
		public GeoVector3D Coordinate {
			get;
			set;
		}

		public double Station {
			get;
			set;
		}

		public bool IsBreak {
			get;
			set;
		}
		#endregion

		#region Containers
		public IList<DumpCivil3DCalculatedLinkPoint> LinkPoints {
			get {
				return _linkPoints;
			}
		}

		public IList<int> Regions {
			get {
				return _regions;
			}
		}

		/// <summary>
		/// Starts with room for two link points; the list grows if a point has more.
		/// </summary>
		private readonly List<DumpCivil3DCalculatedLinkPoint> _linkPoints = new List<DumpCivil3DCalculatedLinkPoint>(2);
		private readonly List<int> _regions = new List<int>();
		#endregion

		#region Constructor
		public DumpCivil3DFeaturelinePoint() {
			Initialize();
		}

		private void Initialize() {

		}
		#endregion

		#region Reset
		/// <summary>
		/// Only the two lists are emptied; Coordinate, Station and IsBreak keep their values.
		/// </summary>
		public void Clear(bool initialize) {
			_linkPoints.Clear();
			_regions.Clear();
			if (initialize) {
				Initialize();
			}
		}
		#endregion

		#region I/O
		#region Single
		/// <summary>
		/// Defaults to double precision, matching the one-argument Write.
		/// </summary>
		public void Read(System.IO.BinaryReader br) {
			Read(br, true);
		}

		/// <summary>
		/// Reads from the stream's current position with no seek, so the caller must place it at
		/// the start of this record.
		/// </summary>
		public void Read(System.IO.BinaryReader br, bool doublePrecision) {
			try {
				IsBreak = br.ReadBoolean();

				int nLinks = br.ReadInt32();
				for (int i = 0; i < nLinks; i++) {
					DumpCivil3DCalculatedLinkPoint link = new DumpCivil3DCalculatedLinkPoint();
					link.Read(br, doublePrecision);
					_linkPoints.Add(link);
				}

				// The count variable is reused, here for the number of region ints.
				nLinks = br.ReadInt32();
				for (int i = 0; i < nLinks; i++) {
					_regions.Add(br.ReadInt32());
				}

				// The flag must match the one used to write: a mismatch reads 4 bytes where 8 were
				// written, or the reverse, and shifts every later field.
				if (doublePrecision) {
					Station = br.ReadDouble();
					Coordinate = new GeoVector3D(br.ReadDouble(), br.ReadDouble(), br.ReadDouble());
				}
				else {
					Station = br.ReadSingle();
					Coordinate = new GeoVector3D(br.ReadSingle(), br.ReadSingle(), br.ReadSingle());
				}
			}
			catch (System.Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture,
					Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), ex,
					VesperExceptionReason.FileIO);
			}
		}

		public void Write(System.IO.BinaryWriter bw) {
			Write(bw, true);
		}

		public void Write(System.IO.BinaryWriter bw, bool doublePrecision) {
			try {
				bw.Write(IsBreak);

				bw.Write(_linkPoints.Count);
				foreach (DumpCivil3DCalculatedLinkPoint link in _linkPoints) {
					link.Write(bw, doublePrecision);
				}

				bw.Write(_regions.Count);
				foreach (int region in _regions) {
					bw.Write(region);
				}

				if (doublePrecision) {
					bw.Write(Station);
					bw.Write(Coordinate.X);
					bw.Write(Coordinate.Y);
					bw.Write(Coordinate.Z);
				}
				else {
					// Float casts keep about seven significant digits: a station of 500000.123 is
					// written as 500000.125.
					bw.Write((float)Station);
					bw.Write((float)Coordinate.X);
					bw.Write((float)Coordinate.Y);
					bw.Write((float)Coordinate.Z);
				}
			}
			catch (System.Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture,
					Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ex,
					VesperExceptionReason.FileIO);
			}
		}
		#endregion
		#endregion
	}
}
