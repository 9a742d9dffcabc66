using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
	/// <summary>
	/// Represents a subassembly point.
	/// </summary>
	/// <remarks>
	/// Note that these items are not VESPER elements and only exist inside 
	/// of other elements.
	/// </remarks>
	/// <remarks>
	/// VESPER version 2.00.
	/// </remarks>
	public class DumpCivil3DSubAssemblyPoint
	{
		#region [ private/protected fields ]
		private readonly List<string> _codes = new List<string>();
		#endregion

		#region [ default constructor ]
		/// <summary>
		/// Default constructor
		/// </summary>
		public DumpCivil3DSubAssemblyPoint() { Initialize(); }
		#endregion

		#region [ private/protected methods ]
		/// <summary>
		/// Common initialization.
		/// </summary>
		private void Initialize() { }
		#endregion

		#region [ public properties ]
		/// <summary>
		/// Gets and sets the index of this point.
		/// </summary>
		public int Index { get; set; }

		/// <summary>
		/// Gets and sets whether this is a hidden point.
		/// </summary>
		public bool IsHidden { get; set; }

		/// <summary>
		/// Gets and sets whether this is a loop point.
		/// </summary>
		public bool IsLoopPoint { get; set; }

		/// <summary>
		/// Gets and sets the station of this point.
		/// </summary>
		public double Station { get; set; }

		/// <summary>
		/// Gets and sets the offset of this point.
		/// </summary>
		public double Offset { get; set; }

		/// <summary>
		/// Gets and sets the elevation of this point.
		/// </summary>
		public double Elevation { get; set; }

		/// <summary>
		/// Returns the list of codes applied to this point.
		/// </summary>
		/// <remarks>
		/// Properties of type IList cannot be set, although the values of its items may be 
		/// set during deserialization. IList properties must be initialized during 
		/// construction of the instance.
		/// </remarks>
		public IList<string> Codes { get { return _codes; } }
		#endregion

		#region [ public methods ]
		/// <summary>
		/// Clears all the data in this instance, and possibly initializing all properties.
		/// </summary>
		/// <param name="initialize"></param>
		public void Clear(bool initialize)
		{
			_codes.Clear();
			if (initialize) { Initialize(); }
		}

		/// <summary>
		/// Reads a portion of a VESPER file. Default double precision behavior.
		/// </summary>
		/// <param name="br"></param>
		public void Read(BinaryReader br) { Read(br, true); }

		/// <summary>
		/// Reads a portion of a VESPER file.
		/// </summary>
		/// <param name="br"></param>
		/// <param name="doublePrecision"></param>
		public void Read(BinaryReader br, bool doublePrecision)
		{
			try {
				Index = br.ReadInt32();
				IsHidden = br.ReadBoolean();
				IsLoopPoint = br.ReadBoolean();
				// Count of code strings that follow. Codes are appended to the current list, so
				// clear it first when reusing an instance.
				int cCount = br.ReadInt32();
				for (int i = 0; i < cCount; i++) { _codes.Add(VesperFormat.ReadBinString(br)); }

				// Values are four-byte floats in single precision; the same choice must be made in
				// Write or the fields drift out of step.
				if (doublePrecision) {
					Station = br.ReadDouble();
					Offset = br.ReadDouble();
					Elevation = br.ReadDouble();
				} else {
					Station = br.ReadSingle();
					Offset = br.ReadSingle();
					Elevation = br.ReadSingle();
				}
			} catch (Exception ex) {
				// Errors report the container's type, since this point is not an element of its
				// own.
				throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
			}
		}

		/// <summary>
		/// Writes a portion of a VESPER file. Default double precision behavior.
		/// </summary>
		/// <param name="bw"></param>
		public void Write(BinaryWriter bw) { Write(bw, true); }

		/// <summary>
		/// Writes a portion of a VESPER file.
		/// </summary>
		/// <param name="bw"></param>
		/// <param name="doublePrecision"></param>
		public void Write(BinaryWriter bw, bool doublePrecision)
		{
			try {
				bw.Write(Index);
				bw.Write(IsHidden);
				bw.Write(IsLoopPoint);
				bw.Write(_codes.Count);
				// The code order and count written here must match what Read expects, with the
				// count first and then each string.
				foreach (string s in _codes) { VesperFormat.WriteBinString(bw, s); }
				if (doublePrecision) {
					bw.Write(Station);
					bw.Write(Offset);
					bw.Write(Elevation);
				} else {
					// Casting to float loses precision; for example 1234567.891 is stored as
					// 1234568.
					bw.Write((float)Station);
					bw.Write((float)Offset);
					bw.Write((float)Elevation);
				}
			} catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
			}
		}
		#endregion
	}
}
