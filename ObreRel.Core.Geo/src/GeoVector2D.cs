namespace ObreRel.Core.Geo {
    /// <summary>
    /// A two-dimensional vector of doubles. A value type, so the elements of a new array are
    /// usable points at the origin.
    /// </summary>
    public struct GeoVector2D {
        public double X { get; set; }
        public double Y { get; set; }

        public GeoVector2D(double x, double y) : this() {
            X = x;
            Y = y;
        }
    }
}
