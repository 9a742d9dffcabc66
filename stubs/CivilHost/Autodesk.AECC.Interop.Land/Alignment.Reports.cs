// Stand-in for the civil add-on's COM automation of alignment geometry, profile types and curves,
// sample lines and their sections (Autodesk.AECC.Interop.Land) as its reports read them: the
// entities of an alignment are its tangents and arcs in station order; a sample line's section of
// a surface is the managed stand-in's section. Spiral entities and groups, and vertical curves,
// are there for the reports' branches: the stand-in's alignments and profiles have none.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccAlignmentEntityType
    {
        aeccTangent = 257, aeccArc = 258, aeccSpiral = 259,
        aeccSpiralCurveSpiralGroup = 260, aeccSpiralTangentSpiralGroup = 261, aeccSpiralTangentGroup = 262,
        aeccTangentSpiralGroup = 263, aeccSpiralCurveGroup = 264, aeccCurveSpiralGroup = 265,
        aeccSpiralSpiralCurveGroup = 266, aeccCurveSpiralSpiralGroup = 267, aeccSpiralCurveSpiralCurveSpiralGroup = 268,
        aeccSpiralCurveSpiralSpiralCurveSpiralGroup = 269, aeccSpiralSpiralGroup = 270
    }

    public enum AeccAlignmentSpiralCurvatureType { aeccAlignmentSpiralCurvatureIn = 0, aeccAlignmentSpiralCurvatureOut = 1 }

    public enum AeccProfileType { aeccExistingGround = 0, aeccFinishedGround = 2 }

    public enum AeccProfilePVICurveType { aeccParabola = 0, aeccProfileArc = 1, aeccAsymmetric = 2 }

    public enum AeccSectionDataType { aeccSectionDataTIN = 0, aeccSectionDataCorridorSurface = 1 }

    /// <summary>An entity of an alignment: a tangent or an arc of the managed alignment.</summary>
    public class AeccAlignmentEntity
    {
        public AeccAlignmentEntityType Type { get; internal set; }
        public int Id { get; internal set; }
        public int EntityAfter { get; internal set; }
        public double StartingStation { get; internal set; }
        public double EndingStation { get; internal set; }
        public double Length { get; internal set; }
        public double StartEasting { get; internal set; }
        public double StartNorthing { get; internal set; }
        public double EndEasting { get; internal set; }
        public double EndNorthing { get; internal set; }
    }

    public class AeccAlignmentTangent : AeccAlignmentEntity
    {
        /// <summary>The direction, radians clockwise from north.</summary>
        public double Direction { get; internal set; }
    }

    public class AeccAlignmentArc : AeccAlignmentEntity
    {
        public double Radius { get; internal set; }
        public double CenterEasting { get; internal set; }
        public double CenterNorthing { get; internal set; }
    }

    public class AeccAlignmentSpiral : AeccAlignmentEntity
    {
        public double A { get; internal set; }
        public double RadiusIn { get; internal set; }
        public double RadiusOut { get; internal set; }
        public AeccAlignmentSpiralCurvatureType Curvature { get; internal set; }
    }

    public class AeccAlignmentSCSGroup : AeccAlignmentEntity { public AeccAlignmentEntity SpiralIn, Arc, SpiralOut; }
    public class AeccAlignmentSTSGroup : AeccAlignmentEntity { public AeccAlignmentEntity SpiralIn, Tangent, SpiralOut; }
    public class AeccAlignmentSTGroup : AeccAlignmentEntity { public AeccAlignmentEntity SpiralIn, TangentOut; }
    public class AeccAlignmentTSGroup : AeccAlignmentEntity { public AeccAlignmentEntity TangentIn, SpiralOut; }
    public class AeccAlignmentSCGroup : AeccAlignmentEntity { public AeccAlignmentEntity SpiralIn, ArcOut; }
    public class AeccAlignmentCSGroup : AeccAlignmentEntity { public AeccAlignmentEntity ArcIn, SpiralOut; }
    public class AeccAlignmentSSCGroup : AeccAlignmentEntity { public AeccAlignmentEntity Spiral1, Spiral2, Arc; }
    public class AeccAlignmentCSSGroup : AeccAlignmentEntity { public AeccAlignmentEntity Arc, Spiral1, Spiral2; }
    public class AeccAlignmentSCSCSGroup : AeccAlignmentEntity { public AeccAlignmentEntity Spiral1, Arc1, Spiral2, Arc2, Spiral3; }
    public class AeccAlignmentSCSSCSGroup : AeccAlignmentEntity { public AeccAlignmentEntity Spiral1, Arc1, Spiral2, Spiral3, Arc2, Spiral4; }
    public class AeccAlignmentSSGroup : AeccAlignmentEntity { public AeccAlignmentEntity Spiral1, Spiral2; }

    /// <summary>The entities of an alignment, numbered from 1 in station order.</summary>
    public sealed class AeccAlignmentEntities : AeccList<AeccAlignmentEntity>
    {
        internal AeccAlignmentEntities(Alignment alignment) : base(new AeccAlignmentEntity[0])
        {
            double station = alignment.StartingStation;
            List<Alignment.Part> parts = alignment.Parts;
            for (int i = 0; i < parts.Count; i++)
            {
                Segment segment = parts[i].Segment;
                AeccAlignmentEntity entity;
                if (segment.IsArc)
                {
                    Point2d center = segment.Center;
                    entity = new AeccAlignmentArc { Type = AeccAlignmentEntityType.aeccArc, Radius = segment.Radius, CenterEasting = center.X, CenterNorthing = center.Y };
                }
                else
                {
                    Vector2d d = segment.Start.GetVectorTo(segment.End);
                    double direction = Math.Atan2(d.X, d.Y);
                    entity = new AeccAlignmentTangent { Type = AeccAlignmentEntityType.aeccTangent, Direction = direction < 0 ? direction + 2 * Math.PI : direction };
                }
                entity.Id = i + 1;
                entity.EntityAfter = i + 1 < parts.Count ? i + 2 : 0;
                entity.StartingStation = station;
                entity.Length = segment.Length;
                entity.EndingStation = station += segment.Length;
                entity.StartEasting = segment.Start.X;
                entity.StartNorthing = segment.Start.Y;
                entity.EndEasting = segment.End.X;
                entity.EndNorthing = segment.End.Y;
                Items.Add(entity);
            }
        }

        public int FirstEntity { get { return Count == 0 ? 0 : 1; } }

        public AeccAlignmentEntity EntityAtId(int id) { return Items[id - 1]; }
    }

    public partial class AeccAlignment
    {
        public AeccAlignmentEntities Entities { get { return new AeccAlignmentEntities(Alignment); } }

        /// <summary>
        /// Always 100 in this stub and read-only; in Civil 3D the station index increment is a
        /// property of each alignment that can be read and set.
        /// </summary>
        public double StationIndexIncrement { get { return 100; } }

        public AeccSampleLineGroups SampleLineGroups { get { return new AeccSampleLineGroups(Database, Id); } }

        /// <summary>The point at a station and offset (positive to the right).</summary>
        public void PointLocation(double station, double offset, ref double easting, ref double northing)
        {
            Alignment.PointLocation(station, offset, ref easting, ref northing);
        }

        /// <summary>The station and offset of a point; throws off the alignment.</summary>
        public void StationOffset(double easting, double northing, ref double station, ref double offset)
        {
            Alignment.StationOffset(easting, northing, ref station, ref offset);
        }
    }

    public partial class AeccProfile
    {
        public AeccProfileType Type { get { return Profile.ProfileType == ProfileType.EG ? AeccProfileType.aeccExistingGround : AeccProfileType.aeccFinishedGround; } }

        /// <summary>
        /// The text is held only by this wrapper object, so a value set here does not reach the
        /// drawing, and a new wrapper for the same profile starts empty; in Civil 3D the
        /// description is stored with the profile itself.
        /// </summary>
        public string Description { get; set; } = "";

        public double StartingStation { get { return Profile.StartingStation; } }

        public double EndingStation { get { return Profile.EndingStation; } }

        /// <summary>The grade at a station: of the tangent after it (before it at the end).</summary>
        public void InstantGrade(double station, ref double grade)
        {
            ProfilePVICollection pvis = Profile.PVIs;
            for (int i = 1; i < pvis.Count; i++)
                if (station < pvis[i].Station || i == pvis.Count - 1)
                {
                    grade = (pvis[i].Elevation - pvis[i - 1].Elevation) / (pvis[i].Station - pvis[i - 1].Station);
                    return;
                }
            grade = 0;
        }
    }

    public class AeccProfilePVICurveParabolic : AeccProfilePVICurve
    {
        internal AeccProfilePVICurveParabolic(ProfilePVI pvi) : base(pvi) { }

        public double K { get; internal set; }
        public double HeadlightSightDistance { get; internal set; }
        public double PassingSightDistance { get; internal set; }
        public double StoppingSightDistance { get; internal set; }
    }

    public class AeccProfilePVICurveCircular : AeccProfilePVICurve
    {
        internal AeccProfilePVICurveCircular(ProfilePVI pvi) : base(pvi) { }

        public double Radius { get; internal set; }
        public double MinimumKValueHSD { get; internal set; }
        public double MinimumKValuePSD { get; internal set; }
        public double MinimumKValueSSD { get; internal set; }
    }

    public class AeccProfilePVICurveAsymmetric : AeccProfilePVICurve
    {
        internal AeccProfilePVICurveAsymmetric(ProfilePVI pvi) : base(pvi) { }

        public double VerticalLength1 { get; internal set; }
        public double MinimumKValueHSD { get; internal set; }
        public double MinimumKValuePSD { get; internal set; }
        public double MinimumKValueSSD { get; internal set; }
    }

    public class AeccTinSurface : AeccSurface
    {
        internal AeccTinSurface(AeccDatabase database, ObjectId id) : base(database, id) { }
    }

    public sealed class AeccSampleLineVertex
    {
        internal AeccSampleLineVertex(SampleLineVertex vertex) { Location = new[] { vertex.Location.X, vertex.Location.Y, vertex.Location.Z }; }

        public double[] Location { get; private set; }
    }

    /// <summary>A section of a surface along a sample line: its points as offset and elevation.</summary>
    public class AeccSection : QuadatorObject
    {
        private readonly ObjectId surfaceId;

        internal AeccSection(ObjectId id, ObjectId surfaceId) : base(id) { this.surfaceId = surfaceId; }

        /// <summary>
        /// Every section reports TIN data in this stub; Civil 3D reports
        /// aeccSectionDataCorridorSurface for a section taken from a corridor surface.
        /// </summary>
        public AeccSectionDataType DataType { get { return AeccSectionDataType.aeccSectionDataTIN; } }

        public AeccSurface Surface { get { return new AeccTinSurface(new AeccDatabase(Id.Database), surfaceId); } }

        private Section Section { get { return (Section)Object; } }

        public AeccSectionLinks Links { get { return new AeccSectionLinks(Section); } }

        private List<Point3d> Points() { return Section.SectionPoints.Cast<SectionPoint>().Select(p => p.Location).ToList(); }

        /// <summary>The elevation at an offset, between the two section points around it.</summary>
        public double ElevationAt(double offset)
        {
            List<Point3d> points = Points();
            for (int i = 1; i < points.Count; i++)
                if (offset <= points[i].X + 1e-9)
                {
                    double t = (offset - points[i - 1].X) / (points[i].X - points[i - 1].X);
                    return points[i - 1].Y + t * (points[i].Y - points[i - 1].Y);
                }
            throw new ArgumentException("The offset is outside the section.");
        }
    }

    /// <summary>A segment of a section between two of its points.</summary>
    public sealed class AeccSectionLink
    {
        internal AeccSectionLink(Point3d start, Point3d end)
        {
            StartPointX = start.X;
            StartPointY = start.Y;
            EndPointX = end.X;
            EndPointY = end.Y;
        }

        public double StartPointX { get; private set; }
        public double StartPointY { get; private set; }
        public double EndPointX { get; private set; }
        public double EndPointY { get; private set; }
    }

    public sealed class AeccSectionLinks : AeccList<AeccSectionLink>
    {
        internal AeccSectionLinks(Section section) : base(new AeccSectionLink[0])
        {
            List<Point3d> points = section.SectionPoints.Cast<SectionPoint>().Select(p => p.Location).ToList();
            for (int i = 1; i < points.Count; i++)
                Items.Add(new AeccSectionLink(points[i - 1], points[i]));
        }
    }

    /// <summary>The sections of a sample line, one per surface of the drawing that it crosses.</summary>
    public sealed class AeccSections : AeccList<AeccSection>
    {
        internal AeccSections(List<AeccSection> sections) : base(sections) { }
    }

    public partial class AeccSampleLine : QuadatorEntity
    {
        internal AeccSampleLine(ObjectId id) : base(id) { }

        private SampleLine SampleLine { get { return (SampleLine)Object; } }

        public string Name { get { return SampleLine.Name; } }

        public double Station { get { return SampleLine.Station; } }

        public AeccSampleLineGroup Parent { get { return new AeccSampleLineGroup(SampleLine.GroupId); } }

        public IEnumerable Vertices { get { return SampleLine.Vertices.Cast<SampleLineVertex>().Select(v => new AeccSampleLineVertex(v)).ToList(); } }

        /// <summary>The sections of the drawing's surfaces along the line.</summary>
        public AeccSections Sections
        {
            get
            {
                List<AeccSection> result = new List<AeccSection>();
                foreach (Surface surface in Objects.All<Surface>(Id.Database))
                {
                    ObjectId sectionId = SampleLine.GetSectionId(surface.ObjectId);
                    if (!sectionId.IsNull)
                        result.Add(new AeccSection(sectionId, surface.ObjectId));
                }
                return new AeccSections(result);
            }
        }
    }

    public sealed class AeccSampleLines : AeccList<AeccSampleLine>
    {
        internal AeccSampleLines(ObjectId groupId)
            : base(Objects.All<SampleLine>(groupId.Database).Where(l => l.GroupId == groupId).OrderBy(l => l.Station)
                .Select(l => new AeccSampleLine(l.ObjectId)))
        {
        }
    }

    public class AeccSampleLineGroup : QuadatorObject
    {
        internal AeccSampleLineGroup(ObjectId id) : base(id) { }

        private SampleLineGroup Group { get { return (SampleLineGroup)Object; } }

        public string Name { get { return Group.Name; } }

        public AeccAlignment Parent { get { return new AeccAlignment(Group.ParentAlignmentId); } }

        /// <summary>
        /// As with the profile's description, this is kept on the wrapper only, and the Parent
        /// property of a sample line builds a new wrapper each time, so a value set here is not
        /// seen through it; in Civil 3D the description is saved with the group.
        /// </summary>
        public string Description { get; set; } = "";

        public AeccSampleLines SampleLines { get { return new AeccSampleLines(Id); } }
    }

    public sealed class AeccSampleLineGroups : AeccCollection<AeccSampleLineGroup>
    {
        private readonly ObjectId alignmentId;

        internal AeccSampleLineGroups(AeccDatabase database, ObjectId alignmentId) : base(database) { this.alignmentId = alignmentId; }

        internal override IList<AeccSampleLineGroup> Members
        {
            get { return Objects.All<SampleLineGroup>(Database.Database).Where(g => g.ParentAlignmentId == alignmentId).Select(g => new AeccSampleLineGroup(g.ObjectId)).ToList(); }
        }

        internal override string NameOf(AeccSampleLineGroup member) { return member.Name; }
    }
}
