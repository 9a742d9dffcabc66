/*
 * Around each map publish, converts the edited labels of visible layers into temporary annotation
 * layers and undoes that afterwards. The constructor attaches two handlers to the map publisher.
 * Before publishing, each qualifying layer's definition XML is saved, a temporary SQLite feature
 * source is created, and the layer's labels become an annotation layer. After publishing, those
 * layers are erased, their feature sources and files are deleted, and the saved definitions are
 * written back. The three lists carry state from the first handler to the second.
 */
using Autodesk.Gis.Map.MapPublish;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.DisplayManagement;
using Autodesk.Gis.Map.TextEdit.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Gis.Map.Observers;
using Autodesk.Gis.Map.DisplayManagement.Constants;
using System.Windows;
using OSGeo.MapGuide;
using System.Data;
using System.Windows.Threading;
using System.Runtime.CompilerServices;
using System.IO;
using Autodesk.Gis.Map.Arch;
using OSGeo.FDO.Expressions;
using Autodesk.Gis.Map.Project;
using OSGeo.FDO.Connections;
using Quadator = Autodesk.AutoCAD.ApplicationServices.Core;
using AcDb = Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    class MapPublishHelper
    {
        internal MapPublishHelper()
        {
            var mapPublisher = Autodesk.Gis.Map.MapPublish.MapPublisher.GetMapPublisher();
            mapPublisher.OnBeforePublish += mapPublisher_OnBeforePublish;
            mapPublisher.OnAfterPublish += mapPublisher_OnAfterPublish;
        }

        ~MapPublishHelper()
        {
            var mapPublisher = Autodesk.Gis.Map.MapPublish.MapPublisher.GetMapPublisher();
            mapPublisher.OnBeforePublish -= mapPublisher_OnBeforePublish;
            mapPublisher.OnAfterPublish -= mapPublisher_OnAfterPublish;
        }

        /// <summary>
        /// Annotation layers and feature sources created before publish, to be erased and deleted
        /// after it; cleared only when the next publish starts.
        /// </summary>
        List<TransitoryLayerInfo> _transitoryAnnotationLayer = new List<TransitoryLayerInfo>();
        /// <summary>
        /// Each edited layer with its definition XML as read before conversion, written back after
        /// publish.
        /// </summary>
        List<ChangedFeatureLayerInfo> _changedFeatureLayerInfo = new List<ChangedFeatureLayerInfo>();
        /// <summary>
        /// Paths of the temporary SQLite data stores; emptied after publish once deletion has been
        /// tried.
        /// </summary>
        List<string> _temporaryFiles = new List<string>();

        void mapPublisher_OnBeforePublish(string siteUrl, string userName, string path)
        {
            _transitoryAnnotationLayer.Clear();
            _changedFeatureLayerInfo.Clear();

            var curMap = AcMapMap.GetCurrentMap();
            Document curDoc = Autodesk.Gis.Map.Platform.Utils.Util.QuadatorEditor.Document;
            MgLayerCollection layerColl = curMap.GetLayers();

            try
            {
                var layerList=layerColl.ToList();
                layerList.ForEach( layer =>
                    {
                        var mapLayer = (AcMapLayer)layer;
                        // Only visible layers with edited labels get a temporary store; other
                        // layers are left untouched.
                        if (mapLayer.IsVisible() && mapLayer.HasEditedLabels())
                        {
                            // Read before the conversion below so the after-publish handler can
                            // restore the original content.
                            var layerDefinitionTxt = Util.ResourceService.GetResourceContent(mapLayer.LayerDefinition).ToString();
                            _changedFeatureLayerInfo.Add(new ChangedFeatureLayerInfo() { Layer = mapLayer, LayerDefinition=layerDefinitionTxt });

                            // GetTempFileName creates an empty file, which is deleted and the name
                            // extended, e.g. tmp1F.tmp becomes tmp1F.tmp.sqlite, so the data store
                            // is created at a path no file occupies.
                            string temporaryLocation = Path.GetTempFileName();
                            File.Delete(temporaryLocation);
                            temporaryLocation += ".sqlite";
                            _temporaryFiles.Add(temporaryLocation);
                            MgFeatureSchema mgSchema = new MgFeatureSchema("Default", "Default Schema");

                            string resIdFsName = "Library://" + "Annotation" + ".FeatureSource";
                            // The base identifier is the same for every layer, so it goes through
                            // Util.GenerateUniqueResId before use.
                            resIdFsName = Util.GenerateUniqueResId(resIdFsName);
                            MgResourceIdentifier resIdFs = new MgResourceIdentifier(resIdFsName);

                            string srs = curMap.MapSRS;
                            // Create the data store and apply the schema
                            Util.FeatureService.CreateDataStoreAndApplySchema(temporaryLocation, resIdFs, srs, mgSchema);
                            Util.FeatureService.TestConnection(resIdFs);

                            // Creating the annotation layer changes the drawing from an event
                            // handler, so the document is locked for that work.
                            using (curDoc.LockDocument())
                            {
                                string targetFSName = resIdFs.ToString();
                                string selectedSchema = mgSchema.Name;
                                string targetFeatureClass = "Annotation";

                                //Convert to annotation part
                                ObjectId layerId = Utils.CreateAnnotationLayer(targetFSName, selectedSchema, ref targetFeatureClass, (targetFS, schemaName) =>
                                {
                                    mapLayer.CreateAnnotativeTextForLabels(targetFS.ToString(), schemaName, targetFeatureClass, false);
                                }, () => { });
                                _transitoryAnnotationLayer.Add(new TransitoryLayerInfo() { LayerId = layerId, FeatureSourceId = resIdFs });
                            }
                        }
                    });
            }
            catch (System.Exception e)
            {
                // One exception ends the whole ForEach, so layers after the failing one are not
                // converted, while entries already recorded are still undone after publish.
                MessageBox.Show(e.Message);
            }
        }

        void mapPublisher_OnAfterPublish(object sender, EventArgs args)
        {
            var curMap = AcMapMap.GetCurrentMap();
            Document curDoc = Autodesk.Gis.Map.Platform.Utils.Util.QuadatorEditor.Document;
            using (curDoc.LockDocument())
            {
                using (Transaction trans = curDoc.TransactionManager.StartTransaction())
                {
                    _transitoryAnnotationLayer.ForEach(layerInfo =>
                    {
                        // If the commit below is not reached, the transaction does not keep these
                        // erasures.
                        trans.GetObject(layerInfo.LayerId, OpenMode.ForWrite).Erase();
                    });

                    trans.Commit();
                }

                _transitoryAnnotationLayer.Cast<TransitoryLayerInfo>().ToList().ForEach(layerInfo =>
                {
                    Util.ResourceService.DeleteResource(layerInfo.FeatureSourceId);
                });

                _temporaryFiles.ForEach(file =>
                {
                    // An IOException, such as a file still in use, is ignored so the remaining
                    // files are still tried; other exceptions propagate.
                    try { File.Delete(file); }
                    catch (IOException) { }
                });
                _temporaryFiles.Clear();

                _changedFeatureLayerInfo.ForEach(change =>
                    {
                        // Writes the saved XML back under the same layer definition id, then
                        // refreshes the layer so the map reflects it.
                        Util.ResourceService.SetResource(change.Layer.LayerDefinition, new MgByteReader(change.LayerDefinition, "text/xml"), null);
                        change.Layer.ForceRefresh();
                    });

            }
        }
    }
}
