// Stand-in for the civil add-on's COM automation of a drawing, as its 3D exporter walks it and its
// reports read it (Autodesk.AECC.Interop.Land IAeccSurface, IAeccTinSurface, IAeccPoint,
// IAeccPointGroup, IAeccSite, IAeccLandFeatureLine): the surfaces' triangles, the points of a point
// group, the sites' feature lines and their figures, all read from the managed objects of the civil
// stand-in.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Land
{
    /// <summary>The breakline reports name the TIN type aeccSurfaceTypeTin.</summary>
    public enum AeccSurfaceType { aeccTinSurface = 1, aeccGridSurface = 2, aeccTinVolumeSurface = 3, aeccGridVolumeSurface = 4, aeccSurfaceTypeTin = aeccTinSurface }

    public enum AeccLandFeatureLinePointType { aeccLandFeatureLinePointPI = 1, aeccLandFeatureLinePointElevation = 2, aeccLandFeatureLinePointAll = 3 }

    public interface IAeccSurface
    {
        string Name { get; }
        string DisplayName { get; }
        string Handle { get; }
        string Description { get; }
        string Layer { get; }
        string Material { get; }
        string StyleName { get; }
        AeccSurfaceType Type { get; }
        long ObjectID { get; }
    }

    public interface IAeccTinSurface : IAeccSurface
    {
        /// <summary>The triangles' corners as x, y, z, nine values per triangle.</summary>
        object OutputTriangles { get; }
    }

    public interface IAeccPoint
    {
        int Number { get; }
        string Name { get; }
        string RawDescription { get; }
        double Easting { get; }
        double Northing { get; }
        double Elevation { get; }
        double Rotation { get; }
    }

    public interface IAeccPointGroup
    {
        string Name { get; }
        string Handle { get; }
        string Description { get; }
        int PointCount { get; }
        /// <summary>The numbers of the group's points.</summary>
        object Points { get; }
    }

    public interface IAeccLandFeatureLine
    {
        string DisplayName { get; }
        string Handle { get; }
        string Description { get; }
        string Layer { get; }
        int ElevationPointsCount { get; }
        int PIPointsCount { get; }
        double Length2D { get; }
        double Length3D { get; }
        double MaxElevation { get; }
        double MiniElevation { get; }
        double MaxGrade { get; }
        double MiniGrade { get; }
        object GetPoints(AeccLandFeatureLinePointType pointType);
    }

    public interface IAeccSite
    {
        string DisplayName { get; }
        string Handle { get; }
        string Description { get; }
        string Layer { get; }
        AeccLandFeatureLines FeatureLines { get; }
    }

    public sealed partial class AeccPointGroups
    {
        /// <summary>A member by index or by name, as the indexer.</summary>
        public new AeccPointGroup Item(object index) { return this[index]; }
    }

    public sealed partial class AeccSites
    {
        public new AeccSite Item(object index) { return this[index]; }
    }

    public sealed partial class AeccLandFeatureLines
    {
        public new AeccLandFeatureLine Item(object index) { return this[index]; }
    }

    public partial class AeccSurface : IAeccTinSurface
    {
        public string DisplayName { get { return Name; } }
        public string Handle { get { return Id.Handle.ToString(); } }
        /// <summary>The stand-in's drawings have no materials: entities show their layer's.</summary>
        public string Material { get { return "ByLayer"; } }
        public string StyleName { get { return ((Surface)Object).StyleName; } }

        /// <summary>The stand-in's surfaces are TIN surfaces.</summary>
        public AeccSurfaceType Type { get { return AeccSurfaceType.aeccTinSurface; } }

        public object OutputTriangles { get { return ((Surface)Object).Tin.TriangleCoordinates(); } }
    }

    public partial class AeccPoint : IAeccPoint
    {
        public int Number { get { return (int)Point.PointNumber; } }
        public double Easting { get { return Point.Location.X; } }
        public double Northing { get { return Point.Location.Y; } }
        public double Elevation { get { return Point.Location.Z; } }

        /// <summary>The stand-in's points are not rotated.</summary>
        public double Rotation { get { return 0; } }
    }

    public sealed partial class AeccPoints
    {
        /// <summary>The point of that number; throws when there is none.</summary>
        public AeccPoint Find(int number)
        {
            PointEntity point = Objects.All<PointEntity>(Database.Database).FirstOrDefault(p => p.PointNumber == number);
            if (point == null)
                throw new ArgumentException("No point numbered " + number);
            return new AeccPoint(point.ObjectId);
        }
    }

    public partial class AeccPointGroup : IAeccPointGroup
    {
        public string Handle { get { return Id.Handle.ToString(); } }
        public string Description { get { return ""; } }

        /// <summary>The group takes in the drawing's points that match its query as they are now.</summary>
        public object Points
        {
            get
            {
                PointGroup group = (PointGroup)Object;
                group.Update();
                return group.GetPointNumbers().Select(n => (int)n).ToArray();
            }
        }

        public int PointCount { get { return ((int[])Points).Length; } }
    }

    public partial class AeccLandFeatureLine : IAeccLandFeatureLine
    {
        private Point3d[] Vertices { get { return ((FeatureLine)Object).GetPoints().Cast<Point3d>().ToArray(); } }

        private IEnumerable<double> Grades
        {
            get
            {
                Point3d[] v = Vertices;
                for (int i = 1; i < v.Length; i++)
                {
                    double run = new Point2d(v[i - 1].X, v[i - 1].Y).GetDistanceTo(new Point2d(v[i].X, v[i].Y));
                    if (run > 0)
                        yield return (v[i].Z - v[i - 1].Z) / run;
                }
            }
        }

        public string DisplayName { get { return Name; } }
        public string Handle { get { return Id.Handle.ToString(); } }
        public string Description { get { return ""; } }

        /// <summary>Every vertex of a stand-in feature line is a PI; it has no elevation points.</summary>
        public int ElevationPointsCount { get { return 0; } }
        public int PIPointsCount { get { return Vertices.Length; } }

        public double Length2D
        {
            get
            {
                Point3d[] v = Vertices;
                return Enumerable.Range(1, Math.Max(0, v.Length - 1)).Sum(i => new Point2d(v[i - 1].X, v[i - 1].Y).GetDistanceTo(new Point2d(v[i].X, v[i].Y)));
            }
        }

        public double Length3D
        {
            get
            {
                Point3d[] v = Vertices;
                return Enumerable.Range(1, Math.Max(0, v.Length - 1)).Sum(i => v[i - 1].DistanceTo(v[i]));
            }
        }

        public double MaxElevation { get { return Vertices.Select(p => p.Z).DefaultIfEmpty().Max(); } }
        public double MiniElevation { get { return Vertices.Select(p => p.Z).DefaultIfEmpty().Min(); } }
        public double MaxGrade { get { return Grades.DefaultIfEmpty().Max(); } }
        public double MiniGrade { get { return Grades.DefaultIfEmpty().Min(); } }

        /// <summary>The vertices as x, y, z, one after the other.</summary>
        public object GetPoints(AeccLandFeatureLinePointType pointType)
        {
            if (pointType == AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
                return new double[0];
            return Vertices.SelectMany(p => new[] { p.X, p.Y, p.Z }).ToArray();
        }
    }

    public partial class AeccSite : IAeccSite
    {
        public string DisplayName { get { return Name; } }
        public string Handle { get { return Id.Handle.ToString(); } }
        public string Description { get { return ""; } }
        public string Layer { get { return ((Site)Object).Layer; } }
    }
}
