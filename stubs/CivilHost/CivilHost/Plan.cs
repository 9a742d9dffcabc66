// Stand-in for the civil add-on's plan intersections (Entity.IntersectWith of its alignments and
// sample lines): where two chains of lines and arcs cross, the end segments extended when asked.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.Land.DatabaseServices;

namespace CivilHost
{
    internal static class Plan
    {
        public static List<Segment> SegmentsOf(Entity entity)
        {
            List<Segment> result = new List<Segment>();
            if (entity is Alignment)
                result.AddRange(((Alignment)entity).Parts.Select(p => p.Segment));
            else if (entity is SampleLine)
            {
                SampleLineVertexCollection vertices = ((SampleLine)entity).Vertices;
                for (int i = 0; i < vertices.Count - 1; i++)
                    result.Add(new Segment(Flat(vertices[i].Location), Flat(vertices[i + 1].Location), 0));
            }
            return result;
        }

        private static Point2d Flat(Point3d p) { return new Point2d(p.X, p.Y); }

        public static void Intersect(Entity a, Entity b, Intersect type, Point3dCollection points)
        {
            List<Segment> first = SegmentsOf(a), second = SegmentsOf(b);
            // Only ExtendBoth extends anything in this stub. ExtendThis and ExtendArgument are
            // handled like OnBothOperands here, whereas AutoCAD's IntersectWith extends the entity
            // that the option names.
            bool extend = type == Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendBoth;
            for (int i = 0; i < first.Count; i++)
                for (int j = 0; j < second.Count; j++)
                    foreach (Point2d p in Cross(first[i], second[j],
                        extend && i == 0, extend && i == first.Count - 1, extend && j == 0, extend && j == second.Count - 1))
                        if (!points.ToArray().Any(q => Math.Abs(q.X - p.X) < 1e-9 && Math.Abs(q.Y - p.Y) < 1e-9))
                            points.Add(new Point3d(p.X, p.Y, 0));
        }

        private static IEnumerable<Point2d> Cross(Segment a, Segment b, bool aBefore, bool aAfter, bool bBefore, bool bAfter)
        {
            // In this stub, two arcs never give a crossing, unlike AutoCAD's IntersectWith, which
            // returns the points where two arcs meet. An arc that would need extending is also
            // never extended here.
            if (a.IsArc && b.IsArc)
                yield break;
            if (a.IsArc)
            {
                foreach (Point2d p in Cross(b, a, bBefore, bAfter, aBefore, aAfter))
                    yield return p;
                yield break;
            }
            const double tolerance = 1e-9;
            Vector2d d = a.Start.GetVectorTo(a.End);
            if (!b.IsArc)
            {
                Vector2d e = b.Start.GetVectorTo(b.End);
                double denominator = d.X * e.Y - d.Y * e.X;
                if (Math.Abs(denominator) < 1e-15)
                    yield break;
                Vector2d w = a.Start.GetVectorTo(b.Start);
                double s = (w.X * e.Y - w.Y * e.X) / denominator, u = (w.X * d.Y - w.Y * d.X) / denominator;
                if (Within(s, aBefore, aAfter, tolerance) && Within(u, bBefore, bAfter, tolerance))
                    yield return a.Start + s * d;
                yield break;
            }
            // A line (a) against an arc (b): the circle's crossings that lie on the arc.
            Point2d c = b.Center;
            double r = b.Radius;
            Vector2d f = c.GetVectorTo(a.Start);
            double qa = d.X * d.X + d.Y * d.Y, qb = 2 * (f.X * d.X + f.Y * d.Y), qc = f.X * f.X + f.Y * f.Y - r * r;
            double discriminant = qb * qb - 4 * qa * qc;
            if (discriminant < 0)
                yield break;
            foreach (double s in new[] { (-qb - Math.Sqrt(discriminant)) / (2 * qa), (-qb + Math.Sqrt(discriminant)) / (2 * qa) }.Distinct())
            {
                Point2d p = a.Start + s * d;
                if (Within(s, aBefore, aAfter, tolerance) && !double.IsNaN(b.Project(p, out _)))
                    yield return p;
            }
        }

        private static bool Within(double t, bool before, bool after, double tolerance)
        {
            return (before || t >= -tolerance) && (after || t <= 1 + tolerance);
        }
    }
}
