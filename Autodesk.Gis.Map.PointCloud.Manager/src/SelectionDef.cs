// The point-cloud manager's selection definitions: one filter of a point cloud (by attribute
// range or by a spatial boundary), as the manager keeps it in its data store and applies it.
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Utilities.PointCloud
{
    /// <summary>
    /// The kind of a selection. The names of each family (SELTYPE_*, Spatial*, k*, Sel*) name the
    /// same kinds.
    /// </summary>
    public enum SelType
    {
        /// <summary>
        /// The default kind: Contains falls to its default branch for it and keeps every point.
        /// </summary>
        kNoSel = 0,
        /// <summary>
        /// Names sharing a number are the same value, so Save writes the same digit whichever name
        /// was used to set it.
        /// </summary>
        Classification = 1, kClassification = 1,
        Elevation = 2, kElevation = 2, SelEle = 2, SELELEVATION = 2,
        Intensity = 3, kIntensity = 3, SELINTENSITY = 3,
        SELTYPE_CIRCLE = 4, SpatialCircle = 4, kCircular = 4,
        SELTYPE_POLYGON = 5, SpatialPolygon = 5, kPolygonal = 5,
        SELTYPE_RECTANGLE = 6, SpatialRectangle = 6, kRectangular = 6,
        SELTYPE_SINGLE = 7, kRange = 7,
        SELTYPE_SPHERE = 8, kSphere = 8,
        SpatialBounds = 9,
        SpatialRoute = 10,
    }

    public class SelectionDef
    {
        private SelType type = SelType.kNoSel;
        /// <summary>
        /// The numbers given to the last Init call, read back through V; both arrays start empty,
        /// so a new selection reads as all zeros.
        /// </summary>
        private double[] values = new double[0];
        private double[] points = new double[0];

        public SelectionDef() { }

        /// <summary>
        /// Cloning keeps the copy from sharing arrays with the original.
        /// </summary>
        public SelectionDef(SelectionDef other)
        {
            type = other.type;
            values = (double[])other.values.Clone();
            points = (double[])other.points.Clone();
        }

        /// <summary>The kind of this selection (hides object.GetType as the callers use it).</summary>
        public new SelType GetType() { return type; }

        /// <summary>
        /// Only values is replaced; points is set by InitPolygonFrom2DPts alone.
        /// </summary>
        private void Set(SelType kind, params double[] v) { type = kind; values = v; }

        public void InitClass(byte min, byte max) { Set(SelType.Classification, min, max); }
        public void InitElevation(double min, double max) { Set(SelType.Elevation, min, max); }
        public void InitIntensity(float min, float max) { Set(SelType.Intensity, min, max); }
        public void InitCircle(double cx, double cy, double radius) { Set(SelType.SELTYPE_CIRCLE, cx, cy, radius); }
        public void InitBox(double minx, double miny, double maxx, double maxy, double height, double distanceFromGround)
        {
            Set(SelType.SELTYPE_RECTANGLE, minx, miny, maxx, maxy, height, distanceFromGround);
        }
        /// <summary>
        /// Values hold height and distance at 0 and 1, and the vertices go to points.
        /// </summary>
        public void InitPolygonFrom2DPts(double[] pts, double height, double distanceFromGround)
        {
            Set(SelType.SELTYPE_POLYGON, height, distanceFromGround);
            points = (double[])pts.Clone();
        }
        /// <summary>
        /// The point count is stored as a double, so counts beyond 2^53 come back rounded.
        /// </summary>
        public void InitProximity(double x, double y, double z, ulong numPoints) { Set(SelType.SELTYPE_SINGLE, x, y, z, numPoints); }
        public void InitSphere(double x, double y, double z, double radius) { Set(SelType.SELTYPE_SPHERE, x, y, z, radius); }

        /// <summary>
        /// An index beyond the stored values gives 0 rather than an exception; for example,
        /// GetBoxParams on a circle gives its centre and radius as minx, miny and maxx, and 0 for
        /// the other three.
        /// </summary>
        private double V(int i) { return i < values.Length ? values[i] : 0.0; }

        /// <summary>
        /// The stored values are truncated back to bytes.
        /// </summary>
        public void GetClassificationParams(ref byte min, ref byte max) { min = (byte)V(0); max = (byte)V(1); }
        public void GetElevationParams(ref double min, ref double max) { min = V(0); max = V(1); }
        public void GetIntensityParams(ref float min, ref float max) { min = (float)V(0); max = (float)V(1); }
        public void GetCircleParams(ref double cx, ref double cy, ref double radius) { cx = V(0); cy = V(1); radius = V(2); }
        public void GetBoxParams(ref double minx, ref double miny, ref double maxx, ref double maxy, ref double height, ref double distanceFromGround)
        {
            minx = V(0); miny = V(1); maxx = V(2); maxy = V(3); height = V(4); distanceFromGround = V(5);
        }
        public void GetPolygonParams(ref double[] pts, ref double height, ref double distanceFromGround)
        {
            pts = (double[])points.Clone(); height = V(0); distanceFromGround = V(1);
        }
        public void GetProximityParams(ref double x, ref double y, ref double z, ref ulong numPoints) { x = V(0); y = V(1); z = V(2); numPoints = (ulong)V(3); }
        public void GetSphereParams(ref double x, ref double y, ref double z, ref double radius) { x = V(0); y = V(1); z = V(2); radius = V(3); }

        /// <summary>Whether a point (x, y, z, intensity, class) lies in this selection.</summary>
        internal bool Contains(PointRecord p)
        {
            switch (type)
            {
                case SelType.Classification: return p.Class >= V(0) && p.Class <= V(1);
                case SelType.Elevation: return p.Z >= V(0) && p.Z <= V(1);
                case SelType.Intensity: return p.Intensity >= V(0) && p.Intensity <= V(1);
                // Squared distances are compared, so the edge counts as inside: with centre (0,0)
                // and radius 5, the point (3,4) gives 9 + 16 = 25 <= 25.
                case SelType.SELTYPE_CIRCLE: return Sq(p.X - V(0)) + Sq(p.Y - V(1)) <= Sq(V(2));
                // Only the first four values are tested; height and distanceFromGround play no
                // part.
                case SelType.SELTYPE_RECTANGLE: return p.X >= V(0) && p.X <= V(2) && p.Y >= V(1) && p.Y <= V(3);
                case SelType.SELTYPE_SPHERE: return Sq(p.X - V(0)) + Sq(p.Y - V(1)) + Sq(p.Z - V(2)) <= Sq(V(3));
                case SelType.SELTYPE_POLYGON: return InPolygon(p.X, p.Y);
                // Proximity, bounds and route kinds, like kNoSel, hold every point.
                default: return true;
            }
        }

        private static double Sq(double d) { return d * d; }

        private bool InPolygon(double x, double y)
        {
            // points hold x, y, z triples
            int n = points.Length / 3;
            bool inside = false;
            // Ray casting: j trails i, so each edge is tested, the closing one from the last
            // vertex to the first included, and each edge crossed by a ray running right from the
            // point flips inside.
            for (int i = 0, j = n - 1; i < n; j = i++)
            {
                double xi = points[3 * i], yi = points[3 * i + 1], xj = points[3 * j], yj = points[3 * j + 1];
                // The first test passes only when the edge spans y, so yj - yi is never zero in
                // the division; for the square (0,0),(2,0),(2,2),(0,2) and the point (1,1), only
                // the edge at x = 2 flips inside, to true.
                if ((yi > y) != (yj > y) && x < (xj - xi) * (y - yi) / (yj - yi) + xi)
                    inside = !inside;
            }
            return inside;
        }

        /// <summary>A point is kept when every selection of a list holds it (an empty list keeps all).</summary>
        internal static bool All(IEnumerable<SelectionDef> filter, PointRecord p)
        {
            // A null list keeps all points; the first selection that fails ends the check.
            if (filter != null)
                foreach (SelectionDef d in filter)
                    if (!d.Contains(p)) return false;
            return true;
        }

        internal string Save()
        {
            // The kind's number, then the values and the points, each joined by ';', round-trip
            // formatted; a circle at (1,2) with radius 3 gives "4|1;2;3|".
            return (int)type + "|" + string.Join(";", System.Array.ConvertAll(values, v => v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)))
                + "|" + string.Join(";", System.Array.ConvertAll(points, v => v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)));
        }

        internal static SelectionDef Load(string text)
        {
            string[] parts = text.Split('|');
            // A number outside SelType is cast as it stands; a first part that is not an integer
            // throws.
            var def = new SelectionDef { type = (SelType)int.Parse(parts[0]) };
            def.values = Numbers(parts.Length > 1 ? parts[1] : "");
            def.points = Numbers(parts.Length > 2 ? parts[2] : "");
            return def;
        }

        private static double[] Numbers(string s)
        {
            // Without this check, an empty part would split into one empty string, which
            // double.Parse cannot read.
            if (s.Length == 0) return new double[0];
            return System.Array.ConvertAll(s.Split(';'), v => double.Parse(v, System.Globalization.CultureInfo.InvariantCulture));
        }
    }
}
