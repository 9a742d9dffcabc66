/*
 * Serializes an assembly element to and from a binary stream and formats it as debug text. Write
 * and Read keep the same order: type tag, shared element data, then the code set style name.
 */
using System.Text;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AECC.Interop.UiLand;

using Autodesk.AECC.Interop.UiRoadway;

using System.IO;

namespace ObreRel.Civil3D.Export
{
	public class ExportAssembly : ExportElement
	{
		// properties
		public override ExportElementType ElementType
		{
			get { return ExportElementType.C3DAssembly; }
		}

		public string CodeSetStyleName { get; set; }

		// read and write
		public override void Write(BinaryWriter bw)
		{
			WriteBinString(bw, this.ElementType.ToString());
			WriteElementData(bw);

			WriteBinString(bw, this.CodeSetStyleName);
		}

		public override void Read(BinaryReader br)
		{
			// The type tag is read and discarded so the stream stays aligned with what Write
			// emitted.
			ReadBinString(br);
			ReadElementData(br);

			CodeSetStyleName = ReadBinString(br);
		}

		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());

			sb.AppendFormat("CodeSet Style Name : {0}\n", this.CodeSetStyleName);

			return sb.ToString();
		}
	}
}
