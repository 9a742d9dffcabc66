/*
 * Three kinds of baseline record are written to and read from a binary stream, and each can be
 * dumped as readable text. The common base holds names, a start and end station, an id, optional
 * sorted stations and a list of 3D points, and it can measure the polyline through those points.
 * The main baseline adds feature lines, applied assemblies by station and regions. The offset
 * baseline adds its station range on the main baseline and an optional block of feature lines.
 * Each Write lays out the base fields in the same order before its own data, so each Read must
 * consume them in exactly that order, and both derived kinds can turn their points into a single
 * spline shape.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using ObreRel.Core.Geo;
using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Base record shared by main and offset baselines. The derived classes repeat its Write and
    /// Read field layout instead of calling these methods, so any change to the base layout must be
    /// copied into each of them.
    /// </summary>
    public class ExportBaseBaseLine : ExportElement
    {
        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DBaseBaseLine; }
        }
        public int UniqueId
        {
            get;
            set;
        }

        public string TypeName
        {
            get;
            set;
        }

        public String AlignmentName
        {
            get;
            set;
        }

        public String ProfileName
        {
            get;
            set;
        }

        public double StartStation
        {
            get;
            set;
        }

        public double EndStation
        {
            get;
            set;
        }

        public double[] SortedStations
        {
            get;
            set;
        }

        /// <summary>
        /// Points along the baseline. The list is created once and filled by Read or through this
        /// getter, and it is never replaced.
        /// </summary>
        public List<GeoVector3D> Xyz
        {
            get { return xyz; }
        }
        /// <summary>
        /// Sums the straight 3D distances between consecutive points, so the result is the polyline
        /// length rather than EndStation minus StartStation. Fewer than two points give 0. Example:
        /// the points (0,0,0), (3,4,0) and (3,4,12) give 5 + 12 = 17.
        /// </summary>
        public double GetAccurateLength()
        {
            double length = 0;
            for (int i = 0; i < xyz.Count - 1; i++)
            {
                GeoVector3D vec3d = new GeoVector3D(xyz[i].X - xyz[i + 1].X,
                    xyz[i].Y - xyz[i + 1].Y, xyz[i].Z - xyz[i + 1].Z);
                length += vec3d.Length();
            }
            return length;
        }

        /// <summary>
        /// Layout: element type name, element data, the three names, start and end station, id,
        /// station count with its values, then the point count followed by X, Y and Z of each
        /// point.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
            WriteBinString(bw, TypeName);
            WriteBinString(bw, AlignmentName);
            WriteBinString(bw, ProfileName);
            bw.Write(StartStation);
            bw.Write(EndStation);
            bw.Write(UniqueId);
            // Read leaves SortedStations null when the stored count is 0, so a null array is
            // written as a count of 0.
            bw.Write(SortedStations == null ? 0 : SortedStations.Length);
            for (int i = 0; SortedStations != null && i < SortedStations.Length; i++)
            {
                bw.Write(SortedStations[i]);
            }
            bw.Write(xyz.Count);
            for (int i = 0; i < xyz.Count; i++)
            {
                bw.Write(xyz[i].X);
                bw.Write(xyz[i].Y);
                bw.Write(xyz[i].Z);
            }
        }

        public override void Read(BinaryReader br)
        {
            // The leading type name is read and discarded. It is the copy this record's Write
            // emitted, so reading then starts in step with the element data.
            ReadBinString(br);
            ReadElementData(br);
            TypeName = ReadBinString(br);
            AlignmentName = ReadBinString(br);
            ProfileName = ReadBinString(br);
            StartStation = br.ReadDouble();
            EndStation = br.ReadDouble();
            UniqueId = br.ReadInt32();
            int count = br.ReadInt32();
            if (count > 0)
            {
                SortedStations = new double[count];
                for (int i = 0; i < count; i++)
                {
                    SortedStations[i] = br.ReadDouble();
                }
            }
            // Points come back in stored order, each built from three doubles in X, Y, Z order,
            // and are appended to the existing list.
            int xyzCount = br.ReadInt32();
            for (int i = 0; i < xyzCount; i++)
            {
                double[] tmp = new double[3];
                tmp[0] = br.ReadDouble();
                tmp[1] = br.ReadDouble();
                tmp[2] = br.ReadDouble();
                xyz.Add(new GeoVector3D(tmp));
            }
        }
        /// <summary>
        /// Prints both the station difference and the polyline length, which need not agree. The
        /// point list is printed only when SortedStations is set; with null stations the points are
        /// left out.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.AppendFormat("Baseline Type         : {0}\n", TypeName);
            sb.AppendFormat("Start/End Stations    : {0}, {1}\n", StartStation, EndStation);
            sb.AppendFormat("Alignment Name        : {0}\n", AlignmentName);
            sb.AppendFormat("Profile Name          : {0}\n", ProfileName);
            sb.AppendFormat("Unique ID (ours)      : {0}\n", UniqueId);
            sb.AppendFormat("Length (end-Start)    : {0}\n", EndStation - StartStation);
            sb.AppendFormat("Length (accurate)     : {0}\n", GetAccurateLength());
            if (SortedStations != null)
            {
                sb.AppendFormat("Sorted Stations Count : {0}\n", SortedStations.Length);
                sb.AppendFormat("\n--- Sorted Stations ---\n");
                for (int i = 0; i < SortedStations.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, SortedStations[i]);
                }
                sb.AppendFormat("\n--- SOE to XYZ ---\n");
                for (int i = 0; i < xyz.Count; i++)
                {
                    sb.AppendFormat("[{0}] : {1}, {2}, {3}\n", i, xyz[i].X, xyz[i].Y, xyz[i].Z);
                }
            }
            else
                sb.Append("Sorted Stations Count : NULL\n");
            return sb.ToString();
        }

        /// <summary>
        /// Backing list for Xyz. It is readonly, so Read and callers always fill the same instance.
        /// </summary>
        private readonly List<GeoVector3D> xyz = new List<GeoVector3D>();
    }

    /// <summary>
    /// Main baseline record: the base fields plus its main and offset feature lines, the assemblies
    /// applied by station, and the regions.
    /// </summary>
    public class ExportBaseLine : ExportBaseBaseLine
    {
        public override ExportElementType ElementType
        {
            get {return ExportElementType.C3DBaseLine;}
        }
        public ExportBaseLineFeatureLines MainBaseLineFeatureLines
        {
            get { return mainBaseLineFeatureLines; }
        }
        public List<ExportBaseLineFeatureLines> OffsetBaseLineFeatureLines
        {
            get { return offsetBaseLineFeatureLines; }
        }
        public List<ExportAppliedAssembly> AppliedAssembliesByStation
        {
            get { return appliedAssembliesByStation; }
        }
        public List<ExportBaseLineRegion> Regions
        {
            get { return regions; }
        }
        /// <summary>
        /// Collects the links matching the code from the regions only, in region order; the applied
        /// assemblies by station are not searched. Returns a new list, which is empty when nothing
        /// matches.
        /// </summary>
        public IList<ExportCalculatedLink> GetCalculatedLinks(String code, bool fromShapes)
        {
            List<ExportCalculatedLink> clLinks = new List<ExportCalculatedLink>();
            for (int i = 0; i < regions.Count; i++)
            {
                IList<ExportCalculatedLink> localLinks = regions[i].GetCalculatedLinks(code, fromShapes);
                if (localLinks.Count > 0)
                {
                    clLinks.AddRange(localLinks);
                }
            }
            return clLinks;
        }

        /// <summary>
        /// Builds a shape holding one spline whose knots are made from the points and the options'
        /// scene shift X and Y. If the first point == the last, the spline is marked closed and the
        /// repeated end point is dropped, so five points with equal ends give four knots. Fewer
        /// than two points give null.
        /// </summary>
        public VesperShape VesperGenShape(ExportOptions options, string name)
        {
            bool isClosed = false;
            int cnt = Xyz.Count;
            if (cnt < 2) return null;
            VesperShape vs = new VesperShape();
            vs.Name = name;
            if (Xyz[0] == Xyz[cnt - 1])
            {
                isClosed = true;
                cnt--;
            }
            VesperSpline vpSpline = new VesperSpline(isClosed);
            for (int i = 0; i < cnt; i++)
            {
                vpSpline.Knots.Add(new VesperSplineKnot(Xyz[i], options.SceneShiftX, options.SceneShiftY));
            }
            vs.Splines.Add(vpSpline);
            return vs;
        }

        /// <summary>
        /// Repeats the base layout field for field, then appends the main feature lines with no
        /// count before them. After that come a count and the items for the offset feature lines,
        /// then for the applied assemblies by station, then for the regions.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
            WriteBinString(bw, TypeName);
            WriteBinString(bw, AlignmentName);
            WriteBinString(bw, ProfileName);
            bw.Write(StartStation);
            bw.Write(EndStation);
            bw.Write(UniqueId);
            bw.Write(SortedStations == null ? 0 : SortedStations.Length);
            for (int i = 0; SortedStations != null && i < SortedStations.Length; i++)
            {
                bw.Write(SortedStations[i]);
            }
            bw.Write(Xyz.Count);
            for (int i = 0; i < Xyz.Count; i++)
            {
                bw.Write(Xyz[i].X);
                bw.Write(Xyz[i].Y);
                bw.Write(Xyz[i].Z);
            }
            mainBaseLineFeatureLines.Write(bw);
            bw.Write(offsetBaseLineFeatureLines.Count);
            for (int i = 0; i < offsetBaseLineFeatureLines.Count; i++)
            {
                offsetBaseLineFeatureLines[i].Write(bw);
            }
            bw.Write(appliedAssembliesByStation.Count);
            for (int i = 0; i < appliedAssembliesByStation.Count; i++)
            {
                appliedAssembliesByStation[i].Write(bw);
            }
            bw.Write(regions.Count);
            for (int i = 0; i < regions.Count; i++)
            {
                regions[i].Write(bw);
            }
        }

        /// <summary>
        /// Consumes the same layout as Write. A mismatch in any one field shifts every read that
        /// follows it.
        /// </summary>
        public override void Read(BinaryReader br)
        {
            ReadBinString(br);
            ReadElementData(br);
            TypeName = ReadBinString(br);
            AlignmentName = ReadBinString(br);
            ProfileName = ReadBinString(br);
            StartStation = br.ReadDouble();
            EndStation = br.ReadDouble();
            UniqueId = br.ReadInt32();
            int count = br.ReadInt32();
            if (count > 0)
            {
                SortedStations = new double[count];
                for (int i = 0; i < count; i++)
                {
                    SortedStations[i] = br.ReadDouble();
                }
            }
            int xyzCount = br.ReadInt32();
            for (int i = 0; i < xyzCount; i++)
            {
                double[] tmp = new double[3];
                tmp[0] = br.ReadDouble();
                tmp[1] = br.ReadDouble();
                tmp[2] = br.ReadDouble();
                Xyz.Add(new GeoVector3D(tmp));
            }
            // The main feature lines are read into the existing object. The three lists are
            // appended to in stream order.
            mainBaseLineFeatureLines.Read(br);
            int offCount = br.ReadInt32();
            for (int i = 0; i < offCount; i++)
            {
                ExportBaseLineFeatureLines blfl = new ExportBaseLineFeatureLines();
                blfl.Read(br);
                offsetBaseLineFeatureLines.Add(blfl);
            }
            int byStationCount = br.ReadInt32();
            for (int i = 0; i < byStationCount; i++)
            {
                ExportAppliedAssembly aa = new ExportAppliedAssembly();
                aa.Read(br);
                appliedAssembliesByStation.Add(aa);
            }
            int regCount = br.ReadInt32();
            for (int i = 0; i < regCount; i++)
            {
                ExportBaseLineRegion blr = new ExportBaseLineRegion();
                blr.Read(br);
                regions.Add(blr);
            }
        }
        /// <summary>
        /// Adds only the counts of the derived collections to the base dump; their contents are not
        /// printed.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.Append("\n--- Baseline additional data ---\n\n");
            sb.AppendFormat("Applied Assemblies BS : {0}\n", appliedAssembliesByStation.Count);
            sb.AppendFormat("Offset BL FL's        : {0}\n", offsetBaseLineFeatureLines.Count);
            sb.AppendFormat("Regions Count         : {0}\n", regions.Count);
            return sb.ToString();
        }

        /// <summary>
        /// These four collections are created with the object and filled by Read. The main feature
        /// lines object is read in place rather than replaced.
        /// </summary>
        private readonly ExportBaseLineFeatureLines mainBaseLineFeatureLines = new ExportBaseLineFeatureLines();
        private readonly List<ExportBaseLineFeatureLines> offsetBaseLineFeatureLines = new List<ExportBaseLineFeatureLines>();
        private readonly List<ExportAppliedAssembly> appliedAssembliesByStation = new List<ExportAppliedAssembly>();
        private readonly List<ExportBaseLineRegion> regions = new List<ExportBaseLineRegion>();
    }

    /// <summary>
    /// Offset baseline record: the base fields plus its start and end station on the main baseline
    /// and an optional block of feature lines.
    /// </summary>
    public class ExportOffsetBaseLine : ExportBaseBaseLine
    {
        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DOffsetBaseLine; }
        }

        public double EndStationOnMainBaseline
        {
            get;
            set;
        }
        public double StartStationOnMainBaseline
        {
            get;
            set;
        }
        public ExportBaseLineFeatureLines RelatedOffsetBaselineFeatureLines
        {
            get { return relatedOffsetBaselineFeatureLines; }
        }

        /// <summary>
        /// Builds the shape the same way as the main baseline: null below two points, and closed
        /// with the last point dropped when the first == the last.
        /// </summary>
        public VesperShape VesperGenShape(ExportOptions options, string name)
        {
            bool isClosed = false;
            int cnt = Xyz.Count;
            if (cnt < 2) return null;
            VesperShape vs = new VesperShape();
            vs.Name = name;
            if (Xyz[0] == Xyz[cnt - 1])
            {
                isClosed = true;
                cnt--;
            }
            VesperSpline vpSpline = new VesperSpline(isClosed);
            for (int i = 0; i < cnt; i++)
            {
                vpSpline.Knots.Add(new VesperSplineKnot(Xyz[i], options.SceneShiftX, options.SceneShiftY));
            }
            vs.Splines.Add(vpSpline);
            return vs;
        }
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);
            WriteBinString(bw, TypeName);
            WriteBinString(bw, AlignmentName);
            WriteBinString(bw, ProfileName);
            bw.Write(StartStation);
            bw.Write(EndStation);
            bw.Write(UniqueId);
            bw.Write(SortedStations == null ? 0 : SortedStations.Length);
            for (int i = 0; SortedStations != null && i < SortedStations.Length; i++)
            {
                bw.Write(SortedStations[i]);
            }
            bw.Write(Xyz.Count);
            for (int i = 0; i < Xyz.Count; i++)
            {
                bw.Write(Xyz[i].X);
                bw.Write(Xyz[i].Y);
                bw.Write(Xyz[i].Z);
            }
            // Start is written before end here, even though the properties are declared in the
            // other order, and Read keeps this order.
            bw.Write(StartStationOnMainBaseline);
            bw.Write(EndStationOnMainBaseline);
            // The feature line count acts as a presence marker. The block follows only when the
            // collection holds at least one line, and Read reads the block only when this count is
            // above 0.
            bw.Write(relatedOffsetBaselineFeatureLines.FeatureLinesCol.FeatureLines.Count);
            if (relatedOffsetBaselineFeatureLines.FeatureLinesCol.FeatureLines.Count > 0)
            {
                relatedOffsetBaselineFeatureLines.Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            ReadBinString(br);
            ReadElementData(br);
            TypeName = ReadBinString(br);
            AlignmentName = ReadBinString(br);
            ProfileName = ReadBinString(br);
            StartStation = br.ReadDouble();
            EndStation = br.ReadDouble();
            UniqueId = br.ReadInt32();
            int count = br.ReadInt32();
            if (count > 0)
            {
                SortedStations = new double[count];
                for (int i = 0; i < count; i++)
                {
                    SortedStations[i] = br.ReadDouble();
                }
            }
            int xyzCount = br.ReadInt32();
            for (int i = 0; i < xyzCount; i++)
            {
                double[] tmp = new double[3];
                tmp[0] = br.ReadDouble();
                tmp[1] = br.ReadDouble();
                tmp[2] = br.ReadDouble();
                Xyz.Add(new GeoVector3D(tmp));
            }
            StartStationOnMainBaseline = br.ReadDouble();
            EndStationOnMainBaseline = br.ReadDouble();
            // A count of 0 means no block was written, so the feature lines object is left as it
            // was constructed.
            int cntFLs = br.ReadInt32();
            if (cntFLs > 0)
            {
                relatedOffsetBaselineFeatureLines.Read(br);
            }
        }
        /// <summary>
        /// Adds the station range on the main baseline. The related feature lines are not printed.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.Append("\n--- Offset Baseline additional data ---\n\n");
            sb.AppendFormat("Start Station on Main Baseline : {0}\n",
                StartStationOnMainBaseline);
            sb.AppendFormat("End   Station on Main Baseline : {0}\n",
                EndStationOnMainBaseline);
            return sb.ToString();
        }
        /// <summary>
        /// Created with the object so that Write can always query its feature line count, even when
        /// nothing was read.
        /// </summary>
        private readonly ExportBaseLineFeatureLines relatedOffsetBaselineFeatureLines = new ExportBaseLineFeatureLines();
    }
}
