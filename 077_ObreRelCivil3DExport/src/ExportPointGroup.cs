using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  Stores point group export data.
    /// </summary>
    public class ExportPointGroup : ExportElement
    {
        /// <summary>
        ///  Gets export element type of an ExportPointGroup object.
        /// </summary>
        public override ExportElementType ElementType { get { return ExportElementType.C3DPointGroup; } }

        public ExportPointGroup()
        {
        }

        public ExportPointGroup(string name, string handle, string description, string layerName)
            : base(name, handle, description, layerName)
        {
        }

        /// <summary>
        ///  Writes the type name, then the element data; Read expects the caller to have read
        ///  the type name.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
        }

        public override void Read(BinaryReader br)
        {
            ReadElementData(br);
        }

        public override string AsString()
        {
            StringBuilder str = new StringBuilder();
            str.Append(base.AsString());
            str.Append("--- no additional data ---\n");
            return str.ToString();
        }
    }
}
