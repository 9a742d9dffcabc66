using System;
using Autodesk.Gis.Map;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using OSGeo.MapGuide;


namespace Autodesk.Gis.Map.Platform.Internal
{
    /// <summary>
    /// Extension wrappers over AcMapMap and Database that forward to the Internal calls.
    /// </summary>
    public static class MapExtensions
    {
        #region FEATURESDATA/ CREATE ANNOTATION
        /// <summary>
        /// Create a new Text Layer which will be used to hold label data.
        /// </summary>
        /// <param name="featureSourceId">The featureSource to set on the new TextLayer</param>
        /// <param name="featureSchema">The featureSchema to set on the new TextLayer</param>
        /// <param name="featureClass">The featureClass to set on the new TextLayer</param>
        public static ObjectId CreateTextLayer(this AcMapMap map, string featureSourceId, string featureSchema, string featureClass)
        {
            // The native side expects a qualified class name of the form "Schema:Class", for
            // example "Default:Roads".
            string featureClassName = featureSchema + ":" + featureClass;

            // The native call returns the new object id as a 64-bit value. It is rewrapped as an
            // IntPtr to build a managed ObjectId.
            IntPtr nativeObjectId = new IntPtr(map.CreateTextLayerInternal(featureSourceId, featureClassName));

            return new ObjectId(nativeObjectId);
        }
        #endregion

        /// <summary>
        /// Gets the label information found at the screen location ScreenX, ScreenY
        /// </summary>
        public static AcMapLabelInfoCollection GetTextInfoFromLocation(int screenX, int screenY)
        {
            // This is a plain static method, not an extension, and it reads from the current view.
            return AcMapMap.GetFeatureLabelFromPointInternal(screenX, screenY);
        }

        /// <summary>
        /// Get meters per world unit for the database.
        /// </summary>
        /// <returns>Returns meters per World Unit</returns>
        public static double GetMetersPerWorldUnit(this Database db)
        {
            // Passes the native database pointer as a 64-bit value.
            return AcMapMap.GetMetersPerWorldUnitInternal(db.UnmanagedObject.ToInt64());
        }

        public static void CreateUniqueLayerElement(this AcMapMap map, string quadatorLayerName)
        {
            map.CreateUniqueLayerElementInternal(quadatorLayerName);
        }

        public static MgReadOnlyLayerCollection GetLayersForFeatureClass(this AcMapMap map, MgResourceIdentifier pFeatureSourceResId, string strQualifiedFeatureClass)
        {
            return map.GetLayersForFeatureClassInternal(pFeatureSourceResId, strQualifiedFeatureClass);
        }

        public static void BeginLoadingLayers(this AcMapMap map)
        {
            map.BeginLoadingLayersInternal();
        }

        public static void EndLoadingLayers(this AcMapMap map)
        {
            map.EndLoadingLayersInternal();
        }

        public static void ActivateDrawOrder(this AcMapMap map)
        {
            map.ActivateDrawOrderInternal();
        }
    }
}
