/*
 * Holds one calculated shape with its area, its corridor codes and the links it contains, and
 * writes or reads them as a binary record. Write stores the type name, the shared element data,
 * the area, a counted list of codes and a counted list of links, each link written in full with
 * its own points. Read consumes the same sequence. AsString reports only the area and the codes.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace ObreRel.Civil3D.Export
{
    public class ExportCalculatedShape : ExportElement
    {
        #region Override Methods

        public override ExportElementType ElementType { get { return ExportElementType.C3DCalculatedShape; } }
        public double Area { get; set; }
        public List<ExportCalculatedLink> CalculatedLinks { get { return calculatedLinks; } }
        public List<string> CorridorCodes { get { return corridorCodes; } }

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString()); // From the actual ElementType property, not ExportElement, so it'll always reflect the correct element type

            WriteElementData(bw);
            bw.Write(Area);

            bw.Write(corridorCodes.Count);
            for (int i = 0; i < corridorCodes.Count; i++)
            {
                WriteBinString(bw, corridorCodes[i]);
            }

            // Each link is serialised in full, points included, so after Read the shape holds its
            // own new link objects.
            bw.Write(calculatedLinks.Count);
            for (int i = 0; i < calculatedLinks.Count; i++)
            {
                calculatedLinks[i].Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            // The stored element type is not needed, it is always a calculated shape

            string dummy = ReadBinString(br);

            ReadElementData(br);

            this.Area = br.ReadDouble();

            // Codes and links are appended, so a fresh instance ends up with exactly the stored
            // items.
            int len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                corridorCodes.Add(ReadBinString(br));
            }

            len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                ExportCalculatedLink calculatedLink = new ExportCalculatedLink();
                calculatedLink.Read(br);
                calculatedLinks.Add(calculatedLink);
            }
        }

        public override string AsString()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            sb.Append(base.AsString());
            // This line is fixed text because the shape keeps no owning subassembly, and the
            // contained links are not listed in the dump.
            sb.Append("SubAssemblyBelongedTo   : (present in IAecc not in Export)\n");
            sb.AppendFormat("Area                    : {0}\n", this.Area);

            sb.AppendFormat("Corridor Codes Count    : {0}\n", corridorCodes.Count);

            sb.Append("\n--- Corridor Codes ---\n");
            for (int i = 0; i < corridorCodes.Count; i++)
            {
                sb.AppendFormat("[{0}] : {1}\n", i, corridorCodes[i]);
            }

            return sb.ToString();
        }

        #endregion

        #region Instance Variables

        private List<ExportCalculatedLink> calculatedLinks = new List<ExportCalculatedLink>(); // Shapes contain links, it is the standard
        private List<string> corridorCodes = new List<string>();

        #endregion
    }
}
