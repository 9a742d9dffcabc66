/*
 * Holds one subassembly record: identifying strings, hook and owning assembly names, flags, a side
 * value, two 2D offsets, and lists of hook-from names, single-point codes and links. Read and
 * Write share one field order: six strings, two bools, the side int, the offsets as doubles or
 * floats, then three counted lists (hook names, single-point codes, links), with each link
 * serializing itself with the same precision flag. Read appends to the lists, so a reused instance
 * needs Clear first. Any failure is rethrown as a VesperException wrapping the cause.
 */
using System.Collections.Generic;
using System.Globalization;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
	public class DumpCivil3DSubAssembly {
		#region Public Properties
		public string Name {
			get;
			set;
		}

		public string DisplayName {
			get;
			set;
		}

		public string Description {
			get;
			set;
		}

		public string UniqueHandle {
			get;
			set;
		}

		public bool IsSinglePoint {
			get;
			set;
		}

		public int ToSide {
			get;
			set;
		}
		
		public string SubAssemblyHookTo {
			get;
			set;
		}

		public string AssemblyBelongedTo {
			get;
			set;
		}

		public bool AttachedToOffsetAssembly {
			get;
			set;
		}

		public GeoVector2D OffsetToAssembly {
			get;
			set;
		}

		public GeoVector2D OffsetToBaseline {
			get;
			set;
		}
		#endregion

		#region Containers
		public IList<string> SubAssemblyHooksFrom {
			get {
				return _subAssemblyHooksFrom;
			}
		}

		public IList<DumpCivil3DSubAssemblyLink> Links {
			get {
				return _links;
			}
		}

		public IList<string> SinglePointCodes {
			get {
				return _singlePointCodes;
			}
		}

		private readonly List<string> _subAssemblyHooksFrom = new List<string>();
		private readonly List<DumpCivil3DSubAssemblyLink> _links = new List<DumpCivil3DSubAssemblyLink>();
		private readonly List<string> _singlePointCodes = new List<string>();
		#endregion

		#region Constructor
		public DumpCivil3DSubAssembly() {
			Initialize();
		}

		private void Initialize() {

		}
		#endregion

		#region Reset
		/// <summary>
		/// Each link is cleared before the list is emptied, so a link object still referenced
		/// elsewhere is left empty too. Scalar properties are not reset.
		/// </summary>
		public void Clear(bool initialize) {
			for (int i = 0; i < _links.Count; i++) {
				_links[i].Clear(initialize);
			}
			_links.Clear();
			_subAssemblyHooksFrom.Clear();
			_singlePointCodes.Clear();
			if (initialize) {
				Initialize();
			}
		}
		#endregion

		#region I/O
		#region Single
		public void Read(System.IO.BinaryReader br) {
			Read(br, true);
		}

		/// <summary>
		/// Reads from the current stream position; the order here must match Write exactly.
		/// </summary>
		public void Read(System.IO.BinaryReader br, bool doublePrecision) {
			try {
				// Strings go through VesperFormat.ReadBinString and must have been written by
				// WriteBinString.
				Name = Vesper.VesperFormat.ReadBinString(br);

				DisplayName = Vesper.VesperFormat.ReadBinString(br);
				Description = Vesper.VesperFormat.ReadBinString(br);
				UniqueHandle = Vesper.VesperFormat.ReadBinString(br);

				SubAssemblyHookTo = Vesper.VesperFormat.ReadBinString(br);
				AssemblyBelongedTo = Vesper.VesperFormat.ReadBinString(br);

				IsSinglePoint = br.ReadBoolean();
				AttachedToOffsetAssembly = br.ReadBoolean();
				ToSide = br.ReadInt32();

				// Mismatched precision misaligns the rest of the record: reading float data as
				// double takes 32 bytes for the four offsets instead of 16, so the hook count
				// comes from the wrong bytes.
				if (doublePrecision) {
					OffsetToAssembly = new GeoVector2D(br.ReadDouble(), br.ReadDouble());
					OffsetToBaseline = new GeoVector2D(br.ReadDouble(), br.ReadDouble());
				}
				else {
					OffsetToAssembly = new GeoVector2D(br.ReadSingle(), br.ReadSingle());
					OffsetToBaseline = new GeoVector2D(br.ReadSingle(), br.ReadSingle());
				}

				// One count variable is reused for all three lists, each preceded by its own Int32
				// count.
				int nHooks = br.ReadInt32();
				for (int i = 0; i < nHooks; i++) {
					_subAssemblyHooksFrom.Add(Vesper.VesperFormat.ReadBinString(br));
				}

				nHooks = br.ReadInt32();
				for (int i = 0; i < nHooks; i++) {
					_singlePointCodes.Add(Vesper.VesperFormat.ReadBinString(br));
				}

				// Links come last, so a change to the link format affects only the tail of this
				// record.
				nHooks = br.ReadInt32();
				for (int i = 0; i < nHooks; i++) {
					DumpCivil3DSubAssemblyLink link = new DumpCivil3DSubAssemblyLink();
					link.Read(br, doublePrecision);
					_links.Add(link);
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

		/// <summary>
		/// Mirrors Read field for field; any change here needs the same change there.
		/// </summary>
		public void Write(System.IO.BinaryWriter bw, bool doublePrecision) {
			try {
				Vesper.VesperFormat.WriteBinString(bw, Name);

				Vesper.VesperFormat.WriteBinString(bw, DisplayName);
				Vesper.VesperFormat.WriteBinString(bw, Description);
				Vesper.VesperFormat.WriteBinString(bw, UniqueHandle);

				Vesper.VesperFormat.WriteBinString(bw, SubAssemblyHookTo);
				Vesper.VesperFormat.WriteBinString(bw, AssemblyBelongedTo);

				bw.Write(IsSinglePoint);
				bw.Write(AttachedToOffsetAssembly);
				bw.Write(ToSide);

				if (doublePrecision) {
					bw.Write(OffsetToAssembly.X);
					bw.Write(OffsetToAssembly.Y);
					bw.Write(OffsetToBaseline.X);
					bw.Write(OffsetToBaseline.Y);
				}
				else {
					// Narrowing to float keeps about seven significant digits per offset
					// component.
					bw.Write((float)OffsetToAssembly.X);
					bw.Write((float)OffsetToAssembly.Y);
					bw.Write((float)OffsetToBaseline.X);
					bw.Write((float)OffsetToBaseline.Y);
				}

				bw.Write(_subAssemblyHooksFrom.Count);
				foreach (string hook in _subAssemblyHooksFrom) {
					Vesper.VesperFormat.WriteBinString(bw, hook);
				}

				bw.Write(_singlePointCodes.Count);
				foreach (string code in _singlePointCodes) {
					Vesper.VesperFormat.WriteBinString(bw, code);
				}

				// Writing the count before the links lets Read know how many link records follow.
				bw.Write(_links.Count);
				foreach (DumpCivil3DSubAssemblyLink link in _links) {
					link.Write(bw, doublePrecision);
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
