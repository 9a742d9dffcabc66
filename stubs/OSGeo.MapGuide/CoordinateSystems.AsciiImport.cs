// Stand-in for the map server API's coordinate system transform (OSGeo.MapGuide): its target system,
// whose unit the ASCII import (050) gives the inserted blocks.
namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystemTransform
    {
        public MgCoordinateSystem GetTarget() { return target; }
    }
}
