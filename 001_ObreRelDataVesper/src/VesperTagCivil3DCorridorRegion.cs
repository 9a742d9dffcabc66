using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// This element stores the region index and assembly name of an applied assembly within a corridor.
    /// </summary>
    public class VesperTagCivil3DCorridorRegion : VesperElement
    {
        #region Constructors

        /// <summary>
        /// The default constructor.
        /// </summary>
        public VesperTagCivil3DCorridorRegion()
        {
            // Every property starts at its sentinel value, so a default-built element dumps and
            // writes -1 indices and empty strings until it is read or set.
            Initialize();
        }

        /// <summary>
        /// Creates a new element with the specified parameters.
        /// </summary>
        /// <param name="regionIndex">Index of the region inside the corridor.</param>
        /// <param name="appliedAssemblyCount">Total number of applied assemblies for the region.</param>
        /// <param name="name">Name of the assembly.</param>
        /// <param name="description">Description of the assembly.</param>
        /// <param name="assemblyName">Name of the assembly.</param>
        /// <param name="startStation">StartStation of the assembly.</param>
        /// <param name="endStation">EndStation of the assembly.</param>
        public VesperTagCivil3DCorridorRegion(int regionIndex, int appliedAssemblyCount, string name, string description, string assemblyName, double startStation, double endStation)
        {
            // Initialize runs first so any field this constructor does not set keeps its sentinel
            // value.
            Initialize();
            RegionIndex = regionIndex;
            Name = name;
            Description = description;
            AppliedAssemblyCount = appliedAssemblyCount;
            AssemblyName = assemblyName;
            StartStation = startStation;
            EndStation = endStation;
        }

        #endregion Constructors

        #region Interface

        /// <summary>
        /// The element's variation of the general <see cref="VesperElement"/> enumeration.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.TagCivil3DCorridorRegion; }
        }

        /// <summary>
        /// The element's version when written. 
        /// </summary>
        public override int ElementVersion
        {
            get { return 1; }
        }

        /// <summary>
        /// Is this element capable of being written and read individually or must it always be a top level element written to a Vesper file? 
        /// </summary>
        public override bool AllowIndividualReading
        {
            get { return false; }
        }

        /// <summary>
        /// The element can be individually selected in a Vesper file while writing.
        /// </summary>
        public override bool AllowSelection
        {
            get { return false; }
        }

        /// <summary>
        /// Index of the region inside the corridor
        /// </summary>
        public int RegionIndex { get; set; }

        /// <summary>
        /// Total number of applied assemblies for the region.
        /// </summary>
        public int AppliedAssemblyCount { get; set; }

        /// <summary>
        /// Name of the assembly.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Description of the assembly.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Name of the assembly.
        /// </summary>
        public string AssemblyName { get; set; }

        /// <summary>
        /// StartStation of the assembly.
        /// </summary>
        public double StartStation { get; set; }

        /// <summary>
        /// EndStation of the assembly.
        /// </summary>
        public double EndStation { get; set; }

        #endregion Interface

        #region Methods

        /// <summary>
        /// Sets the sentinels: -1 for the index and count, empty strings so the writes never get a
        /// null, and zero stations.
        /// </summary>
        private void Initialize()
        {
            RegionIndex = -1;
            AppliedAssemblyCount = -1;
            Name = string.Empty;
            Description = string.Empty;
            AssemblyName = string.Empty;
            StartStation = 0.0;
            EndStation = 0.0;
        }

        /// <summary>
        /// Reads the element and all subelements into memory from a VSP.
        /// </summary>
        /// <param name="br">Vesper file from which to read.</param>
        public override void Read(BinaryReader br)
        {
            Read(br, true);
        }

        /// <summary>
        /// Reads the element and all subelements into memory from a VSP.
        /// </summary>
        /// <param name="br">Vesper file from which to read.</param>
        /// <param name="doublePrecision">Read with double precision? (False will result in single precision.)</param>
        public override void Read(BinaryReader br, bool doublePrecision)
        {
            try
            {
                // Reading always starts at the stored FilePosition, so this element can only be
                // read after that position has been set from an earlier write or a file scan.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
                // The chunk length is read only to move the stream past it; the value is not
                // checked against what follows.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // Fields must be read in exactly the order Write emits them, because the chunk
                // carries no field tags.
                RegionIndex = br.ReadInt32();
                AppliedAssemblyCount = br.ReadInt32();
                Name = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);
                AssemblyName = VesperFormat.ReadBinString(br);

                // The precision flag must match the one used when writing: a single-precision
                // chunk holds 4-byte stations where a double one holds 8, and a mismatch shifts
                // every later field.
                if (doublePrecision)
                {
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                }
                else
                {
                    // Single-precision values widen to double on read, so a station written as a
                    // float comes back with float rounding, for example 1234.567 reads back as
                    // about 1234.56701660.
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                }

                // Subelements follow this element's own fields in the chunk and are read in list
                // order, so the list must already hold elements of the right type and count.
                for (int i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Read(br, doublePrecision);
                }
            }
            catch (Exception e)
            {
                // Any failure, including end of stream, is wrapped as a FileIO VesperException,
                // and IsRead stays unchanged.
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), e, VesperExceptionReason.FileIO);
            }
            IsRead = true;
        }

        /// <summary>
        /// Writes the element and all subelements to a VSP.
        /// </summary>
        /// <param name="bw">VSP to which to write.</param>
        public override void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        /// <summary>
        /// Writes the element and all subelements to a VSP.
        /// </summary>
        /// <param name="bw">VSP to which to write.</param>
        /// <param name="doublePrecision">Write with double precision?</param>
        public override void Write(BinaryWriter bw, bool doublePrecision)
        {
            //keep track of any problems writing and appropriately re-throw ...
            long filePos = -1;
            try
            {
                //write chunk head ...
                filePos = VesperFormat.WriteChunkHead(bw, doublePrecision);
                //write element data
                bw.Write(RegionIndex);
                // The write order must stay in step with Read; adding or moving a field needs a
                // new ElementVersion to keep older files readable.
                bw.Write(AppliedAssemblyCount);
                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, Description);
                VesperFormat.WriteBinString(bw, AssemblyName);

                if (doublePrecision)
                {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                }
                else
                {
                    // The cast to float drops precision, so a double station such as 12345.6789 is
                    // stored as about 12345.679.
                    bw.Write((float)StartStation);
                    bw.Write((float)EndStation);
                }

                //write sub elements ...
                for (int i = 0; i < Elements.Count; i++)
                {
                    // Subelements are written inside this chunk, so the chunk length written after
                    // them covers them too.
                    Elements[i].Write(bw, doublePrecision);
                }

                //write chunk length
                VesperFormat.WriteChunkLength(bw, doublePrecision, filePos);
            }
            catch (Exception e)
            {
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType), e, VesperExceptionReason.FileIO);
            }
            // IsWritten and FilePosition are set only after a full write, so a failed write leaves
            // the old position in place for later reads.
            IsWritten = true;
            FilePosition = filePos;
        }
        /// <summary>
        /// Clears all memory associated within this element and optionally any subelements and re-initializes it.
        /// </summary>
        /// <param name="initialize">Re-initialize the element?</param>
        /// <param name="removeElements">Remove subelements?</param>
        public override void Clear(bool initialize, bool removeElements)
        {
            // The base clears shared state first and may drop subelements; then this element's own
            // fields go back to their sentinels.
            base.Clear(initialize, removeElements);
            if (initialize) Initialize();
        }

        #endregion Methods

        #region Debugging

        /// <summary>
        /// Converts the element and all subelements to an alphanumeric dump.
        /// </summary>
        /// <returns>The element and all subelements as a string.</returns>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            // Values are formatted with the current culture, so station decimals in the dump can
            // differ from one machine to another.
            sb.AppendFormat("Region Index: {0}\n", RegionIndex);
            sb.AppendFormat("Applied Assembly Count : {0}\n", AppliedAssemblyCount);
            sb.AppendFormat("Name : {0}\n", Name);
            sb.AppendFormat("Description : {0}\n", Description);
            sb.AppendFormat("Assembly Name : {0}\n", AssemblyName);
            sb.AppendFormat("Start Station : {0}\n", StartStation);
            sb.AppendFormat("End Station : {0}\n", EndStation);
            return sb.ToString();
        }
        #endregion Debugging
    }
}
