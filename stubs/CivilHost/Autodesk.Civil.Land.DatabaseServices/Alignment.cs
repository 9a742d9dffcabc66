// Stand-in for the civil add-on's alignments (Autodesk.Civil.Land.DatabaseServices.Alignment and
// its entities): a chain of lines and arcs with stations from its start, station and offset of a
// point (offset positive to the right), and the point at a station and offset.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil.Land.DatabaseServices.Styles;
using CivilHost;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Land.DatabaseServices
{
    public enum AlignmentType { Centerline = 1, Offset = 2, CurbReturn = 3, Utility = 4 }

    public enum AlignmentUpdateModeType { Static = 0, Dynamic = 1 }

    [Serializable]
    public sealed class OffsetAlignmentInfo
    {
        public AlignmentUpdateModeType UpdateMode { get; set; } = AlignmentUpdateModeType.Static;
    }

    /// <summary>The polyline an alignment is made from.</summary>
    public sealed class PolylineOptions
    {
        public ObjectId PlineId { get; set; }
        public bool AddCurvesBetweenTangents { get; set; }
        public bool EraseExistingEntities { get; set; }
    }

    /// <summary>One part of an alignment entity (a line or an arc), in station order.</summary>
    public class AlignmentSubEntity
    {
        internal AlignmentSubEntity(Segment segment, double startStation)
        {
            Segment = segment;
            StartStation = startStation;
        }

        internal Segment Segment { get; private set; }

        public Point2d StartPoint { get { return Segment.Start; } }
        public Point2d EndPoint { get { return Segment.End; } }
        public double StartStation { get; private set; }
    }

    /// <summary>An entity of an alignment; it keeps its id when the alignment is reversed.</summary>
    public class AlignmentEntity
    {
        private readonly AlignmentSubEntity sub;

        internal AlignmentEntity(int entityId, Segment segment, double startStation)
        {
            EntityId = entityId;
            sub = new AlignmentSubEntity(segment, startStation);
        }

        public int EntityId { get; private set; }
        /// <summary>
        /// Each entity here holds exactly one sub-entity, a line or an arc, so only index 0 exists.
        /// In the add-on, one entity can group several sub-entities, as a spiral-curve-spiral does.
        /// </summary>
        public AlignmentSubEntity this[int index] { get { if (index != 0) throw new ArgumentOutOfRangeException("index"); return sub; } }
    }

    /// <summary>The entities in the order they were made (ids from 1); FirstEntity and LastEntity
    /// name the ones at the start and end stations.</summary>
    public sealed class AlignmentEntityCollection : IEnumerable
    {
        private readonly List<AlignmentEntity> entities = new List<AlignmentEntity>();

        internal AlignmentEntityCollection(Alignment alignment)
        {
            double station = alignment.StartingStation;
            List<Alignment.Part> parts = alignment.Parts;
            for (int i = 0; i < parts.Count; i++)
            {
                entities.Add(new AlignmentEntity(parts[i].Id, parts[i].Segment, station));
                station += parts[i].Segment.Length;
            }
            FirstEntity = parts.Count == 0 ? 0 : parts[0].Id;
            LastEntity = parts.Count == 0 ? 0 : parts[parts.Count - 1].Id;
            entities.Sort((a, b) => a.EntityId.CompareTo(b.EntityId));
        }

        public int Count { get { return entities.Count; } }

        public AlignmentEntity this[int index] { get { return entities[index]; } }

        public int FirstEntity { get; private set; }

        public int LastEntity { get; private set; }

        public IEnumerator GetEnumerator() { return entities.GetEnumerator(); }
    }

    [Serializable]
    public sealed partial class Alignment : Entity
    {
        internal const string DxfName = "AECC_ALIGNMENT";

        [Serializable]
        internal struct Part
        {
            public int Id;
            public Segment Segment;
        }

        private List<Part> parts = new List<Part>();

        internal List<Part> Parts { get { return parts; } }

        public ObjectId SiteId { get; internal set; }

        public bool IsSiteless { get { return SiteId.IsNull; } }

        /// <summary>The name as the add-on's lists show it.</summary>
        public string DisplayName { get { return Name; } }

        public ObjectId LabelSetId { get; set; }

        public AlignmentType AlignmentType { get; set; } = AlignmentType.Centerline;

        public OffsetAlignmentInfo OffsetAlignmentInfo { get; } = new OffsetAlignmentInfo();

        public double StartingStation { get; set; }

        public double Length { get { return parts.Sum(p => p.Segment.Length); } }

        public double EndingStation { get { return StartingStation + Length; } }

        public AlignmentEntityCollection Entities { get { return new AlignmentEntityCollection(this); } }

        /// <summary>Makes an alignment of the polyline's lines and arcs, on the given layer (added
        /// when missing) and in the named site (none when the name is empty). The stand-in does not
        /// add curves between tangents.</summary>
        public static ObjectId Create(CivilDocument document, PolylineOptions polylineOptions, string alignmentName, string siteName,
            string layerName, string styleName, string labelSetName)
        {
            Database database = document.Database;
            Polyline polyline = Objects.Get<Polyline>(polylineOptions.PlineId);
            Alignment alignment = NewAlignment(document, alignmentName, siteName, layerName, styleName, labelSetName);
            int segments = polyline.Closed ? polyline.NumberOfVertices : polyline.NumberOfVertices - 1;
            for (int i = 0; i < segments; i++)
                alignment.parts.Add(new Part
                {
                    Id = i + 1,
                    Segment = new Segment(polyline.GetPoint2dAt(i), polyline.GetPoint2dAt((i + 1) % polyline.NumberOfVertices), polyline.GetBulgeAt(i))
                });
            ObjectId id = Objects.AddToModelSpace(database, alignment);
            if (polylineOptions.EraseExistingEntities)
                polyline.Erase();
            return id;
        }

        internal static Alignment NewAlignment(CivilDocument document, string alignmentName, string siteName, string layerName, string styleName, string labelSetName)
        {
            Database database = document.Database;
            Alignment alignment = new Alignment { Name = alignmentName };
            alignment.Layer = Objects.EnsureLayer(database, layerName);
            alignment.StyleId = document.Styles.AlignmentStyles[styleName];
            alignment.LabelSetId = document.Styles.LabelSetStyles.AlignmentLabelSetStyles[labelSetName];
            if (!string.IsNullOrEmpty(siteName))
            {
                Site site = Objects.All<Site>(database).FirstOrDefault(s => s.Name == siteName);
                if (site == null)
                    throw new ArgumentException("No site named " + siteName);
                alignment.SiteId = site.ObjectId;
            }
            return alignment;
        }

        /// <summary>Turns the alignment around: its end becomes station StartingStation.</summary>
        public void Reverse()
        {
            parts.Reverse();
            for (int i = 0; i < parts.Count; i++)
                parts[i] = new Part { Id = parts[i].Id, Segment = parts[i].Segment.Reversed };
        }

        /// <summary>Throws PointNotOnEntityException when no perpendicular from the point meets the alignment.</summary>
        public void StationOffset(double easting, double northing, ref double station, ref double offset)
        {
            Point2d point = new Point2d(easting, northing);
            double bestDistance = double.MaxValue, along = StartingStation;
            bool found = false;
            const double tolerance = 1e-9;
            foreach (Part part in parts)
            {
                double o;
                double d = part.Segment.Project(point, out o);
                double length = part.Segment.Length;
                if (!double.IsNaN(d) && d >= -tolerance && d <= length + tolerance && Math.Abs(o) < bestDistance)
                {
                    bestDistance = Math.Abs(o);
                    station = along + Math.Max(0, Math.Min(length, d));
                    offset = o;
                    found = true;
                }
                along += length;
            }
            // At the outside of a bend no perpendicular meets the alignment: the vertex is nearest.
            along = StartingStation;
            for (int i = 0; i < parts.Count - 1; i++)
            {
                along += parts[i].Segment.Length;
                Point2d vertex = parts[i].Segment.End;
                double distance = vertex.GetDistanceTo(point);
                if (distance < bestDistance - tolerance)
                {
                    double o;
                    parts[i].Segment.Project(point, out o);
                    bestDistance = distance;
                    station = along;
                    offset = Math.Sign(o) * distance;
                    found = true;
                }
            }
            if (!found)
                throw new PointNotOnEntityException("The point is not on the alignment.");
        }

        /// <summary>The point at a station and offset (positive to the right).</summary>
        public void PointLocation(double station, double offset, ref double easting, ref double northing)
        {
            if (parts.Count == 0 || station < StartingStation - 1e-8 || station > EndingStation + 1e-8)
                throw new PointNotOnEntityException("The station is not on the alignment.");
            double along = station - StartingStation;
            foreach (Part part in parts)
            {
                double length = part.Segment.Length;
                if (along <= length + 1e-8 || part.Id == parts[parts.Count - 1].Id)
                {
                    Vector2d direction;
                    Point2d p = part.Segment.PointAt(Math.Min(along, length), out direction);
                    easting = p.X + offset * direction.Y;
                    northing = p.Y - offset * direction.X;
                    return;
                }
                along -= length;
            }
        }

        /// <summary>
        /// The projection plane and both graphics system markers are not used here. AutoCAD uses
        /// the plane to project both entities before intersecting them, and uses the markers to
        /// pick subentities.
        /// </summary>
        public override void IntersectWith(Autodesk.AutoCAD.DatabaseServices.Entity entityPointer, Intersect intersectType, Plane projectionPlane, Point3dCollection points, IntPtr thisGraphicSystemMarker, IntPtr otherGraphicSystemMarker)
        {
            Plan.Intersect(this, entityPointer, intersectType, points);
        }

        public ObjectIdCollection GetProfileIds() { return Objects.Ids<Profile>(Database, p => p.AlignmentId == ObjectId); }

        public ObjectIdCollection GetSampleLineGroupIds() { return Objects.Ids<SampleLineGroup>(Database, g => g.ParentAlignmentId == ObjectId); }
    }
}
