// Stand-in for the map server API's exceptions (OSGeo.MapGuide): serializable, as the web site's session
// logic runs in each session's own application domain and its map server errors reach the page there.
using System;
using System.Runtime.Serialization;

namespace OSGeo.MapGuide
{
    [Serializable]
    public partial class MgException
    {
        protected MgException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public partial class MgResourceNotFoundException
    {
        protected MgResourceNotFoundException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
