// Stand-in for the civil add-on's surfaces (Autodesk.Civil.Land.DatabaseServices.Surface and
// TinSurface): a TIN surface keeps its points; elevations, samples and contours come from their
// triangulation.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using CivilHost;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Land.DatabaseServices
{
    public sealed class GeneralSurfaceProperties
    {
        internal GeneralSurfaceProperties(Tin tin)
        {
            MinimumElevation = tin.MinElevation;
            MaximumElevation = tin.MaxElevation;
        }

        /// <summary>
        /// Only the minimum and maximum elevations are kept in this stub; the add-on's general
        /// surface properties also give the number of points, the mean elevation and the coordinate
        /// extents.
        /// </summary>
        public double MinimumElevation { get; private set; }
        public double MaximumElevation { get; private set; }
    }

    [Serializable]
    public abstract class Surface : Entity
    {
        internal abstract Tin Tin { get; }

        /// <summary>Throws PointNotOnEntityException off the surface.</summary>
        public double FindElevationAtXY(double x, double y)
        {
            double? z = Tin.ElevationAt(x, y);
            if (!z.HasValue)
                throw new PointNotOnEntityException("The point is not on the surface.");
            return z.Value;
        }

        public GeneralSurfaceProperties GetGeneralProperties() { return new GeneralSurfaceProperties(Tin); }

        /// <summary>The surface points under a line: where it enters and leaves the surface and
        /// where it crosses triangle edges.</summary>
        public Point3dCollection SampleElevations(Point3d startPoint, Point3d endPoint)
        {
            return new Point3dCollection(Tin.Sample(startPoint.X, startPoint.Y, endPoint.X, endPoint.Y).ToArray());
        }

        /// <summary>Contour polylines at each level, as new entities outside the drawing.</summary>
        internal List<Polyline> Contours(double level)
        {
            List<Polyline> result = new List<Polyline>();
            foreach (List<Point3d> line in Tin.Contours(level))
            {
                Polyline polyline = new Polyline { Elevation = level };
                bool closed = line.Count > 3 && line[0].DistanceTo(line[line.Count - 1]) < 1e-9;
                foreach (Point3d p in closed ? line.Take(line.Count - 1) : line)
                    polyline.AddVertexAt(polyline.NumberOfVertices, new Point2d(p.X, p.Y), 0, 0, 0);
                polyline.Closed = closed;
                result.Add(polyline);
            }
            return result;
        }
    }

    [Serializable]
    public sealed partial class TinSurface : Surface
    {
        internal const string DxfName = "AECC_TIN_SURFACE";

        private readonly List<Point3d> points = new List<Point3d>();
        [NonSerialized]
        private Tin tin;

        internal override Tin Tin { get { return tin ?? (tin = new Tin(points)); } }

        public static ObjectId Create(Database database, string surfaceName)
        {
            TinSurface surface = new TinSurface { Name = surfaceName };
            surface.SetDatabaseDefaults(database);
            return Objects.AddToModelSpace(database, surface);
        }

        public void AddVertex(Point3d location)
        {
            points.Add(location);
            tin = null;
        }
    }
}
