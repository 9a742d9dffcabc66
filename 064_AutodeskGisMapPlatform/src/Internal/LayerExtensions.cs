using System;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Platform.Internal
{
    /// <summary>
    /// Extension wrappers that forward AcMapLayer calls to their Internal counterparts. Where an
    /// ObjectId is needed, it is converted to its native pointer value.
    /// </summary>
    public static class LayerExtensions
    {
        public static void CreateAnnotativeTextForLabels(this AcMapLayer layer, string targetFeatureSource,
            string selectedSchema, string targetFeatureClass, bool doLabelsWithinView)
        {
            layer.CreateAnnotativeTextForLabelsInternal(targetFeatureSource,
                selectedSchema, targetFeatureClass, doLabelsWithinView);
        }

        public static void CreateMTextForLabels(this AcMapLayer layer, 
            ObjectId quadatorLayerId, bool doLabelsWithinView)
        {
            // The native side takes the object id as a 64-bit pointer value, so OldIdPtr is
            // widened with ToInt64.
            layer.CreateMTextForLabelsInternal(quadatorLayerId.OldIdPtr.ToInt64(), doLabelsWithinView);
        }
        public static bool HasEditedLabels(this AcMapLayer layer)
        {
            return layer.HasEditedLabelsInternal();
        }

        /// <summary>
        /// Resolves the drawing layer by name in the active document, then forwards its id. First()
        /// throws if no layer has that name, and the name comparison is case-sensitive.
        /// </summary>
        public static void CreateMTextForLabels(this AcMapLayer layer, string quadatorLayerName, bool doLabelsWithinView)
        {
            ObjectId id = ObjectId.Null;
            var doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            using (var trans = doc.TransactionManager.StartTransaction())
            {
                var layers = (LayerTable)trans.GetObject(doc.Database.LayerTableId, OpenMode.ForRead);
                // Each layer record is opened for read just to compare names. The id stays usable
                // after the transaction ends because an ObjectId is not tied to it.
                id = layers.Cast<ObjectId>().Where(p => (trans.GetObject(p, OpenMode.ForRead) as LayerTableRecord).Name == quadatorLayerName).First();
            }
            layer.CreateMTextForLabelsInternal(id.OldIdPtr.ToInt64(), doLabelsWithinView);
        }

        /// <summary>
        /// Uses the coordinate system of the layer's first spatial context. If the layer has none,
        /// an empty WKT is passed on and the provider is still chosen by extension.
        /// </summary>
        public static void CreateDataStoreAndApplySchema(this AcMapLayer featureLayer,
            string fileName, MgResourceIdentifier resId, MgFeatureSchema featureSchema)
        {
            var spatialContexts = featureLayer.GetSpatialContext();
            string coordSysWKT = string.Empty;

            if (spatialContexts.ReadNext())
            {
                coordSysWKT = spatialContexts.CoordinateSystemWkt;
            }
            spatialContexts.Close();

            // If the service factory returns something other than an AcMapFeatureService, the cast
            // yields null and the extension call below receives null.
            var service = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
            Autodesk.Gis.Map.Platform.Internal.FeatureServiceExtensions.CreateDataStoreAndApplySchema(
                service, fileName, resId, coordSysWKT, featureSchema);
        }

        public static bool AreLabelsDefined(this AcMapLayer layer)
        {
            return layer.AreLabelsDefinedInternal();
        }

        public static void SetOrientationProperties(this AcMapLayer featureLayer, AcMapLayerOrientationProperties props)
        {
            featureLayer.SetOrientationPropertiesInternal(props);
        }
        public static AcMapLayerOrientationProperties GetOrientationProperties(this AcMapLayer featureLayer)
        {
            return featureLayer.GetOrientationPropertiesInternal();
        }

        public static void SetMTextLabel(this AcMapLayer featureLayer, ObjectId mtextId, int featureId)
        {
            featureLayer.SetMTextLabelInternal(mtextId.OldIdPtr.ToInt64(), featureId);
        }

        /// <summary>
        /// AutoCAD Map 3D Labels are stored in a special layer or in a
        /// Feature Source/Class.
        /// </summary>
        /// <param name="featureLayer">The layer object of the layer to query</param>
        /// <returns>True if layer is used to hold labels</returns>
        public static bool IsTextLayer(this AcMapLayer featureLayer)
        {
            return featureLayer.IsTextLayerInternal();
        }

        /// <summary>
        /// Set the layer to read only.
        /// </summary>
        /// <param name="featureLayer">The layer object of the layer to set read only</param>
        /// <returns>True for success</returns>
        public static bool SetLayerReadOnly(this AcMapLayer featureLayer)
        {
            return featureLayer.SetLayerReadOnlyInternal();
        }

        /// <summary>
        /// Determine if the layer is read only. 
        /// </summary>
        /// <param name="featureLayer">The layer object of the layer to query</param>
        /// <returns>True is the layer is read only</returns>
        public static bool IsLayerReadOnly(this AcMapLayer featureLayer)
        {
            return featureLayer.IsLayerReadOnlyInternal();
        }

        /// <summary>
        /// Type of orientation unit
        /// </summary>
        public enum OrientationUnitType
        {
            /// <summary>
            /// Orientation is defined units of decimal degrees.
            /// </summary>
            kDecimalDegrees = 0,

            /// <summary>
            /// Orientation is defined units of degrees, minutes, seconds.
            /// </summary>
            kDegreesMinutsSeconds = 1,

            /// <summary>
            /// Orientation is defined units of gradians.
            /// </summary>
            kGradians = 2,

            /// <summary>
            /// Orientation is defined units of radians.
            /// </summary>
            kRadians = 3,

            /// <summary>
            /// Orientation is defined units of surveyor units.
            /// </summary>
            kSurveyorUnits = 4,
        }

        /// <summary>
        /// Direction of orientation.
        /// </summary>
        public enum OrientationDirection
        {
            /// <summary>
            /// Orientation value increases in a counterclockwise direction.
            /// </summary>
            kCounterClockwise = 0,

            /// <summary>
            /// Orientation value increases in a clockwise direction.
            /// </summary>
            kClockwise = 1,
        }

        /// <summary>
        /// Get order of the layer.
        /// </summary>
        /// <returns>Order of the layer</returns>
        public static int GetOrder(this AcMapLayer featureLayer)
        {
            return featureLayer.GetOrderInternal();
        }

        /// <summary>
        /// Set order of the layer.
        /// </summary>
        /// <param name="order">Order of layer</param>
        public static void SetOrder(this AcMapLayer featureLayer, int order)
        {
            featureLayer.SetOrderInternal(order);
        }

        /// <summary>
        /// Get layer definition XML
        /// </summary>
        /// <returns>XML containing the layer definition</returns>
        public static string GetLayerDefinitionXML(this AcMapLayer featureLayer)
        {
            return featureLayer.GetLayerDefinitionXMLInternal();
        }
    }
}
