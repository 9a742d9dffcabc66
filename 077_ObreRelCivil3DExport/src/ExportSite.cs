using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  Stores site export data.
    /// </summary>
    public class ExportSite : ExportElement
    {
        /// <summary>
        ///  Gets export element type of an ExportSite object.
        /// </summary>
        public override ExportElementType ElementType { get { return ExportElementType.C3DSite; } }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportSite"/> class.
        /// </summary>
        public ExportSite()
        {
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportSite"/> class.
        /// </summary>
        /// <param name="name">name of the object</param>
        /// <param name="handle">database handle of the object</param>
        /// <param name="description">description of the object</param>
        /// <param name="layerName">layer object resides on</param>
        public ExportSite(string name, string handle, string description, string layerName)
            : base(name, handle, description, layerName)
        {
        }

        /// <summary>
        ///  Writes data to file.
        /// </summary>
        /// <param name="bw">binary writer</param>
        public override void Write(BinaryWriter bw)
        {
            // Write puts the type string first, but Read reads the element data straight away, so
            // the caller must consume the type string before calling Read.
            WriteBinString(bw, ElementType.ToString());  //  write export element type
            WriteElementData(bw);  //  write element
        }

        /// <summary>
        ///  Reads data from file.
        /// </summary>
        /// <param name="br">binary reader</param>
        public override void Read(BinaryReader br)
        {
            ReadElementData(br);
        }

        /// <summary>
        ///  Returns a string representation of the class.
        /// </summary>
        /// <returns>class as a string</returns>
        public override string AsString()
        {
            StringBuilder str = new StringBuilder();
            str.Append(base.AsString());
            str.Append("--- no additional data ---\n");
            // A site adds no data beyond the base element data.
            str.Append("--- extraction performed without export object ---\n");
            return str.ToString();
        }
    }
}
