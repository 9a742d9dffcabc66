using Renritor.Graphic;

namespace Renritor.CoordinateSystem.API
{
    /// <summary>A coordinate system named by its code (as an address gives it).</summary>
    public partial interface ICoordinateSystems
    {
        ICoordinateSystem CreateFromCode(string code);
    }

    /// <summary>A transformation that must exist: throws <see cref="CoordinateSystemException"/> where there is none and <paramref name="throwWhenNone"/> is true.</summary>
    public partial interface ITransformations
    {
        ITransformation Create(ICoordinateSystem source, ICoordinateSystem target, bool throwWhenNone);
    }

    public partial interface ITransformation
    {
        Point Transform(Point point);
    }
}

namespace Renritor.Graphic
{
    public partial class BoundingCube
    {
        /// <summary>Widens the box to hold the point (z is not kept).</summary>
        public void UpdateBounds(double x, double y, double z)
        {
            UpdateBounds(new BoundingCube(x, y, x, y));
        }

        public void UpdateBounds(Point point)
        {
            UpdateBounds(point.X, point.Y, 0d);
        }
    }
}
