using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// This element stores the region header of a region, but can be attached to the Baseline dump element.
    /// </summary>
    public class VesperTagCivil3DCorridorBaseLine : VesperElement
    {
        #region Constructors

        /// <summary>
        /// The default constructor.
        /// </summary>
        public VesperTagCivil3DCorridorBaseLine()
        {
            // Every property starts at its sentinel value, so a default-built header dumps -1
            // indices and empty strings until it is read or set.
            Initialize();
        }

        /// <summary>
        /// Creates a new element with the specified parameters.
        /// </summary>
        /// <param name="totalKnotCount">Total number of knots for all subregions </param>
        /// <param name="baseLineType"> Baseline type </param>
        /// <param name="baseLineIndex">Baseline index</param>
        /// <param name="offsetBaseLineIndex">OffsetBaseLine index</param>
        /// <param name="regionIndex">RegionIndex</param>
        /// <param name="uniqueId">Unique id for the region</param>
        /// <param name="name">Name of the baseline</param>
        /// <param name="description">Description of the baseline</param>
        /// <param name="alignmentName">Alignment name in the baseline/region</param>
        /// <param name="profileName">Profile name in the region</param>
        /// <param name="corridorHandle">Corridor handle for the region</param>
        /// <param name="corridorName">Corridor name for the region</param>
        /// <param name="layerName">Layer name for the baseline/region</param>
        /// <param name="userTopCode">UserTopCode for the Assembly</param>
        /// <param name="userDatumCode">UserDatumCode for the Assembly</param>
        /// <param name="regionCount">Region count for the baseline</param>
        /// <param name="startStation">StartStation for this region in the baseline</param>
        /// <param name="endStation">EndStation for this region in the baseline</param>
        public VesperTagCivil3DCorridorBaseLine(int totalKnotCount, int baseLineType, int baseLineIndex, int offsetBaseLineIndex, int regionIndex, int uniqueId, string name, string description, string alignmentName, string profileName, string corridorHandle, string corridorName, string layerName, string userTopCode, string userDatumCode, int regionCount, double startStation, double endStation)
        {
            // Initialize runs first so this element's state is fully defined before the arguments
            // overwrite each field.
            Initialize();
            TotalKnotCount = totalKnotCount;
            BaseLineType = baseLineType;
            BaseLineIndex = baseLineIndex;
            OffsetBaseLineIndex = offsetBaseLineIndex;
            RegionIndex = regionIndex;
            UniqueId = uniqueId;
            Name = name;
            Description = description;
            AlignmentName = alignmentName;
            ProfileName = profileName;
            CorridorHandle = corridorHandle;
            CorridorName = corridorName;
            LayerName = layerName;
            UserTopCode = userTopCode;
            UserDatumCode = userDatumCode;
            RegionCount = regionCount;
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
            get { return VesperElementType.TagCivil3DCorridorBaseLine; }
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
        /// Total number of knots for all subregions.
        /// </summary>
        public int TotalKnotCount { get; set; }

        /// <summary>
        ///  Baseline type.
        /// </summary>
        public int BaseLineType { get; set; }

        /// <summary>
        /// Baseline index.
        /// </summary>
        public int BaseLineIndex { get; set; }

        /// <summary>
        /// OffsetBaseLine index.
        /// </summary>
        public int OffsetBaseLineIndex { get; set; }

        /// <summary>
        /// RegionIndex.
        /// </summary>
        public int RegionIndex { get; set; }

        /// <summary>
        /// Unique id for the region.
        /// </summary>
        public int UniqueId { get; set; }

        /// <summary>
        /// Name of the baseline.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Description of the baseline.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Alignment name in the baseline/region.
        /// </summary>
        public string AlignmentName { get; set; }

        /// <summary>
        /// Profile name in the region.
        /// </summary>
        public string ProfileName { get; set; }

        /// <summary>
        /// Corridor handle for the region.
        /// </summary>
        public string CorridorHandle { get; set; }

        /// <summary>
        /// Corridor name for the region.
        /// </summary>
        public string CorridorName { get; set; }

        /// <summary>
        /// Layer name for the baseline/region.
        /// </summary>
        public string LayerName { get; set; }

        /// <summary>
        /// UserTopCode for the Assembly.
        /// </summary>
        public string UserTopCode { get; set; }

        /// <summary>
        /// UserDatumCode for the Assembly.
        /// </summary>
        public string UserDatumCode { get; set; }

        /// <summary>
        /// Region count for the baseline.
        /// </summary>
        public int RegionCount { get; set; }

        /// <summary>
        /// StartStation for this region in the baseline.
        /// </summary>
        public double StartStation { get; set; }

        /// <summary>
        /// EndStation for this region in the baseline.
        /// </summary>
        public double EndStation { get; set; }

        #endregion Interface

        #region Methods

        /// <summary>
        /// Sets the sentinels: -1 for all integer indices and counts, empty strings so every
        /// WriteBinString call gets a non-null value, and zero stations.
        /// </summary>
        private void Initialize()
        {
            TotalKnotCount = -1;
            BaseLineType = -1;
            BaseLineIndex = -1;
            OffsetBaseLineIndex = -1;
            RegionIndex = -1;
            UniqueId = -1;
            Name = string.Empty;
            Description = string.Empty;
            AlignmentName = string.Empty;
            ProfileName = string.Empty;
            CorridorHandle = string.Empty;
            CorridorName = string.Empty;
            LayerName = string.Empty;
            UserTopCode = string.Empty;
            UserDatumCode = string.Empty;
            RegionCount = -1;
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
                // Reading always starts at the stored FilePosition, so that position must be valid
                // before this is called.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
                // The chunk length is read only to move the stream past it and is not checked.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // The six integers, the nine strings, then RegionCount must be read in exactly the
                // order Write emits them; RegionCount comes after the strings, not with the other
                // integers.
                TotalKnotCount = br.ReadInt32();
                BaseLineType = br.ReadInt32();
                BaseLineIndex = br.ReadInt32();
                OffsetBaseLineIndex = br.ReadInt32();
                RegionIndex = br.ReadInt32();
                UniqueId = br.ReadInt32();
                Name = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);
                AlignmentName = VesperFormat.ReadBinString(br);
                ProfileName = VesperFormat.ReadBinString(br);
                CorridorHandle = VesperFormat.ReadBinString(br);
                CorridorName = VesperFormat.ReadBinString(br);
                LayerName = VesperFormat.ReadBinString(br);
                UserTopCode = VesperFormat.ReadBinString(br);
                UserDatumCode = VesperFormat.ReadBinString(br);
                RegionCount = br.ReadInt32();

                // The precision flag must match the one used when writing, or the stations and
                // every subelement after them are misread.
                if (doublePrecision)
                {
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                }
                else
                {
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                }

                // Subelements are read in list order right after the stations, so the list must
                // already hold elements of the right type and count.
                for (int i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Read(br, doublePrecision);
                }
            }
            catch (Exception e)
            {
                // Any failure is wrapped as a FileIO VesperException, and IsRead stays unchanged.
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
                bw.Write(TotalKnotCount);
                // The field order here is the file format; it must stay in step with Read, and any
                // change needs a new ElementVersion.
                bw.Write(BaseLineType);
                bw.Write(BaseLineIndex);
                bw.Write(OffsetBaseLineIndex);
                bw.Write(RegionIndex);
                bw.Write(UniqueId);
                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, Description);
                VesperFormat.WriteBinString(bw, AlignmentName);
                VesperFormat.WriteBinString(bw, ProfileName);
                VesperFormat.WriteBinString(bw, CorridorHandle);
                VesperFormat.WriteBinString(bw, CorridorName);
                VesperFormat.WriteBinString(bw, LayerName);
                VesperFormat.WriteBinString(bw, UserTopCode);
                VesperFormat.WriteBinString(bw, UserDatumCode);
                // RegionCount is written after the strings to match the read order, not grouped
                // with the leading integers.
                bw.Write(RegionCount);

                if (doublePrecision)
                {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                }
                else
                {
                    // The cast to float drops precision on large stations; for example 98765.4321
                    // is stored as about 98765.43.
                    bw.Write((float)StartStation);
                    bw.Write((float)EndStation);
                }

                //write sub elements ...
                for (int i = 0; i < Elements.Count; i++)
                {
                    // Subelements are written inside this chunk, before its length is filled in,
                    // so the length covers them.
                    Elements[i].Write(bw, doublePrecision);
                }

                //write chunk length
                VesperFormat.WriteChunkLength(bw, doublePrecision, filePos);
            }
            catch (Exception e)
            {
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType), e, VesperExceptionReason.FileIO);
            }
            // The state changes only after the whole chunk has been written without error.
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
            sb.AppendFormat("Total Knot Count : {0}\n", TotalKnotCount);
            sb.AppendFormat("BaseLine Type : {0}\n", BaseLineType);
            sb.AppendFormat("BaseLine Index : {0}\n", BaseLineIndex);
            sb.AppendFormat("Offset BaseLine Index : {0}\n", OffsetBaseLineIndex);
            sb.AppendFormat("Region Index : {0}\n", RegionIndex);
            sb.AppendFormat("Unique ID : {0}\n", UniqueId);
            sb.AppendFormat("Name : {0}\n", Name);
            sb.AppendFormat("Description : {0}\n", Description);
            sb.AppendFormat("Alignment Name : {0}\n", AlignmentName);
            sb.AppendFormat("Profile Name : {0}\n", ProfileName);
            sb.AppendFormat("Corridor Handle : {0}\n", CorridorHandle);
            sb.AppendFormat("Corridor Name : {0}\n", CorridorName);
            sb.AppendFormat("Layer Name : {0}\n", LayerName);
            sb.AppendFormat("User Top Code : {0}\n", UserTopCode);
            sb.AppendFormat("User Datum Code : {0}\n", UserDatumCode);
            sb.AppendFormat("Region Count : {0}\n", RegionCount);
            // Current-culture formatting means the dump's decimal separator depends on the
            // machine.
            sb.AppendFormat("Region Start Station : {0}\n", StartStation);
            sb.AppendFormat("Region End Station : {0}\n", EndStation);
            return sb.ToString();
        }
        #endregion Debugging
    }
}
