using System.Collections.Generic;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  A strip of association link faces for DGN generation.
    /// </summary>
    public class RawLinkStrip : IDisplayNode
    {
        /// <summary>
        ///  Gets list of uniquely associated link faces.
        /// </summary>
        public List<RawLinkFace> Faces { get { return faces; } }

        /// <summary>
        ///  Gets or sets parent that carries strip of uniquely total mesh links.
        /// </summary>
        public RawLinkStripGroup Parent { get; set; }

        /// <summary>
        ///  Gets or sets start station of unique mesh link strip.
        /// </summary>
        public int StartStation { get; set; }

        /// <summary>
        ///  Gets or sets end station of unique mesh link strip.
        /// </summary>
        public int EndStation { get; set; }

        /// <summary>
        ///  Initializes a new instance of the <see cref="RawLinkStrip"/> class.
        /// </summary>
        public RawLinkStrip() { }

        /// <summary>
        ///  Initializes a new instance of the <see cref="RawLinkStrip"/> class.
        /// </summary>
        /// <param name="parent">referenced parent</param>
        /// <param name="startStation">referenced start station</param>
        public RawLinkStrip(RawLinkStripGroup parent, int startStation)
        {
            Parent = parent;
            StartStation = startStation;
        }

        /// <summary>
        ///  List of uniquely associated link faces.
        /// </summary>
        private readonly List<RawLinkFace> faces = new List<RawLinkFace>();

        /// <summary>
        ///  Generate a string representation of the class for debugging.
        /// </summary>
        /// <returns>class as a string</returns>
        public string AsString()
        {
            StringBuilder str = new StringBuilder();
            for (int i = 0; i < faces.Count; i++)
            {
                RawLinkFace face = faces[i];
                str.AppendFormat("Face [{0}]\n", i);
                str.AppendFormat("   Geo ABCD\n");
                // A face resolves its point coordinates through three parent levels up to the
                // owner of MeshPoints, so each level must be set before calling this.
                double[] pointA = face.Parent.Parent.Parent.MeshPoints[face.PointIndexA].BaselineXYZ;
                double[] pointB = face.Parent.Parent.Parent.MeshPoints[face.PointIndexB].BaselineXYZ;
                double[] pointC = face.Parent.Parent.Parent.MeshPoints[face.PointIndexC].BaselineXYZ;
                double[] pointD = face.Parent.Parent.Parent.MeshPoints[face.PointIndexD].BaselineXYZ;
                str.AppendFormat("      [{0,8}] : {1}, {2}, {3}\n", face.PointIndexA, pointA[0], pointA[1], pointA[2]);
                str.AppendFormat("      [{0,8}] : {1}, {2}, {3}\n", face.PointIndexB, pointB[0], pointB[1], pointB[2]);
                str.AppendFormat("      [{0,8}] : {1}, {2}, {3}\n", face.PointIndexC, pointC[0], pointC[1], pointC[2]);
                str.AppendFormat("      [{0,8}] : {1}, {2}, {3}\n", face.PointIndexD, pointD[0], pointD[1], pointD[2]);
            }
            return str.ToString();
        }
    }
}
