using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.Specialized;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class AddGridLayerHelper
    {
        private const string StrMapConnect = "_MAPCONNECT\n";

        /// <summary>
        /// Adds the grid surfaces to the current map: a folder holding several of them is
        /// connected once, a file alone in its folder on its own (with its coordinate system),
        /// each with the height-coloured grid style.
        /// </summary>
        public static void AddGridLayersToMap(IEnumerable<DataGridItem> datumViewList)
        {
            List<string> dirList;
            List<DataGridItem> fileList;
            GetDirAndFileList(datumViewList, out dirList, out fileList);
            if (dirList == null)
                return;
            foreach (string dir in dirList)
                AddToMap(ConnectToRasterFolder(dir), true);
            foreach (DataGridItem item in fileList)
                AddToMap(ConnectToRasterFile(item.OutputFile, item.CS), true);
        }

        private static void GetDirAndFileList(IEnumerable<DataGridItem> datumViewList, out List<string> dirList, out List<DataGridItem> fileList)
        {
            // A null input sets both outputs to null rather than to empty lists, so callers must
            // check for null before iterating.
            if (datumViewList == null)
            {
                dirList = null;
                fileList = null;
                return;
            }

            Dictionary<string, List<DataGridItem>> dict = new Dictionary<string, List<DataGridItem>>();

            foreach (var datumView in datumViewList)
            {
                string outputFile = datumView.OutputFile;
                // Items are grouped by their parent folder, so two output files in the same folder
                // count toward one entry.
                string dir = System.IO.Path.GetDirectoryName(outputFile);

                if (!dict.ContainsKey(dir))
                {
                    List<DataGridItem> value = new List<DataGridItem>();

                    value.Add(datumView);

                    dict.Add(dir, value);
                }
                else
                {
                    List<DataGridItem> value;
                    dict.TryGetValue(dir, out value);

                    value.Add(datumView);
                }
            }

            // Folders holding two or more items are returned as folders to connect once; an item
            // alone in its folder is returned individually. Items sharing a folder never appear in
            // fileList.
            dirList = dict.Where(dirAndFile => dirAndFile.Value.Count > 1).Select(dirAndFile => dirAndFile.Key).ToList();
            fileList = dict.Where(dirAndFile => dirAndFile.Value.Count == 1).Select(dirAndFile => dirAndFile.Value.ElementAt(0)).ToList();
        }

        private static List<MgLayerBase> AddToMap(MgResourceIdentifier featureSourceId, bool dataModel)
        {
            var featureSource = Util.FeatureService;
            var currentMap = AcMapMap.GetCurrentMap();
            List<MgLayerBase> layersCreated = new List<MgLayerBase>();

            var schemaNameCollection = (StringCollection)featureSource.GetSchemas(featureSourceId);
            foreach (var schemaName in schemaNameCollection)
            {
                var classNameCollection = (StringCollection)featureSource.GetClasses(featureSourceId,
                                                                             schemaName);
                //For a feature source with multiple schemas,
                //create a new group per schema based on the feature source name
                string groupName = "";
                // A group is made only when the schema has more than one class; a single class is
                // added to the map ungrouped because groupName stays empty.
                if (classNameCollection.Count > 1)
                {
                    groupName = Util.PopulateUniqueGroupName(currentMap,
                                                             featureSourceId.Name);
                }
                foreach (var className in classNameCollection)
                {
                    var layerCreated = AddToMap(featureSourceId, schemaName,
                                                className, groupName, dataModel);
                    if (layerCreated != null)
                    {
                        //MgLayerBase owns the resource, need to preserve it
                        layersCreated.Add(layerCreated);
                    }
                }
            }

            return layersCreated;
        }

        private static MgLayerBase AddToMap(MgResourceIdentifier featureSourceId, string schemaName, string className,
                                            string groupName, bool dataModel)
        {
            var currentMap = AcMapMap.GetCurrentMap();

            //Generate the layer definition resource path which
            //will be used by the MgLayer
            string featureSourcePath = featureSourceId.ToString();
            int index = featureSourcePath.LastIndexOf('/');
            string resourceFileFolder = featureSourcePath.Substring(0, index + 1);
            string uniqueLDName = Util.PopulateUniqueLayerName(currentMap, className);

            string candidateResId = resourceFileFolder + uniqueLDName + ".LayerDefinition";

            // The unique layer name is checked against the map and the resource id against the
            // repository separately, so both must pass before SetResource can write without
            // replacing an existing definition.
            string resId = Util.GenerateUniqueResId(candidateResId);
            //Create the MgResourceIdentifier for this resource
            MgResourceIdentifier resourceId = new MgResourceIdentifier(resId);

            //Depending upon the data model, create a height-coloured or
            //band-based grid LayerDefinition document.

            string layerDefinitionXml = null;
            // True selects the height-coloured, hill-shaded style; false selects the plain style
            // that takes its colour from band 1.
            if (dataModel)
                layerDefinitionXml =
                    CreateGridLayerDefinitionXml(featureSourceId, schemaName + ":" + className);
            else
                layerDefinitionXml =
                    CreateRGBAGridLayerDefinitionXml(featureSourceId, schemaName + ":" + className);

            byte[] docBytes = Util.StringToBytes(layerDefinitionXml);
            MgByteSource byteSource = new MgByteSource(docBytes, docBytes.Length);

            //Save this new layer definition document in the MgResourceService repository
            Util.ResourceService.SetResource(resourceId, byteSource.GetReader(), null);

            //Create the MgLayer
            MgLayerBase layer = AcMapLayer.Create(resourceId, Util.ResourceService);
            // The name is set through both the method and the property with the same value.
            layer.SetName(uniqueLDName);
            layer.Name = uniqueLDName;

            //Add the layer to the map
            currentMap.GetLayers().Insert(0, layer);

            //Create a group if specified and assign the layer to it.
            if (!string.IsNullOrEmpty(groupName))
            {
                //Check if a group with this name exists
                var layerGroups = currentMap.GetLayerGroups();
                bool bGroupExists = false;
                MgLayerGroup layerGroup = null;
                // The search reuses an existing group of the same name, so several classes from
                // one feature source end up in the same group instead of duplicate groups.
                for (int i = 0; i < layerGroups.GetCount(); i++)
                {
                    layerGroup = layerGroups.GetItem(i);
                    if (groupName == layerGroup.GetName())
                    {
                        bGroupExists = true;
                        break;
                    }
                }
                //No group with this name exists yet
                if (false == bGroupExists)
                {
                    //Create a group
                    layerGroup = new AcMapLayerGroup(groupName);
                    (currentMap.GetLayerGroups()).Add(layerGroup);
                }

                //Add the layer to the group
                layer.SetGroup(layerGroup);
            }

            return layer;
        }

        private static string CreateGridLayerDefinitionXml(MgResourceIdentifier featureSourceId,
                                                             string featureName)
        {
            //Create a new layer definition
            var doc = new Autodesk.Gis.ObjectModels.LayerDefinition.LayerDefinition();

            //Create a new grid layer definition and assign it as the base layer definition
            var linearLayerDefinition = new Autodesk.Gis.ObjectModels.LayerDefinition.GridLayerDefinition();
            doc.BaseLayerDefinition = linearLayerDefinition;

            //Assign the resource Id and feature class name to the layer
            linearLayerDefinition.ResourceId = featureSourceId.ToString();
            linearLayerDefinition.FeatureName = featureName;
            linearLayerDefinition.Geometry = "Image";

            //create scale ranges for the layer
            var scaleRanges = new Autodesk.Gis.ObjectModels.LayerDefinition.GridScaleRangeCollection();
            linearLayerDefinition.GridScaleRanges = scaleRanges;

            //create the first scale range and add to the scale range list
            var scaleRange = new Autodesk.Gis.ObjectModels.LayerDefinition.GridScaleRange();
            scaleRange.ColorStyle = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorStylization();
            scaleRange.SurfaceStyle = new Autodesk.Gis.ObjectModels.LayerDefinition.GridSurfaceStylization();
            scaleRanges.Add(scaleRange);

            // The surface style reads heights from band 1, the same band the hill shade and colour
            // rule filter use.
            scaleRanges[0].SurfaceStyle.DefaultColor = "0000FF00";
            scaleRanges[0].SurfaceStyle.Band = "1";
            //create the color rule collection for the first color style definition
            scaleRanges[0].ColorStyle.ColorRules = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRuleCollection();

            scaleRanges[0].ColorStyle.HillShade = new Autodesk.Gis.ObjectModels.LayerDefinition.HillShade();
            scaleRanges[0].ColorStyle.HillShade.Band = "1";
            // Azimuth and altitude are both 45 for the hill shade light.
            scaleRanges[0].ColorStyle.HillShade.Azimuth = 45;
            scaleRanges[0].ColorStyle.HillShade.Altitude = 45;

            //first color rule
            var blueColorRule = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRule();
            blueColorRule.LegendLabel = "-1.79e+308 to 1.79e+308";
            // The filter spans the full double range, with bounds matching double.MinValue and
            // double.MaxValue, so every finite height takes this single colour; the legend label
            // shows the same range rounded.
            blueColorRule.Filter = "(Height(1) > -1.7976931348623158e+308) AND (Height(1) < 1.7976931348623158e+308)";
            blueColorRule.Color = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColor();
            blueColorRule.Color.ExplicitColor = "FF00FF00";
            scaleRanges[0].ColorStyle.ColorRules.Add(blueColorRule);

            //second color rule
            var blackRule = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRule();
            blackRule = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRule();
            // The "{DEFAULT}" rule has no filter and supplies the colour for cells the first rule
            // does not match.
            blackRule.LegendLabel = "{DEFAULT}";
            blackRule.Color = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColor();
            blackRule.Color.ExplicitColor = "FF006423";
            scaleRanges[0].ColorStyle.ColorRules.Add(blackRule);
            // RebuildFactor is set after both rules are added to the single scale range.
            scaleRanges[0].RebuildFactor = 1;

            return doc.Serialize(false);
        }

        private static string CreateRGBAGridLayerDefinitionXml(MgResourceIdentifier featureSourceId,
                                                              string featureName)
        {
            //Create a new layer definition
            var doc = new Autodesk.Gis.ObjectModels.LayerDefinition.LayerDefinition();

            //Create a new grid layer definition and assign it as the base layer definition
            var linearLayerDefinition = new Autodesk.Gis.ObjectModels.LayerDefinition.GridLayerDefinition();
            doc.BaseLayerDefinition = linearLayerDefinition;

            //Assign the resource Id and feature class name to the layer
            linearLayerDefinition.ResourceId = featureSourceId.ToString();
            linearLayerDefinition.FeatureName = featureName;
            linearLayerDefinition.Geometry = "Image";

            //create scale ranges for the layer
            var scaleRanges = new Autodesk.Gis.ObjectModels.LayerDefinition.GridScaleRangeCollection();
            linearLayerDefinition.GridScaleRanges = scaleRanges;

            //create the first scale range and add to the scale range list
            var scaleRange = new Autodesk.Gis.ObjectModels.LayerDefinition.GridScaleRange();
            scaleRange.ColorStyle = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorStylization();
            scaleRanges.Add(scaleRange);

            scaleRanges[0].ColorStyle.ColorRules =
                                 new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRuleCollection();
            var colorRule = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColorRule();
            colorRule.LegendLabel = "";

            colorRule.Color = new Autodesk.Gis.ObjectModels.LayerDefinition.GridColor();
            // Colour is taken directly from band 1 instead of from filtered rules, which suits
            // files that already carry colour values.
            colorRule.Color.Band = "1";

            scaleRanges[0].ColorStyle.ColorRules.Add(colorRule);
            scaleRanges[0].RebuildFactor = 1;

            return doc.Serialize(false);
        }

        #region Data Model creation methods

        /// <summary>
        /// Folder connections only register the feature source; unlike single files, no config
        /// document with a coordinate system is written.
        /// </summary>
        private static MgResourceIdentifier ConnectToRasterFolder(string dir)
        {
            var resourceService = Util.ResourceService;
            System.IO.DirectoryInfo dirInfo = new System.IO.DirectoryInfo(dir);
            //Create the feature source definition string
            var xmlDoc = CreateRasterFeatureSourceDefinition(dirInfo.FullName, dirInfo.Name);
            //Generate a unique feature source name based on the directory being connected
            MgResourceIdentifier featureSourceId =
                new MgResourceIdentifier(PopulateUniqueFeatureSourceName(dirInfo.Name));
            var docBytes = Util.StringToBytes(xmlDoc);
            var byteSource = new MgByteSource(docBytes, docBytes.Length);
            //Save the feature source document in the repository
            resourceService.SetResource(featureSourceId, byteSource.GetReader(), null);
            return featureSourceId;

        }
        private static MgResourceIdentifier ConnectToRasterFile(string pathName, ushort uEPSG)
        {
            System.IO.FileInfo fileInfo = new System.IO.FileInfo(pathName);
            // Fails early with the full path before anything is written to the repository.
            if (!fileInfo.Exists)
            {
                throw new System.IO.FileNotFoundException(string.Format(
                    "The specified file {0} doesn't exist.", fileInfo.FullName));
            }
            var resourceService = Util.ResourceService;
            //Create the feature source definition string
            var xmlDoc = CreateRasterFeatureSourceDefinition(fileInfo.FullName,
                                                             "config.xml");
            //Generate a unique feature source name based on the file being connected
            MgResourceIdentifier featureSourceId =
                new MgResourceIdentifier(PopulateUniqueFeatureSourceName(
                    System.IO.Path.GetFileNameWithoutExtension(pathName)));
            var docBytes = Util.StringToBytes(xmlDoc);
            var byteSource = new MgByteSource(docBytes, docBytes.Length);
            //Save the feature source document in the repository
            resourceService.SetResource(featureSourceId, byteSource.GetReader(), null);
            #region Set Configuration Information
            //Generate a config document
            string featClassName =
                Utility.ReplaceBadChars(featureSourceId.Name, "_");
            docBytes = CreateRasterConfig(fileInfo.FullName, featClassName, uEPSG);
            byteSource = new MgByteSource(docBytes, docBytes.Length);
            //Save the config document
            resourceService.SetResourceData(featureSourceId, "config.xml",
                MgResourceDataType.Stream, byteSource.GetReader());
            #endregion
            return featureSourceId;
        }

        private static string PopulateUniqueFeatureSourceName(string candidateName)
        {
            var fsName = "Library://" + candidateName;
            var fsNameToUse = fsName + ".FeatureSource";
            int i = 0;
            while (Util.ResourceService.ResourceExists(new MgResourceIdentifier(fsNameToUse)))
            {
                fsNameToUse = fsName + (++i) + ".FeatureSource";
            }
            return fsNameToUse;
        }

        private static string CreateRasterFeatureSourceDefinition(string pathName, string configName)
        {
            //Create a new raster feature source
            var fs = new Autodesk.Gis.ObjectModels.FeatureSource.FeatureSource();
            fs.Provider = "Autodesk.Raster.3.6";
            var rasterFileNvPair = new Autodesk.Gis.ObjectModels.FeatureSource.NameValuePair();
            rasterFileNvPair.Name = "DefaultRasterFileLocation";
            rasterFileNvPair.Value = pathName;
            fs.Parameters = new Autodesk.Gis.ObjectModels.FeatureSource.NameValuePairCollection();
            fs.Parameters.Add(rasterFileNvPair);
            // The configuration document is referenced by the given name; for files the data
            // attached afterwards is named "config.xml".
            fs.ConfigurationDocument = "config://" + configName;
            fs.LongTransaction = "";

            return fs.Serialize(false);
        }

        private static byte[] CreateRasterConfig(string fileName,
                                                 string featureClassName, ushort uEPSG)
        {
            string epsgWkt = string.Empty;
            #region Code for retrieving wkt for the file
            string strCoordinateSystem = "CA-I";
            epsgWkt = GetCoordinateSystemWKT(uEPSG);
            // When no WKT comes back for the EPSG code, the "CA-I" coordinate system code is
            // converted instead.
            if (string.IsNullOrEmpty(epsgWkt))
            {
                var cs = new MgCoordinateSystemFactory();
                epsgWkt = cs.ConvertCoordinateSystemCodeToWkt(strCoordinateSystem);
            }
            #endregion

            var sSC = new SpatialContextInfo(epsgWkt);
            var rasterfileItem = new RasterFileItem(fileName);
            rasterfileItem.FeatureClassName = featureClassName;
            //Assign the name of the spatial context that will automatically
            //be added by the config document. This will create an auto-
            //association between the spatial context and the feature class
            rasterfileItem.SpatialContextAssociation = sSC.Name;
            var rasterConfigDoc = new RasterConfigDocument();
            rasterConfigDoc.SpatailContexts.Add(sSC);
            rasterConfigDoc.AddOverrideInfo(rasterfileItem);
            return rasterConfigDoc.ToXML();
        }
        private static string GetCoordinateSystemWKT(ushort uEPSG)
        {
            var cs = new MgCoordinateSystemFactory();
            string epsgWKT = cs.ConvertEpsgCodeToWkt(uEPSG);
            // If the EPSG code gives no WKT, the current map's coordinate system is used, so the
            // "CA-I" fallback in CreateRasterConfig applies only when the map SRS is empty too.
            if (string.IsNullOrEmpty(epsgWKT))
            {
                var currenctMap = AcMapMap.GetCurrentMap();
                epsgWKT = currenctMap.GetMapSRS();
            }
            return epsgWKT;
        }

        #endregion
    }
}
