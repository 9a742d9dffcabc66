/*
 * Builds a combo-box tree that offers bulk copy sources in up to three top-level groups: map
 * layers, feature source connections and survey data stores. The constructor sets up the image
 * list and fetches the layer collection of the map that is current at construction time, and
 * Populate later reads from that collection. Populate adds the groups in a fixed order, and adds
 * each group only when it has something to show. Each layer's FDO connection is opened only so it
 * can be checked by BulkCopyForm.ValidateSourceConnection, and is then disposed.
 */
using System.Collections.Generic;
using System.Text;
using OSGeo.MapGuide;


namespace OSGeo.Map.BulkCopyManager
{
    class BulkCopyDataNameComboBoxTree : Autodesk.Gis.Map.UI.DataNameComboBoxTree
    {
        /// <summary>
        /// Indexes into the image list set up by SetImageList; each one is passed to a LabelNode to
        /// pick the icon of a group or item node.
        /// </summary>
        private const int ILIMG_LAYER = 8;
        private const int ILIMG_LAYERS = 9;
        private const int ILIMG_FEATURESOURCE = 1;
        private const int ILIMG_PROVIDER_FILE = 11;
        private const int ILIMG_SURVEYDATASTORE = 14;
        /// <summary>
        /// Captured once in the constructor, so Populate lists the layers of the map that was
        /// current when the control was created.
        /// </summary>
        private MgLayerCollection layers;
        public BulkCopyDataNameComboBoxTree()
        {
            SetImageList();
            base.FullPathText = false;
            MgMapBase map = Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap();
            layers = map.GetLayers();
        }
        public void Populate(List<string> connectionNames)
        {
            #region    //Layers
            // With no layers the Layers group is skipped entirely.
            if (layers.Count > 0)
            {
                // The Layers header is created lazily, on the first layer that passes validation,
                // so a map whose layers all fail validation shows no empty Layers group.
                bool bIsFirst = true;
                Autodesk.Gis.Map.UI.LabelNode layersNode = null;
                // One feature service instance is fetched and reused to open the connection of
                // every layer.
                Autodesk.Gis.Map.Platform.AcMapFeatureService acMapFeatureService = Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(MgServiceType.FeatureService) as Autodesk.Gis.Map.Platform.AcMapFeatureService;

                foreach (OSGeo.MapGuide.MgLayerBase layer in layers)
                {
                    OSGeo.MapGuide.MgResourceIdentifier resId = new OSGeo.MapGuide.MgResourceIdentifier(layer.GetFeatureSourceId());

                    // The connection serves only the validation check; the finally block disposes
                    // it even when ValidateSourceConnection throws.
                    OSGeo.FDO.Connections.IConnection conn = acMapFeatureService.GetFdoConnection(resId);
                    try
                    {
                        if (BulkCopyForm.ValidateSourceConnection(conn))
                        {
                            // The first valid layer creates the header, so layersNode is always
                            // assigned before any layer node is added under it.
                            if (bIsFirst)
                            {
                                bIsFirst = false;

                                layersNode = new Autodesk.Gis.Map.UI.LabelNode(LocalizedStrings.GetString("BulkCopyForm.Layers"), ILIMG_LAYERS);
                                this.Nodes.Add(layersNode.Node);
                            }

                            Autodesk.Gis.Map.UI.LabelNode layerNode = new Autodesk.Gis.Map.UI.LabelNode(layer.GetName(), ILIMG_LAYER);
                            layersNode.Node.Nodes.Add(layerNode.Node);
                        }
                    }
                    finally
                    {
                        if (conn != null)
                            conn.Dispose();
                    }
                }
            }
            #endregion
            #region//Featuresources
            // The Feature Sources group appears only when at least one connection name was passed;
            // each name becomes a child through the base class's AddFeatureSource.
            if (connectionNames.Count > 0)
            {
                Autodesk.Gis.Map.UI.LabelNode featureSourcesNode = new Autodesk.Gis.Map.UI.LabelNode(LocalizedStrings.GetString("BulkCopyForm.FeatureSources"), ILIMG_FEATURESOURCE);
                this.Nodes.Add(featureSourcesNode.Node);
                foreach (string name in connectionNames)
                {
                    base.AddFeatureSource(featureSourcesNode.Node.Nodes, name);
                }

            }
            #endregion
            #region //survey connections
            // The group appears only when at least one survey engine has a non-null SurveyLayer;
            // the scan stops at the first such engine.
            List<Autodesk.Gis.Map.Survey.SurveyEngine> list = Autodesk.Gis.Map.Survey.SurveyEngine.SurveyEngines;
            if (list != null && list.Count > 0)
            {
                bool isHaveSurveyLayer = false;
                foreach (Autodesk.Gis.Map.Survey.SurveyEngine engine in list)
                {
                    if (engine.SurveyLayer != null)
                    {
                        isHaveSurveyLayer = true;
                        break;
                    }
                }

                if (isHaveSurveyLayer)
                {
                    Autodesk.Gis.Map.UI.LabelNode surveyLabelNode = new Autodesk.Gis.Map.UI.LabelNode(LocalizedStrings.GetString("BulkCopyForm.SurveyDataStores"),ILIMG_SURVEYDATASTORE);
                    this.Nodes.Add(surveyLabelNode.Node);

                    // Children come from the same connectionNames list used for the Feature
                    // Sources group, each added through the base class's AddSurveySource.
                    foreach (string name in connectionNames)
                    {
                        base.AddSurveySource(surveyLabelNode.Node.Nodes, name, false, false);
                    }
                }
            }
            #endregion
        }
    }
}
