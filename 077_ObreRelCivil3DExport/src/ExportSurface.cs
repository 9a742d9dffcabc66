/*
 * Describes an exported surface by its type, its material name and id, and texture mapping repeat
 * factors in U and V, and writes or reads those values on a binary stream. The surface type is
 * stored as its enum name and turned back into the enum by a string switch in Read. Both repeat
 * factors are 1.0 unless they are set.
 */
using System.Text;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AECC.Interop.UiLand;

using Autodesk.AECC.Interop.UiRoadway;

using Autodesk.AutoCAD.Geometry;

using System.IO;

namespace ObreRel.Civil3D.Export
{
	// ExportSurface Class
	public class ExportSurface : ExportElement
	{
		// members
		ExportSurfaceType surfaceType;
		private double mappingURepeat = 1.0;
		private double mappingVRepeat = 1.0;

		// properties
		public ExportSurfaceType SurfaceType
		{
			get { return surfaceType; }
			set { surfaceType = value; }
		}

		public double MappingURepeat
		{
			get { return mappingURepeat; }
			set { mappingURepeat = value; }
		}

		public double MappingVRepeat
		{
			get { return mappingVRepeat; }
			set { mappingVRepeat = value; }
		}

		public string Material { get; set; }
		public int MaterialId { get; set; }

		public override ExportElementType ElementType
		{
			get { return ExportElementType.C3DSurface; }
		}

		// constructor
		public ExportSurface()
		{
		}

		/// <summary>
		/// Passes the shared identity fields to the base constructor. MaterialId and the repeat
		/// factors keep their defaults until they are set.
		/// </summary>
		public ExportSurface(string name, string handle, string description, string layerName, string material, ExportSurfaceType surfType)
			: base(name, handle, description, layerName)
		{
			Material = material;
			this.surfaceType = surfType;
		}

		// read and write
		public override void Write(BinaryWriter bw)
		{
			WriteBinString(bw, this.ElementType.ToString());
			WriteElementData(bw);

			// The enum is written by name, not by number, so Read matches on these exact strings.
			WriteBinString(bw, surfaceType.ToString());
			WriteBinString(bw, Material);
			bw.Write(MaterialId);

			bw.Write(mappingURepeat);
			bw.Write(mappingVRepeat);
		}

		public override void Read(BinaryReader br)
		{
			ReadElementData(br);

			// The type name is held in buf and resolved only after the remaining fields are read,
			// because Write put it before them.
			string buf = ReadBinString(br);
			Material = ReadBinString(br);
			MaterialId = br.ReadInt32();

			mappingURepeat = br.ReadDouble();
			mappingVRepeat = br.ReadDouble();

			switch (buf)
			{
				case "Undefined":
					this.surfaceType = ExportSurfaceType.Undefined;
					break;
				case "Tin":
					this.surfaceType = ExportSurfaceType.Tin;
					break;
				case "TinVolume":
					this.surfaceType = ExportSurfaceType.TinVolume;
					break;
				case "Grid":
					this.surfaceType = ExportSurfaceType.Grid;
					break;
				case "GridVolume":
					this.surfaceType = ExportSurfaceType.GridVolume;
					break;

				// An unrecognized name leaves surfaceType unchanged.
				default:
					break;
			}
		}

		// debug
		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat("Material    : {0}\n", this.Material);
			sb.AppendFormat("MaterialID  : {0}\n", this.MaterialId);
			sb.AppendFormat("U Repeat    : {0}\n", mappingURepeat);
			sb.AppendFormat("V Repeat    : {0}\n", mappingVRepeat);
			sb.AppendFormat("SurfaceType : {0}\n", this.surfaceType);

			return sb.ToString();
		}
	}
}
