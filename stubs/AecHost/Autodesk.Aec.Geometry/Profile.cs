// Stand-in for the architecture add-on's profiles (Autodesk.Aec.Geometry.Profile): a closed plan
// outline taken from a polyline, in the coordinate system it was made in.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.Aec.Geometry
{
    [Serializable]
    public sealed class Profile
    {
        private readonly List<Point2d> vertices = new List<Point2d>();

        /// <summary>The polyline's vertices in its own plane (the ECS the matrix gives).</summary>
        public static Profile CreateFromEntity(Entity entity, Matrix3d ecs)
        {
            Polyline polyline = entity as Polyline;
            if (polyline == null)
                throw new Exception(ErrorStatus.NotApplicable);
            Profile profile = new Profile();
            for (int i = 0; i < polyline.NumberOfVertices; i++)
                profile.vertices.Add(polyline.GetPoint2dAt(i));
            return profile;
        }

        public void Extent(ref Point2d minPoint, ref Point2d maxPoint)
        {
            minPoint = new Point2d(vertices.Min(v => v.X), vertices.Min(v => v.Y));
            maxPoint = new Point2d(vertices.Max(v => v.X), vertices.Max(v => v.Y));
        }

        internal Profile Centered()
        {
            Point2d min = Point2d.Origin, max = Point2d.Origin;
            Extent(ref min, ref max);
            Profile centered = new Profile();
            centered.vertices.AddRange(vertices.Select(v => new Point2d(v.X - (min.X + max.X) / 2, v.Y - (min.Y + max.Y) / 2)));
            return centered;
        }

        /// <summary>A profile here holds no native object: nothing to release.</summary>
        public void Dispose()
        {
        }
    }
}
