namespace ObreRel.Core.Geo {
    /// <summary>
    /// A three-dimensional vector of doubles. A value type, so the elements of a new array are
    /// usable points at the origin and their coordinates can be set in place.
    /// </summary>
    public struct GeoVector3D {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public GeoVector3D(double x, double y, double z) : this() {
            X = x;
            Y = y;
            Z = z;
        }
    }
}
