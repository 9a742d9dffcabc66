using System;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper {
	/// <summary>
	/// Defines a point on a Feature Line<br />
	/// Internal use only
	/// </summary>
	public partial class VesperTagCivil3DCorridorFeatureLine : VesperElement {
		/// <summary>
		/// Return the Feature Line Point corresponding value
		/// </summary>
		public override VesperElementType ElementType {
			get {
				return VesperElementType.TagCivil3DCorridorFeatureLine;
			}
		}

		/// <summary>
		/// Return the current Version of Feature Line Points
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
		/// Vertex Total Knot Count
		/// </summary>
		public int TotalKnotCount {
			get;
			set;
		}

		/// <summary>
		/// Vertex Point Code
		/// </summary>
		public string PointCode {
			get;
			set;
		}

		/// <summary>
		/// Vertex BaseLine Type
		/// </summary>
		public int BaseLineType {
			get;
			set;
		}

		/// <summary>
		/// Vertex BaseLine Index
		/// </summary>
		public int BaseLineIndex {
			get;
			set;
		}

		/// <summary>
		/// Vertex Offset BaseLine Index
		/// </summary>
		public int OffsetBaseLineIndex {
			get;
			set;
		}

		/// <summary>
		/// Vertex Region Index
		/// </summary>
		public int RegionIndex {
			get;
			set;
		}

		/// <summary>
		/// Vertex Assembly Name
		/// </summary>
		public string AssemblyName {
			get;
			set;
		}

		/// <summary>
		/// Vertex Corridor Handle
		/// </summary>
		public string CorridorHandle {
			get;
			set;
		}

		/// <summary>
		/// Vertex Corridor Name
		/// </summary>
		public string CorridorName {
			get;
			set;
		}

		/// <summary>
		/// Vertex Layer Name
		/// </summary>
		public string LayerName {
			get;
			set;
		}

		/// <summary>
		/// Vertex User Top Code
		/// </summary>
		public string UserTopCode {
			get;
			set;
		}

		/// <summary>
		/// Vertex User Datum Code
		/// </summary>
		public string UserDatumCode {
			get;
			set;
		}

		/// <summary>
		/// Vertex Region Start Station
		/// </summary>
		public double RegionStartStation {
			get;
			set;
		}

		/// <summary>
		/// Vertex Region End Station
		/// </summary>
		public double RegionEndStation {
			get;
			set;
		}

		/// <summary>
		/// Default constructor
		/// </summary>
		public VesperTagCivil3DCorridorFeatureLine() {
			Initialize();
		}

		/// <summary>
		/// Build the class with initialization
		/// </summary>
		public VesperTagCivil3DCorridorFeatureLine(
			int totalKnotCount,
			string pointCode,
			int baseLineType,
			int baseLineIndex,
			int offsetBaseLineIndex,
			int regionIndex,
			string assemblyName,
			string corridorHandle,
			string corridorName,
			string layerName,
			string userTopCode,
			string userDatumCode,
			double regionStartStation,
			double regionEndStation
		) {
			Initialize();
			TotalKnotCount = totalKnotCount;
			PointCode = pointCode;
			BaseLineType = baseLineType;
			BaseLineIndex = baseLineIndex;
			OffsetBaseLineIndex = offsetBaseLineIndex;
			RegionIndex = regionIndex;
			AssemblyName = assemblyName;
			CorridorHandle = corridorHandle;
			CorridorName = corridorName;
			LayerName = layerName;
			UserTopCode = userTopCode;
			UserDatumCode = userDatumCode;
			RegionStartStation = regionStartStation;
			RegionEndStation = regionEndStation;
		}

		/// <summary>
		/// Initialize the instance with null/negative values
		/// </summary>
		private void Initialize() {
			TotalKnotCount = -1;
			PointCode = string.Empty;
			BaseLineType = -1;
			BaseLineIndex = -1;
			OffsetBaseLineIndex = -1;
			RegionIndex = -1;
			AssemblyName = string.Empty;
			CorridorHandle = string.Empty;
			CorridorName = string.Empty;
			LayerName = string.Empty;
			UserTopCode = string.Empty;
			UserDatumCode = string.Empty;
			RegionStartStation = 0.0;
			RegionEndStation = 0.0;
		}

		/// <summary>
		/// Read a Feature Line Point Element from a binary stream
		/// </summary>
		public override void Read(BinaryReader br) {
			Read(br, true);
		}

		/// <summary>
		/// Read a Feature Line Point Element from a binary stream with the ability to specify single or double precision reading
		/// </summary>
		public override void Read(BinaryReader br, bool doublePrecision) {
			try {
				// Seeks to the element's recorded chunk start, so FilePosition must be set before
				// reading; the chunk length itself is read and skipped.
				br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
				VesperFormat.ReadChunkLength(br, doublePrecision);

				// The field order here must mirror Write exactly, since there are no tags within
				// the chunk.
				TotalKnotCount = br.ReadInt32();
				PointCode = VesperFormat.ReadBinString(br);
				BaseLineType = br.ReadInt32();
				BaseLineIndex = br.ReadInt32();
				OffsetBaseLineIndex = br.ReadInt32();
				RegionIndex = br.ReadInt32();
				AssemblyName = VesperFormat.ReadBinString(br);
				CorridorHandle = VesperFormat.ReadBinString(br);
				CorridorName = VesperFormat.ReadBinString(br);
				LayerName = VesperFormat.ReadBinString(br);
				UserTopCode = VesperFormat.ReadBinString(br);
				UserDatumCode = VesperFormat.ReadBinString(br);

				// The precision flag changes the record size (16 bytes versus 8), so reader and
				// writer must use the same flag.
				if (doublePrecision) {
					RegionStartStation = br.ReadDouble();
					RegionEndStation = br.ReadDouble();
				}
				else {
					RegionStartStation = br.ReadSingle();
					RegionEndStation = br.ReadSingle();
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
			// Set only when no exception was thrown during reading.
			IsRead = true;
		}

		/// <summary>
		/// Write a Feature Line Point Element to a binary stream
		/// </summary>
		public override void Write(BinaryWriter bw) {
			Write(bw, true);
		}

		/// <summary>
		/// Write a Feature Line Point Element to a binary stream with the ability to specify single or double precision writing
		/// </summary>
		public override void Write(BinaryWriter bw, bool doublePrecision) {
			long lenPos = -1;
			try {
				// WriteChunkHead returns the position of the length placeholder, which
				// WriteChunkLength later back-fills once the child chunks are written.
				lenPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

				bw.Write(TotalKnotCount);
				VesperFormat.WriteBinString(bw, PointCode);
				bw.Write(BaseLineType);
				bw.Write(BaseLineIndex);
				bw.Write(OffsetBaseLineIndex);
				bw.Write(RegionIndex);
				VesperFormat.WriteBinString(bw, AssemblyName);
				VesperFormat.WriteBinString(bw, CorridorHandle);
				VesperFormat.WriteBinString(bw, CorridorName);
				VesperFormat.WriteBinString(bw, LayerName);
				VesperFormat.WriteBinString(bw, UserTopCode);
				VesperFormat.WriteBinString(bw, UserDatumCode);

				if (doublePrecision) {
					bw.Write(RegionStartStation);
					bw.Write(RegionEndStation);
				}
				else {
					bw.Write((float)RegionStartStation);
					bw.Write((float)RegionEndStation);
				}

				// Write all children
				for (int i = 0; i < Elements.Count; i++) {
					Elements[i].Write(bw, doublePrecision);
				}

				// The length is patched only after the children, so it covers them too.
				VesperFormat.WriteChunkLength(bw, doublePrecision, lenPos);
			}
			catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture,
					Localizer.Get("ExceptionWritingElement"), ElementType), ex,
					VesperExceptionReason.FileIO);
			}
			IsWritten = true;
			// Stores the chunk head position so a later Read can seek back to this element.
			FilePosition = lenPos;
		}

		/// <summary>
		/// The base element is cleared first, then the fields are reset to -1 and empty strings
		/// when initialize is true.
		/// </summary>
		public override void Clear(bool initialize, bool removeElements) {
			base.Clear(initialize, removeElements);
			if (initialize) {
				Initialize();
			}
		}
	}
}
