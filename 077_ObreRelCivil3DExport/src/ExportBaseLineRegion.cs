/*
 * Holds a station range, two optional station arrays and three child records (offset baselines, an
 * assembly and applied assemblies), and moves them to and from a binary stream. Write and Read
 * must keep the same field order: the type tag, the base element data, the start and end stations,
 * each station array as a presence flag followed by a count and values, then the three children in
 * sequence. The sub-assembly lookups flatten the applied assemblies' nested lists, and AsString
 * renders a text summary.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;

using ObreRel.Civil3D.Export;

namespace ObreRel.Civil3D.Export
{
    public class ExportBaseLineRegion : ExportElement
    {
        #region Private Members
        /// <summary>
        /// This is the only child that can be replaced through its property, and the replacement is
        /// what Write serializes and Read fills.
        /// </summary>
        private ExportOffsetBaseLines offsetBaselines = new ExportOffsetBaseLines();
        private readonly ExportAssembly assemblyDbEntity = new ExportAssembly();
        private readonly ExportAppliedAssemblies appliedAssemblies = new ExportAppliedAssemblies();
        #endregion

        #region Public Members

        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DBaseLineRegion; }
        }

        public double StartStation{ get; set; }
        public double EndStation { get; set; }

        /// <summary>
        /// Either array may be null, and Write records that as a false flag in place of a count.
        /// </summary>
        public double[] SortedStations { get; set; }
        public double[] AdditionalStations { get; set; }

        public ExportOffsetBaseLines OffsetBaselines
        {
            get{ return offsetBaselines; }
            set{ this.offsetBaselines = value; }
        }

        public ExportAssembly AssemblyDbEntity
        {
            get{ return assemblyDbEntity; }
        }

        public ExportAppliedAssemblies AppliedAssemblies
        {
            get { return appliedAssemblies; }
        }

        public IList<ExportCalculatedLink> GetCalculatedLinks(string code, bool fromShapes)
        {
            return this.appliedAssemblies.GetCalculatedLinks(code, fromShapes);
        }


        /// <summary>
        /// Walks every applied assembly in order and appends each of its sub-assemblies, so two
        /// assemblies holding 2 and 3 entries give a list of 5 in that order. The list is new on
        /// each call, but its items are the stored objects.
        /// </summary>
        public IList<ExportAppliedSubAssembly> GetAppliedSubAssemblies()
        {
            List<ExportAppliedSubAssembly> subassemblies 
                = new List<ExportAppliedSubAssembly>();

            for (int i = 0; i < this.appliedAssemblies.AppliedAssemblies.Count; i++)
            {
                for (int j = 0; j < this.appliedAssemblies.AppliedAssemblies[i].AppliedSubassemblies.AppliedSubAssemblies.Count; j++)
                {
                    subassemblies.Add(
                        this.appliedAssemblies.AppliedAssemblies[i].AppliedSubassemblies.AppliedSubAssemblies[j]);
                }
            }

            return subassemblies;
        }

        /// <summary>
        /// Does the same walk as the parameterless overload but keeps only sub-assemblies whose
        /// BaselineHookedToUniqueId equals uniqueId. When nothing matches, the result is an empty
        /// list and not null.
        /// </summary>
        public IList<ExportAppliedSubAssembly> GetAppliedSubAssemblies(int uniqueId)
        {
            List<ExportAppliedSubAssembly> subassemblies
                = new List<ExportAppliedSubAssembly>();

            for (int i = 0; i < this.appliedAssemblies.AppliedAssemblies.Count; i++)
            {
                for (int j = 0; j < this.appliedAssemblies.AppliedAssemblies[i].AppliedSubassemblies.AppliedSubAssemblies.Count; j++)
                {
                    if (this.appliedAssemblies.AppliedAssemblies[i].AppliedSubassemblies.AppliedSubAssemblies[j].BaselineHookedToUniqueId == uniqueId)
                    {
                        subassemblies.Add(
                            this.appliedAssemblies.AppliedAssemblies[i].AppliedSubassemblies.AppliedSubAssemblies[j]);
                    }
                }
            }

            return subassemblies;
        }

        public override void Write(BinaryWriter bw)
        {
            bool hasData = true;
            bool noData = false;

            // The element type name comes first, and Read consumes it without checking it.
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);

            bw.Write(StartStation);
            bw.Write(EndStation);

            // A null array is written as a lone false flag with no count, which Read tests before
            // it reads a count.
            if (this.SortedStations == null)
            {
                bw.Write(noData);
            }
            else
            {
                // For {0, 20, 40} this writes true, the int 3 and three doubles: 1 + 4 + 24 = 29
                // bytes.
                bw.Write(hasData);
                bw.Write(this.SortedStations.Length);
                for (int i = 0; i < this.SortedStations.Length; i++)
                {
                    bw.Write(this.SortedStations[i]);
                }
            }

            if (this.AdditionalStations == null)
            {
                bw.Write(noData);
            }
            else
            {
                bw.Write(hasData);
                bw.Write(this.AdditionalStations.Length);
                for (int i = 0; i < this.AdditionalStations.Length; i++)
                {
                    bw.Write(this.AdditionalStations[i]);
                }
            }

            // The children must follow in this exact order, because Read restores them in the same
            // sequence with no markers between them.
            this.offsetBaselines.Write(bw);
            this.assemblyDbEntity.Write(bw);
            this.appliedAssemblies.Write(bw);
        }

        /// <summary>
        /// Mirrors Write. Any change to field order or types in one must also be made in the other,
        /// or every later field is misread.
        /// </summary>
        public override void Read(BinaryReader br)
        {
            // Reads the type name only to advance the stream past it.
            ReadBinString(br);
            ReadElementData(br);

            this.StartStation = br.ReadDouble();
            this.EndStation = br.ReadDouble();

            bool dataExists = br.ReadBoolean();
            if (dataExists)
            {
                int objectsCount = br.ReadInt32();
                // A count of zero allocates nothing and leaves SortedStations as it was, so an
                // empty array written by Write comes back as null on a fresh instance.
                if (objectsCount > 0)
                {
                    this.SortedStations = new double[objectsCount];
                    for (int i = 0; i < objectsCount; i++)
                    {
                        this.SortedStations[i] = br.ReadDouble();
                    }
                }
            }

            dataExists = br.ReadBoolean();
            if (dataExists)
            {
                int objectsCount = br.ReadInt32();
                // The zero-count rule above holds here for AdditionalStations.
                if (objectsCount > 0)
                {
                    this.AdditionalStations = new double[objectsCount];
                    for (int i = 0; i < objectsCount; i++)
                    {
                        this.AdditionalStations[i] = br.ReadDouble();
                    }
                }
            }

            this.offsetBaselines.Read(br);
            this.assemblyDbEntity.Read(br);
            this.appliedAssemblies.Read(br);
        }

        /// <summary>
        /// Builds a multi-line dump: the base element text, then counts (with NULL for missing
        /// arrays), the assembly record's fields, and finally every station with its index.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());
            sb.AppendFormat("Start/End Stations                : {0}, {1}\n",
                this.StartStation, this.EndStation);
            // BaseBaseLines is dereferenced with no check, so the offset baselines object and that
            // collection must be non-null here.
            sb.AppendFormat("Offset Baselines Count            : {0}\n", this.offsetBaselines.BaseBaseLines.Count);
            
            if (this.SortedStations != null)
            {
                sb.AppendFormat("Sorted Stations Count             : {0}\n", this.SortedStations.Length);
            }
            else
            {
                sb.Append("Sorted Stations Count             : NULL\n");
            }

            if (this.AdditionalStations != null)
            {
                sb.AppendFormat("Additional Stations Count         : {0}\n", this.AdditionalStations.Length);
            }            
            else
            {
                sb.Append("Additional Stations Count         : NULL\n");
            }

            if (this.offsetBaselines.OffsetBaselineNames != null)
            {
                sb.AppendFormat("Offset Baseline Names Count       : {0}\n", this.offsetBaselines.OffsetBaselineNames.Length);
            }
            else
            {
                sb.Append("Offset Baseline Names Count       : NULL\n");
            }

            if (this.appliedAssemblies.Stations != null)
            {
                sb.AppendFormat("Applied Assemblies Stations Count : {0}\n", this.appliedAssemblies.Stations.Length);
            }
            else
            {
                sb.Append("Applied Assemblies Stations Count : NULL\n");
            }

            sb.AppendFormat("Applied Assemblies Count          : {0}\n", this.appliedAssemblies.AppliedAssemblies.Count);

            sb.AppendFormat("\n--- AssemblyDbEntity ---\n");
            sb.AppendFormat("CodeSet Style Name : {0}\n", this.assemblyDbEntity.CodeSetStyleName);
            sb.AppendFormat("Name               : {0}\n", this.assemblyDbEntity.Name);
            sb.AppendFormat("Description        : {0}\n", this.assemblyDbEntity.Description);
            sb.AppendFormat("Layer Name         : {0}\n", this.assemblyDbEntity.LayerName);
            sb.AppendFormat("Handle             : {0}\n", this.assemblyDbEntity.Handle);

            if (this.SortedStations != null)
            {
                sb.AppendFormat("\n--- Sorted Stations ---\n");

                for (int i = 0; i < this.SortedStations.Length; i++)
                {
                    // Each entry prints as its index and value, for example "[2] : 40".
                    sb.AppendFormat("[{0}] : {1}\n", i, this.SortedStations[i]);
                }
            }

            if (this.AdditionalStations != null)
            {
                sb.AppendFormat("\n--- Additional Stations ---\n");

                for (int i = 0; i < this.AdditionalStations.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, this.AdditionalStations[i]);
                }
            }

            return sb.ToString();
        }

        #endregion
    }
}
