/*
 * A grid surface wrapper whose ItemType is FILE; all other behaviour comes from
 * DatumWrapper_GridSurface.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DatumWrapper_GridSurface_File : DatumWrapper_GridSurface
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
