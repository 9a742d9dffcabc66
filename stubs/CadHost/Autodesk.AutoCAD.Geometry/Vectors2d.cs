// Stand-in for the CAD program's Autodesk.AutoCAD.Geometry: the 2D vector arithmetic the geometry
// converter (150) calls.
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Vector2d
    {
        /// <summary>The vector turned a quarter turn counter-clockwise, of unit length.</summary>
        public Vector2d GetPerpendicularVector() { Vector2d n = GetNormal(); return new Vector2d(-n.Y, n.X); }

        public static Vector2d operator +(Vector2d a, Vector2d b) { return new Vector2d(a.X + b.X, a.Y + b.Y); }

        public static Vector2d operator -(Vector2d a, Vector2d b) { return new Vector2d(a.X - b.X, a.Y - b.Y); }

        public static Vector2d operator *(Vector2d v, double s) { return s * v; }
    }
}
