// Stand-in for the civil add-on's corridor section geometry (Autodesk.Civil.Roadway.DatabaseServices
// Point, Link, Shape and their collections) and the targets a subassembly reads: a point lies at
// an offset and elevation of the baseline at the station being drawn, given to Add relative to the
// subassembly's origin; links join points, shapes close links; an elevation target is a profile,
// an offset target an alignment.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Runtime;
using CivilHost;

namespace Autodesk.Civil.Roadway.DatabaseServices
{
    public interface IPoint
    {
        double Station { get; }
        double Offset { get; }
        double Elevation { get; }
    }

    /// <summary>A point held by a subassembly only, not part of the section.</summary>
    public sealed class PointInMem : IPoint
    {
        public double Station { get; set; }
        public double Offset { get; set; }
        public double Elevation { get; set; }
    }

    /// <summary>Codes of a point, link or shape; an empty code is no code.</summary>
    public sealed class CodeCollection : IEnumerable
    {
        private readonly List<string> codes = new List<string>();

        internal CodeCollection(string code) { Add(code); }

        public void Add(string code)
        {
            if (!string.IsNullOrEmpty(code) && !codes.Contains(code))
                codes.Add(code);
        }

        public override string ToString() { return string.Join(",", codes); }

        public IEnumerator GetEnumerator() { return codes.GetEnumerator(); }
    }

    /// <summary>A point of the section (offset and elevation from the baseline).</summary>
    public sealed class Point : IPoint
    {
        internal Point(double station, double offset, double elevation, string code)
        {
            Station = station;
            Offset = offset;
            Elevation = elevation;
            Codes = new CodeCollection(code);
        }

        public double Station { get; private set; }
        public double Offset { get; private set; }
        public double Elevation { get; private set; }
        public CodeCollection Codes { get; private set; }
    }

    public sealed class PointCollection : IEnumerable
    {
        private readonly CorridorState state;
        internal readonly List<Point> Items = new List<Point>();

        internal PointCollection(CorridorState state) { this.state = state; }

        /// <summary>A point at offset and elevation from the subassembly's origin.</summary>
        public Point Add(double offset, double elevation, string code)
        {
            Point point = new Point(state.CurrentStation, state.CurrentOffset + offset, state.CurrentElevation + elevation, code);
            Items.Add(point);
            return point;
        }

        public int Count { get { return Items.Count; } }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public sealed class Link
    {
        internal Link(IPoint[] points, string code)
        {
            Points = (IPoint[])points.Clone();
            Codes = new CodeCollection(code);
        }

        public IPoint[] Points { get; private set; }
        public CodeCollection Codes { get; private set; }
    }

    public sealed class LinkCollection : IEnumerable
    {
        internal readonly List<Link> Items = new List<Link>();

        /// <summary>A link through the points (a copy of the array is kept).</summary>
        public Link Add(IPoint[] points, string code)
        {
            if (points == null || points.Length < 2 || points.Any(p => p == null))
                throw new ArgumentException("A link needs two points or more.");
            Link link = new Link(points, code);
            Items.Add(link);
            return link;
        }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public sealed class Shape
    {
        internal Shape(Link[] links, string code)
        {
            Links = (Link[])links.Clone();
            Codes = new CodeCollection(code);
        }

        public Link[] Links { get; private set; }
        public CodeCollection Codes { get; private set; }
    }

    public sealed class ShapeCollection : IEnumerable
    {
        internal readonly List<Shape> Items = new List<Shape>();

        public Shape Add(Link[] links, string code)
        {
            if (links == null || links.Length == 0 || links.Any(l => l == null))
                throw new ArgumentException("A shape needs links.");
            Shape shape = new Shape(links, code);
            Items.Add(shape);
            return shape;
        }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    /// <summary>A profile as an elevation target.</summary>
    public sealed class SlopeElevationTarget
    {
        private readonly ObjectId profileId;

        internal SlopeElevationTarget(ObjectId profileId) { this.profileId = profileId; }

        /// <summary>The profile's elevation across from the station of the alignment (the profile
        /// is a line, so the side does not change it).</summary>
        public double GetElevation(ObjectId alignmentId, double station, Side side) { return GetElevation(alignmentId, station); }

        public double GetElevation(ObjectId alignmentId, double station)
        {
            Profile profile = Objects.Get<Profile>(profileId);
            return profile.ElevationAt(Across(alignmentId, station, profile.AlignmentId));
        }

        /// <summary>The station of the other alignment where the normal of this one at the station meets it.</summary>
        internal static double Across(ObjectId alignmentId, double station, ObjectId otherId)
        {
            if (otherId == alignmentId)
                return station;
            double offset = WidthOffsetTarget.OffsetOf(alignmentId, station, otherId), x = 0, y = 0, otherStation = 0, otherOffset = 0;
            Objects.Get<Alignment>(alignmentId).PointLocation(station, offset, ref x, ref y);
            Objects.Get<Alignment>(otherId).StationOffset(x, y, ref otherStation, ref otherOffset);
            return otherStation;
        }
    }

    /// <summary>An alignment as an offset target.</summary>
    public sealed class WidthOffsetTarget
    {
        private readonly ObjectId alignmentId;

        internal WidthOffsetTarget(ObjectId alignmentId) { this.alignmentId = alignmentId; }

        /// <summary>The offset from the alignment at the station to where its normal meets the
        /// target; throws when it does not meet it.</summary>
        public double GetDistanceToAlignment(ObjectId alignmentId, double station) { return OffsetOf(alignmentId, station, this.alignmentId); }

        internal static double OffsetOf(ObjectId alignmentId, double station, ObjectId targetId)
        {
            Alignment alignment = Objects.Get<Alignment>(alignmentId), target = Objects.Get<Alignment>(targetId);
            double x0 = 0, y0 = 0, x1 = 0, y1 = 0;
            alignment.PointLocation(station, 0, ref x0, ref y0);
            alignment.PointLocation(station, 1, ref x1, ref y1);
            // The normal to the right is (x1-x0, y1-y0); the offset is where it crosses a part of the target.
            double best = double.NaN;
            foreach (Alignment.Part part in target.Parts)
            {
                double ax = part.Segment.Start.X, ay = part.Segment.Start.Y, bx = part.Segment.End.X, by = part.Segment.End.Y;
                double dx = x1 - x0, dy = y1 - y0, ex = bx - ax, ey = by - ay;
                double denominator = dx * ey - dy * ex;
                if (Math.Abs(denominator) < 1e-12)
                    continue;
                double t = ((ax - x0) * ey - (ay - y0) * ex) / denominator;
                double u = ((ax - x0) * dy - (ay - y0) * dx) / denominator;
                if (u >= -1e-9 && u <= 1 + 1e-9 && (double.IsNaN(best) || Math.Abs(t) < Math.Abs(best)))
                    best = t;
            }
            if (double.IsNaN(best))
                throw new PointNotOnEntityException("The target does not meet the normal at station " + station + ".");
            return best;
        }
    }
}
