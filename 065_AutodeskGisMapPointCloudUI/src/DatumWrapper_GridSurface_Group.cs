/*
 * A grid surface wrapper for a group row: it reports ItemType GROUP and has no source file or
 * embedded EPSG code of its own.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DatumWrapper_GridSurface_Group : DatumWrapper_GridSurface
    {
        /// <summary>
        /// Reads as an empty string, and any assignment is discarded.
        /// </summary>
        public override string SourceFile
        {
            get
            {
                return string.Empty;
            }
            set
            {
            }
        }

        public override ItemType ItemType
        {
            get
            {
                return ItemType.GROUP;
            }
        }

        /// <summary>
        /// Always reads as 0, and setting it has no effect.
        /// </summary>
        public override ushort EmbeddedEPSGCode
        {
            get
            {
                return 0;
            }
            set
            {
            }
        }
    }
}
