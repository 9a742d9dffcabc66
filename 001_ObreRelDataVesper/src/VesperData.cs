using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
	/// <summary>
	/// Represents the data in a VESPER file. Exposes all the types of 
	/// data that may be potentially be stored in VESPER files.
	/// </summary>
	/// <remarks>
	/// VESPER version 2.00.
	/// </remarks>
	public class VesperData
	{
		#region [ private/protected fields ]
		/// <summary>
		/// Offset of the header slot that holds the index position; -1 until a header is read or
		/// written, and WriteIndex seeks back to it to patch in the real index location.
		/// </summary>
		private long _indexOffsetPosition = -1;
		/// <summary>
		/// Top-level elements only; nested elements hang off their parent's Elements list and are
		/// reached by recursion.
		/// </summary>
		private readonly List<VesperElement> _elements = new List<VesperElement>();
		#endregion

		#region [ default constructor ]
		/// <summary>
		/// Default constructor.
		/// </summary>
		public VesperData() { Initialize(); }

		/// <summary>
		/// Data version constructor.
		/// </summary>
		public VesperData(int dataVersion) { Initialize(); DataVersion = dataVersion; }

		/// <summary>
		/// Double precision constructor.
		/// </summary>
		public VesperData(bool doublePrecision) { Initialize(); DoublePrecision = doublePrecision; }

		/// <summary>
		/// Data version and double precision constructor.
		/// </summary>
		public VesperData(int dataVersion, bool doublePrecision) { Initialize(); DataVersion = dataVersion; DoublePrecision = doublePrecision; }
		#endregion

		#region [ events ]
		/// <summary>
		/// Occurs when reading from a VESPER file for verbose reporting.
		/// </summary>
		public event EventHandler<VesperReadEventArgs> OnRead;

		/// <summary>
		/// Occurs when writing to a VESPER file for verbose reporting.
		/// </summary>
		public event EventHandler<VesperWriteEventArgs> OnWrite;
		#endregion

		#region [ private/protected methods ]
		/// <summary>
		/// Common initialization.
		/// </summary>
		private void Initialize()
		{
			// -1 marks a version not yet read from a file or set by a constructor.
			DataVersion = -1;
			// Double precision is the default, so 64-bit positions and double values are used
			// unless a header or constructor says otherwise.
			DoublePrecision = true;
			IndexPosition = -1;
		}

		/// <summary>
		/// Scans the index of a VESPER file.
		/// </summary>
		/// <param name="br"></param>
		private void ScanIndex(BinaryReader br)
		{
			try {
				// Requires ReadFileHeader to have run first, since it fills the index offset; with
				// the initial -1 the seek fails.
				br.BaseStream.Seek(_indexOffsetPosition, SeekOrigin.Begin);
				// Count of top-level index items; each one brings its own nested children through
				// ScanIndexItem.
				int eCount = br.ReadInt32();
				for (int i = 0; i < eCount; i++) {
					ScanIndexItem(br, null);
				}
			} catch (Exception ex) {
				// Any failure in the index, including an unsupported element, is wrapped as a
				// FileIO exception.
				throw new VesperException(Localizer.Get("ExceptionReadingIndex"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Scans an index item from the index.
		/// </summary>
		/// <param name="br">the file reader</param>
		/// <param name="parentElement">the parent element</param>
		private void ScanIndexItem(BinaryReader br, VesperElement parentElement)
		{
			// walk the nested index items depth first without recursion
			Stack<VesperElement> parents = new Stack<VesperElement>();
			// Each entry pairs with the parent on the same level of the parents stack and counts
			// how many sibling items are still to be read under that parent.
			Stack<int> remaining = new Stack<int>();
			parents.Push(parentElement);
			// Seeded with one so this call reads exactly one item plus all of its descendants.
			remaining.Push(1);

			while (remaining.Count > 0) {
				int left = remaining.Pop();
				// A level with nothing left is finished; drop its parent so Peek returns the
				// enclosing one.
				if (left <= 0) { parents.Pop(); continue; }
				// Put the decremented count back before pushing the child level, so the siblings
				// resume once the children are done.
				remaining.Push(left - 1);
				VesperElement currentParent = parents.Peek();

				string eType = VesperFormat.ReadBinString(br);
				int eVersion = br.ReadInt32();
				// The position width follows the header flag, 8 bytes in double precision and 4
				// otherwise; it must match what WriteIndex wrote.
				long ePosition = (DoublePrecision) ? br.ReadInt64() : br.ReadInt32();
				int childElementCount = br.ReadInt32();

				if (OnRead != null) {
					OnRead(this, new VesperReadEventArgs(eType, string.Empty, string.Format(CultureInfo.CurrentCulture, "V:{0}, P:{1}, S:{2}", eVersion, ePosition, childElementCount), br.BaseStream.Position));
				}
				VesperElement newElement = CreateVesperElement(eType, ePosition, eVersion, currentParent);
				// CreateVesperElement falls back to an undefined element for unknown names, so
				// this check only trips if it returns null.
				if (newElement == null) { throw new VesperException(Localizer.Get("ExceptionUnsupportedElement"), VesperExceptionReason.Creation); }

				parents.Push(newElement);
				// Children of the new element are read next, depth first; a count of zero pops
				// this level straight away.
				remaining.Push(childElementCount);
			}
		}

		/// <summary>
		/// Reads the VESPER file header.
		/// </summary>
		/// <param name="br"></param>
		private void ReadFileHeader(BinaryReader br)
		{
			try {
				// The first eight characters must spell the format signature exactly; any other
				// header is rejected.
				char[] version = br.ReadChars(8);
				if (version[0] != 'D' || version[1] != 'V' || version[2] != 'S' || version[3] != 'P'
					|| version[4] != '2' || version[5] != '0' || version[6] != '0' || version[7] != '0') {
					throw new VesperException(Localizer.Get("ExceptionBadHeader"), VesperExceptionReason.FileIO);
				}
				DataVersion = br.ReadInt32();
				int i = br.ReadInt32();
				// Any nonzero flag means double precision, matching the 1 and 0 that WriteHeader
				// writes.
				DoublePrecision = (i == 0) ? false : true;
				// Records where the index begins; the width depends on the precision flag read
				// just before it.
				_indexOffsetPosition = (DoublePrecision) ? br.ReadInt64() : br.ReadInt32();
				if (OnRead != null) {
					OnRead(this, new VesperReadEventArgs(string.Empty, Localizer.Get("EventInfoReadHeader"), string.Format(CultureInfo.CurrentCulture, "V:{0}, D:{1}, I:{2}", DataVersion, DoublePrecision, _indexOffsetPosition), br.BaseStream.Position));
				}
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionReadingHeader"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Writes the VESPER file header.
		/// </summary>
		/// <param name="bw"></param>
		private void WriteHeader(BinaryWriter bw)
		{
			// Written as an int, so the precision flag takes four bytes, as ReadFileHeader
			// expects.
			int precisionFlag = 1;
			if (OnWrite != null) {
				OnWrite(this, new VesperWriteEventArgs(string.Empty, Localizer.Get("EventInfoWriteHeader"), string.Format(CultureInfo.CurrentCulture, "V:{0}, D:{1}", DataVersion, DoublePrecision), bw.BaseStream.Position));
			}
			try {
				bw.Write('D');
				bw.Write('V');
				bw.Write('S');
				bw.Write('P');
				bw.Write('2');
				bw.Write('0');
				bw.Write('0');
				bw.Write('0');
				bw.Write(DataVersion);
				if (DoublePrecision) {
					bw.Write(precisionFlag);
					// Remember where the index position placeholder sits so WriteIndex can
					// overwrite it once the index's real location is known.
					_indexOffsetPosition = bw.BaseStream.Position;
					// Placeholder of 8 bytes in double precision; its width must match the one
					// WriteIndex later patches in.
					bw.Write((long)0);
				} else {
					precisionFlag = 0;
					bw.Write(precisionFlag);
					_indexOffsetPosition = bw.BaseStream.Position;
					bw.Write(0);
				}
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionWritingHeader"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Writes a VESPER file index.
		/// </summary>
		/// <param name="bw"></param>
		private void WriteIndex(BinaryWriter bw)
		{
			try {
				// The index goes after all element data, so the current stream end is its start.
				long indexPosition = bw.BaseStream.Position;
				IndexPosition = indexPosition;

				if (OnWrite != null) {
					OnWrite(this, new VesperWriteEventArgs(string.Empty, Localizer.Get("EventInfoWriteIndex"), string.Format(CultureInfo.CurrentCulture, "P:{0}", IndexPosition), bw.BaseStream.Position));
				}

				// write offset to index
				bw.BaseStream.Seek(_indexOffsetPosition, SeekOrigin.Begin);
				// Patches the placeholder left by WriteHeader with the index's real start.
				VesperFormat.WriteActualChunkLength(bw, DoublePrecision, indexPosition);

				// restore file position
				bw.BaseStream.Seek(indexPosition, SeekOrigin.Begin);

				// write number of child objects
				bw.Write(_elements.Count);

				// Each element's index entry holds the FilePosition set by that element's Write,
				// so the elements must be written before this runs.
				for (int i = 0; i < _elements.Count; i++) { WriteIndex(bw, _elements[i]); }
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionWritingIndex"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Writes a VESPER file element index.
		/// </summary>
		/// <param name="bw"></param>
		/// <param name="element"></param>
		private void WriteIndex(BinaryWriter bw, VesperElement element)
		{
			try {
				VesperFormat.WriteBinString(bw, element.ElementType.ToString());
				bw.Write(element.ElementVersion);
				// In single precision the position is cut to 32 bits, so files over 2 GB cannot be
				// indexed correctly in that mode.
				if (DoublePrecision) { bw.Write(element.FilePosition); }
				else { bw.Write((int)element.FilePosition); }
				bw.Write(element.Elements.Count);
				for (int i = 0; i < element.Elements.Count; i++) { WriteIndex(bw, element.Elements[i]); }
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionWritingIndex"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Creates a VESPER element based upon a given element type.
		/// </summary>
		/// <param name="elementType">the type of element to create</param>
		/// <param name="filePosition">the file position of this element, set when indexing</param>
		/// <param name="storedVersion">the file version of this element, set when indexing</param>
		/// <param name="parentElement">the parent element</param>
		/// <returns>the newly created element</returns>
		private VesperElement CreateVesperElement(string elementType, long filePosition, int storedVersion, VesperElement parentElement)
		{
			VesperElement existingElement = null;
			VesperElementType vet = VesperElementType.Undefined;
			try {
				// An unknown or malformed name leaves the type Undefined instead of throwing, so
				// the file can still be scanned.
				vet = (VesperElementType)Enum.Parse(typeof(VesperElementType), elementType);
			} catch { }

			switch (vet) {
				case VesperElementType.TriangleMesh: existingElement = new VesperTriangleMesh(); break;
				case VesperElementType.Shape: existingElement = new VesperShape(); break;
				case VesperElementType.TagCivil3DSurface: existingElement = new VesperTagCivil3DSurface(); break;
				case VesperElementType.Civil3DPointGroup: existingElement = new VesperCivil3DPointGroup(); break;
				case VesperElementType.Civil3DPipeNetwork: existingElement = new VesperCivil3DPipeNetwork(); break;
				case VesperElementType.ContainerCivil3DSite: existingElement = new VesperContainerCivil3DSite(); break;
				case VesperElementType.InfoSceneShift: existingElement = new VesperInfoSceneShift(); break;
				case VesperElementType.InfoCivil3DSource: existingElement = new VesperInfoCivil3DSource(); break;
				case VesperElementType.TagCivil3DAlignment: existingElement = new VesperTagCivil3DAlignment(); break;
				case VesperElementType.TagCivil3DLandFeatureLine: existingElement = new VesperTagCivil3DLandFeatureLine(); break;
				case VesperElementType.TagCivil3DCorridorRegion: existingElement = new VesperTagCivil3DCorridorRegion(); break;
				case VesperElementType.TagCivil3DCorridorSurface: existingElement = new VesperTagCivil3DCorridorSurface(); break;
				case VesperElementType.TagCivil3DCorridorFeatureLine: existingElement = new VesperTagCivil3DCorridorFeatureLine(); break;
				case VesperElementType.TagCivil3DCorridorBaseLine: existingElement = new VesperTagCivil3DCorridorBaseLine(); break;
				case VesperElementType.TagCivil3DCorridorSurfaceVertexPointCodes: existingElement = new VesperTagCivil3DCorridorSurfacePointCodes(); break;
				case VesperElementType.TagCivil3DCorridorSurfaceVertexStationsOffsetsElevations: existingElement = new VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations(); break;
				case VesperElementType.TagCivil3DCorridorSurfaceFaceData: existingElement = new VesperTagCivil3DCorridorSurfaceFaceData(); break;
				case VesperElementType.TagCivil3DCorridorSurfaceFaceStatus: existingElement = new VesperTagCivil3DCorridorSurfaceFaceStatus(); break;
				case VesperElementType.DumpCivil3DContainer: existingElement = new DumpCivil3DContainer(); break;
				// Unrecognized types become placeholder elements, which keeps the tree shape and
				// the index walk in step.
				default: existingElement = new VesperUndefinedElement(); break;
			}
			existingElement.FilePosition = filePosition;
			existingElement.StoredVersion = storedVersion;
			// A null parent means a top-level element, which is added to this instance's own list.
			if (parentElement != null) { parentElement.AddElement(existingElement); }
			else { _elements.Add(existingElement); }
			return existingElement;
		}
		#endregion

		#region [ public properties ]
		/// <summary>
		/// Gets and sets the file name associated with or to be associated with this VESPER 
		/// data instance.
		/// </summary>
		public string AssociatedFileName { get; set; }

		/// <summary>
		/// Gets and sets the VESPER data version.
		/// </summary>
		public int DataVersion { get; set; }

		/// <summary>
		/// Gets and sets the precision of floating point values.
		/// </summary>
		public bool DoublePrecision { get; set; }

		/// <summary>
		/// Gets and sets the position in the file for the index. This is set 
		/// when the index is written.
		/// </summary>
		public long IndexPosition { get; set; }

		/// <summary>
		/// Returns the VESPER elements of this data instance.
		/// </summary>
		/// <remarks>
		/// Properties of type IList cannot be set, although the values of its items may be 
		/// set during deserialization. IList properties must be initialized during 
		/// construction of the instance.
		/// </remarks>
		public IList<VesperElement> Elements { get { return _elements; } }
		#endregion

		#region [ public methods ]
		/// <summary>
		/// Scans a VESPER file.
		/// </summary>
		/// <param name="fileName">the VESPER file to scan</param>
		public void Scan(string fileName)
		{
			// Stored first so ReadSelected can reopen the same file later, even if scanning then
			// fails.
			AssociatedFileName = fileName;

			try {
				// Only the header and index are read here; element contents are loaded later by
				// ReadSelected.
				using (BinaryReader br = new BinaryReader(File.Open(fileName, FileMode.Open, FileAccess.Read))) {
					ReadFileHeader(br);
					ScanIndex(br);
				}
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionReading"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Reads selected data chunks from a VESPER file.
		/// </summary>
		public void ReadSelected()
		{
			try {
				// Depends on an earlier Scan or a set AssociatedFileName, and on the precision and
				// positions that Scan filled in.
				using (BinaryReader br = new BinaryReader(File.Open(AssociatedFileName, FileMode.Open, FileAccess.Read))) {
					for (int i = 0; i < _elements.Count; i++) {
						if (OnRead != null) {
							OnRead(this, new VesperReadEventArgs(_elements[i].ElementType.ToString(), string.Empty, string.Format(CultureInfo.CurrentCulture, "@:{0}", _elements[i].FilePosition), _elements[i].FilePosition));
						}
						_elements[i].Read(br, DoublePrecision);
					}
				}
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionReading"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Writes data to a VESPER file.
		/// </summary>
		public void Write(string fileName)
		{
			AssociatedFileName = fileName;

			try {
				// FileMode.Create truncates any existing file.
				using (BinaryWriter bw = new BinaryWriter(File.Open(fileName, FileMode.Create))) {
					// The header must come first because it reserves the slot that WriteIndex
					// fills in at the end.
					WriteHeader(bw);
					for (int i = 0; i < _elements.Count; i++) {
						if (OnWrite != null) {
							OnWrite(this, new VesperWriteEventArgs(_elements[i].ElementType.ToString(), string.Empty, string.Empty, bw.BaseStream.Position));
						}
						_elements[i].Write(bw, DoublePrecision);
					}
					WriteIndex(bw);
				}
			} catch (Exception ex) {
				throw new VesperException(Localizer.Get("ExceptionWriting"), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Clears all the data in this instance, possibly removing or keeping the child 
		/// elements, and possibly initializing all properties.
		/// </summary>
		/// <param name="initialize"></param>
		/// <param name="removeElements"></param>
		public void Clear(bool initialize, bool removeElements)
		{
			// Children are cleared first, while the list still holds them; then they may be
			// removed.
			for (int i = 0; i < _elements.Count; i++) { _elements[i].Clear(initialize, removeElements); }
			if (removeElements) { _elements.Clear(); }
			if (initialize) { Initialize(); }
		}

		/// <summary>
		/// Returns the subset of elements that are the same type as given.
		/// </summary>
		/// <param name="elementType">the type of element sought</param>
		/// <param name="recurse">whether to recursivley search child elements</param>
		/// <returns></returns>
		public IList<VesperElement> GetElements(VesperElementType elementType, bool recurse)
		{
			List<VesperElement> elements = new List<VesperElement>();
			for (int i = 0; i < _elements.Count; i++) {
				if (_elements[i].ElementType == elementType) { elements.Add(_elements[i]); }
				if (recurse) {
					IList<VesperElement> childElements = _elements[i].GetElements(elementType, recurse);
					if (childElements != null) { elements.AddRange(childElements); }
				}
			}
			// Returns null rather than an empty list when nothing matches, so callers must check
			// for null.
			return (elements.Count == 0) ? null : elements;
		}
		#endregion
	}
}
