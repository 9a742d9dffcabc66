/*
 * Serializes a collection of applied assemblies, together with an optional array of station
 * values, to and from a binary stream, and lists them as text. Write and Read follow the same
 * field order: element type name, shared element data, a presence flag for the stations with their
 * count and values, then the assembly count followed by each assembly's own record.
 * GetCalculatedLinks gathers the links matching a code from every held assembly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    public class ExportAppliedAssemblies : ExportElement
    {
        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DAppliedAssemblies; }
        }
        public double[] Stations
        {
            get;
            set;
        }
        public List<ExportAppliedAssembly> AppliedAssemblies
        {
            get { return appliedAssemblies; }
        }

        /// <summary>
        /// Concatenates each assembly's matching links, in list order, into a new list. With no
        /// assemblies or no match the result is empty. Skipping empty results only saves the
        /// AddRange call and does not change the result.
        /// </summary>
        public IList<ExportCalculatedLink> GetCalculatedLinks(String code, bool fromShapes)
        {
            List<ExportCalculatedLink> clLinks = new List<ExportCalculatedLink>();
            for (int i = 0; i < appliedAssemblies.Count; i++)
            {
                IList<ExportCalculatedLink> localLinks = appliedAssemblies[i].GetCalculatedLinks(code, fromShapes);
                if (localLinks.Count > 0)
                {
                    clLinks.AddRange(localLinks);
                }
            }
            return clLinks;
        }

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
            // A boolean flag precedes the stations so Read can tell a null array from an empty
            // one. A null array writes only false.
            if (Stations == null)
            {
                bw.Write(false);
            }
            else
            {
                bw.Write(true);
                bw.Write(Stations.Length);
                for (int i = 0; i < Stations.Length; i++)
                {
                    bw.Write(Stations[i]);
                }
            }
            bw.Write(appliedAssemblies.Count);
            for (int i = 0; i < appliedAssemblies.Count; i++)
            {
                appliedAssemblies[i].Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            // The element type name that Write emitted first is consumed here and discarded, so
            // reading lines up with the element data that follows.
            ReadBinString(br);
            ReadElementData(br);
            bool hasStations = br.ReadBoolean();
            if (hasStations)
            {
                int count = br.ReadInt32();
                // A present but empty array comes back as an empty array, not as null.
                if (count >= 0)
                {
                    Stations = new double[count];
                    for (int i = 0; i < count; i++)
                    {
                        Stations[i] = br.ReadDouble();
                    }
                }
            }
            // Each stored assembly is read into a new object and appended to the list in stream
            // order.
            int aaCount = br.ReadInt32();
            for (int i = 0; i < aaCount; i++)
            {
                ExportAppliedAssembly aa = new ExportAppliedAssembly();
                aa.Read(br);
                appliedAssemblies.Add(aa);
            }
        }
        /// <summary>
        /// Shows the assembly count and each station with its index. The assemblies' own contents
        /// are not printed.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.AppendFormat("Applied Assemblies Count          : {0}\n", appliedAssemblies.Count);
            if (Stations != null)
            {
                sb.AppendFormat("Applied Assemblies Stations Count : {0}\n", Stations.Length);
                sb.AppendFormat("\n--- Applied Assemblies Stations ---\n");
                for (int i = 0; i < Stations.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, Stations[i]);
                }
            }
            else
            {
                sb.Append("Applied Assemblies Stations Count : NULL\n");
            }
            return sb.ToString();
        }
        private readonly List<ExportAppliedAssembly> appliedAssemblies = new List<ExportAppliedAssembly>();
    }
}
