/*
 * Holds one applied assembly for the export, made of its calculated links, points and shapes plus
 * a nested applied-subassembly collection, and moves them to and from a binary stream. Write emits
 * the element type name and the shared element data, then each list as an Int32 count followed by
 * its items, then the subassembly collection. Read consumes the same sequence in the same order,
 * so a change to one method must be mirrored in the other. AsString builds a text dump of counts
 * and point details, and link lookup by code is handed to the subassembly collection.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    public class ExportAppliedAssembly : ExportElement
    {
        #region Override Methods

        /// <summary>
        /// Fixed per class; Write stores its name string so the stream records which kind of
        /// element follows.
        /// </summary>
        public override ExportElementType ElementType { get { return ExportElementType.C3DAppliedAssembly; } }

        #endregion

        #region Instance Properties

        /// <summary>
        /// No member here replaces the collection objects created with the instance, so callers can
        /// fill them directly before Write.
        /// </summary>
        public ExportAppliedSubAssemblies AppliedSubassemblies { get { return appliedSubassemblies; } }
        public List<ExportCalculatedLink> CalculatedLinks { get { return calculatedLinks; } }
        public List<ExportCalculatedPoint> CalculatedPoints { get { return calculatedPoints; } }
        public List<ExportCalculatedShape> CalculatedShapes { get { return calculatedShapes; } }

        #endregion

        #region Instance Methods

        /// <summary>
        /// Passes both arguments unchanged to the nested subassembly collection; the assembly's own
        /// CalculatedLinks list is not consulted.
        /// </summary>
        public IList<ExportCalculatedLink> GetCalculatedLinks(string code, bool fromShapes)
        {
            return appliedSubassemblies.GetCalculatedLinks(code, fromShapes);
        }

        #endregion

        #region Override Methods

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);

            // Each list is prefixed by its count so Read knows how many items to construct; an
            // empty list writes only a zero.
            bw.Write(calculatedLinks.Count);
            for (int i = 0; i < calculatedLinks.Count; i++)
            {
                calculatedLinks[i].Write(bw);
            }

            bw.Write(calculatedPoints.Count);
            for (int i = 0; i < calculatedPoints.Count; i++)
            {
                calculatedPoints[i].Write(bw);
            }

            bw.Write(calculatedShapes.Count);
            for (int i = 0; i < calculatedShapes.Count; i++)
            {
                calculatedShapes[i].Write(bw);
            }

            appliedSubassemblies.Write(bw);
        }

        public override void Read(BinaryReader br)
        {
            // The stored type name is read only to keep the stream position aligned with what
            // Write produced.
            string overriddenElementType = ReadBinString(br);

            ReadElementData(br);

            // Items are appended to the lists that already exist, so reading into a fresh instance
            // gives lists matching the stream exactly.
            int len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                ExportCalculatedLink calculatedLink = new ExportCalculatedLink();
                calculatedLink.Read(br);
                calculatedLinks.Add(calculatedLink);
            }

            len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                ExportCalculatedPoint calculatedPoint = new ExportCalculatedPoint();
                calculatedPoint.Read(br);
                calculatedPoints.Add(calculatedPoint);
            }

            len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                ExportCalculatedShape calculatedShape = new ExportCalculatedShape();
                calculatedShape.Read(br);
                calculatedShapes.Add(calculatedShape);
            }

            appliedSubassemblies.Read(br);
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            // A zero object is reported before ObjectIds is touched; otherwise a null ObjectIds
            // array is shown as not extracted rather than counted.
            if (this.appliedSubassemblies.IsZeroObject)
            {
                sb.Append("Applied Subassemblies ObjectID's Count : (!) ZERO OBJECT\n");
                sb.Append("Applied Subassemblies Count            : (!) ZERO OBJECT\n");
            }
            else
            {
                if (this.appliedSubassemblies.ObjectIds == null)
                {
                    sb.Append("Applied Subassemblies ObjectID's Count : (Available in API but not extracted)\n");
                }
                else
                {
                    sb.AppendFormat("Applied Subassemblies ObjectID's Count : {0}\n", appliedSubassemblies.ObjectIds.Length);
                }

                sb.AppendFormat("Applied Subassemblies Count            : {0}\n", appliedSubassemblies.AppliedSubAssemblies.Count);
            }

            sb.AppendFormat("Calculated Links Count                 : {0}\n", this.CalculatedLinks.Count);
            sb.AppendFormat("Calculated Points Count                : {0}\n", this.calculatedPoints.Count);
            sb.AppendFormat("Calculated Shapes Count                : {0}\n", this.calculatedShapes.Count);

            // Only points are expanded item by item; links and shapes appear as counts above.
            sb.AppendFormat("\n--- Calculated Points ---\n");
            for (int i = 0; i < calculatedPoints.Count; i++)
            {
                sb.AppendFormat("[{0}]\n", i);
                sb.Append(calculatedPoints[i].AsString());
            }

            return sb.ToString();
        }

        #endregion

        #region Instance Variables

        private ExportAppliedSubAssemblies appliedSubassemblies = new ExportAppliedSubAssemblies();
        private List<ExportCalculatedLink> calculatedLinks = new List<ExportCalculatedLink>();
        private List<ExportCalculatedPoint> calculatedPoints = new List<ExportCalculatedPoint>();
        private List<ExportCalculatedShape> calculatedShapes = new List<ExportCalculatedShape>();

        #endregion
    }
}
