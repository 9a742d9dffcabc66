// Stand-in for the civil add-on's sample lines and sections
// (Autodesk.Civil.Land.DatabaseServices.SampleLineGroup, SampleLine, Section): a sample line
// crosses its alignment at a station; its section of a surface is the surface cut along it, as
// offset (from the alignment, positive to the right) and elevation.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using CivilHost;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Land.DatabaseServices
{
    public enum SampleLineVertexSideType { Left = 0, Center = 1, Right = 2 }

    [Serializable]
    public sealed class SampleLineVertex
    {
        internal SampleLineVertex(Point3d location, SampleLineVertexSideType side) { Location = location; Side = side; }

        public Point3d Location { get; private set; }
        public SampleLineVertexSideType Side { get; private set; }
    }

    public sealed class SampleLineVertexCollection : IEnumerable
    {
        private readonly List<SampleLineVertex> vertices;

        internal SampleLineVertexCollection(List<SampleLineVertex> vertices) { this.vertices = vertices; }

        public int Count { get { return vertices.Count; } }

        public SampleLineVertex this[int index] { get { return vertices[index]; } }

        public IEnumerator GetEnumerator() { return vertices.GetEnumerator(); }
    }

    [Serializable]
    public sealed class SampleLineGroup : Entity
    {
        public ObjectId ParentAlignmentId { get; internal set; }

        public ObjectIdCollection GetSampleLineIds() { return Objects.Ids<SampleLine>(Database, l => l.GroupId == ObjectId); }

        internal static ObjectId Create(string name, ObjectId alignmentId)
        {
            return alignmentId.Database.AddObject(new SampleLineGroup { Name = name, ParentAlignmentId = alignmentId });
        }
    }

    [Serializable]
    public sealed class SampleLine : Entity
    {
        internal const string DxfName = "AECC_SAMPLE_LINE";

        private readonly List<SampleLineVertex> vertices = new List<SampleLineVertex>();
        private readonly Dictionary<long, long> sections = new Dictionary<long, long>();

        public ObjectId GroupId { get; internal set; }

        public double Station { get; internal set; }

        public SampleLineVertexCollection Vertices { get { return new SampleLineVertexCollection(vertices); } }

        /// <summary>A straight sample line across the alignment at the station, the given widths to
        /// its left and right.</summary>
        internal static ObjectId Create(string name, ObjectId groupId, double station, double leftWidth, double rightWidth)
        {
            // Sample lines in this stub always get three vertices, left, center and right, on one
            // straight line across the alignment; the add-on's sample lines can run through more
            // vertices.
            Alignment alignment = Objects.Get<Alignment>(Objects.Get<SampleLineGroup>(groupId).ParentAlignmentId);
            SampleLine line = new SampleLine { Name = name, GroupId = groupId, Station = station };
            double x = 0, y = 0;
            alignment.PointLocation(station, -leftWidth, ref x, ref y);
            line.vertices.Add(new SampleLineVertex(new Point3d(x, y, 0), SampleLineVertexSideType.Left));
            alignment.PointLocation(station, 0, ref x, ref y);
            line.vertices.Add(new SampleLineVertex(new Point3d(x, y, 0), SampleLineVertexSideType.Center));
            alignment.PointLocation(station, rightWidth, ref x, ref y);
            line.vertices.Add(new SampleLineVertex(new Point3d(x, y, 0), SampleLineVertexSideType.Right));
            line.Layer = alignment.Layer;
            return Objects.AddToModelSpace(groupId.Database, line);
        }

        /// <summary>The section of the surface along this line, made when first asked for; none
        /// (a null id) when the line lies off the surface.</summary>
        public ObjectId GetSectionId(ObjectId sourceId)
        {
            // Here a section of any surface is cut on the first request and kept under the
            // source's id. In the add-on, sections exist for the sources that the sample line
            // group samples.
            long handle;
            if (sections.TryGetValue(sourceId.OldId, out handle))
            {
                DBObject existing = Database.Lookup(handle);
                if (existing != null && !existing.IsErased)
                    return existing.ObjectId;
            }
            Surface surface = Objects.Get<Surface>(sourceId);
            Alignment alignment = Objects.Get<Alignment>(Objects.Get<SampleLineGroup>(GroupId).ParentAlignmentId);
            Section section = new Section { Name = Name + " - " + surface.Name, SampleLineId = ObjectId };
            Point3d center = vertices.First(v => v.Side == SampleLineVertexSideType.Center).Location;
            double x = 0, y = 0;
            alignment.PointLocation(Station, 1, ref x, ref y);
            Vector3d right = center.GetVectorTo(new Point3d(x, y, center.Z));
            for (int i = 0; i < vertices.Count - 1; i++)
                foreach (Point3d p in surface.SampleElevations(vertices[i].Location, vertices[i + 1].Location))
                {
                    Vector3d across = center.GetVectorTo(new Point3d(p.X, p.Y, center.Z));
                    section.Add(new Point3d(across.DotProduct(right) >= 0 ? across.Length : -across.Length, p.Z, 0));
                }
            if (section.SectionPoints.Count == 0)
                return ObjectId.Null;
            ObjectId id = Database.AddObject(section);
            sections[sourceId.OldId] = id.OldId;
            return id;
        }
    }

    [Serializable]
    public sealed class SectionPoint
    {
        internal SectionPoint(Point3d location) { Location = location; }

        /// <summary>X is the offset, Y the elevation.</summary>
        public Point3d Location { get; private set; }
    }

    public sealed class SectionPointCollection : IEnumerable
    {
        private readonly List<SectionPoint> points;

        internal SectionPointCollection(List<SectionPoint> points) { this.points = points; }

        public int Count { get { return points.Count; } }

        public IEnumerator GetEnumerator() { return points.GetEnumerator(); }
    }

    [Serializable]
    public sealed class Section : Entity
    {
        private readonly List<SectionPoint> points = new List<SectionPoint>();

        public ObjectId SampleLineId { get; internal set; }

        /// <summary>The sample line the section was cut along.</summary>
        public ObjectId ParentId { get { return SampleLineId; } }

        /// <summary>The points from left to right.</summary>
        public SectionPointCollection SectionPoints { get { return new SectionPointCollection(points); } }

        internal void Add(Point3d location)
        {
            if (points.Any(p => Math.Abs(p.Location.X - location.X) < 1e-9))
                return;
            points.Add(new SectionPoint(location));
            points.Sort((a, b) => a.Location.X.CompareTo(b.Location.X));
        }
    }
}
