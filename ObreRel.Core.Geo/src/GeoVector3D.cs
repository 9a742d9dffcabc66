namespace ObreRel.Core.Geo {
    /// <summary>
    /// A three-dimensional vector of doubles. A value type, so the elements of a new array are
    /// usable points at the origin and their coordinates can be set in place. Two vectors are
    /// equal when all three coordinates are exactly equal.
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

        /// <summary>From the first three values of an array: x, y, z.</summary>
        public GeoVector3D(double[] xyz) : this(xyz[0], xyz[1], xyz[2]) {
        }

        /// <summary>The Euclidean length.</summary>
        public double Length() {
            return v3.Math.GeoMath.Length(X, Y, Z);
        }

        public static bool operator ==(GeoVector3D a, GeoVector3D b) {
            return a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        }

        public static bool operator !=(GeoVector3D a, GeoVector3D b) {
            return !(a == b);
        }

        public override bool Equals(object obj) {
            return obj is GeoVector3D && this == (GeoVector3D)obj;
        }

        public override int GetHashCode() {
            return X.GetHashCode() ^ (Y.GetHashCode() * 397) ^ (Z.GetHashCode() * 7919);
        }
    }
}
