using System;
using System.IO;
using System.Globalization;
using System.Text;

namespace ObreRel.Data.Vesper
{
	/// <summary>
	/// Represents a Civil 3D land feature line including its lengths, 
	/// elevation and grade ranges.
	/// </summary>
	/// <remarks>
	/// VESPER version 1.00.
	/// </remarks>
	public class VesperTagCivil3DLandFeatureLine : VesperElement
	{
		#region [ default constructor ]
		/// <summary>
		/// Default constructor.
		/// </summary>
		public VesperTagCivil3DLandFeatureLine() { Initialize(); }

		/// <summary>
		/// Value constructor.
		/// </summary>
		public VesperTagCivil3DLandFeatureLine(string handle, string description, string layerName, string name, string siteName, string siteHandle, int elevationPointCount, int piPointCount, double length2D, double length3D, double maximumElevation, double minimumElevation, double maximumGrade, double minimumGrade)
		{
			Initialize();
			Handle = handle; Description = description; LayerName = layerName; Name = name; SiteName = siteName; SiteHandle = siteHandle;
			ElevationPointCount = elevationPointCount; PiPointCount = piPointCount;
			Length2D = length2D; Length3D = length3D; MaximumElevation = maximumElevation; MinimumElevation = minimumElevation; MaximumGrade = maximumGrade; MinimumGrade = minimumGrade;
		}
		#endregion

		#region [ private/protected methods ]
		/// <summary>
		/// Common initialization.
		/// </summary>
		private void Initialize()
		{
			Handle = string.Empty; Description = string.Empty; LayerName = string.Empty; Name = string.Empty; SiteName = string.Empty; SiteHandle = string.Empty;
			ElevationPointCount = 0; PiPointCount = 0;
			Length2D = 0; Length3D = 0; MaximumElevation = 0; MinimumElevation = 0; MaximumGrade = 0; MinimumGrade = 0;
		}
		#endregion

		#region [ public properties ]
		/// <summary>
		/// Gets the version of this element.
		/// </summary>
		public override int ElementVersion { get { return 01; } }

		/// <summary>
		/// Gets the type of this element.
		/// </summary>
		public override VesperElementType ElementType { get { return VesperElementType.TagCivil3DLandFeatureLine; } }

		/// <summary>
		/// Gets whether individual reading of this element is allowed.
		/// </summary>
		public override bool AllowIndividualReading { get { return false; } }

		/// <summary>
		/// Gets whether individual selection of this element is allowed.
		/// </summary>
		public override bool AllowSelection { get { return false; } }

		/// <summary>
		/// Gets and sets the source object handle.
		/// </summary>
		public string Handle { get; set; }

		/// <summary>
		/// Gets and sets the feature line description.
		/// </summary>
		public string Description { get; set; }

		/// <summary>
		/// Gets and sets the feature line layer name.
		/// </summary>
		public string LayerName { get; set; }

		/// <summary>
		/// Gets and sets the feature line name.
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// Gets and sets the site name.
		/// </summary>
		public string SiteName { get; set; }

		/// <summary>
		/// Gets and sets the source object site handle.
		/// </summary>
		public string SiteHandle { get; set; }

		/// <summary>
		/// Gets and sets the number of elevation points.
		/// </summary>
		public int ElevationPointCount { get; set; }

		/// <summary>
		/// Gets and sets the number of PI points.
		/// </summary>
		public int PiPointCount { get; set; }

		/// <summary>
		/// Gets and sets the two dimensional length.
		/// </summary>
		public double Length2D { get; set; }

		/// <summary>
		/// Gets and sets the three dimensional length.
		/// </summary>
		public double Length3D { get; set; }

		/// <summary>
		/// Gets and sets the maximum elevation.
		/// </summary>
		public double MaximumElevation { get; set; }

		/// <summary>
		/// Gets and sets the minimum elevation.
		/// </summary>
		public double MinimumElevation { get; set; }

		/// <summary>
		/// Gets and sets the maximum grade.
		/// </summary>
		public double MaximumGrade { get; set; }

		/// <summary>
		/// Gets and sets the minimum grade.
		/// </summary>
		public double MinimumGrade { get; set; }
		#endregion

		#region [ public methods ]
		#region [ Read ]
		/// <summary>
		/// Reads a VESPER file. Used by owning element or data class to read a 
		/// specific location in the file. Default double precision behavior.
		/// </summary>
		/// <param name="br"></param>
		public override void Read(BinaryReader br) { Read(br, true); }

		/// <summary>
		/// Reads a VESPER file. Used by owning element or data class to read a 
		/// specific location in the file.
		/// </summary>
		/// <param name="br"></param>
		/// <param name="doublePrecision"></param>
		public override void Read(BinaryReader br, bool doublePrecision)
		{
			try {
				// Reads from the position recorded in the index, so the element must have been
				// scanned or written first.
				br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
				// The chunk length is read only to move past it; the fields follow straight after.
				VesperFormat.ReadChunkLength(br, doublePrecision);
				Handle = VesperFormat.ReadBinString(br);
				Description = VesperFormat.ReadBinString(br);
				LayerName = VesperFormat.ReadBinString(br);
				Name = VesperFormat.ReadBinString(br);
				// The field order must match Write exactly, since nothing in the file marks where
				// each field starts.
				SiteName = VesperFormat.ReadBinString(br); SiteHandle = VesperFormat.ReadBinString(br);
				ElevationPointCount = br.ReadInt32(); PiPointCount = br.ReadInt32();
				if (doublePrecision) {
					Length2D = br.ReadDouble();
					Length3D = br.ReadDouble();
					MaximumElevation = br.ReadDouble();
					MinimumElevation = br.ReadDouble();
					MaximumGrade = br.ReadDouble();
					MinimumGrade = br.ReadDouble();
				} else {
					Length2D = br.ReadSingle();
					Length3D = br.ReadSingle();
					MaximumElevation = br.ReadSingle();
					MinimumElevation = br.ReadSingle();
					MaximumGrade = br.ReadSingle();
					MinimumGrade = br.ReadSingle();
				}
				// Child elements are read in turn after this element's own fields.
				for (int i = 0; i < Elements.Count; i++) { Elements[i].Read(br, doublePrecision); }
			} catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), ex, VesperExceptionReason.FileIO);
			}
			// Set only after a read with no exception, so a failed read leaves IsRead unchanged.
			IsRead = true;
		}
		#endregion

		#region [ Write ]
		/// <summary>
		/// Writes a VESPER file. Used by owning element or data class to write a 
		/// specific location in the file. Default double precision behavior.
		/// </summary>
		/// <param name="bw"></param>
		public override void Write(BinaryWriter bw) { Write(bw, true); }

		/// <summary>
		/// Writes a VESPER file. Used by owning element or data class to write a 
		/// specific location in the file.
		/// </summary>
		/// <param name="bw"></param>
		/// <param name="doublePrecision"></param>
		public override void Write(BinaryWriter bw, bool doublePrecision)
		{
			long elementLengthPosition = -1;
			try {
				// Reserves the chunk length slot and returns its position, which is patched once
				// the body and children are written.
				elementLengthPosition = VesperFormat.WriteChunkHead(bw, doublePrecision);
				VesperFormat.WriteBinString(bw, Handle);
				VesperFormat.WriteBinString(bw, Description);
				VesperFormat.WriteBinString(bw, LayerName);
				VesperFormat.WriteBinString(bw, Name);
				VesperFormat.WriteBinString(bw, SiteName); VesperFormat.WriteBinString(bw, SiteHandle);
				bw.Write(ElevationPointCount); bw.Write(PiPointCount);
				if (doublePrecision) {
					bw.Write(Length2D);
					bw.Write(Length3D);
					bw.Write(MaximumElevation);
					bw.Write(MinimumElevation);
					bw.Write(MaximumGrade);
					bw.Write(MinimumGrade);
				} else {
					bw.Write((float)Length2D);
					bw.Write((float)Length3D);
					bw.Write((float)MaximumElevation);
					bw.Write((float)MinimumElevation);
					bw.Write((float)MaximumGrade);
					bw.Write((float)MinimumGrade);
				}
				// Children are written inside this chunk, so the patched length covers them too.
				for (int i = 0; i < Elements.Count; i++) { Elements[i].Write(bw, doublePrecision); }
				// Fills in the real chunk length now that the end of the chunk is known.
				VesperFormat.WriteChunkLength(bw, doublePrecision, elementLengthPosition);
			} catch (Exception ex) {
				throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType), ex, VesperExceptionReason.FileIO);
			}
			// FilePosition becomes the chunk start, which WriteIndex stores and Read later seeks
			// to.
			IsWritten = true; FilePosition = elementLengthPosition;
		}
		#endregion

		#region [ Clear ]
		/// <summary>
		/// Clears all the data in this instance, possibly removing or keeping the child 
		/// elements, and possibly initializing all properties.
		/// </summary>
		/// <param name="initialize"></param>
		/// <param name="removeElements"></param>
		public override void Clear(bool initialize, bool removeElements)
		{
			base.Clear(initialize, removeElements);
			// The base clears the children first; Initialize then resets this element's own
			// fields.
			if (initialize) { Initialize(); }
		}
		#endregion

		#region [ AsString ]
		/// <summary>
		/// Returns a formatted string containing of the values of this element 
		/// instance.
		/// </summary>
		public override string AsString()
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(base.AsString());
			// Uses the current culture, so number formatting depends on the machine's settings.
			sb.AppendFormat("Handle : {0}\n", Handle);
			sb.AppendFormat("Description : {0}\n", Description);
			sb.AppendFormat("Layer Name : {0}\n", LayerName);
			sb.AppendFormat("Name : {0}\n", Name);
			sb.AppendFormat("Site Name : {0}\n", SiteName);
			sb.AppendFormat("Site Handle : {0}\n", SiteHandle);
			sb.AppendFormat("Elevation Point Count : {0}\n", ElevationPointCount);
			sb.AppendFormat("PI Point Count : {0}\n", PiPointCount);
			sb.AppendFormat("Length 2D : {0}\n", Length2D);
			sb.AppendFormat("Length 3D : {0}\n", Length3D);
			sb.AppendFormat("Max Elevation : {0}\n", MaximumElevation);
			sb.AppendFormat("Min Elevation : {0}\n", MinimumElevation);
			sb.AppendFormat("Max Grade : {0}\n", MaximumGrade);
			sb.AppendFormat("Min Grade : {0}\n", MinimumGrade);
			return sb.ToString();
		}
		#endregion
		#endregion
	}
}
