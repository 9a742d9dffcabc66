/*
 * Holds a list of offset baseline records of mixed kinds plus an optional list of their names, and
 * writes and reads them in one binary stream. Each record is preceded by its element type name so
 * that Read can create the matching class before that class reads its own data. Because each
 * record's own Write also starts with its type name, the name appears twice in the stream. The
 * first copy is read by the switch here, and the second by the record's Read.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    public class ExportOffsetBaseLines : ExportElement
    {
        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DOffsetBaseLines; }
        }
        public String[] OffsetBaselineNames
        {
            get;
            set;
        }
        public List<ExportBaseBaseLine> BaseBaseLines
        {
            get { return baseBaseLines; }
        }
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
            // A null names array writes a count of 0, and Read leaves the array null for a count
            // of 0, so an empty array comes back as null.
            if (OffsetBaselineNames == null)
            {
                int cnt = 0;
                bw.Write(cnt);
            }
            else
            {
                bw.Write(OffsetBaselineNames.Length);
                for (int i = 0; i < OffsetBaselineNames.Length; i++)
                {
                    WriteBinString(bw, OffsetBaselineNames[i]);
                }
            }
            bw.Write(baseBaseLines.Count);
            for (int i = 0; i < baseBaseLines.Count; i++)
            {
                // The element type chooses which record kind is written. The name written just
                // before it is what Read switches on.
                switch (baseBaseLines[i].ElementType)
                {
                    case ExportElementType.C3DOffsetBaseLine:
                        ExportOffsetBaseLine obl = baseBaseLines[i] as ExportOffsetBaseLine;
                        WriteBinString(bw, obl.ElementType.ToString());
                        obl.Write(bw);
                        break;
                    case ExportElementType.C3DHardcodedOffsetBaseLine:
                        ExportHardcodedOffsetBaseLine hobl = baseBaseLines[i] as ExportHardcodedOffsetBaseLine;
                        WriteBinString(bw, hobl.ElementType.ToString());
                        hobl.Write(bw);
                        break;
                    case ExportElementType.C3DBaseBaseLine:
                        WriteBinString(bw, baseBaseLines[i].ElementType.ToString());
                        baseBaseLines[i].Write(bw);
                        break;
                }
            }
        }

        public override void Read(BinaryReader br)
        {
            ReadBinString(br);
            ReadElementData(br);
            int count = br.ReadInt32();
            if (count > 0)
            {
                OffsetBaselineNames = new string[count];
                for (int i = 0; i < count; i++)
                {
                    OffsetBaselineNames[i] = ReadBinString(br);
                }
            }
            int blCount = br.ReadInt32();
            for (int i = 0; i < blCount; i++)
            {
                // These literals must match the enum member names produced by
                // ElementType.ToString(), so renaming an enum member means changing the matching
                // case here. A name that matches no case adds no record.
                String elType = ReadBinString(br);
                switch (elType)
                {
                    case "C3DOffsetBaseLine":
                        ExportOffsetBaseLine obl = new ExportOffsetBaseLine();
                        obl.Read(br);
                        baseBaseLines.Add(obl);
                        break;
                    case "C3DHardcodedOffsetBaseLine":
                        ExportHardcodedOffsetBaseLine hobl = new ExportHardcodedOffsetBaseLine();
                        hobl.Read(br);
                        baseBaseLines.Add(hobl);
                        break;
                    case "C3DBaseBaseLine":
                        ExportBaseBaseLine bbl = new ExportBaseBaseLine();
                        bbl.Read(br);
                        baseBaseLines.Add(bbl);
                        break;
                }
            }
        }
        /// <summary>
        /// Prints the record count and each name with its index. The records themselves are not
        /// dumped.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.AppendFormat("Offset Baselines Count      : {0}\n", baseBaseLines.Count);
            if (OffsetBaselineNames != null)
            {
                sb.AppendFormat("Offset Baseline Names Count : {0}\n", OffsetBaselineNames.Length);
                sb.AppendFormat("\n--- Offset Baseline Names ---\n");
                for (int i = 0; i < OffsetBaselineNames.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, OffsetBaselineNames[i]);
                }
            }
            else
            {
                sb.Append("Offset Baseline Names Count : NULL\n");
            }
            return sb.ToString();
        }

        /// <summary>
        /// Filled by Read in stream order. The list may hold any of the three record kinds, all
        /// reached through the common base type.
        /// </summary>
        private readonly List<ExportBaseBaseLine> baseBaseLines = new List<ExportBaseBaseLine>();
    }
}
