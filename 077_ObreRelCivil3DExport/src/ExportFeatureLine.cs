/*
 * Holds a feature line's code name and its ordered points. Write puts them on a binary stream
 * after the type tag and the shared element data, and Read takes them back in the same order.
 * Points are stored as an Int32 count followed by each point's own Write output.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Autodesk.AECC.Interop.Land;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using System.IO;
using Autodesk.AutoCAD.EditorInput;

namespace ObreRel.Civil3D.Export
{
	public class ExportFeatureLine : ExportElement
	{
		// properties
		public override ExportElementType ElementType
		{
			get { return ExportElementType.C3DFeatureLine; }
		}

		public string CodeName { get; set; }

		public List<ExportFeatureLinePoint> FeatureLinePoints
		{
			get { return featureLinePoints; }
		}

		// members
		private readonly List<ExportFeatureLinePoint> featureLinePoints = new List<ExportFeatureLinePoint>();

		public override void Write(BinaryWriter bw)
		{
			WriteBinString(bw, this.ElementType.ToString());
			WriteElementData(bw);

			WriteBinString(bw, this.CodeName);

			// The count prefix tells Read how many point records follow.
			bw.Write(featureLinePoints.Count);
			for (int i = 0; i < featureLinePoints.Count; i++)
				featureLinePoints[i].Write(bw);
		}

		public override void Read(BinaryReader br)
		{
			ReadBinString(br);
			ReadElementData(br);

			CodeName = ReadBinString(br);

			// Points are appended to the existing list, so reading into an instance that already
			// has points keeps the old ones in front of the new ones.
			int cnt = br.ReadInt32();
			for (int i = 0; i < cnt; i++)
			{
				ExportFeatureLinePoint flp = new ExportFeatureLinePoint();
				flp.Read(br);
				featureLinePoints.Add(flp);
			}
		}

		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat("Code Name          : {0}\n", this.CodeName);
			sb.AppendFormat("FeatureLine Points : {0}\n", this.featureLinePoints.Count);

			sb.Append("\n--- FeatureLine Points ---\n");
			for (int i = 0; i < featureLinePoints.Count; i++)
			{
				sb.AppendFormat("[{0}] {1}\n", i, featureLinePoints[i].AsString());
			}

			return sb.ToString();
		}
	}
}
