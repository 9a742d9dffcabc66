namespace ObreRel.Core.Geo.v3.Math {
    /// <summary>
    /// Vector arithmetic on three coordinates.
    /// </summary>
    public static class GeoMath {
        public static double Length(double x, double y, double z) {
            return System.Math.Sqrt(x * x + y * y + z * z);
        }
    }
}
