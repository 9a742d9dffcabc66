/*
 * Writes a new WKT geometry onto one feature of a named layer in a MapGuide map, working in the
 * caller's session. After validating the inputs it opens a site connection and finds the layer. If
 * the layer's feature source is not served by the Renritor provider, the geometry is updated
 * straight through the MapGuide feature service. Otherwise the feature is looked up in the open
 * workspace, passed through a CsTransformation and saved through its feature class. The provider
 * check is cached per feature source in a static dictionary shared by all instances.
 */
using System;
using System.Collections.Generic;
using Renritor.Forms;
using Renritor.Forms.Web;
using Renritor.Data;
using OSGeo.MapGuide;
using System.IO;
using System.Xml;
using Renritor.GeometryConverter.Factory;
using Renritor.Graphic;
using Renritor.Map;

namespace Renritor.Web.App
{
    public class FeatureEditingUpdater : PageLogic
    {
        private const string RENRITOR_PROVIDER_NAME = "Autodesk.Renritor";
        /// <summary>
        /// Maps a feature source id to whether it uses the Renritor provider; being static, it
        /// lasts for the process, and every read and write takes its lock.
        /// </summary>
        static readonly Dictionary<string, bool> renritorCache = new Dictionary<string, bool>();

        public FeatureEditingUpdater(Application application)
            : base(application)
        {
        }

        /// <summary>
        /// Returns an empty string on success and a resource message for any rejected input or
        /// failed lookup; errors raised by the MapGuide calls propagate as exceptions.
        /// </summary>
        public string UpdateFeature(string sessionId, string mapName, string layerName, string featureID, string geometryWKT)
        {
            // Validate parameters.
            if (string.IsNullOrEmpty(sessionId))
                return Properties.Resources.FeatureEditingError_NoSessionId;
            if (string.IsNullOrEmpty(mapName))
                return Properties.Resources.FeatureEditingError_NoMapName;
            if (string.IsNullOrEmpty(layerName))
                return Properties.Resources.FeatureEditingError_NoLayerName;
            if (string.IsNullOrEmpty(geometryWKT))
                return Properties.Resources.FeatureEditingError_NoGeometry;
            long fid;
            // The feature id must be an integer that fits a long, such as "42"; "4.2" or "abc"
            // fail TryParse and are rejected.
            if (string.IsNullOrEmpty(featureID) || !long.TryParse(featureID, out fid))
                return Properties.Resources.FeatureEditingError_NoFID;

            #region Create Connection

            MgUserInformation user = null;
            MgSiteConnection conn = null;
            try
            {
                //Create the user credentials & site connection
                user = new MgUserInformation(sessionId);
                conn = new MgSiteConnection();
                conn.Open(user);
                // The user information is released once the connection is open. On any failure
                // both objects are disposed and the exception is passed on.
                user.Dispose();
            }
            catch
            {
                if (conn != null) conn.Dispose();
                if (user != null) user.Dispose();
                throw;
            }
            #endregion

            // The open connection is disposed when the method leaves, including on every early
            // return below.
            using (conn)
            {
            #region Get Layer
            //Get a resource service from our server connection
            var resourceSrvc = (MgResourceService)conn.CreateService(MgServiceType.ResourceService);

            //Open a map
            var map = new MgMap();
            map.Open(resourceSrvc, mapName);

            MgLayerBase layer = GetLayerByName(map, layerName);
            if (layer == null)
                return string.Format(Properties.Resources.FeatureEditingError_CanNotFindLayer, layerName);

            #endregion

            // Layers that are not backed by the Renritor provider get their geometry written
            // directly through the map server's feature service.
            if (!IsRenritorLayer(resourceSrvc, layer.FeatureSourceId))
            {
                var featureSvc = (MgFeatureService)conn.CreateService(MgServiceType.FeatureService);
                UpdateNonTBSourceGeometry(map, featureSvc, layer, fid, geometryWKT);
                return string.Empty;
            }


            #region TB registration check
            // Renritor class names have the form "document:featureclass", so anything other than
            // exactly two parts is rejected.
            string[] splits = layer.FeatureClassName.Split(':');
            // For example, "Parcels:Lot" splits into document "Parcels" and class "Lot"; "Lot" or
            // "a:b:c" are rejected.
            if (splits.Length != 2)
                return Properties.Resources.FeatureEditingError_ErrorFeatureClassName;
            if (Application.Workspace == null)
                return Properties.Resources.FeatureEditingError_NoWorkspaceOpened;
            if (!Application.Workspace.Documents.Contains(splits[0]))
            {
                return Properties.Resources.FeatureEditingError_NotFeatureInCurrrentWorkspace;
            }
            var document = Application.Workspace.Documents[splits[0]];
            if (!document.TBConnection.FeatureClasses.Contains(splits[1]))
            {
                // If the class is not found as named, a trailing "_CALCPROP" suffix is stripped
                // and the lookup retried: "Lot_CALCPROP" gives index 3 and becomes "Lot". An index
                // of 0 is not trimmed, so a name that starts with the suffix stays unchanged.
                int endIndex = splits[1].LastIndexOf("_CALCPROP");
                if (endIndex > 0) splits[1] = splits[1].Substring(0, endIndex);
                if (!document.TBConnection.FeatureClasses.Contains(splits[1]))
                {
                    return Properties.Resources.FeatureEditingError_NotFeatureInCurrrentWorkspace;
                }
            }
            var featureClass = document.TBConnection.FeatureClasses[splits[1]];
            if (featureClass == null)
                return string.Format(Properties.Resources.FeatureEditingError_CanNotFindFeatureClass, splits[1], splits[0]);
            Feature feature = featureClass.GetFeature(fid);
            if (feature == null)
                return string.Format(Properties.Resources.FeatureEditingError_CanNotFindFeature, fid, splits[1]);

            Geometry geometry = GeometryConverterFactory.Instance.CreateConverter(GeometryConverterFactory.ConverterType.WKT).ConvertFrom(geometryWKT);
            if (geometry == null)
                return Properties.Resources.FeatureEditingError_CanNotParseGeometry;

            using (var csTransFormation = new CsTransformation(Application.MapInterface, document.TBConnection, false, true))
            {
                // Handle works on the geometry by reference, so the feature receives the
                // transformed geometry only when the transformation is valid and Handle reports
                // success; otherwise nothing is saved.
                if (csTransFormation.Valid && csTransFormation.Handle(ref geometry, false))
                    feature.Geometry = geometry;
                else
                    return Properties.Resources.FeatureEditingError_CanNotTransformGeometry;
            }

            // The feature is passed by reference to the update; a false result is reported as an
            // unknown failure.
            bool result = featureClass.UpdateFeature(ref feature);
            if (!result)
                return Properties.Resources.FeatureEditingError_UnknownReason;

            #endregion
            return string.Empty;
            }
        }

        /// <summary>
        /// Scans the map's layers in order and returns the first whose name matches ignoring case,
        /// so "Roads" finds "ROADS"; returns null when none does.
        /// </summary>
        private MgLayerBase GetLayerByName(MgMapBase map, string name)
        {
            MgLayerCollection layers = map.GetLayers();
            for (int i = 0; i < layers.Count; i++)
            {
                MgLayerBase layer = layers[i];
                if (layer.Name.Equals(name, StringComparison.InvariantCultureIgnoreCase))
                {
                    return layer;
                }
            }
            return null;
        }

        private void UpdateNonTBSourceGeometry(MgMap map, MgFeatureService featureSvc, MgLayerBase layer,
            long featureId, string geometryKWT)
        {
            var featureClassName = layer.FeatureClassName;
            // The property name comes from the layer definition; below, the WKT text is read into
            // a MapGuide geometry and written out as AGF bytes for the property value.
            var geometryName = layer.GetFeatureGeometryName();

            //Prepare the update properties with the new geometry
            MgGeometryProperty geometryProperty = new MgGeometryProperty(geometryName, new MgAgfReaderWriter().Write(new MgWktReaderWriter().Read(geometryKWT)));
            MgPropertyCollection properties = new MgPropertyCollection();
            properties.Add(geometryProperty);

            //Define the features we want updated
            MgSelection selection = new MgSelection(map);
            selection.AddFeatureIdInt64(layer, featureClassName, featureId);

            //Describe the update operation to be applied
            MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
            commands.Add(new MgUpdateFeatures(featureClassName, properties,
                selection.GenerateFilter(layer, featureClassName)));

            // The final false asks the feature service to run the commands without a transaction.
            featureSvc.UpdateFeatures(new MgResourceIdentifier(layer.FeatureSourceId), commands, false);
        }

        /// <summary>
        /// Decides whether a feature source uses the Renritor provider by reading its resource XML
        /// and looking for a Provider element naming it; answers are cached per resource id. An
        /// empty id counts as not Renritor.
        /// </summary>
        private bool IsRenritorLayer(MgResourceService resourceSrvc, string resourceId)
        {
            if (string.IsNullOrEmpty(resourceId))
                return false;

            // The cache is read under the lock, but the server lookup below runs outside it, so
            // two calls for the same id may both fetch it and store the same answer.
            lock (renritorCache)
            {
                if (renritorCache.ContainsKey(resourceId))
                    return renritorCache[resourceId];
            }

            try
            {
                MgByteReader reader = resourceSrvc.GetResourceContent(new MgResourceIdentifier(resourceId));
                // The resource content is written to a temporary file and loaded from there; the
                // finally block removes the file whatever happens.
                string file = Path.GetTempFileName();
                try
                {
                    reader.ToFile(file);

                    var doc = new XmlDocument();
                    // With no resolver set, loading does not fetch external resources such as DTDs
                    // referenced by the XML.
                    doc.XmlResolver = null;
                    doc.Load(file);

                    XmlNodeList providerList = doc.GetElementsByTagName("Provider");
                    foreach (XmlNode provider in providerList)
                    {
                        // The layer counts as Renritor if any Provider element names the Renritor
                        // provider, compared case-insensitively.
                        if (provider.InnerText.Equals(RENRITOR_PROVIDER_NAME, StringComparison.InvariantCultureIgnoreCase))
                        {
                            lock (renritorCache) renritorCache[resourceId] = true;
                            return true;
                        }
                    }
                    lock (renritorCache) renritorCache[resourceId] = false;
                    return false;
                }
                finally
                {
                    try
                    {
                        File.Delete(file);
                    }
                    catch { }
                }
            }
            catch { }
            // Any error while fetching or parsing yields false without caching, so the next call
            // for this id asks the server again.
            return false;
        }
    }
}
