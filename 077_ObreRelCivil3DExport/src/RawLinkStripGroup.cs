using System.Collections.Generic;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  The link strips of one subassembly along a corridor strip.
    /// </summary>
    public class RawLinkStripGroup : IDisplayNode
    {
        /// <summary>
        ///  Gets the corridor strip the group belongs to; its mesh points are the faces' points.
        /// </summary>
        public ExportCorridorStrip Parent { get; private set; }

        /// <summary>
        ///  Gets the applied subassembly that started the group.
        /// </summary>
        public ExportAppliedSubAssembly SubAssembly { get; private set; }

        /// <summary>
        ///  Gets the strips of faces of the group.
        /// </summary>
        public List<RawLinkStrip> Strips { get { return strips; } }

        private readonly List<RawLinkStrip> strips = new List<RawLinkStrip>();

        public RawLinkStripGroup(ExportCorridorStrip parent, ExportAppliedSubAssembly subAssembly)
        {
            Parent = parent;
            SubAssembly = subAssembly;
        }

        /// <summary>
        ///  The number of faces of all the group's strips.
        /// </summary>
        public int GetTotalFaceCount()
        {
            int result = 0;
            for (int i = 0; i < strips.Count; i++)
            {
                result += strips[i].Faces.Count;
            }
            return result;
        }

        public string AsString()
        {
            StringBuilder str = new StringBuilder();
            str.AppendFormat("SubAssembly : {0}\n", SubAssembly.SubAssemblyDbEntity.Name);
            str.AppendFormat("Strips      : {0}\n", strips.Count);
            for (int i = 0; i < strips.Count; i++)
            {
                str.AppendFormat("[{0}] stations {1} - {2}, faces {3}\n", i, strips[i].StartStation, strips[i].EndStation, strips[i].Faces.Count);
            }
            return str.ToString();
        }
    }
}
