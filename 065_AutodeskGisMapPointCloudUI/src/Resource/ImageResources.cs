/*
 * Gives static access to the resource set Autodesk.Gis.Map.PointCloud.UI.Properties.Resources in
 * the assembly that holds this class. The private constructor keeps the class from being
 * instantiated.
 */
using System;
using System.Resources;
using System.Drawing;

namespace Autodesk.Gis.Map.PointCloud.UI.Resource
{
    public class ImageResources
    {
        private ImageResources()
        {
        }

        public static ResourceManager ResourceManager
        {
            get
            {
                return rm;
            }
        }

        /// <summary>
        /// Returns null when GetObject finds nothing for the id or the object it finds is not a
        /// Bitmap.
        /// </summary>
        public static Bitmap GetBitmap(string id)
        {
            Bitmap image = null;
            object i = rm.GetObject(id);
            if (i is Bitmap)
            {
                image = i as Bitmap;
            }
            return image;
        }

        private static System.Resources.ResourceManager rm =
            new System.Resources.ResourceManager("Autodesk.Gis.Map.PointCloud.UI.Properties.Resources",
            System.Type.GetType("Autodesk.Gis.Map.PointCloud.UI.Resource.ImageResources").Assembly);
    }
}
