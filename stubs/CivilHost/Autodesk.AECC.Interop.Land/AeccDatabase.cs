// Stand-in for the civil add-on's COM automation of a drawing (Autodesk.AECC.Interop.Land
// AeccDatabase and its collections of surfaces, points, point groups, sites, feature lines and
// feature line styles): each object wraps a managed object of the civil stand-in; changes apply
// at once, as COM calls do.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.ApplicationServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;
using DBObject = Autodesk.AutoCAD.DatabaseServices.DBObject;

namespace Autodesk.AECC.Interop.Land
{
    public enum AeccDisplayOrientation { aeccDispOrientPlan = 0 }

    public enum AeccSurfaceFilterType { aeccSFMajorContours = 0, aeccSFMinorContours = 1 }

    public partial interface IAeccDatabase
    {
        AeccPoints Points { get; }
    }

    /// <summary>A drawing as the civil add-on automates it; New makes an empty one that Init
    /// joins to the CAD program's automation database.</summary>
    public partial class AeccDatabase : QuadatorDatabase, IAeccDatabase
    {
        public AeccDatabase() { }

        internal AeccDatabase(Database database) : base(database) { }

        public void Init(object quadatorDatabase) { Database = ((QuadatorDatabase)quadatorDatabase).Database; }

        internal CivilDocument CivilDocument { get { return CivilDocument.GetCivilDocument(Database); } }

        public AeccSurfaces Surfaces { get { return new AeccSurfaces(this); } }

        public AeccPoints Points { get { return new AeccPoints(this); } }

        public AeccPointGroups PointGroups { get { return new AeccPointGroups(this); } }

        public AeccSites Sites { get { return new AeccSites(this); } }

        public AeccFeatureLineStyles FeatureLineStyles { get { return new AeccFeatureLineStyles(this); } }

        protected internal override object Wrap(DBObject obj)
        {
            if (obj is Surface)
                return new AeccSurface(this, obj.ObjectId);
            if (obj is PointEntity)
                return new AeccPoint(obj.ObjectId);
            if (obj is FeatureLine)
                return new AeccLandFeatureLine(obj.ObjectId);
            return base.Wrap(obj);
        }
    }

    /// <summary>A collection read by index or by name; Add makes a new member.</summary>
    public abstract class AeccCollection<T> : IEnumerable
    {
        internal AeccCollection(AeccDatabase database) { Database = database; }

        internal AeccDatabase Database { get; private set; }

        internal abstract IList<T> Members { get; }

        internal abstract string NameOf(T member);

        public int Count { get { return Members.Count; } }

        public T this[object index]
        {
            get
            {
                IList<T> members = Members;
                if (index is string)
                {
                    T member = members.FirstOrDefault(m => string.Equals(NameOf(m), (string)index, StringComparison.OrdinalIgnoreCase));
                    if (member == null)
                        throw new ArgumentException("No member named " + index);
                    return member;
                }
                return members[Convert.ToInt32(index)];
            }
        }

        public IEnumerator GetEnumerator() { return Members.GetEnumerator(); }
    }

    public sealed class AeccSurfaces : AeccCollection<AeccSurface>
    {
        internal AeccSurfaces(AeccDatabase database) : base(database) { }

        internal override IList<AeccSurface> Members { get { return Objects.All<Surface>(Database.Database).Select(s => new AeccSurface(Database, s.ObjectId)).ToList(); } }

        internal override string NameOf(AeccSurface member) { return member.Name; }
    }

    public sealed class AeccSurfaceStatistics
    {
        internal AeccSurfaceStatistics(GeneralSurfaceProperties properties)
        {
            MinElevation = properties.MinimumElevation;
            MaxElevation = properties.MaximumElevation;
        }

        public double MinElevation { get; private set; }
        public double MaxElevation { get; private set; }
    }

    /// <summary>A contour of a surface's definition.</summary>
    public sealed class AeccSurfaceContour
    {
        public object[] ContourEntities { get { return new object[0]; } }
    }

    /// <summary>The contours added to a surface's definition; the stand-in builds surfaces from
    /// points only, so there are none.</summary>
    public sealed class AeccSurfaceContours : IEnumerable
    {
        public IEnumerator GetEnumerator() { return new AeccSurfaceContour[0].GetEnumerator(); }
    }

    public partial class AeccSurface : QuadatorEntity
    {
        /// <summary>The contour intervals of the surface's style.</summary>
        internal const double MinorInterval = 1, MajorInterval = 5;

        private readonly AeccDatabase database;

        internal AeccSurface(AeccDatabase database, ObjectId id) : base(id) { this.database = database; }

        private Surface Surface { get { return (Surface)Object; } }

        public string Name { get { return Surface.Name; } set { Surface.Name = value; } }

        public AeccSurfaceStatistics Statistics { get { return new AeccSurfaceStatistics(Surface.GetGeneralProperties()); } }

        public AeccSurfaceContours Contours { get { return new AeccSurfaceContours(); } }

        /// <summary>Draws the major or minor contours between two elevations as lightweight
        /// polylines on the current layer and returns them.</summary>
        public object[] ExtractContour(AeccDisplayOrientation orientation, AeccSurfaceFilterType filterType, double startElevation, double endElevation)
        {
            List<object> result = new List<object>();
            // The contour intervals are fixed at 1 and 5 here, whereas the add-on takes them from
            // the surface's style, so a level counts as major only at a multiple of 5. For
            // example, from 3.2 to 11 the minor filter gives 4, 6 to 9 and 11, and the major
            // filter gives 5 and 10.
            for (double level = Math.Ceiling(startElevation / MinorInterval) * MinorInterval; level <= endElevation + 1e-9; level += MinorInterval)
            {
                bool major = Math.Abs(level / MajorInterval - Math.Round(level / MajorInterval)) < 1e-9;
                if (major != (filterType == AeccSurfaceFilterType.aeccSFMajorContours))
                    continue;
                foreach (Polyline polyline in Surface.Contours(level))
                {
                    polyline.SetDatabaseDefaults(Id.Database);
                    result.Add(database.Wrap(Id.Database.Lookup(Objects.AddToModelSpace(Id.Database, polyline).OldId)));
                }
            }
            return result.ToArray();
        }

        /// <summary>The surface under a line, as x, y, z triples.</summary>
        public object SampleElevations(double x1, double y1, double x2, double y2)
        {
            return Surface.SampleElevations(new Point3d(x1, y1, 0), new Point3d(x2, y2, 0)).ToArray().SelectMany(p => p.ToArray()).ToArray();
        }
    }

    public partial class AeccPoint : QuadatorEntity
    {
        internal AeccPoint(ObjectId id) : base(id) { }

        private PointEntity Point { get { return (PointEntity)Object; } }

        public string Name { get { return Point.PointName; } set { Point.PointName = value; } }
        public string RawDescription { get { return Point.RawDescription; } set { Point.RawDescription = value; } }
    }

    /// <summary>The drawing's COGO points; new points take the next free number.</summary>
    public sealed partial class AeccPoints : AeccCollection<AeccPoint>
    {
        internal AeccPoints(AeccDatabase database) : base(database) { }

        internal override IList<AeccPoint> Members { get { return Objects.All<PointEntity>(Database.Database).Select(p => new AeccPoint(p.ObjectId)).ToList(); } }

        internal override string NameOf(AeccPoint member) { return member.Name; }

        public AeccPoint Add(object location)
        {
            double[] xyz = ((IEnumerable)location).Cast<object>().Select(Convert.ToDouble).ToArray();
            return new AeccPoint(PointEntity.Create(Database.Database, new Point3d(xyz[0], xyz[1], xyz.Length > 2 ? xyz[2] : 0)));
        }
    }

    public sealed class AeccPointGroupQueryBuilder
    {
        private readonly ObjectId id;

        internal AeccPointGroupQueryBuilder(ObjectId id) { this.id = id; }

        public string IncludeRawDescriptions
        {
            get { return Objects.Get<PointGroup>(id).IncludeRawDescriptions; }
            set { Objects.Get<PointGroup>(id).IncludeRawDescriptions = value; }
        }
    }

    public partial class AeccPointGroup : QuadatorObject
    {
        internal AeccPointGroup(ObjectId id) : base(id) { }

        public string Name { get { return ((PointGroup)Object).Name; } set { ((PointGroup)Object).Name = value; } }

        public AeccPointGroupQueryBuilder QueryBuilder { get { return new AeccPointGroupQueryBuilder(Id); } }

        public new void Update() { ((PointGroup)Object).Update(); }
    }

    public sealed partial class AeccPointGroups : AeccCollection<AeccPointGroup>
    {
        internal AeccPointGroups(AeccDatabase database) : base(database) { }

        internal override IList<AeccPointGroup> Members { get { return Objects.All<PointGroup>(Database.Database).Select(g => new AeccPointGroup(g.ObjectId)).ToList(); } }

        internal override string NameOf(AeccPointGroup member) { return member.Name; }

        public AeccPointGroup Add(string name) { return new AeccPointGroup(Database.Database.AddObject(new PointGroup { Name = name })); }
    }

    public partial class AeccLandFeatureLine : QuadatorEntity
    {
        internal AeccLandFeatureLine(ObjectId id) : base(id) { }

        public string Name { get { return ((FeatureLine)Object).Name; } set { ((FeatureLine)Object).Name = value; } }
    }

    /// <summary>The feature lines of a site.</summary>
    public sealed partial class AeccLandFeatureLines : AeccCollection<AeccLandFeatureLine>
    {
        private readonly ObjectId siteId;

        internal AeccLandFeatureLines(AeccDatabase database, ObjectId siteId) : base(database) { this.siteId = siteId; }

        internal override IList<AeccLandFeatureLine> Members
        {
            get { return Objects.All<FeatureLine>(Database.Database).Where(f => f.SiteId == siteId).Select(f => new AeccLandFeatureLine(f.ObjectId)).ToList(); }
        }

        internal override string NameOf(AeccLandFeatureLine member) { return member.Name; }

        /// <summary>A feature line through the vertices of a polyline (the polyline stays), with the named style.</summary>
        public AeccLandFeatureLine AddFromPolyline(long polylineId, string styleName)
        {
            return new AeccLandFeatureLine(FeatureLine.Create(siteId, Objects.Get<Curve>(Database.Database.GetObjectId(false, new Handle(polylineId), 0)),
                Database.CivilDocument.Styles.FeatureLineStyles[styleName]));
        }
    }

    public partial class AeccSite : QuadatorObject
    {
        private readonly AeccDatabase database;

        internal AeccSite(AeccDatabase database, ObjectId id) : base(id) { this.database = database; }

        public string Name { get { return ((Site)Object).Name; } set { ((Site)Object).Name = value; } }

        public AeccLandFeatureLines FeatureLines { get { return new AeccLandFeatureLines(database, Id); } }
    }

    public sealed partial class AeccSites : AeccCollection<AeccSite>
    {
        internal AeccSites(AeccDatabase database) : base(database) { }

        internal override IList<AeccSite> Members { get { return Objects.All<Site>(Database.Database).Select(s => new AeccSite(Database, s.ObjectId)).ToList(); } }

        internal override string NameOf(AeccSite member) { return member.Name; }

        public AeccSite Add(string name) { return new AeccSite(Database, Site.Create(Database.CivilDocument, name)); }
    }

    public class AeccFeatureLineStyle : QuadatorObject
    {
        internal AeccFeatureLineStyle(ObjectId id) : base(id) { }

        public string Name { get { return ((StyleBase)Object).Name; } set { ((StyleBase)Object).Name = value; } }
    }

    public sealed class AeccFeatureLineStyles : AeccCollection<AeccFeatureLineStyle>
    {
        internal AeccFeatureLineStyles(AeccDatabase database) : base(database) { }

        internal override IList<AeccFeatureLineStyle> Members
        {
            get { return Database.CivilDocument.Styles.FeatureLineStyles.Cast<ObjectId>().Select(id => new AeccFeatureLineStyle(id)).ToList(); }
        }

        internal override string NameOf(AeccFeatureLineStyle member) { return member.Name; }
    }

    public sealed class AeccPropertyLong
    {
        internal AeccPropertyLong(int value) { Value = value; }

        public int Value { get; set; }
    }
}
