namespace Renritor.Graphic
{
    /// <summary>A coordinate system as its well-known text describes it.</summary>
    public interface ICsDescription
    {
        string Wkt { get; }
    }
}

namespace Renritor.Data
{
    public partial class TBConnection
    {
        /// <summary>The coordinate system the connection's geometries are kept in; null where none is set.</summary>
        public Renritor.Graphic.ICsDescription DefaultCoordinateSystem { get; set; }

        /// <summary>The connection as the map's feature sources name it (its database type and safe connection string).</summary>
        public string DocumentName { get { return Identifier.ToString(); } }
    }
}
