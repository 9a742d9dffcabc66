/*
 * Represents one corridor-surface chunk: seven Int32 indices and counts, eight strings and two
 * stations, followed by whatever child elements are already in Elements. Write emits a chunk head,
 * the attributes in a fixed order, each child, then the chunk length using the position the head
 * call returned. It stores that position in FilePosition, which is where Read later seeks before
 * reading the chunk length and the attributes in the same order. The doublePrecision flag switches
 * only the two stations between eight and four bytes and is passed on to every child, so writer
 * and reader must use the same value. Failures are rethrown as VesperException with the FileIO
 * reason.
 */
using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Class to handle Vesper Civil3D Corridor Surface Element
    /// </summary>
    public class VesperTagCivil3DCorridorSurface : VesperElement {

        public override VesperElementType ElementType {
            get { return VesperElementType.TagCivil3DCorridorSurface; }
        }

        public override Int32 ElementVersion {
            get { return 1; }
        }


        /// <summary>
        /// Both flags are constant false for every instance of this element type.
        /// </summary>
        public override Boolean AllowIndividualReading {
            get { return false; }
        }


        public override Boolean AllowSelection {
            get { return false; }
        }


        // ATTRIB
        public Int32 StationCount { get; set; }
        public Int32 RegionCount { get; set; }
        public Int32 RegionIndex { get; set; }
        public Int32 BaseLineType { get; set; }
        public Int32 BaseLineIndex { get; set; }
        public Int32 OffsetBaseLineIndex { get; set; }
        public Int32 UniqueId { get; set; }
        public String Handle { get; set; }
        public String Name { get; set; }
        public String Description { get; set; }
        public String AlignmentName { get; set; }
        public String ProfileName { get; set; }
        public String LayerName { get; set; }
        public String UserTopCode { get; set; }
        public String AssemblyName { get; set; }
        public Double StartStation { get; set; }
        public Double EndStation { get; set; }


        // -------------------------------------------------------------------------------------------------------------------
        // Public Methods
        // -------------------------------------------------------------------------------------------------------------------


        public VesperTagCivil3DCorridorSurface() {
            Initialize();
        }


        /// <summary>
        /// Initialize runs first, but all sixteen properties are then overwritten from the
        /// arguments. The -1 and empty defaults therefore matter only for the parameterless
        /// constructor and for Clear.
        /// </summary>
        public VesperTagCivil3DCorridorSurface(Int32 stationCount, Int32 regionCount, Int32 regionIndex, Int32 baseLineType, Int32 baseLineIndex, Int32 offsetBaseLineIndex, Int32 uniqueId, String handle, String name,
                                               String description, String alignmentName, String profileName, String layerName, String userTopCode, String userDatumCode, Double startStation, Double endStation) {
            Initialize();

            StationCount = stationCount;
            RegionCount = regionCount;
            RegionIndex = regionIndex;
            BaseLineType = baseLineType;
            BaseLineIndex = baseLineIndex;
            OffsetBaseLineIndex = offsetBaseLineIndex;
            UniqueId = uniqueId;
            Handle = handle;
            Name = name;
            Description = description;
            AlignmentName = alignmentName;
            ProfileName = profileName;
            LayerName = layerName;
            UserTopCode = userTopCode;
            AssemblyName = userDatumCode;
            StartStation = startStation;
            EndStation = endStation;
        }


        /// <summary>
        /// Indices and counts start at -1 and strings at String.Empty rather than null. A fresh
        /// instance therefore writes out -1 values and empty strings for anything never set.
        /// </summary>
        private void Initialize() {
            StationCount = -1;
            RegionCount = -1;
            RegionIndex = -1;
            BaseLineType = -1;
            BaseLineIndex = -1;
            OffsetBaseLineIndex = -1;
            UniqueId = -1;
            Handle = String.Empty;
            Name = String.Empty;
            Description = String.Empty;
            AlignmentName = String.Empty;
            ProfileName = String.Empty;
            LayerName = String.Empty;
            UserTopCode = String.Empty;
            AssemblyName = String.Empty;
            StartStation = 0.0;
            EndStation = 0.0;
        }


        /// <summary>
        /// Defaults to double precision, the same default as the one-argument Write.
        /// </summary>
        public override void Read(BinaryReader br) {
            Read(br, true);
        }


        public override void Read(BinaryReader br, Boolean doublePrecision) {
            // FilePosition must be set before this call, because the stream is repositioned to it
            // from SeekOrigin.Begin. The chunk length read there is not kept.
            try {
                // FILE POS
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

                // CHUNK LENGTH
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // ATTRIB
                StationCount = br.ReadInt32();
                RegionCount = br.ReadInt32();
                RegionIndex = br.ReadInt32();
                BaseLineType = br.ReadInt32();
                BaseLineIndex = br.ReadInt32();
                OffsetBaseLineIndex = br.ReadInt32();
                UniqueId = br.ReadInt32();
                Handle = VesperFormat.ReadBinString(br);
                Name = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);
                AlignmentName = VesperFormat.ReadBinString(br);
                ProfileName = VesperFormat.ReadBinString(br);
                LayerName = VesperFormat.ReadBinString(br);
                UserTopCode = VesperFormat.ReadBinString(br);
                AssemblyName = VesperFormat.ReadBinString(br);

                // Single precision reads four bytes per station and widens them to Double. A
                // station written as 1234567.89 in that mode comes back as 1234567.875.
                if(doublePrecision) {
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                } else {
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                }

                // CHILD ELEMENTS
                for(Int32 i = 0; i < Elements.Count; i++) {
                    // Only children that already exist in Elements are filled, in list order, and
                    // none are created. The list must match the written children in count and
                    // order, or the stream drifts out of step for every later child.
                    Elements[i].Read(br, doublePrecision);
                }
            } catch(Exception ex) {
                throw new VesperException(String.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), ex, VesperExceptionReason.FileIO);
            }

            // Reached only when nothing threw, since every failure above leaves through the
            // rethrow.
            IsRead = true;
        }


        public override void Write(BinaryWriter bw) {
            Write(bw, true);
        }


        public override void Write(BinaryWriter bw, Boolean doublePrecision) {
            // Declared outside the try so it can be stored in FilePosition afterwards. The -1 is
            // never stored, because a failure leaves through the throw first.
            Int64 chunkLengthPos = -1;

            try {
                // CHUNK HEAD
                chunkLengthPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // ATTRIB
                bw.Write(StationCount);
                bw.Write(RegionCount);
                bw.Write(RegionIndex);
                bw.Write(BaseLineType);
                bw.Write(BaseLineIndex);
                bw.Write(OffsetBaseLineIndex);
                bw.Write(UniqueId);
                VesperFormat.WriteBinString(bw, Handle);
                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, Description);
                VesperFormat.WriteBinString(bw, AlignmentName);
                VesperFormat.WriteBinString(bw, ProfileName);
                VesperFormat.WriteBinString(bw, LayerName);
                VesperFormat.WriteBinString(bw, UserTopCode);
                VesperFormat.WriteBinString(bw, AssemblyName);

                // In single-precision mode the stations are cast to Single, dropping digits beyond
                // about seven significant figures.
                if(doublePrecision) {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                } else {
                    bw.Write((Single)StartStation);
                    bw.Write((Single)EndStation);
                }

                // CHILD ELEMENTS
                for (Int32 i = 0; i < Elements.Count; i++) {
                    // Children are written after the stations and before the chunk length, so
                    // their bytes fall inside this chunk.
                    Elements[i].Write(bw, doublePrecision);
                }

                // CHUNK LENGTH
                VesperFormat.WriteChunkLength(bw, doublePrecision, chunkLengthPos);
            } catch(Exception ex) {
                throw new VesperException(String.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType), ex, VesperExceptionReason.FileIO);
            }

            IsWritten = true;
            // Keeping the position that WriteChunkHead returned lets a later Read on the same
            // stream seek straight back to this chunk.
            FilePosition = chunkLengthPos;
        }


        /// <summary>
        /// The base clear runs first with both flags. Initialize then restores the -1 and empty
        /// defaults only when initialize is true; otherwise the attributes keep their current
        /// values.
        /// </summary>
        public override void Clear(Boolean initialize, Boolean removeElements) {
            base.Clear(initialize, removeElements);

            if (initialize) {
                Initialize();
            }
        }


        /// <summary>
        /// Builds a readable dump: the base element's text first, then one labeled line per
        /// attribute, each ending in a newline.
        /// </summary>
        public override String AsString() {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            sb.AppendFormat("Total Station Count : {0}\n", StationCount);
            sb.AppendFormat("Region Count : {0}\n", RegionCount);
            sb.AppendFormat("Region Index : {0}\n", RegionIndex);
            sb.AppendFormat("BaseLine Type : {0}\n", BaseLineType);
            sb.AppendFormat("BaseLine Index : {0}\n", BaseLineIndex);
            sb.AppendFormat("Offset BaseLine Index : {0}\n", OffsetBaseLineIndex);
            sb.AppendFormat("Unique ID : {0}\n", UniqueId);
            sb.AppendFormat("Handle : {0}\n", Handle);
            sb.AppendFormat("Name : {0}\n", Name);
            sb.AppendFormat("Description : {0}\n", Description);
            sb.AppendFormat("Alignment Name : {0}\n", AlignmentName);
            sb.AppendFormat("Profile Name : {0}\n", ProfileName);
            sb.AppendFormat("Layer Name : {0}\n", LayerName);
            sb.AppendFormat("User Top Code : {0}\n", UserTopCode);
            sb.AppendFormat("Assembly Name : {0}\n", AssemblyName);
            // AppendFormat without a format provider uses the current culture, so stations may
            // print with a comma decimal separator, unlike the invariant-culture exception
            // messages.
            sb.AppendFormat("Region Start Station : {0}\n", StartStation);
            sb.AppendFormat("Region End Station : {0}\n", EndStation);

            return sb.ToString();
        }

    }
}
