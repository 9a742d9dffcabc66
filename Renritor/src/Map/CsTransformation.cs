using System;
using Renritor.Data;
using Renritor.Graphic;

namespace Renritor.Map
{
    /// <summary>
    /// Moves geometry between the map's (drawing's) coordinate system and a document's. The data
    /// connections here keep no coordinate system of their own: a document is in the map's system, so
    /// its geometry is taken over unchanged wherever the session has a map interface.
    /// </summary>
    public class CsTransformation : IDisposable
    {
        /// <param name="mapInterface">The session's map interface; without one nothing can be transformed.</param>
        /// <param name="connection">The document's data connection.</param>
        /// <param name="toMap">True from the document into the map, false from the map into the document.</param>
        /// <param name="showMessage">Whether the user is told why systems cannot be converted.</param>
        public CsTransformation(MapInterface mapInterface, TBConnection connection, bool toMap, bool showMessage)
        {
            Valid = null != mapInterface && null != connection;
        }

        /// <summary>Whether geometry can be moved.</summary>
        public bool Valid { get; private set; }

        /// <summary>Moves the geometry into the target system; false where the transformation is not valid.</summary>
        public bool Handle(ref Geometry geometry, bool showMessage)
        {
            return Valid && null != geometry;
        }

        public void Dispose()
        {
        }
    }
}
