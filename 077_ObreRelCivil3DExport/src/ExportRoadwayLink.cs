/*
 * Stores a roadway link's index, its code strings and its points, and round-trips them through a
 * binary stream. Write and Read share this layout: type tag, shared element data, Index as a
 * 64-bit integer, an Int32 count of codes followed by each code string, then an Int32 count of
 * points followed by each point's own record. AsString lists the codes first and then each point's
 * text for debugging.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AECC.Interop.UiLand;

using Autodesk.AECC.Interop.UiRoadway;

using Autodesk.AutoCAD.Geometry;

using System.IO;

namespace ObreRel.Civil3D.Export
{
	// RoadwayLink Class
	public class ExportRoadwayLink : ExportElement
	{
		public long Index { get; set; }

		// properties
		public override ExportElementType ElementType
		{
			get { return ExportElementType.C3DRoadwayLink; }
		}

		public List<ExportRoadwayPoint> RoadwayPoints
		{
			get { return roadwayPoints; }
		}

		public List<string> RoadwayCodes
		{
			get { return roadwayCodes; }
		}

		// members
		private readonly List<ExportRoadwayPoint> roadwayPoints = new List<ExportRoadwayPoint>();
		private readonly List<string> roadwayCodes = new List<string>();

		public override void Write(BinaryWriter bw)
		{
			WriteBinString(bw, this.ElementType.ToString());
			WriteElementData(bw);

			// Index is a long, so it takes eight bytes, and Read must use ReadInt64 to match.
			bw.Write(this.Index);

			bw.Write(roadwayCodes.Count);
			for (int i = 0; i < roadwayCodes.Count; i++)
				WriteBinString(bw, roadwayCodes[i]);

			bw.Write(roadwayPoints.Count);
			for (int i = 0; i < roadwayPoints.Count; i++)
				roadwayPoints[i].Write(bw);
		}

		public override void Read(BinaryReader br)
		{
			ReadBinString(br);
			ReadElementData(br);

			Index = br.ReadInt64();

			// Codes are read before points because Write emits them first. Changing the order on
			// only one side would misread every later field.
			int cnt1 = br.ReadInt32();
			for (int i = 0; i < cnt1; i++)
			{
				// Each code is appended, and the list is not cleared before reading.
				roadwayCodes.Add(ReadBinString(br));
			}

			int cnt2 = br.ReadInt32();
			for (int i = 0; i < cnt2; i++)
			{
				ExportRoadwayPoint rp = new ExportRoadwayPoint();
				rp.Read(br);
				roadwayPoints.Add(rp);
			}
		}

		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat("Index                : {0}\n", this.Index);
			sb.AppendFormat("Roadway Points Count : {0}\n", this.roadwayPoints.Count);
			sb.AppendFormat("Roadway Codes Count  : {0}\n", this.roadwayCodes.Count);

			sb.Append("\n--- Roadway Codes ---\n");
			for (int i = 0; i < roadwayCodes.Count; i++)
			{
				sb.AppendFormat("[{0}] : {1}\n", i, this.roadwayCodes[i]);
			}

			sb.AppendFormat("\n--- Roadway Points ---\n");
			for (int i = 0; i < roadwayPoints.Count; i++)
			{
				sb.AppendFormat("[{0}]\n", i);
				sb.Append(this.roadwayPoints[i].AsString());
			}

			return sb.ToString();
		}
	}
}
