/*
 * A point cloud wrapper whose ItemType is FILE; all other behaviour comes from
 * DatumWrapper_PointCloud.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DatumWrapper_PointCloud_File : DatumWrapper_PointCloud
    {
        public override ItemType ItemType
        {
            get
            {
                return ItemType.FILE;
            }
        }
    }
}
