using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper {
	/// <summary>
	/// Defines a Corridor Surface Point Codes<br />
	/// Internal use only
	/// </summary>
	public partial class VesperTagCivil3DCorridorSurfacePointCodes : VesperElement {
		/// <summary>
		/// Return the SPC corresponding value
		/// </summary>
		public override VesperElementType ElementType {
			get {
				return VesperElementType.TagCivil3DCorridorSurfaceVertexPointCodes;
			}
		}

		/// <summary>
		/// Return the current Version of Surface Points Codes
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
		/// Codes for all vertices of this Surface
		/// </summary>
		public IList<string> Codes {
			get {
				return _codes;
			}
		}

		private readonly List<string> _codes = new List<string>();

		/// <summary>
		/// Default constructor
		/// </summary>
		public VesperTagCivil3DCorridorSurfacePointCodes() {
			Initialize();
		}

		/// <summary>
		/// Initialize the instance with null/negative values
		/// </summary>
		private void Initialize() {
		}

		/// <summary>
		/// Read a Surface Point Code Element from a binary stream
		/// </summary>
		public override void Read(BinaryReader br) {
			Read(br, true);
		}

		/// <summary>
		/// Read a Surface Point Code Element from a binary stream with the ability to specify single or double precision reading
		/// </summary>
		public override void Read(BinaryReader br, bool doublePrecision) {
			try {
				// Reading starts at this element's chunk start, so FilePosition must point at this
				// element.
				br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
				VesperFormat.ReadChunkLength(br, doublePrecision);

				// Codes are appended without clearing, so a second Read on the same instance
				// duplicates them.
				int nCodes = br.ReadInt32();
				for (int i = 0; i < nCodes; i++) {
					_codes.Add(VesperFormat.ReadBinString(br));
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
		/// Write a Surface Point Code Element to a binary stream
		/// </summary>
		public override void Write(BinaryWriter bw) {
			Write(bw, true);
		}

		/// <summary>
		/// Write a Surface Point Code Element to a binary stream with the ability to specify single or double precision writing
		/// </summary>
		public override void Write(BinaryWriter bw, bool doublePrecision) {
			long lenPos = -1;
			try {
				// lenPos marks the length placeholder that is back-filled once the codes and
				// children are written.
				lenPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

				bw.Write(_codes.Count);
				for (int i = 0; i < _codes.Count; i++) {
					VesperFormat.WriteBinString(bw, _codes[i]);
				}

				// Write all children
				for (int i = 0; i < Elements.Count; i++) {
					Elements[i].Write(bw, doublePrecision);
				}

				// The length is patched only after the children, so the stored length covers the
				// whole subtree.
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
			// Codes are removed regardless of the initialize and removeElements flags.
			_codes.Clear();
			base.Clear(initialize, removeElements);
			if (initialize) {
				Initialize();
			}
		}
	}
}
