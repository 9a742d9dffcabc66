/*
 * Carries one face built between two calculated links of a link strip. It records point indices A
 * to D, map indices A to D, the station and subassembly it came from, the applied material id, and
 * flags that classify the face. It only stores these values and has no behavior of its own.
 */
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AECC.Interop.UiLand;

using Autodesk.AECC.Interop.UiRoadway;

using System.Xml.Serialization;
using Autodesk.AutoCAD.Geometry;

namespace ObreRel.Civil3D.Export
{
	// RawLinkFace Class
	public class RawLinkFace
	{
		// properties
		public RawLinkStrip Parent { get; set; }

		public ExportCalculatedLink Link1 { get; set; }
		public ExportCalculatedLink Link2 { get; set; }

		public string SubAssemblyName { get; set; }
		public string SubAssemblyClassName { get; set; }

		public double Station { get; set; }

		public int PointIndexA { get; set; }
		public int PointIndexB { get; set; }
		public int PointIndexC { get; set; }
		public int PointIndexD { get; set; }

		public int MapIndexA { get; set; }
		public int MapIndexB { get; set; }
		public int MapIndexC { get; set; }
		public int MapIndexD { get; set; }

		public int AppliedMaterialId { get; set; }

		public bool IsFillFace { get; set; }
		public bool IsTriangle { get; set; }

		public bool IsRegionFillFace { get; set; }

		public bool IsSpanMapped { get; set; }

		// constructor
		public RawLinkFace() { }

		// constructor
		public RawLinkFace(RawLinkStrip parent, ExportCalculatedLink link1, ExportCalculatedLink link2)
		{
			this.Parent = parent;

			this.Link1 = link1;
			this.Link2 = link2;
		}
	}
}
