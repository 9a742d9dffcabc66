using System;
using System.Runtime.Serialization;
using Renritor.Graphic;

namespace Renritor.CoordinateSystem.API
{
    /// <summary>A coordinate system of the map.</summary>
    public interface ICoordinateSystem
    {
        string Name { get; }
    }

    /// <summary>Makes coordinate systems.</summary>
    public partial interface ICoordinateSystems
    {
        ICoordinateSystem CreateFromWKT(string wkt);
    }

    /// <summary>Moves geometry from one coordinate system into another.</summary>
    public partial interface ITransformation
    {
        Polygon Transform(Polygon polygon);
    }

    /// <summary>Makes transformations between coordinate systems; null where none exists.</summary>
    public partial interface ITransformations
    {
        ITransformation Create(ICoordinateSystem source, ICoordinateSystem target);
    }

    /// <summary>A coordinate system or transformation failed.</summary>
    [Serializable]
    public class CoordinateSystemException : System.Exception
    {
        public CoordinateSystemException(string message)
            : base(message)
        {
        }

        protected CoordinateSystemException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

namespace Renritor.Map
{
    using Renritor.CoordinateSystem.API;

    /// <summary>
    /// The map interface a session works through (the web site's is the map server's, 133): its
    /// coordinate systems, the drawing's system and the transformations between them.
    /// </summary>
    public abstract partial class MapInterface
    {
        public abstract ICoordinateSystems CoordinateSystems { get; }

        public abstract ITransformations Transformations { get; }

        public abstract ICoordinateSystem DrawingCoordinateSystem { get; }

        /// <summary>Whether geometry of the drawing's system can be moved into the given one.</summary>
        public abstract bool ValidateCsConversion(ICoordinateSystem target, bool showMessage);
    }
}
