using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
	// RoadwayShape Class
	public class ExportRoadwayShape : ExportElement
	{
		public long Index { get; set; }

		// properties
		public override ExportElementType ElementType
		{
			get { return ExportElementType.C3DRoadwayShape; }
		}

		public List<ExportRoadwayLink> RoadwayLinks
		{
			get { return roadwayLinks; }
		}

		public List<string> RoadwayCodes
		{
			get { return roadwayCodes; }
		}

		// members
		private readonly List<ExportRoadwayLink> roadwayLinks = new List<ExportRoadwayLink>();
		private readonly List<string> roadwayCodes = new List<string>();

		/// <summary>
		/// Same layout as a roadway link: type, element data, Int64 index, codes, then links.
		/// </summary>
		public override void Write(BinaryWriter bw)
		{
			WriteBinString(bw, this.ElementType.ToString());
			WriteElementData(bw);

			bw.Write(this.Index);

			bw.Write(roadwayCodes.Count);
			for (int i = 0; i < roadwayCodes.Count; i++)
				WriteBinString(bw, roadwayCodes[i]);

			bw.Write(roadwayLinks.Count);
			for (int i = 0; i < roadwayLinks.Count; i++)
				roadwayLinks[i].Write(bw);
		}

		public override void Read(BinaryReader br)
		{
			ReadBinString(br);
			ReadElementData(br);

			Index = br.ReadInt64();

			int cnt1 = br.ReadInt32();
			for (int i = 0; i < cnt1; i++)
			{
				roadwayCodes.Add(ReadBinString(br));
			}

			int cnt2 = br.ReadInt32();
			for (int i = 0; i < cnt2; i++)
			{
				ExportRoadwayLink rl = new ExportRoadwayLink();
				rl.Read(br);
				roadwayLinks.Add(rl);
			}
		}

		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());
			sb.AppendFormat("Index               : {0}\n", this.Index);
			sb.AppendFormat("Roadway Links Count : {0}\n", this.roadwayLinks.Count);
			sb.AppendFormat("Roadway Codes Count : {0}\n", this.roadwayCodes.Count);

			sb.Append("\n--- Roadway Codes ---\n");
			for (int i = 0; i < roadwayCodes.Count; i++)
			{
				sb.AppendFormat("[{0}] : {1}\n", i, this.roadwayCodes[i]);
			}

			sb.Append("\n--- Roadway Links ---\n");
			for (int i = 0; i < roadwayLinks.Count; i++)
			{
				sb.AppendFormat("[{0}]\n", i);
				sb.Append(this.roadwayLinks[i].AsString());
			}

			return sb.ToString();
		}
	}
}
