using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
	/// <summary>
	/// Defines a Corridor Surface Stations Offsets Elevations<br />
	/// Internal use only
	/// </summary>
	public partial class VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations : VesperElement {
		/// <summary>
		/// Return the SSE corresponding value
		/// </summary>
		public override VesperElementType ElementType {
			get {
				return VesperElementType.TagCivil3DCorridorSurfaceVertexStationsOffsetsElevations;
			}
		}

		/// <summary>
		/// Return the current Version of Surface Station Offset and Elevation
		/// </summary>
		public override int ElementVersion {
			get {
				return 1;
			}
		}

		/// <summary>
		/// This is an internal element that should not be used individually
		/// </summary>
		public override bool AllowIndividualReading {
			get {
				return false;
			}
		}

		/// <summary>
		/// This is an internal element that cannot be used individually
		/// </summary>
		public override bool AllowSelection {
			get {
				return false;
			}
		}

		/// <summary>
		/// Return stations, offsets and elevations for this surface
		/// </summary>
		public IList<GeoVector3D> SOE {
			get {
				return _soe;
			}
		}

		private readonly List<GeoVector3D> _soe = new List<GeoVector3D>();

		/// <summary>
		/// Default constructor
		/// </summary>
		public VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations() {
		}

		/// <summary>
		/// Initialize the instance with null/negative values
		/// </summary>
		private void Initialize() {
		}

		/// <summary>
		/// Read a Surface SSE Element from a binary stream
		/// </summary>
		public override void Read(BinaryReader br) {
			Read(br, true);
		}

		/// <summary>
		/// Read a Surface SSE Element from a binary stream with the ability to specify single or double precision reading
		/// </summary>
		public override void Read(BinaryReader br, bool doublePrecision) {
			try {
				// Reading starts at this element's chunk start, so FilePosition must be valid.
				br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
				VesperFormat.ReadChunkLength(br, doublePrecision);

				// Triples are appended, not replaced, so Clear is needed before the instance is
				// read again.
				int nSOE = br.ReadInt32();
				// One record is 24 bytes in double precision and 12 in single; 100 points take
				// 2400 or 1200 bytes.
				if (doublePrecision) {
					for (int i = 0; i < nSOE; i++) {
						_soe.Add(new GeoVector3D(br.ReadDouble(), br.ReadDouble(), br.ReadDouble()));
					}
				}
				else {
					for (int i = 0; i < nSOE; i++) {
						_soe.Add(new GeoVector3D(br.ReadSingle(), br.ReadSingle(), br.ReadSingle()));
					}
				}

				// Read all the children
				for (int i = 0; i < Elements.Count; i++) {
					Elements[i].Read(br, doublePrecision);
				}
			}
			catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture,
					Localizer.Get("ExceptionReadingElement"), ElementType), ex,
					VesperExceptionReason.FileIO);
			}
			IsRead = true;
		}

		/// <summary>
		/// Write a Surface SSE Element to a binary stream
		/// </summary>
		public override void Write(BinaryWriter bw) {
			Write(bw, true);
		}

		/// <summary>
		/// Write a Surface SSE Element to a binary stream with the ability to specify single or double precision writing
		/// </summary>
		public override void Write(BinaryWriter bw, bool doublePrecision) {
			long lenPos = -1;
			try {
				lenPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

				// The count is written before the triples so Read knows how many to consume.
				bw.Write(_soe.Count);
				if (doublePrecision) {
					for (int i = 0; i < _soe.Count; i++) {
						bw.Write(_soe[i].X);
						bw.Write(_soe[i].Y);
						bw.Write(_soe[i].Z);
					}
				}
				else {
					for (int i = 0; i < _soe.Count; i++) {
						// Narrowing to float drops precision, so single-precision output does not
						// round-trip the original doubles.
						bw.Write((float)_soe[i].X);
						bw.Write((float)_soe[i].Y);
						bw.Write((float)_soe[i].Z);
					}
				}

				// Write all children
				for (int i = 0; i < Elements.Count; i++) {
					Elements[i].Write(bw, doublePrecision);
				}

				VesperFormat.WriteChunkLength(bw, doublePrecision, lenPos);
			}
			catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture,
					Localizer.Get("ExceptionWritingElement"), ElementType), ex,
					VesperExceptionReason.FileIO);
			}
			IsWritten = true;
			FilePosition = lenPos;
		}

		public override void Clear(bool initialize, bool removeElements) {
			// The triples are emptied before the base is cleared, whatever the initialize flag.
			_soe.Clear();
			base.Clear(initialize, removeElements);
			if (initialize) {
				Initialize();
			}
		}
	}
}
