// Stand-in for the civil add-on's surface engine: a Delaunay triangulation (Bowyer-Watson) of a
// surface's points with linear interpolation on its triangles, sampling along a line and
// contours by intersecting the triangles with a level.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace CivilHost
{
    internal sealed partial class Tin
    {
        private readonly List<Point3d> points;
        private readonly List<int[]> triangles = new List<int[]>();

        /// <summary>Points at the same X and Y as an earlier one are left out.</summary>
        public Tin(IEnumerable<Point3d> source)
        {
            points = new List<Point3d>();
            HashSet<Tuple<double, double>> seen = new HashSet<Tuple<double, double>>();
            foreach (Point3d p in source)
                if (seen.Add(Tuple.Create(p.X, p.Y)))
                    points.Add(p);
            Triangulate();
        }

        private void Triangulate()
        {
            int n = points.Count;
            if (n < 3)
                return;
            double minX = points.Min(p => p.X), minY = points.Min(p => p.Y), maxX = points.Max(p => p.X), maxY = points.Max(p => p.Y);
            double size = Math.Max(maxX - minX, maxY - minY) * 20 + 1, cx = (minX + maxX) / 2, cy = (minY + maxY) / 2;
            // The three corners of a triangle holding every point; they are dropped at the end.
            List<Point2d> xy = points.Select(p => new Point2d(p.X, p.Y)).ToList();
            xy.Add(new Point2d(cx - size, cy - size));
            xy.Add(new Point2d(cx + size, cy - size));
            xy.Add(new Point2d(cx, cy + size));
            List<int[]> work = new List<int[]> { new[] { n, n + 1, n + 2 } };
            for (int i = 0; i < n; i++)
            {
                Point2d p = xy[i];
                List<int[]> bad = work.Where(t => InCircumcircle(xy[t[0]], xy[t[1]], xy[t[2]], p)).ToList();
                Dictionary<Tuple<int, int>, int> edges = new Dictionary<Tuple<int, int>, int>();
                foreach (int[] t in bad)
                    for (int k = 0; k < 3; k++)
                    {
                        int a = t[k], b = t[(k + 1) % 3];
                        Tuple<int, int> key = Tuple.Create(Math.Min(a, b), Math.Max(a, b));
                        int count;
                        edges.TryGetValue(key, out count);
                        edges[key] = count + 1;
                    }
                foreach (int[] t in bad)
                    work.Remove(t);
                foreach (KeyValuePair<Tuple<int, int>, int> edge in edges)
                    if (edge.Value == 1 && Cross(xy[edge.Key.Item1], xy[edge.Key.Item2], p) != 0)
                        work.Add(Orient(xy, edge.Key.Item1, edge.Key.Item2, i));
            }
            triangles.AddRange(work.Where(t => t.All(v => v < n)));
        }

        private static int[] Orient(List<Point2d> xy, int a, int b, int c)
        {
            return Cross(xy[a], xy[b], xy[c]) > 0 ? new[] { a, b, c } : new[] { b, a, c };
        }

        private static double Cross(Point2d a, Point2d b, Point2d c)
        {
            return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
        }

        private static bool InCircumcircle(Point2d a, Point2d b, Point2d c, Point2d p)
        {
            if (Cross(a, b, c) < 0)
            {
                Point2d t = a; a = b; b = t;
            }
            double ax = a.X - p.X, ay = a.Y - p.Y, bx = b.X - p.X, by = b.Y - p.Y, cx = c.X - p.X, cy = c.Y - p.Y;
            double det = (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay);
            return det > 1e-12;
        }

        public double MinElevation { get { return points.Count == 0 ? 0 : points.Min(p => p.Z); } }

        public double MaxElevation { get { return points.Count == 0 ? 0 : points.Max(p => p.Z); } }

        /// <summary>The elevation on the triangle holding the point, or null off the surface.</summary>
        public double? ElevationAt(double x, double y)
        {
            const double tolerance = 1e-9;
            foreach (int[] t in triangles)
            {
                Point3d a = points[t[0]], b = points[t[1]], c = points[t[2]];
                double area = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
                double wa = ((b.X - x) * (c.Y - y) - (b.Y - y) * (c.X - x)) / area;
                double wb = ((c.X - x) * (a.Y - y) - (c.Y - y) * (a.X - x)) / area;
                double wc = 1 - wa - wb;
                if (wa >= -tolerance && wb >= -tolerance && wc >= -tolerance)
                    return wa * a.Z + wb * b.Z + wc * c.Z;
            }
            // Off the surface this stub gives null, whereas Civil 3D's FindElevationAtXY throws
            // for a point outside the surface.
            return null;
        }

        /// <summary>The surface points along a line: where it enters and leaves the surface and
        /// where it crosses triangle edges, in order from the start.</summary>
        public List<Point3d> Sample(double x1, double y1, double x2, double y2)
        {
            SortedSet<double> parameters = new SortedSet<double> { 0, 1 };
            foreach (int[] t in triangles)
                for (int k = 0; k < 3; k++)
                {
                    Point3d a = points[t[k]], b = points[t[(k + 1) % 3]];
                    double dx = x2 - x1, dy = y2 - y1, ex = b.X - a.X, ey = b.Y - a.Y;
                    double denominator = dx * ey - dy * ex;
                    if (Math.Abs(denominator) < 1e-15)
                        continue;
                    double s = ((a.X - x1) * ey - (a.Y - y1) * ex) / denominator;
                    double u = ((a.X - x1) * dy - (a.Y - y1) * dx) / denominator;
                    if (s >= 0 && s <= 1 && u >= 0 && u <= 1)
                        parameters.Add(Math.Round(s, 12));
                }
            List<Point3d> result = new List<Point3d>();
            foreach (double s in parameters)
            {
                double x = x1 + s * (x2 - x1), y = y1 + s * (y2 - y1);
                double? z = ElevationAt(x, y);
                if (z.HasValue && (result.Count == 0 || result[result.Count - 1].DistanceTo(new Point3d(x, y, z.Value)) > 1e-9))
                    result.Add(new Point3d(x, y, z.Value));
            }
            return result;
        }

        /// <summary>The contour lines at a level, each a chain of points (closed when its first
        /// and last points are the same edge crossing). A vertex exactly at the level counts as above it.</summary>
        public List<List<Point3d>> Contours(double level)
        {
            Dictionary<Tuple<int, int>, List<Tuple<int, int>>> links = new Dictionary<Tuple<int, int>, List<Tuple<int, int>>>();
            foreach (int[] t in triangles)
            {
                List<Tuple<int, int>> crossed = new List<Tuple<int, int>>();
                for (int k = 0; k < 3; k++)
                {
                    int a = t[k], b = t[(k + 1) % 3];
                    if ((points[a].Z >= level) != (points[b].Z >= level))
                        crossed.Add(Tuple.Create(Math.Min(a, b), Math.Max(a, b)));
                }
                if (crossed.Count != 2)
                    continue;
                Link(links, crossed[0], crossed[1]);
                Link(links, crossed[1], crossed[0]);
            }
            List<List<Point3d>> lines = new List<List<Point3d>>();
            HashSet<Tuple<int, int>> used = new HashSet<Tuple<int, int>>();
            // Open lines start at the surface's edge (an edge crossing with one link), then closed loops.
            foreach (Tuple<int, int> start in links.Keys.OrderBy(e => links[e].Count).ThenBy(e => e.Item1).ThenBy(e => e.Item2).ToList())
            {
                if (used.Contains(start))
                    continue;
                List<Tuple<int, int>> chain = new List<Tuple<int, int>> { start };
                used.Add(start);
                Tuple<int, int> current = start;
                while (true)
                {
                    Tuple<int, int> next = links[current].FirstOrDefault(e => !used.Contains(e));
                    if (next == null)
                    {
                        if (chain.Count > 2 && links[current].Contains(start))
                            chain.Add(start);
                        break;
                    }
                    used.Add(next);
                    chain.Add(next);
                    current = next;
                }
                List<Point3d> line = chain.Select(e => Crossing(e, level)).ToList();
                // A level that only touches a vertex gives no line.
                if (line.Any(p => p.DistanceTo(line[0]) > 1e-9))
                    lines.Add(line);
            }
            return lines;
        }

        private static void Link(Dictionary<Tuple<int, int>, List<Tuple<int, int>>> links, Tuple<int, int> from, Tuple<int, int> to)
        {
            List<Tuple<int, int>> list;
            if (!links.TryGetValue(from, out list))
                links[from] = list = new List<Tuple<int, int>>();
            list.Add(to);
        }

        private Point3d Crossing(Tuple<int, int> edge, double level)
        {
            Point3d a = points[edge.Item1], b = points[edge.Item2];
            double t = (level - a.Z) / (b.Z - a.Z);
            return new Point3d(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), level);
        }
    }
}
