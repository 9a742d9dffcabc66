// Stand-in for more of the civil add-on's COM automation read by its reports
// (Autodesk.AECC.Interop.Land): the surface of an existing-ground profile, elevations and sight
// rays on a surface, an alignment's radius by station, a sample line crossing another entity, the
// station settings interface.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Land
{
    public interface IAeccSettingsStation : IAeccSettingsDistance { }

    public partial class AeccSettingsStation : IAeccSettingsStation { }

    public partial class AeccProfile
    {
        /// <summary>The surface an existing-ground profile was sampled from (none for a layout profile).</summary>
        public AeccTinSurface Surface
        {
            get { return Profile.SurfaceId.IsNull ? null : new AeccTinSurface(new AeccDatabase(Id.Database), Profile.SurfaceId); }
        }
    }

    public partial class AeccAlignment
    {
        /// <summary>The radius at a station (the default property).</summary>
        public double this[double station] { get { return get_InstantaneousRadius(station); } }
    }

    public partial class AeccSurface
    {
        public double FindElevationAtXY(double x, double y) { return ((Surface)Object).FindElevationAtXY(x, y); }

        /// <summary>Where a ray from a point along a direction first meets the surface (x, y, z),
        /// searched over the surface's extent; null when it does not.</summary>
        public object IntersectPointWithSurface(object point, object direction)
        {
            double[] p = ((System.Collections.IEnumerable)point).Cast<object>().Select(Convert.ToDouble).ToArray();
            double[] v = ((System.Collections.IEnumerable)direction).Cast<object>().Select(Convert.ToDouble).ToArray();
            double planar = Math.Sqrt(v[0] * v[0] + v[1] * v[1]);
            if (planar < 1e-12)
                return null;
            TinSurface surface = (TinSurface)Object;
            double reach = surface.Vertices.Select(q => new Point2d(q.X, q.Y).GetDistanceTo(new Point2d(p[0], p[1]))).DefaultIfEmpty(0).Max();
            double scale = reach / planar;
            Point3d start = new Point3d(p[0], p[1], 0), end = new Point3d(p[0] + v[0] * scale, p[1] + v[1] * scale, 0);
            double previousT = double.NaN, previousD = 0;
            foreach (Point3d s in surface.SampleElevations(start, end).ToArray())
            {
                double t = new Point2d(s.X, s.Y).GetDistanceTo(new Point2d(p[0], p[1])) / planar;
                double d = p[2] + t * v[2] - s.Z;
                if (!double.IsNaN(previousT) && previousD > 0 && d <= 0)
                {
                    double hit = previousT + (t - previousT) * previousD / (previousD - d);
                    return new[] { p[0] + hit * v[0], p[1] + hit * v[1], p[2] + hit * v[2] };
                }
                previousT = t;
                previousD = d;
            }
            return null;
        }
    }

    public partial class AeccSampleLine
    {
        /// <summary>The points (x, y, z triples) where the sample line crosses a line or a
        /// lightweight polyline in plan; null when it does not.</summary>
        public object IntersectWith(object entity, AcExtendOption option)
        {
            List<Point2d> mine = ((SampleLine)Object).Vertices.Cast<SampleLineVertex>().Select(v => new Point2d(v.Location.X, v.Location.Y)).ToList();
            Curve other = (Curve)((QuadatorObject)entity).Id.Database.Lookup(((QuadatorObject)entity).ObjectID);
            List<Point2d> theirs = new List<Point2d>();
            Polyline polyline = other as Polyline;
            if (polyline != null)
                for (int i = 0; i < polyline.NumberOfVertices; i++)
                    theirs.Add(polyline.GetPoint2dAt(i));
            else
                theirs.AddRange(new[] { other.StartPoint, other.EndPoint }.Select(q => new Point2d(q.X, q.Y)));
            List<double> result = new List<double>();
            for (int i = 1; i < mine.Count; i++)
                for (int j = 1; j < theirs.Count; j++)
                {
                    Point2d a = mine[i - 1], b = mine[i], c = theirs[j - 1], d = theirs[j];
                    double den = (b.X - a.X) * (d.Y - c.Y) - (b.Y - a.Y) * (d.X - c.X);
                    if (Math.Abs(den) < 1e-12)
                        continue;
                    double t = ((c.X - a.X) * (d.Y - c.Y) - (c.Y - a.Y) * (d.X - c.X)) / den;
                    double u = ((c.X - a.X) * (b.Y - a.Y) - (c.Y - a.Y) * (b.X - a.X)) / den;
                    if (t >= 0 && t <= 1 && u >= 0 && u <= 1)
                        result.AddRange(new[] { a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), 0.0 });
                }
            return result.Count == 0 ? null : result.ToArray();
        }
    }
}

namespace Autodesk.Civil.Land.DatabaseServices
{
    public sealed partial class Profile
    {
        /// <summary>The surface an existing-ground profile follows (none for a layout profile).</summary>
        internal ObjectId SurfaceId { get; set; }
    }
}
