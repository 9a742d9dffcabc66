/*
 * A point cloud wrapper for an item inside a group; it only overrides ItemType, to report INGROUP.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DatumWrapper_PointCloud_InGroup : DatumWrapper_PointCloud
    {
        public override ItemType ItemType
        {
            get
            {
                return ItemType.INGROUP;
            }
        }
    }
}
