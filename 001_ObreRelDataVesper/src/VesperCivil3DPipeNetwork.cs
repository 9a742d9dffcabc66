/*
 * Reads and writes a Civil3D pipe network element as one binary chunk. Write emits a chunk head,
 * the network's three strings, a counted list of pipes, a counted list of structures and then each
 * attached element, and passes the head's position to WriteChunkLength. Read seeks to FilePosition
 * and consumes the same fields in the same order, appending to the pipe and structure lists. Write
 * stores the head position in FilePosition, which is where a later Read starts. The
 * doublePrecision flag must be the same on both sides, because it sets the width of every real
 * value.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Civil3D pipe network element: the network's pipes and drainage structures.
    /// </summary>
    public class VesperCivil3DPipeNetwork : VesperElement
    {
        /// <summary>
        /// The element kind is also formatted into the error messages that Read and Write raise.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.Civil3DPipeNetwork; }
        }

        public override int ElementVersion
        {
            get { return 1; }
        }

        public override bool AllowIndividualReading
        {
            get { return true; }
        }

        public override bool AllowSelection
        {
            get { return true; }
        }

        /// <summary>
        /// Pipe network name.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Pipe network description.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// The native handle of the pipe network.
        /// </summary>
        public string Handle { get; set; }

        /// <summary>
        /// Pipes of the network.
        /// </summary>
        public IList<VesperCivil3DPipe> Pipes
        {
            // Returns the backing list itself, so callers that add to it change what Write emits.
            get { return _pipes; }
        }

        /// <summary>
        /// Structures of the network.
        /// </summary>
        public IList<VesperCivil3DPipeStructure> Structures
        {
            get { return _structures; }
        }

        /// <summary>
        /// The list instance is readonly: Read appends to it and Clear empties it, but it is never
        /// replaced.
        /// </summary>
        private readonly List<VesperCivil3DPipe> _pipes = new List<VesperCivil3DPipe>();

        private readonly List<VesperCivil3DPipeStructure> _structures = new List<VesperCivil3DPipeStructure>();

        public VesperCivil3DPipeNetwork()
        {
            // The three strings start empty rather than null; Clear with initialize restores this
            // same state.
            Initialize();
        }

        private void Initialize()
        {
            Name = string.Empty;
            Description = string.Empty;
            Handle = string.Empty;
        }

        public override void Read(BinaryReader br)
        {
            // Defaults to double precision, matching Write(bw), so a chunk written by the
            // one-argument Write reads back here.
            Read(br, true);
        }

        /// <summary>
        /// Reads name, handle, description, the pipes and the structures, then the attached
        /// elements, in the order Write emits them.
        /// </summary>
        public override void Read(BinaryReader br, bool doublePrecision)
        {
            // Any failure inside this block is rethrown as VesperException, and IsRead keeps its
            // old value. This includes the end-of-stream error BinaryReader throws when the data
            // is shorter than the counts announce.
            try
            {
                // Reading starts at the recorded chunk position, not at the stream's current
                // position, so the result does not depend on where the stream was left; Write sets
                // FilePosition to the head it wrote.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
                // The chunk length is read only to move past it; its value does not bound the
                // fields that follow.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // The order here is Name, Handle, Description, not the declaration order of the
                // properties. It must match Write exactly, since fields carry no tags.
                Name = VesperFormat.ReadBinString(br);
                Handle = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);

                // The Int32 count drives the loop, and zero gives no pipes. Pipes are appended, so
                // the list is emptied only through Clear.
                int cntPipes = br.ReadInt32();
                for (int i = 0; i < cntPipes; i++)
                {
                    var p = new VesperCivil3DPipe();
                    p.Name = VesperFormat.ReadBinString(br);
                    p.DisplayName = VesperFormat.ReadBinString(br);
                    p.Description = VesperFormat.ReadBinString(br);
                    p.PartDescription = VesperFormat.ReadBinString(br);
                    p.PartSizeName = VesperFormat.ReadBinString(br);
                    p.PartSubType = VesperFormat.ReadBinString(br);
                    p.StartStructureHandle = VesperFormat.ReadBinString(br);
                    p.EndStructureHandle = VesperFormat.ReadBinString(br);
                    // These five integer codes are stored as raw Int32 values with no range check.
                    p.HORType = br.ReadInt32();
                    p.PSEType = br.ReadInt32();
                    p.FlowDirection = br.ReadInt32();
                    p.FlowDirectionMethod = br.ReadInt32();
                    p.CrossSectionalShape = br.ReadInt32();
                    var ends = new List<GeoVector3D>();
                    // The count 2 matches the two-element array Write passes, so ends[0] is the
                    // start point and ends[1] the end point.
                    VesperFormat.Read(br, ends, 2, doublePrecision);
                    p.StartPoint = ends[0];
                    p.EndPoint = ends[1];
                    // Each pipe has 13 reals, each read through ReadDouble: 104 bytes when
                    // doublePrecision is true and 52 when false, not counting strings, integers
                    // and points.
                    p.Bearing = ReadDouble(br, doublePrecision);
                    p.Radius = ReadDouble(br, doublePrecision);
                    p.Slope = ReadDouble(br, doublePrecision);
                    p.InnerDiameterOrWidth = ReadDouble(br, doublePrecision);
                    p.InnerHeight = ReadDouble(br, doublePrecision);
                    p.OuterDiameterOrWidth = ReadDouble(br, doublePrecision);
                    p.OuterHeight = ReadDouble(br, doublePrecision);
                    p.MinimumCover = ReadDouble(br, doublePrecision);
                    p.MaximumCover = ReadDouble(br, doublePrecision);
                    p.Length2DCenterToCenter = ReadDouble(br, doublePrecision);
                    p.Length3DCenterToCenter = ReadDouble(br, doublePrecision);
                    p.Length2DToInsideEdge = ReadDouble(br, doublePrecision);
                    p.Length3DToInsideEdge = ReadDouble(br, doublePrecision);
                    _pipes.Add(p);
                }

                // Each structure has 12 strings, 4 integers, one point and 16 reals, in exactly
                // the order Write uses.
                int cntStructures = br.ReadInt32();
                for (int i = 0; i < cntStructures; i++)
                {
                    var s = new VesperCivil3DPipeStructure();
                    s.Name = VesperFormat.ReadBinString(br);
                    s.DisplayName = VesperFormat.ReadBinString(br);
                    s.NetworkId = VesperFormat.ReadBinString(br);
                    s.NetworkName = VesperFormat.ReadBinString(br);
                    s.Cover = VesperFormat.ReadBinString(br);
                    s.Frame = VesperFormat.ReadBinString(br);
                    s.Grate = VesperFormat.ReadBinString(br);
                    s.Material = VesperFormat.ReadBinString(br);
                    s.PartDefId = VesperFormat.ReadBinString(br);
                    s.PartDescription = VesperFormat.ReadBinString(br);
                    s.PartSizeName = VesperFormat.ReadBinString(br);
                    s.PartSubType = VesperFormat.ReadBinString(br);
                    s.BoundingShape = br.ReadInt32();
                    s.ConnectedPartCount = br.ReadInt32();
                    s.ConnectedPipesCount = br.ReadInt32();
                    s.PartType = br.ReadInt32();
                    var position = new List<GeoVector3D>();
                    // A single point, matching the one-element array Write passes for Position.
                    VesperFormat.Read(br, position, 1, doublePrecision);
                    s.Position = position[0];
                    s.Rotation = ReadDouble(br, doublePrecision);
                    s.Height = ReadDouble(br, doublePrecision);
                    s.FrameHeight = ReadDouble(br, doublePrecision);
                    s.FrameDiameter = ReadDouble(br, doublePrecision);
                    s.WallThickness = ReadDouble(br, doublePrecision);
                    s.FloorThickness = ReadDouble(br, doublePrecision);
                    s.ConeHeight = ReadDouble(br, doublePrecision);
                    s.RimElevation = ReadDouble(br, doublePrecision);
                    s.RimToSumpHeight = ReadDouble(br, doublePrecision);
                    s.SumpDepth = ReadDouble(br, doublePrecision);
                    s.SumpElevation = ReadDouble(br, doublePrecision);
                    s.BarrelPipeClearance = ReadDouble(br, doublePrecision);
                    s.DiameterOrWidth = ReadDouble(br, doublePrecision);
                    s.InnerDiameterOrWidth = ReadDouble(br, doublePrecision);
                    s.Length = ReadDouble(br, doublePrecision);
                    s.InnerLength = ReadDouble(br, doublePrecision);
                    _structures.Add(s);
                }

                // Attached elements follow the structures in the stream. Each reads itself with
                // the same precision flag, in list order, which must be the order Write emitted
                // them.
                for (int i = 0; i < Elements.Count; i++)
                    Elements[i].Read(br, doublePrecision);
            }
            catch (Exception e)
            {
                // The original exception is kept as the inner exception; the message is the
                // localized text formatted with ElementType, and the reason is FileIO.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType),
                    e, VesperExceptionReason.FileIO);
            }

            // Set only after every field and child element has been read without error.
            IsRead = true;
        }

        public override void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        public override void Write(BinaryWriter bw, bool doublePrecision)
        {
            // If WriteChunkHead throws, lPos stays -1, but the catch rethrows, so it never reaches
            // FilePosition.
            long lPos = -1;
            try
            {
                // The head position is passed to WriteChunkLength after the body and the child
                // elements are written, and it becomes FilePosition.
                lPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, Handle);
                VesperFormat.WriteBinString(bw, Description);

                // Each count precedes its items so that Read knows how many to loop over.
                bw.Write(_pipes.Count);
                foreach (var p in _pipes)
                {
                    VesperFormat.WriteBinString(bw, p.Name);
                    VesperFormat.WriteBinString(bw, p.DisplayName);
                    VesperFormat.WriteBinString(bw, p.Description);
                    VesperFormat.WriteBinString(bw, p.PartDescription);
                    VesperFormat.WriteBinString(bw, p.PartSizeName);
                    VesperFormat.WriteBinString(bw, p.PartSubType);
                    VesperFormat.WriteBinString(bw, p.StartStructureHandle);
                    VesperFormat.WriteBinString(bw, p.EndStructureHandle);
                    bw.Write(p.HORType);
                    bw.Write(p.PSEType);
                    bw.Write(p.FlowDirection);
                    bw.Write(p.FlowDirectionMethod);
                    bw.Write(p.CrossSectionalShape);
                    VesperFormat.Write(bw, new[] { p.StartPoint, p.EndPoint }, doublePrecision);
                    // With doublePrecision false each value is cast to float, so the round trip is
                    // not exact: 0.1 reads back as 0.100000001490116.
                    WriteDouble(bw, p.Bearing, doublePrecision);
                    WriteDouble(bw, p.Radius, doublePrecision);
                    WriteDouble(bw, p.Slope, doublePrecision);
                    WriteDouble(bw, p.InnerDiameterOrWidth, doublePrecision);
                    WriteDouble(bw, p.InnerHeight, doublePrecision);
                    WriteDouble(bw, p.OuterDiameterOrWidth, doublePrecision);
                    WriteDouble(bw, p.OuterHeight, doublePrecision);
                    WriteDouble(bw, p.MinimumCover, doublePrecision);
                    WriteDouble(bw, p.MaximumCover, doublePrecision);
                    WriteDouble(bw, p.Length2DCenterToCenter, doublePrecision);
                    WriteDouble(bw, p.Length3DCenterToCenter, doublePrecision);
                    WriteDouble(bw, p.Length2DToInsideEdge, doublePrecision);
                    WriteDouble(bw, p.Length3DToInsideEdge, doublePrecision);
                }

                bw.Write(_structures.Count);
                foreach (var s in _structures)
                {
                    VesperFormat.WriteBinString(bw, s.Name);
                    VesperFormat.WriteBinString(bw, s.DisplayName);
                    VesperFormat.WriteBinString(bw, s.NetworkId);
                    VesperFormat.WriteBinString(bw, s.NetworkName);
                    VesperFormat.WriteBinString(bw, s.Cover);
                    VesperFormat.WriteBinString(bw, s.Frame);
                    VesperFormat.WriteBinString(bw, s.Grate);
                    VesperFormat.WriteBinString(bw, s.Material);
                    VesperFormat.WriteBinString(bw, s.PartDefId);
                    VesperFormat.WriteBinString(bw, s.PartDescription);
                    VesperFormat.WriteBinString(bw, s.PartSizeName);
                    VesperFormat.WriteBinString(bw, s.PartSubType);
                    bw.Write(s.BoundingShape);
                    bw.Write(s.ConnectedPartCount);
                    bw.Write(s.ConnectedPipesCount);
                    bw.Write(s.PartType);
                    VesperFormat.Write(bw, new[] { s.Position }, doublePrecision);
                    WriteDouble(bw, s.Rotation, doublePrecision);
                    WriteDouble(bw, s.Height, doublePrecision);
                    WriteDouble(bw, s.FrameHeight, doublePrecision);
                    WriteDouble(bw, s.FrameDiameter, doublePrecision);
                    WriteDouble(bw, s.WallThickness, doublePrecision);
                    WriteDouble(bw, s.FloorThickness, doublePrecision);
                    WriteDouble(bw, s.ConeHeight, doublePrecision);
                    WriteDouble(bw, s.RimElevation, doublePrecision);
                    WriteDouble(bw, s.RimToSumpHeight, doublePrecision);
                    WriteDouble(bw, s.SumpDepth, doublePrecision);
                    WriteDouble(bw, s.SumpElevation, doublePrecision);
                    WriteDouble(bw, s.BarrelPipeClearance, doublePrecision);
                    WriteDouble(bw, s.DiameterOrWidth, doublePrecision);
                    WriteDouble(bw, s.InnerDiameterOrWidth, doublePrecision);
                    WriteDouble(bw, s.Length, doublePrecision);
                    WriteDouble(bw, s.InnerLength, doublePrecision);
                }

                // Children are written after the structures and before the chunk length, the same
                // place Read expects them.
                for (int i = 0; i < Elements.Count; i++)
                    Elements[i].Write(bw, doublePrecision);

                VesperFormat.WriteChunkLength(bw, doublePrecision, lPos);
            }
            catch (Exception e)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType),
                    e, VesperExceptionReason.FileIO);
            }

            // These run only when the whole chunk was written; a failed write leaves both the flag
            // and the old FilePosition unchanged.
            IsWritten = true;
            FilePosition = lPos;
        }

        /// <summary>
        /// The lists are emptied before base.Clear runs; removeElements is handled only by the base
        /// class.
        /// </summary>
        public override void Clear(bool initialize, bool removeElements)
        {
            _pipes.Clear();
            _structures.Clear();
            base.Clear(initialize, removeElements);
            // With initialize true, the strings are reset to empty as in the constructor.
            if (initialize)
                Initialize();
        }

        private static double ReadDouble(BinaryReader br, bool doublePrecision)
        {
            // With doublePrecision false, a 4-byte float is read and widened to double; it must
            // pair with WriteDouble using the same flag.
            return doublePrecision ? br.ReadDouble() : br.ReadSingle();
        }

        private static void WriteDouble(BinaryWriter bw, double value, bool doublePrecision)
        {
            if (doublePrecision)
                bw.Write(value);
            else
                bw.Write((float)value);
        }
    }
}
