using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.ObjectModels.FeatureSource;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.Utility;

using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Runtime;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;
using FdoGeometryType = OSGeo.MapGuide.MgFeatureGeometricType;

namespace Autodesk.Gis.Map.Platform.Utils
{
    public static class Util
    {
        #region Class members
        /// <summary>
        /// Provider names are matched with exact, case-sensitive string equality in IsWmsLayer,
        /// IsRasterLayer, IsODBCLayer and IsVectorLayer, so a feature source whose provider string
        /// carries a different version suffix is not recognised by those checks.
        /// </summary>
        public const string SDFProviderName = "OSGeo.SDF.3.6";
        public const string RasterProviderName = "Autodesk.Raster.3.6";
        public const string ODBCProviderName = "OSGeo.ODBC.3.6";
        public const string WMSProviderName = "OSGeo.WMS.3.6";
        public const string MySqlProviderName = "OSGeo.MySQL.3.6";
        public const string SHPProviderName = "OSGeo.SHP.3.6";
        public const string WFSProviderName = "OSGeo.WFS.3.6";
        public const string OracleProviderName = "Autodesk.Oracle.3.6";
        public const string SqlServerProviderName = "Autodesk.SqlServer.3.6";
        public const string SQLServerSpatialProviderName = "OSGeo.SQLServerSpatial.3.6";
        public const string ArcSDEProviderName = "OSGeo.ArcSDE.3.6";
        public const string SQLiteProviderName = "OSGeo.SQLite.3.6";
        public const string PostGISProviderName = "OSGeo.PostgreSQL.3.6";
        public const string RenritorProviderName = "Autodesk.Renritor.3.6";
        /// <summary>
        /// The SDF and JPG extensions are compared case-insensitively where they are checked; the
        /// two resource suffixes are appended to Library paths when resource ids are built.
        /// </summary>
        public const string SdfFileExtention = ".sdf";
        public const string JpgFileExtention = ".jpg";
        public const string LayerFileExtention = ".layer";
        public const string FeatureSourceExtention = ".FeatureSource";
        public const string LayerDefinitionExtention = ".LayerDefinition";
        public const string IdentityPropertyName = "Id";
        public const string GeometryPropertyName = "geometry";
        #endregion

        #region Helper methods


        /// <summary>
        /// Get the current executing directory
        /// </summary>
        /// <returns>A string containg the current executing directory</returns>
        public static string CurrentDir
        {
            // Resolves from the location of the assembly that contains this class, not from the
            // process working directory, so the result is the folder the assembly was loaded from.
            get
            {
                // Step 1, get the current executing dir
                Assembly ae = Assembly.GetExecutingAssembly();
                FileInfo fiExec = new FileInfo(ae.Location);
                // Task completed. Step out
                return fiExec.DirectoryName;
            }
        }

        /// <summary>
        /// Prepends the newline instead of appending it, so each message starts on a fresh
        /// command-line row.
        /// </summary>
        public static void PrintLn(string msg)
        {
            QuadatorEditor.WriteMessage("\n" + msg);
        }

        public static void Print(string msg)
        {
            QuadatorEditor.WriteMessage(msg);
        }

        /// <summary>
        /// Reads the active MDI document's editor on every access, so printing needs an active
        /// document at the moment of the call.
        /// </summary>
        public static Editor QuadatorEditor
        {
            get
            {
                DocumentCollection docMgr = Application.DocumentManager;
                Editor editor = docMgr.MdiActiveDocument.Editor;
                return editor;
            }
        }

        #endregion

        #region Map Definition Helpers

        /// <summary>
        /// Create FeatureSource XML string for SDF format file
        /// </summary>
        /// <param name="fileName">The full file name of the SDF file</param>
        /// <param name="readOnly">Whether it will be opened as read only file</param>
        /// <returns>A string of the XML serialized FeatureSource object</returns>
        public static string CreateFeatureSourceXmlForSdf(string fileName, bool readOnly)
        {
            FileInfo fi = new FileInfo(fileName);
            // Unlike CreateSdfFeatureSourceDefinition, this stores the path exactly as given,
            // makes no extension check, and writes ReadOnly before File; readOnly.ToString()
            // yields True or False.
            FeatureSource fs = new FeatureSource();
            fs.Provider = SDFProviderName;

            NameValuePair nvp1 = new NameValuePair();
            nvp1.Name = "ReadOnly";
            nvp1.Value = readOnly.ToString();

            NameValuePair nvp2 = new NameValuePair();
            nvp2.Name = "File";
            nvp2.Value = fileName;

            fs.Parameters = new NameValuePairCollection();
            fs.Parameters.Add(nvp1);
            fs.Parameters.Add(nvp2);

            return fs.Serialize(false);
        }

        /// <summary>
        /// Create FeatureSource XML string for the given provider
        /// </summary>
        /// <param name="providerName">The FDO provider name</param>
        /// <param name="connParms">Connection parameter names and values, alternating</param>
        /// <returns>A string of the XML serialized FeatureSource object</returns>
        public static string CreateFeatureSourceDefinition(string providerName, string[] connParms)
        {
            // Parameters are read as name/value pairs from alternating slots: pair i uses indices
            // 2i and 2i+1. Example: {"A","1","B","2"} gives parmCount 2, so A=1 and B=2; a
            // five-element array drops its last element because 5/2 is 2; an empty array yields a
            // source with no parameters.
            int parmCount = connParms.Length / 2;
            FeatureSource fs = new FeatureSource();
            fs.Provider = providerName;
            fs.Parameters = new NameValuePairCollection();
            for (int i = 0; i < parmCount; i++)
            {
                NameValuePair nvp1 = new NameValuePair();
                nvp1.Name = connParms[i + i];
                nvp1.Value = connParms[i + i + 1];
                fs.Parameters.Add(nvp1);
            }

            return fs.Serialize(false);
        }

        /// <summary>
        /// The short overload fills the identity and geometry property names from
        /// IdentityPropertyName and GeometryPropertyName.
        /// </summary>
        public static FeatureSchema CreateResultsFdoSchema(string schemaName, string className, int geometryType, string extraPropertyName, DataType extrPropertyDataType)
        {
            return CreateResultsFdoSchema(schemaName, className, IdentityPropertyName, GeometryPropertyName, geometryType, extraPropertyName, extrPropertyDataType);
        }
        public static FeatureSchema CreateResultsFdoSchema(string schemaName, string className, string idPropertyName, string geometryPropertyName, int geometryType, string extraPropertyName, DataType extrPropertyDataType)
        {
            FeatureSchema schema = new FeatureSchema(schemaName, "");
            FeatureClass fc = new FeatureClass(className, "");
            schema.Classes.Add(fc);
            DataPropertyDefinition dp = new DataPropertyDefinition(idPropertyName, "");
            dp.DataType = DataType.DataType_Int32;
            dp.IsAutoGenerated = true;
            fc.Properties.Add(dp);
            // The same definition object sits in both Properties and IdentityProperties; reusing
            // the variable dp for the extra property below does not alter the identity entry.
            fc.IdentityProperties.Add(dp);
            dp = new DataPropertyDefinition(extraPropertyName, "");
            dp.DataType = extrPropertyDataType;
            fc.Properties.Add(dp);
            GeometricPropertyDefinition gp = new GeometricPropertyDefinition(geometryPropertyName, "");
            gp.GeometryTypes = geometryType;
            fc.Properties.Add(gp);
            fc.GeometryProperty = gp;
            return schema;
        }

        /// <summary>
        /// Create a LayerDefinition xml according a FeatureSource resource for an FDO feature collection
        /// </summary>
        /// <param name="featureSourceResId"></param>
        /// <param name="schemaName"></param>
        /// <param name="className"></param>
        /// <param name="geometryName"></param>
        /// <param name="geometricType"></param>
        /// <param name="defaultColor">跟随CAD插图对象颜色</param>
        /// <returns></returns>
        public static string CreateVectorLayerDefinition(MgResourceIdentifier featureSourceResId, string schemaName, string className, string geometryName, int geometricType, MgColor defaultColor)
        {
            // Same structure as CreateLayerDefinitionObject, except that the caller supplies the
            // color, so the static color counters are not advanced, and enhanced conversion works
            // on the serialized string. FeatureName is written as schema:class, the form that the
            // Split(':') calls in ChangeSurfaceLayerStyle and Highlight expect.
            VectorLayerDefinition vld = MakeDefaultStyle(geometricType, defaultColor);
            vld.ResourceId = featureSourceResId.ToString();
            vld.FeatureName = schemaName + ":" + className;
            vld.Geometry = geometryName;

            LayerDefinition ld = new LayerDefinition();
            ld.BaseLayerDefinition = vld;
            string strLd = ld.Serialize(false);

            // In enhanced display mode the standard style XML is converted against the drawing
            // path from GetWorkingDwg; otherwise the standard XML is returned as built.
            if (AcMapDisplayManagementService.IsEnhancedMode())
            {
                StyleConverter styleCvt = new StyleConverter(GetWorkingDwg());
                return styleCvt.ConvertStandardToEnhancedStyles(strLd);
            }

            return strLd;
        }

        /// <summary>
        /// Create a feature source resource for an SDF file.
        /// </summary>
        /// <param name="libraryPath">mapLibraryFolder</param>
        /// <param name="dataFileRelativePath">child path of sdf file</param>
        public static MgResourceIdentifier ConnectToSdfFile(string libraryPath, string dataFileRelativePath)
        {
            // The two-argument overload registers the source as writable.
            return ConnectToSdfFile(libraryPath, dataFileRelativePath, false);
        }

        public static MgResourceIdentifier ConnectToSdfFile(string libraryPath, string dataFileRelativePath, bool readOnly)
        {
            // The two path parts are concatenated with no separator between them, so libraryPath
            // must end with one: "maps\\" plus "roads.sdf" resolves, while "maps" plus "roads.sdf"
            // looks for "mapsroads.sdf".
            FileInfo fi = new FileInfo(libraryPath + dataFileRelativePath);
            if (!fi.Exists)
            {
                throw new FileNotFoundException(String.Format("The specified file {0} doesn't exist.", fi.FullName));
            }

            // The comparison ignores case, so ".SDF" passes; CreateSdfFeatureSourceDefinition
            // repeats the same check.
            if (string.Compare(fi.Extension, SdfFileExtention, true) != 0)
            {
                throw new InvalidOperationException("Only SDF files are supported.");
            }

            // Create fs xml string
            string fsStr = CreateSdfFeatureSourceDefinition(fi.FullName, readOnly);

            // Save fsResId with the generated fs definition 
            MgResourceIdentifier fsResId = new MgResourceIdentifier(ToUniqueResourceId(fi));

            byte[] fsBuffer = StringToBytes(fsStr);
            MgByteSource fsRes = new MgByteSource(fsBuffer, fsBuffer.Length);
            ResourceService.SetResource(fsResId, fsRes.GetReader(), null);

            return fsResId;
        }

        /// <summary>
        /// Each call fetches and deserializes the FeatureSource resource, so a caller that tests
        /// several providers in a row, as AddFirstFeatureClassToMap does, reads the resource once
        /// per test.
        /// </summary>
        public static bool IsWmsLayer(this MgResourceIdentifier featureSourceId)
        {
            FeatureSource fs = Util.GetResource<FeatureSource>(featureSourceId.ToString());
            string providerName = fs.Provider;

            if (providerName == WMSProviderName)
            {
                return true;
            }
            return false;
        }
        public static bool IsRasterLayer(this MgResourceIdentifier featureSourceId)
        {
            FeatureSource fs = Util.GetResource<FeatureSource>(featureSourceId.ToString());
            string providerName = fs.Provider;

            if (providerName == RasterProviderName)
            {
                return true;
            }
            return false;
        }
        public static bool IsODBCLayer(this MgResourceIdentifier featureSourceId)
        {
            FeatureSource fs = Util.GetResource<FeatureSource>(featureSourceId.ToString());
            string providerName = fs.Provider;

            if (providerName == ODBCProviderName)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Decides in three stages: raster and WMS providers are never vector; the providers listed
        /// next always are; any other provider, such as SQLite, PostGIS or Oracle here, is decided
        /// by scanning the class's properties in order.
        /// </summary>
        public static bool IsVectorLayer(this MgResourceIdentifier featureSourceId, string schemaName, string className)
        {
            FeatureSource fs = Util.GetResource<FeatureSource>(featureSourceId.ToString());
            string providerName = fs.Provider;

            if (providerName == RasterProviderName ||
                providerName == WMSProviderName)
            {
                return false;
            }

            if (providerName == ArcSDEProviderName ||
                providerName == MySqlProviderName ||
                providerName == ODBCProviderName ||
                providerName == SDFProviderName ||
                providerName == SHPProviderName ||
                providerName == SqlServerProviderName ||
                providerName == SQLServerSpatialProviderName ||
                providerName == WFSProviderName)
            {
                return true;
            }

            // The scan stops at the first geometric or raster property: a geometric one first
            // returns true, a raster one first returns false, and a class with neither also
            // returns true. Example: properties Id, Image (raster), Shape (geometric) yield false
            // because Image is reached first.
            MgClassDefinition classDef = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);
            MgPropertyDefinitionCollection props = classDef.GetProperties();
            int propCount = props.Count;
            bool hasGridProperty = false;
            for (int i = 0; i < propCount; i++)
            {
                MgPropertyDefinition prop = props.GetItem(i);
                int propType = prop.PropertyType;
                if (propType == MgFeaturePropertyType.GeometricProperty)
                {
                    return true;
                }
                else if (propType == MgFeaturePropertyType.RasterProperty)
                {
                    hasGridProperty = true;
                    break;
                }
            }
            if (hasGridProperty)
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// The four-argument overload leaves the geometry name null, so AddToMap falls back to the
        /// class's default geometry property.
        /// </summary>
        public static MgLayerBase AddToMap(MgResourceIdentifier featureSourceId, string schemaName, string className, string groupName)
        {
            return AddToMap(featureSourceId, schemaName, className, null, groupName);
        }

        /// <summary>
        /// Add a layer that gets its content from a FeatureClass
        /// </summary>
        /// <param name="featureSourceId"></param>
        /// <param name="schemaName"></param>
        /// <param name="className"></param>
        /// <param name="groupName"></param>
        /// <returns></returns>
        public static MgLayerBase AddToMap(MgResourceIdentifier featureSourceId, string schemaName, string className, string geometryName, string groupName)
        {
            AcMapMap map = AcMapMap.GetCurrentMap();

            string strFsResId = featureSourceId.ToString();
            int lastSlash = strFsResId.LastIndexOf('/');
            string strFolder = strFsResId.Substring(0, lastSlash + 1);
            string layerDefName = PopulateUniqueLayerName(map, className);
            string layerDefResId = strFolder + layerDefName + LayerDefinitionExtention;

            // Save layerResId with the generated layer definition
            string uniqueLayerDefResId = Util.GenerateUniqueResId(layerDefResId);
            MgResourceIdentifier layerResId = new MgResourceIdentifier(uniqueLayerDefResId);

            string layerDefStr = null;

            // When no geometry name is supplied, the class default is used; GetGeometryTypes can
            // still replace an empty name with the first geometric property it finds.
            string geomPropName = geometryName;
            if (string.IsNullOrEmpty(geomPropName))
            {
                geomPropName = GetDefaultGeometryPropertyName(featureSourceId, schemaName, className);
            }
            // Non-vector classes get a grid layer whose feature name is schema:class. The
            // default::default pair returns before any resource is written, and that null return
            // is what AddAllToMap filters out.
            if (!Util.IsVectorLayer(featureSourceId, schemaName, className))
            {
                //skip default::default
                if (String.Compare(schemaName, "default") == 0 && 
                    String.Compare(className, "default") == 0)
                {
                    return null;
                }
                layerDefStr = Util.CreateRasterLayerDefinitionXml(featureSourceId, schemaName + ":" + className);
            }
            else
            {
                // geomType is the GeometryTypes value of the chosen property; it selects the
                // default style and, through GetColor, takes the next color for that geometry
                // type.
                int geomType = Util.GetGeometryTypes(featureSourceId, schemaName, className, ref geomPropName);

                layerDefStr = Util.CreateLayerDefinitionXml(layerDefResId, featureSourceId, schemaName, className, geomPropName, geomType);
            }

            // The definition is stored before AcMapLayer.Create because Create receives only the
            // resource id and the resource service, so the content must already be in the
            // repository.
            byte[] layerBuffer = StringToBytes(layerDefStr);
            MgByteSource layerRes = new MgByteSource(layerBuffer, layerBuffer.Length);
            ResourceService.SetResource(layerResId, layerRes.GetReader(), null);

            MgLayerBase layer = AcMapLayer.Create(layerResId, ResourceService);
            // SetName and the Name property are both given the same unique display name.
            layer.SetName(layerDefName);
            layer.Name = layerDefName;

            // New layers are inserted at position 0 of the map's layer collection rather than
            // appended.
            map.GetLayers().Insert(0, layer);
            // A null or empty groupName leaves the layer ungrouped. Otherwise an existing group
            // with exactly that name (case-sensitive) is reused, or a new AcMapLayerGroup is
            // created and added to the map once.
            if (!string.IsNullOrEmpty(groupName))
            {
                MgLayerGroupCollection groups = map.GetLayerGroups();

                bool groupFound = false;
                MgLayerGroup groupObj = null;
                for (int i = 0; i < groups.GetCount(); i++)
                {
                    groupObj = groups.GetItem(i);
                    if (groupName == groupObj.GetName())
                    {
                        groupFound = true;
                        break;
                    }
                }

                if (!groupFound)
                {
                    groupObj = new AcMapLayerGroup(groupName);
                    map.GetLayerGroups().Add(groupObj);
                }

                layer.SetGroup(groupObj);
            }
            return layer;
        }

        /// <summary>
        /// Add all FeatureClasses in a FeatureSource to map
        /// </summary>
        /// <param name="featureSourceId"></param>
        /// <returns>The layers added</returns>
        public static List<MgLayerBase> AddAllToMap(MgResourceIdentifier featureSourceId)
        {
            // Every class of every schema becomes a layer. A schema with more than one class gets
            // a new group named after the feature source's Name, made unique, such as Roads (1); a
            // single-class schema is added ungrouped because groupName stays empty. Classes for
            // which AddToMap returns null are left out, so the list can be shorter than the class
            // count.
            MgFeatureService fdoService = FeatureService;
            AcMapMap map = AcMapMap.GetCurrentMap();

            List<MgLayerBase> layers = new List<MgLayerBase>();
            StringCollection schemas = fdoService.GetSchemas(featureSourceId);
            foreach (string schemaName in schemas)
            {
                StringCollection classes = fdoService.GetClasses(featureSourceId, schemaName);
                string groupName = "";
                if (classes.Count > 1)
                {
                    groupName = PopulateUniqueGroupName(map, featureSourceId.Name);
                }
                foreach (string className in classes)
                {
                    MgLayerBase newLayer = AddToMap(featureSourceId, schemaName, className, groupName);
                    if (newLayer != null)
                    {
                        layers.Add(newLayer);
                    }
                }
            }
            return layers;
        }

        public static MgLayerBase AddFirstFeatureClassToMap(MgResourceIdentifier featureSourceId, string groupName)
        {
            // Only the first schema is examined, and null is returned when there is no schema or
            // class. The provider picks the route: WMS, ODBC with X and Y coordinate columns and
            // no Z column, raster, or plain AddToMap for the rest.
            MgLayerBase newLayer = null;
            MgFeatureService fdoService = FeatureService;
            AcMapMap map = AcMapMap.GetCurrentMap();

            StringCollection schemas = fdoService.GetSchemas(featureSourceId);
            if (schemas.Count > 0)
            {
                StringCollection classes = fdoService.GetClasses(featureSourceId, schemas[0]);
                if (classes.Count > 0)
                {
                    if (IsWmsLayer(featureSourceId))
                    {
                        // skip default::default
                        newLayer = AddToMap(featureSourceId, schemas[0], classes[1], groupName);
                    }
                    else if (IsODBCLayer(featureSourceId))
                    {
                        newLayer = AddODBCToMap(featureSourceId, schemas[0], classes[0], groupName, "X", "Y", "");
                    }
                    else if (IsRasterLayer(featureSourceId))
                    {
                        // Raster sources first try the file names listed in their config.xml and
                        // pass the first one on. Without such a list, the first feature of the
                        // first class is read and its FeatId string is used; a class with no
                        // features adds no layer and the method returns null.
                        List<string> fileNames = GetRasterFeatureClassesFromConfig(featureSourceId);
                        if (fileNames != null && fileNames.Count > 0)
                        {
                            newLayer = AddRasterToMap(featureSourceId, schemas[0], classes[0], fileNames[0], groupName);
                        }
                        else
                        {
                            MgClassDefinition classDef = FeatureService.GetClassDefinition(featureSourceId, schemas[0], classes[0]);
                            MgFeatureQueryOptions options = new MgFeatureQueryOptions();
                            MgFeatureReader reader = FeatureService.SelectFeatures(featureSourceId, classes[0], options);

                            if (reader.ReadNext())
                            {
                                string featureName = reader.GetString("FeatId");
                                newLayer = AddRasterToMap(featureSourceId, schemas[0], classes[0], featureName, groupName);
                            }
                        }

                    }
                    else
                    {
                        newLayer = AddToMap(featureSourceId, schemas[0], classes[0], groupName);
                    }
                }
            }
            return newLayer;
        }

        public static MgLayerBase AddRasterToMap(MgResourceIdentifier featureSourceId, string schemaName, string className, string featureName, string groupName)
        {
            MgLayerBase newLayer = null;

            // PrepareAddRaster rewrites config.xml for the given class and file before any layer
            // exists; the layer is then built from the first class of the first schema as read
            // after that rewrite, which need not be schemaName and className.
            PrepareAddRaster(featureSourceId, schemaName, className, featureName);

            MgFeatureService fdoService = FeatureService;

            StringCollection schemas = fdoService.GetSchemas(featureSourceId);
            if (schemas.Count > 0)
            {
                StringCollection classes = fdoService.GetClasses(featureSourceId, schemas[0]);
                if (classes.Count > 0)
                {
                    newLayer = AddToMap(featureSourceId, schemas[0], classes[0], groupName);
                }
            }
            return newLayer;
        }


        /// <summary>
        /// Reads the resource data item named config.xml and returns null when its text is empty.
        /// For each matched Location element the entry is the element's first attribute, a
        /// backslash, and the first attribute of its first child, so attributes tiles and a.jpg
        /// give tiles\a.jpg. Position, not attribute name, decides what is read.
        /// </summary>
        public static List<string> GetRasterFeatureClassesFromConfig(MgResourceIdentifier fsId)
        {
            MgByteReader buffer = ResourceService.GetResourceData(fsId, "config.xml");
            string xmlStr = buffer.ToString();

            if (!string.IsNullOrEmpty(xmlStr))
            {
                List<string> fileNames = new List<string>();
                XmlDocument doc = new XmlDocument();
                // With XmlResolver set to null, loading does not fetch external entities or DTDs.
                doc.XmlResolver = null;
                doc.LoadXml(xmlStr);

                // The prefixes fdo and mapping registered here are the ones the XPath below uses;
                // the path only matches elements in those two namespaces.
                XmlNamespaceManager nsMgr = new XmlNamespaceManager(new XmlDocument().NameTable);
                nsMgr.AddNamespace("fdo", "http://fdo.osgeo.org/schemas");
                nsMgr.AddNamespace("mapping", "http://www.autodesk.com/isd/fdo/RasterFileProvider");
                XmlNodeList nodes = doc.SelectNodes("fdo:DataStore/mapping:SchemaMapping/mapping:complexType/mapping:RasterDefinition/mapping:Location", nsMgr);
                foreach (XmlNode node in nodes)
                {
                    string filename = node.Attributes[0].Value + "\\" + node.FirstChild.Attributes[0].Value;
                    fileNames.Add(filename);
                }
                return fileNames;
            }
            return null;
        }

        /// <summary>
        /// The spatial context to match starts as Default and is replaced by the non-empty
        /// SpatialContextAssociation of a raster property; with several raster properties, the last
        /// non-empty one wins.
        /// </summary>
        private static void PrepareAddRaster(MgResourceIdentifier featureSourceId, string schemaName, string className, string featureName)
        {
            MgClassDefinition fc = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);

            MgFeatureQueryOptions options = new MgFeatureQueryOptions();
            FeatureService.SelectFeatures(featureSourceId, className, options);
            MgSpatialContextReader reader = FeatureService.GetSpatialContexts(featureSourceId, false);

            string gridRefPropertyName = "Default";
            MgPropertyDefinitionCollection props = fc.GetProperties();
            for (int i = 0; i < props.Count; i++)
            {
                MgPropertyDefinition prop = props.GetItem(i);
                if (prop.GetPropertyType() == MgFeaturePropertyType.RasterProperty)
                {
                    MgRasterPropertyDefinition raster = prop as MgRasterPropertyDefinition;
                    if (!string.IsNullOrEmpty(raster.SpatialContextAssociation))
                    {
                        gridRefPropertyName = raster.SpatialContextAssociation;
                    }
                }
            }

            // Contexts are compared by exact name and the loop stops at the first match, so only
            // that context is written; when no context matches, config.xml is left as it was.
            while (reader.ReadNext())
            {
                if (reader.GetName() == gridRefPropertyName)
                {
                    UpdateRasterConfiguration(featureSourceId, featureName, reader);
                    break;
                }
            }
        }

        /// <summary>
        /// Replaces the feature source's config.xml data item with a Stream-type item holding the
        /// generated bytes.
        /// </summary>
        private static void UpdateRasterConfiguration(MgResourceIdentifier featureSourceId, string fileName, MgSpatialContextReader reader)
        {
            byte[] buffer = CreateRasterConfig(fileName, reader);
            MgByteSource source = new MgByteSource(buffer, buffer.Length);

            ResourceService.SetResourceData(featureSourceId, "config.xml", "Stream", source.GetReader());
        }

        /// <summary>
        /// The feature class name is the file name cut at the first occurrence of its extension
        /// text, so ortho.jpg gives ortho. Returns null when the file is not on disk. The document
        /// holds one spatial context, taken from the reader's current row, and one override entry
        /// tying the file to that context by name.
        /// </summary>
        private static byte[] CreateRasterConfig(string fileName, MgSpatialContextReader reader)
        {
            FileInfo fi = new FileInfo(fileName);

            if (!fi.Exists)
            {
                return null;
            }
            SpatialContextInfo info = new SpatialContextInfo(reader);

            RasterFileItem file = new RasterFileItem(fileName);
            file.FeatureClassName = fi.Name.Substring(0, fi.Name.IndexOf(fi.Extension));
            file.SpatialContextAssociation = info.Name;

            RasterConfigDocument doc = new RasterConfigDocument();
            doc.SpatailContexts.Add(info);
            doc.AddOverrideInfo(file);

            return doc.ToXML();
        }

        /// <summary>
        /// Same two steps as AddRasterToMap: write config.xml mapping the coordinate columns, then
        /// add the first class of the first schema as a layer.
        /// </summary>
        public static MgLayerBase AddODBCToMap(MgResourceIdentifier featureSourceId, string schemaName, string className, string groupName, string xColumnName, string yColumnName, string zColumnName)
        {
            MgLayerBase newLayer = null;

            PrepareAddODBC(featureSourceId, schemaName, className, xColumnName, yColumnName, zColumnName);

            MgFeatureService fdoService = FeatureService;

            StringCollection schemas = fdoService.GetSchemas(featureSourceId);
            if (schemas.Count > 0)
            {
                StringCollection classes = fdoService.GetClasses(featureSourceId, schemas[0]);
                if (classes.Count > 0)
                {
                    newLayer = AddToMap(featureSourceId, schemas[0], classes[0], groupName);
                }
            }
            return newLayer;
        }

        /// <summary>
        /// The FDO class copy from CreateFdoFeatureClass is what goes into the override; only the
        /// first spatial context is used, and nothing is written when the source reports none.
        /// </summary>
        private static void PrepareAddODBC(MgResourceIdentifier featureSourceId, string schemaName, string className, string xColumnName, string yColumnName, string zColumnName)
        {
            MgClassDefinition fc = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);

            FeatureClass fdoClassDef = CreateFdoFeatureClass(featureSourceId, schemaName, className);

            MgFeatureQueryOptions options = new MgFeatureQueryOptions();
            FeatureService.SelectFeatures(featureSourceId, className, options);
            MgSpatialContextReader reader = FeatureService.GetSpatialContexts(featureSourceId, false);

            if (reader.ReadNext())
            {
                UpdateODBCConfiguration(featureSourceId, schemaName, fdoClassDef, xColumnName, yColumnName, zColumnName, reader);
            }
        }
        private static void UpdateODBCConfiguration(MgResourceIdentifier featureSourceId, string schemaName, ClassDefinition classDef, string xColumnName, string yColumnName, string zColumnName, MgSpatialContextReader reader)
        {
            byte[] buffer = CreateODBCConfig(schemaName, classDef, xColumnName, yColumnName, zColumnName, reader);
            MgByteSource source = new MgByteSource(buffer, buffer.Length);

            ResourceService.SetResourceData(featureSourceId, "config.xml", "Stream", source.GetReader());
        }
        /// <summary>
        /// The override ties the class to the spatial context through info.Name and passes the
        /// three column names through unchanged.
        /// </summary>
        private static byte[] CreateODBCConfig(string schemaName, ClassDefinition classDef, string xColumnName, string yColumnName, string zColumnName, MgSpatialContextReader reader)
        {
            SpatialContextInfo info = new SpatialContextInfo(reader);

            OdbcConfigDocument doc = new OdbcConfigDocument();
            doc.SpatailContexts.Add(info);
            doc.AddOverrideInfo(schemaName, classDef, info.Name, xColumnName, yColumnName, zColumnName);

            return doc.ToXML();
        }

        /// <summary>
        /// Converts a platform class definition into an FDO FeatureClass by copying each data
        /// property's type and constraints and each geometric property's types, elevation, measure
        /// and spatial context. The first geometric property in property order becomes the class
        /// geometry. Identity properties are then re-linked by name to the copies, and only copies
        /// that are data properties join IdentityProperties.
        /// </summary>
        public static FeatureClass CreateFdoFeatureClass(MgResourceIdentifier featureSourceId, string schemaName, string className)
        {
            FeatureClass fdoClassDef = new FeatureClass();

            MgClassDefinition classDef = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);

            fdoClassDef.Name = classDef.Name;
            fdoClassDef.Description = classDef.Description;

            fdoClassDef.IsAbstract = classDef.IsAbstract();
            fdoClassDef.IsComputed = classDef.IsComputed();

            MgPropertyDefinitionCollection propDefs = classDef.GetProperties();
            PropertyDefinition fdoPropDef;
            MgDataPropertyDefinition mgData;
            DataPropertyDefinition fdoData;
            MgGeometricPropertyDefinition mgGeom;
            GeometricPropertyDefinition fdoGeom;

            foreach (MgPropertyDefinition prop in propDefs)
            {
                fdoPropDef = null;

                if (prop is MgDataPropertyDefinition)
                {
                    mgData = prop as MgDataPropertyDefinition;

                    fdoData = new DataPropertyDefinition(prop.Name, prop.Description);

                    // Type codes are translated by ToFdoDataType, which throws
                    // InvalidCastException for any code outside the eleven it maps.
                    fdoData.DataType = Util.ToFdoDataType(mgData.DataType);
                    fdoData.DefaultValue = mgData.DefaultValue;
                    fdoData.IsAutoGenerated = mgData.IsAutoGenerated();
                    fdoData.ReadOnly = mgData.ReadOnly;
                    fdoData.Nullable = mgData.Nullable;
                    fdoData.Length = mgData.Length;
                    fdoData.Precision = mgData.Precision;
                    fdoData.Scale = mgData.Scale;
                    fdoPropDef = fdoData;
                }
                else if (prop is MgObjectPropertyDefinition)
                {
                    System.Diagnostics.Debugger.Break();
                }
                else if (prop is MgGeometricPropertyDefinition)
                {
                    mgGeom = prop as MgGeometricPropertyDefinition;

                    fdoGeom = new GeometricPropertyDefinition(prop.Name, prop.Description);
                    fdoGeom.GeometryTypes = mgGeom.GeometryTypes;
                    fdoGeom.HasElevation = mgGeom.HasElevation;
                    fdoGeom.HasMeasure = mgGeom.HasMeasure;
                    fdoGeom.SpatialContextAssociation = mgGeom.SpatialContextAssociation;
                    fdoPropDef = fdoGeom;
                    if (fdoClassDef.GeometryProperty == null)
                    {
                        fdoClassDef.GeometryProperty = fdoGeom;
                    }
                }
                else
                {
                    System.Diagnostics.Debugger.Break();
                }
                fdoClassDef.Properties.Add(fdoPropDef);
            }

            MgPropertyDefinitionCollection keyPropDefs = classDef.GetIdentityProperties();
            foreach (MgPropertyDefinition keyProp in keyPropDefs)
            {
                // Lookup is by name in the copied collection, so an identity name with no copy
                // (IndexOf below 0) is skipped without error.
                int keyIdx = fdoClassDef.Properties.IndexOf(keyProp.Name);
                if (keyIdx >= 0)
                {
                    DataPropertyDefinition idDataPropDef = fdoClassDef.Properties[keyIdx] as DataPropertyDefinition;
                    if (idDataPropDef != null)
                    {
                        fdoClassDef.IdentityProperties.Add(idDataPropDef);
                    }
                }
            }
            return fdoClassDef;
        }

        /// <summary>
        /// Works on the live FDO connection behind the feature source: DescribeSchema, add the
        /// class to the named schema or, when that name is absent, to the first schema, then
        /// ApplySchema. The name actually used is returned: asking for Results on a source whose
        /// only schema is Default adds to Default and returns Default. A source with no schemas
        /// throws.
        /// </summary>
        public static string AddFeatureClassToSchema(MgResourceIdentifier featureSourceId, string schemaName, FeatureClass featureClass)
        {
            if (!FeatureService.TestConnection(featureSourceId))
            {
                throw new InvalidOperationException(featureSourceId + " is not connected!");
            }

            string currentSchemaName = schemaName;
            try
            {
                // The cast needs FeatureService to be an AcMapFeatureService, the type that
                // exposes GetFdoConnection.
                IConnection conn = (FeatureService as AcMapFeatureService).GetFdoConnection(featureSourceId);
                IDescribeSchema descSchema = conn.CreateCommand(CommandType.CommandType_DescribeSchema) as IDescribeSchema;
                FeatureSchemaCollection schemas = descSchema.Execute();

                if (schemas.Count > 0)
                {
                    FeatureSchema currentSchema = null;
                    if (schemas.Contains(schemaName))
                    {
                        currentSchema = schemas[schemas.IndexOf(schemaName)];
                    }
                    else
                    {
                        currentSchema = schemas[0];
                    }
                    currentSchema.Classes.Add(featureClass);
                    currentSchemaName = currentSchema.Name;

                    IApplySchema applySchema = conn.CreateCommand(CommandType.CommandType_ApplySchema) as IApplySchema;
                    applySchema.FeatureSchema = currentSchema;
                    applySchema.Execute();
                }
                else
                {
                    throw new InvalidOperationException(featureSourceId + " doesn't have any schema!");
                }
            }
            catch (System.Exception e)
            {
                System.Diagnostics.Debugger.Break();
                throw e;
            }

            return currentSchemaName;
        }

        /// <summary>
        /// Asks only for the active spatial context (second argument true) and returns the WKT of
        /// its first row, or null when there is none; the finally block closes the reader on every
        /// path.
        /// </summary>
        public static string GetCoordSysWkt(MgResourceIdentifier featureSourceId)
        {
            MgSpatialContextReader reader = FeatureService.GetSpatialContexts(featureSourceId, true);
            try
            {
                if (reader.ReadNext())
                {
                    string wkt = reader.CoordinateSystemWkt;
                    return wkt;
                }
                return null;
            }
            finally
            {
                reader.Close();
            }
        }

        /// <summary>
        /// An existing file at the path is deleted first, so every call starts from a new data
        /// store; the path is made absolute before it reaches the provider.
        /// </summary>
        public static void CreateSdfFile(string sdfFilePath, FeatureSchema schema, string csWkt)
        {
            FileInfo fi = new FileInfo(sdfFilePath);
            if (fi.Exists)
            {
                fi.Delete();
            }
            sdfFilePath = fi.FullName;

            string providerName = SDFProviderName;
            OSGeo.FDO.IConnectionManager connMgr = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager();
            IConnection conn = connMgr.CreateConnection(providerName);
            IConnectionPropertyDictionary dict = conn.ConnectionInfo.ConnectionProperties;
            dict.SetProperty("File", sdfFilePath);
            dict.SetProperty("ReadOnly", false.ToString());

            // The file is created through CreateDataStore with the same File value before the
            // connection that names it is opened.
            ICreateDataStore createFile = conn.CreateCommand(CommandType.CommandType_CreateDataStore) as ICreateDataStore;
            createFile.DataStoreProperties.SetProperty("File", sdfFilePath);
            createFile.Execute();

            try
            {
                // Open is called at most five times while the state stays Busy or Pending. The
                // counter rises before each test, so a first call returning any other state leaves
                // loop at 1 and the method continues, while reaching a count of five throws
                // InvalidOperationException.
                ConnectionState s = conn.Open();
                int loop = 0;
                while (++loop<5 && (s == ConnectionState.ConnectionState_Busy || s == ConnectionState.ConnectionState_Pending))
                {
                    s = conn.Open();
                }
                if (loop >= 5)
                {
                    throw new InvalidOperationException("Failed to connect to file " + sdfFilePath);
                }
                // Exactly one spatial context is created, from csWkt, and it is created before the
                // schema is applied.
                ICreateSpatialContext csc = conn.CreateCommand(CommandType.CommandType_CreateSpatialContext) as ICreateSpatialContext;

                csc.CoordinateSystemWkt = csWkt;
                csc.Name = ConvertWktToCodeName(csWkt);
                csc.CoordinateSystem = csWkt;
                csc.Extent = new byte[4];
                csc.Description = "Description";
                csc.XYTolerance = 0.0;
                csc.ZTolerance = 0.0;

                csc.Execute();

                // Only a schema with pending changes is applied: one built in memory, such as from
                // CreateResultsFdoSchema, qualifies, while a schema that is Unchanged is skipped
                // and the file gets only the spatial context.
                if (schema.ElementState != SchemaElementState.SchemaElementState_Unchanged)
                {
                    IApplySchema apply = conn.CreateCommand(CommandType.CommandType_ApplySchema) as IApplySchema;
                    apply.FeatureSchema = schema;
                    apply.Execute();
                }
            }
            catch(System.Exception e)
            {
                System.Diagnostics.Debugger.Break();
                throw e;
            }
            finally
            {
                // The connection is closed on every path, including when creation or schema
                // application throws.
                if (conn != null)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// For each class of each schema in every source, all features are read into one in-memory
        /// batch and inserted with a single UpdateFeatures call. The target class is
        /// schemaName:className, so the schema always comes from the argument while the class name
        /// is kept: Default:Roads copied with schemaName Results goes to Results:Roads, which must
        /// exist in the destination.
        /// </summary>
        public static void CopyFeatures(StringCollection srcFeatureSources, MgResourceIdentifier destFeatureSourceId, string schemaName)
        {
            _ = ResourceService;
            MgFeatureService feaSvc = FeatureService;

            foreach (string srcFeatureSource in srcFeatureSources)
            {
                MgResourceIdentifier feaSrcId = new MgResourceIdentifier(srcFeatureSource);
                StringCollection schemas = feaSvc.GetSchemas(feaSrcId);
                foreach (string schemaName0 in schemas)
                {
                    StringCollection classNames = feaSvc.GetClasses(feaSrcId, schemaName0);
                    foreach (string className in classNames)
                    {
                        string fullClassName = schemaName0 + ":" + className;
                        MgFeatureReader reader = feaSvc.SelectFeatures(feaSrcId, fullClassName, new MgFeatureQueryOptions());

                        // Names come from the reader's own column list, so every selected column,
                        // identity and geometry included, is copied; ReadFeature turns null values
                        // into defaults such as 0 or an empty string.
                        StringCollection propertyNames = new StringCollection();
                        int count = reader.GetPropertyCount();
                        for (int i = 0; i < count; i++)
                        {
                            propertyNames.Add(reader.GetPropertyName(i));
                        }

                        MgBatchPropertyCollection batch = new MgBatchPropertyCollection();

                        while (reader.ReadNext())
                        {
                            MgPropertyCollection properties = Util.ReadFeature(reader, propertyNames);
                            batch.Add(properties);
                        }
                        MgFeatureCommandCollection comms = new MgFeatureCommandCollection();
                        string fullClassName0 = schemaName + ":" + className;
                        MgInsertFeatures insFeatures = new MgInsertFeatures(fullClassName0, batch);
                        comms.Add(insFeatures);
                        // The third argument is the useTransaction flag, so the inserts are not
                        // wrapped in a transaction.
                        feaSvc.UpdateFeatures(destFeatureSourceId, comms, false);

                        reader.Close();
                    }
                }
            }
        }
        /// <summary>
        /// Regenerates the layer's default definition and, only when the first feature type style
        /// is an area style, gives its first rule a semi-transparent fill from GetColor(types,
        /// true) and stores it over the layer's current definition resource. That holds only for a
        /// pure surface type; point, curve and mixed types put a point or line style first and
        /// leave the layer untouched. FeatureClassName must be schema:class.
        /// </summary>
        public static void ChangeSurfaceLayerStyle(MgLayerBase layer)
        {
            string layerName = layer.FeatureClassName;
            string[] names = layerName.Split(':');
            string schemaName = names[0];
            string className = names[1];

            MgResourceIdentifier feaSrcId = new MgResourceIdentifier(layer.FeatureSourceId);
            string geomPropName = Util.GetDefaultGeometryPropertyName(feaSrcId, schemaName, className);
            MgClassDefinition classDef = FeatureService.GetClassDefinition(feaSrcId, schemaName, className);
            MgPropertyDefinitionCollection propDefs = classDef.GetProperties();
            MgGeometricPropertyDefinition geomProp = propDefs.GetItem(geomPropName) as MgGeometricPropertyDefinition;

            // Building the definition also takes a color through CreateLayerDefinitionObject, so
            // each surface call advances the polygon counter twice.
            string layerDefStr = Util.CreateLayerDefinitionXml(layer.LayerDefinition.ToString(), feaSrcId, schemaName, className, geomPropName, geomProp.GeometryTypes);
            LayerDefinition layerDef = new LayerDefinition(layerDefStr);
            if (layerDef.BaseLayerDefinition is VectorLayerDefinition)
            {
                VectorLayerDefinition vecLayerDef = layerDef.BaseLayerDefinition as VectorLayerDefinition;

                FeatureTypeStyleCollection featureTypeStyleCol = vecLayerDef.VectorScaleRanges[0].FeatureTypeStyles;
                // Get the first one (area)
                if (featureTypeStyleCol[0] is AreaTypeStyle)
                {
                    // Get the rule collection of this style
                    AreaRuleCollection areaRuleColl = (featureTypeStyleCol[0] as AreaTypeStyle).AreaRules;
                    // Get the first rule
                    areaRuleColl[0].AreaSymbolization2D.Fill.ForegroundColor = Util.GetColor(geomProp.GeometryTypes, true);

                    string xml = layerDef.Serialize(false);
                    byte[] layerXmlBuf = StringToBytes(xml);
                    MgByteSource bs = new MgByteSource(layerXmlBuf, layerXmlBuf.Length);
                    // The whole definition is rewritten, so any earlier edits to the layer's style
                    // are replaced; ForceRefresh then redraws the layer.
                    ResourceService.SetResource(layer.LayerDefinition, bs.GetReader(), null);

                    layer.ForceRefresh();
                }
            }
        }

        public static void ClearResources(string keyword)
        {
            MgResourceService resSrvc = ResourceService;
            MgResourceIdentifier rootResId = new MgResourceIdentifier("Library://");
            AcMapMap map = AcMapMap.GetCurrentMap();
            MgLayerCollection layers = map.GetLayers();

            foreach (MgLayerBase layer in layers)
            {
                if (layer.Name.IndexOf(keyword) >= 0)
                {
                    layers.Remove(layer);
                }
            }
            // The same XmlDocument serves both enumerations because LoadXml replaces its content;
            // the text of each ResourceId element is taken as an id to test and delete.
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            MgByteReader lyrStream = resSrvc.EnumerateResources(rootResId, 0, "LayerDefinition");
            doc.LoadXml(lyrStream.ToString());
            foreach (XmlNode node in doc.GetElementsByTagName("ResourceId"))
            {
                string lyrId = node.InnerText;
                if (!string.IsNullOrEmpty(lyrId))
                {
                    if (lyrId.IndexOf(keyword) >= 0)
                    {
                        resSrvc.DeleteResource(new MgResourceIdentifier(lyrId));
                    }
                }
            }

            MgByteReader fsStream = resSrvc.EnumerateResources(rootResId, 0, "FeatureSource");
            doc.LoadXml(fsStream.ToString());
            foreach (XmlNode node in doc.GetElementsByTagName("ResourceId"))
            {
                string fsId = node.InnerText;
                if (!string.IsNullOrEmpty(fsId))
                {
                    if (fsId.IndexOf(keyword) >= 0)
                    {
                        resSrvc.DeleteResource(new MgResourceIdentifier(fsId));
                    }
                }
            }
        }
        /// <summary>
        /// Builds a selection holding every feature of the layer's class, reading only identity
        /// properties, and highlights it. The first identity property must be Int32 because
        /// props[0] is cast to MgInt32Property; with a composite key only that first value is used.
        /// </summary>
        public static void Highlight(MgLayerBase layer)
        {
            AcMapMap map = AcMapMap.GetCurrentMap();
            MgSelectionBase selBase = new MgSelectionBase(map);

            string layerName = layer.FeatureClassName;
            string[] names = layerName.Split(':');
            string schemaName = names[0];
            string className = names[1];

            MgResourceIdentifier fsId = new MgResourceIdentifier(layer.FeatureSourceId);
            MgClassDefinition classDef = FeatureService.GetClassDefinition(fsId, schemaName, className);
            MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
            StringCollection propertyNames = new StringCollection();
            MgFeatureQueryOptions options = new MgFeatureQueryOptions();
            foreach (MgPropertyDefinition propDef in idProps)
            {
                options.AddFeatureProperty(propDef.Name);
                propertyNames.Add(propDef.Name);
            }
            // The full schema:class name is passed, and only the identity properties added to
            // options are requested.
            MgFeatureReader reader = FeatureService.SelectFeatures(fsId, layer.FeatureClassName, options);
            while (reader.ReadNext())
            {
                MgPropertyCollection props = Util.ReadFeature(reader, propertyNames);
                int featId = (props[0] as MgInt32Property).Value;
                selBase.AddFeatureIdInt32(layer, layer.FeatureClassName, featId);
            }
            reader.Close();
            AcMapFeatureEntityService.HighlightFeatures(selBase);
        }
        /// <summary>
        /// Applies the flag to every layer of the current map; each layer must be an AcMapLayer for
        /// the foreach cast to succeed.
        /// </summary>
        public static void EnableLayerSelectable(bool enable)
        {
            MgFeatureService fc = FeatureService;
            AcMapMap map = AcMapMap.GetCurrentMap();
            foreach (AcMapLayer layer in map.GetLayers())
            {
                layer.Selectable = enable;
            }
        }

        public static string PopulateUniqueLayerName(string defaultName)
        {
            return PopulateUniqueLayerName(AcMapMap.GetCurrentMap(), defaultName);
        }

        /// <summary>
        /// Appends " (n)" with n counting from 1 until the name is free among the current layer
        /// names. Example: with Roads and Roads (1) present, both are rejected and Roads (2) is
        /// returned. Matching is exact and case-sensitive, and nothing is reserved, so two calls
        /// before a layer is added return the same name.
        /// </summary>
        public static string PopulateUniqueLayerName(AcMapMap map, string defaultName)
        {
            StringCollection names = new StringCollection();
            foreach (MgLayerBase layer in map.GetLayers())
            {
                names.Add(layer.Name);
            }
            string result = defaultName;
            int candicate = 1;
            while (names.IndexOf(result) >= 0)
            {
                result = string.Format("{0} ({1})", defaultName, candicate.ToString());
                candicate++;
            }
            return result;
        }

        public static string PopulateUniqueGroupName(string defaultName)
        {
            return PopulateUniqueGroupName(AcMapMap.GetCurrentMap(), defaultName);
        }

        /// <summary>
        /// Same numbering scheme as PopulateUniqueLayerName, checked against the names of the map's
        /// layer groups.
        /// </summary>
        public static string PopulateUniqueGroupName(AcMapMap map, string defaultName)
        {
            StringCollection names = new StringCollection();
            foreach (MgLayerGroup layerGroup in map.GetLayerGroups())
            {
                names.Add(layerGroup.Name);
            }
            string result = defaultName;
            int candicate = 1;
            while (names.IndexOf(result) >= 0)
            {
                result = string.Format("{0} ({1})", defaultName, candicate.ToString());
                candicate++;
            }
            return result;
        }

        /// <summary>
        /// Turns backslashes into forward slashes, so a\b becomes a/b.
        /// </summary>
        public static string NormalizeResourceName(string resourceName)
        {
            return resourceName.Replace('\\', '/');
        }

        /// <summary>
        /// These overloads pass only Name, so the folder never appears in the resulting id.
        /// </summary>
        public static string ToUniqueResourceId(this FileInfo fileInfo)
        {
            return ToResourceIdString(fileInfo.Name, true);
        }
        public static string ToUniqueResourceId(this DirectoryInfo dirInfo)
        {
            return ToResourceIdString(dirInfo.Name, true);
        }
        public static string ToResourceId(this FileInfo fileInfo)
        {
            return ToResourceIdString(fileInfo.Name, false);
        }
        static string ToResourceIdString(this string relativePath, bool generateUnique)
        {
            FileInfo fileInfo = new FileInfo(relativePath);
            relativePath = relativePath.TrimStart(new char[] { '.', '\\', '/' });

            // Normalize the relative file path
            relativePath = NormalizeResourceName(relativePath);
            // The resource ID
            string resId = "Library://" + relativePath.Substring(0, relativePath.Length - fileInfo.Extension.Length) + FeatureSourceExtention;

            if (generateUnique)
            {
                resId = GenerateUniqueResId(resId);
            }

            return resId;
        }

        /// <summary>
        /// Probes the resource service and appends 1, 2, 3 and so on directly to the base name,
        /// with no space, until the id is free: with roads and roads1 taken, roads2 is returned.
        /// Folder and resource type are kept. Nothing is reserved, so the id is free only at the
        /// moment of the check.
        /// </summary>
        public static string GenerateUniqueResId(String candidateResId)
        {
            int candicate = 0;
            MgResourceIdentifier fsResId = new MgResourceIdentifier(candidateResId);
            string baseName = fsResId.Name;
            while (ResourceService.ResourceExists(fsResId))
            {
                fsResId.Name = baseName + (++candicate).ToString();
            }
            return fsResId.ToString();
        }

        public static string CreateRasterFeatureSourceDefinition(string fileName, string configName)
        {
            FileInfo fi = new FileInfo(fileName);

            FeatureSource fs = new FeatureSource();
            if (string.Compare(fi.Extension, JpgFileExtention, true) == 0)
            {
                fs.Provider = Util.RasterProviderName;
                NameValuePair nvp = new NameValuePair();
                nvp.Name = "DefaultRasterFileLocation";
                nvp.Value = fi.FullName;
                fs.Parameters = new NameValuePairCollection();
                fs.Parameters.Add(nvp);
                fs.ConfigurationDocument = "config://" + configName;
                fs.LongTransaction = "";
            }
            else
            {
                System.Diagnostics.Debugger.Break();
                throw new NotSupportedException("Not supported file type: " + fi.Extension);
            }

            return fs.Serialize(false);
        }

        /// <summary>
        /// Stricter variant of CreateFeatureSourceXmlForSdf: rejects non-.sdf files, stores the
        /// absolute path and writes File before ReadOnly. ConnectToSdfFile uses this one.
        /// </summary>
        public static string CreateSdfFeatureSourceDefinition(string fileName, bool readOnly)
        {
            FileInfo fi = new FileInfo(fileName);
            FeatureSource fs = new FeatureSource();
            if (string.Compare(fi.Extension, SdfFileExtention, true) == 0)
            {
                fs.Provider = Util.SDFProviderName;

                NameValuePair nvp1 = new NameValuePair();
                nvp1.Name = "ReadOnly";
                nvp1.Value = readOnly.ToString();

                NameValuePair nvp2 = new NameValuePair();
                nvp2.Name = "File";
                nvp2.Value = fi.FullName;

                fs.Parameters = new NameValuePairCollection();
                fs.Parameters.Add(nvp2);
                fs.Parameters.Add(nvp1);
            }
            else
            {
                System.Diagnostics.Debugger.Break();
                throw new NotSupportedException("Not supported file type: " + fi.Extension);
            }

            return fs.Serialize(false);
        }

        /// <summary>
        /// No extension check is made; the absolute path is stored with UseFdoMetadata set to true.
        /// </summary>
        public static string CreateSqliteFeatureSourceDefinition(string fileName)
        {
            FileInfo fi = new FileInfo(fileName);
            FeatureSource fs = new FeatureSource();
            fs.Provider = SQLiteProviderName;

            NameValuePair nvp1 = new NameValuePair();
            nvp1.Name = "UseFdoMetadata";
            nvp1.Value = "true";

            NameValuePair nvp2 = new NameValuePair();
            nvp2.Name = "File";
            nvp2.Value = fi.FullName;

            fs.Parameters = new NameValuePairCollection();
            fs.Parameters.Add(nvp2);
            fs.Parameters.Add(nvp1);

            return fs.Serialize(false);
        }

        /// <summary>
        /// Returns one property per requested name, in the order of propertyNames, so callers such
        /// as Highlight can index the result by position. Each type code is paired with the
        /// matching reader getter and property class. A null value becomes a default rather than
        /// being skipped: false, 0 or an empty string for booleans, numbers and strings, and null
        /// for date, blob, clob, feature and geometry values.
        /// </summary>
        public static MgPropertyCollection ReadFeature(MgFeatureReader reader, StringCollection propertyNames)
        {
            MgPropertyCollection properties = new MgPropertyCollection();
            foreach (string str in propertyNames)
            {
                MgProperty prop = null;
                int propType = reader.GetPropertyType(str);
                switch (propType)
                {
                    case 0:
                        System.Diagnostics.Debugger.Break();
                        break;

                    case 1:
                        if (reader.IsNull(str))
                        {
                            prop = new MgBooleanProperty(str, false);
                        }
                        else
                        {
                            prop = new MgBooleanProperty(str, reader.GetBoolean(str));
                        }
                        break;

                    case 2:
                        if (reader.IsNull(str))
                        {
                            prop = new MgByteProperty(str, 0);
                        }
                        else
                        {
                            prop = new MgByteProperty(str, reader.GetByte(str));
                        }
                        break;

                    case 3:
                        if (reader.IsNull(str))
                        {
                            prop = new MgDateTimeProperty(str, null);
                        }
                        else
                        {
                            prop = new MgDateTimeProperty(str, reader.GetDateTime(str));
                        }
                        break;

                    case 4:
                        if (reader.IsNull(str))
                        {
                            prop = new MgSingleProperty(str, 0);
                        }
                        else
                        {
                            prop = new MgSingleProperty(str, reader.GetSingle(str));
                        }
                        break;

                    case 5:
                        if (reader.IsNull(str))
                        {
                            prop = new MgDoubleProperty(str, 0);
                        }
                        else
                        {
                            prop = new MgDoubleProperty(str, reader.GetDouble(str));
                        }
                        break;

                    case 6:
                        if (reader.IsNull(str))
                        {
                            prop = new MgInt16Property(str, 0);
                        }
                        else
                        {
                            prop = new MgInt16Property(str, reader.GetInt16(str));
                        }
                        break;

                    case 7:
                        if (reader.IsNull(str))
                        {
                            prop = new MgInt32Property(str, 0);
                        }
                        else
                        {
                            prop = new MgInt32Property(str, reader.GetInt32(str));
                        }
                        break;

                    case 8:
                        if (reader.IsNull(str))
                        {
                            prop = new MgInt64Property(str, 0);
                        }
                        else
                        {
                            prop = new MgInt64Property(str, reader.GetInt64(str));
                        }
                        break;

                    case 9:
                        if (reader.IsNull(str))
                        {
                            prop = new MgStringProperty(str, "");
                        }
                        else
                        {
                            prop = new MgStringProperty(str, reader.GetString(str));
                        }
                        break;

                    case 10:
                        if (reader.IsNull(str))
                        {
                            prop = new MgBlobProperty(str, null);
                        }
                        else
                        {
                            prop = new MgBlobProperty(str, reader.GetBLOB(str));
                        }
                        break;

                    case 11:
                        if (reader.IsNull(str))
                        {
                            prop = new MgClobProperty(str, null);
                        }
                        else
                        {
                            prop = new MgClobProperty(str, reader.GetCLOB(str));
                        }
                        break;

                    case 13:
                        if (reader.IsNull(str))
                        {
                            prop = new MgGeometryProperty(str, null);
                        }
                        else
                        {
                            prop = new MgGeometryProperty(str, reader.GetGeometry(str));
                        }
                        break;

                    case 14:
                        System.Diagnostics.Debugger.Break();
                        break;

                    case 12:
                        if (reader.IsNull(str))
                        {
                            prop = new MgFeatureProperty(str, null);
                        }
                        else
                        {
                            prop = new MgFeatureProperty(str, reader.GetFeatureObject(str));
                        }
                        break;

                    default:
                        System.Diagnostics.Debugger.Break();
                        break;
                }
                properties.Add(prop);
            }
            return properties;
        }

        /// <summary>
        /// Reads the class definition on each call and returns the default geometry name the
        /// provider reports for it.
        /// </summary>
        public static string GetDefaultGeometryPropertyName(MgResourceIdentifier featureSourceId, string schemaName, string className)
        {
            MgClassDefinition classDef = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);
            return classDef.DefaultGeometryPropertyName;
        }

        /// <summary>
        /// Resolves the geometry property in three steps: the name passed in, else the class
        /// default, else the first geometric property in order. The chosen name is written back
        /// through geomPropName, and 0 is returned when the class has no geometric property. A name
        /// passed in must refer to a geometric property, since the lookup result is cast and
        /// dereferenced.
        /// </summary>
        public static int GetGeometryTypes(this MgResourceIdentifier featureSourceId, string schemaName, string className, ref string geomPropName)
        {
            MgClassDefinition classDef = FeatureService.GetClassDefinition(featureSourceId, schemaName, className);
            MgPropertyDefinitionCollection propDefs = classDef.GetProperties();
            if (string.IsNullOrEmpty(geomPropName))
            {
                geomPropName = GetDefaultGeometryPropertyName(featureSourceId, schemaName, className);
            }
            if (!string.IsNullOrEmpty(geomPropName))
            {
                MgGeometricPropertyDefinition geomProp = propDefs.GetItem(geomPropName) as MgGeometricPropertyDefinition;
                return geomProp.GeometryTypes;
            }
            int propCount = propDefs.Count;
            for (int i = 0; i < propCount; i++)
            {
                MgPropertyDefinition prop = propDefs.GetItem(i);
                int propType = prop.PropertyType;
                if (propType == MgFeaturePropertyType.GeometricProperty)
                {
                    MgGeometricPropertyDefinition geomProp = prop as MgGeometricPropertyDefinition;
                    geomPropName = geomProp.Name;
                    return geomProp.GeometryTypes;
                }
            }
            return 0;
        }

        public static string ConvertWktToCodeName(string wkt)
        {
            return "";
        }

        /// <summary>
        /// 默认样式
        /// </summary>
        /// <param name="schemaName">MgFeatureSchema.Name</param>
        /// <param name="className">MgClassDefinition.Name</param>
        /// <returns>默认样式XML</returns>
        public static string CreateLayerDefinitionXml(string layerDefName, MgResourceIdentifier featureSourceId, string schemaName, string className, string geometryName, int geometricType)
        {
            // Serializes the definition from CreateLayerDefinitionObject; AddToMap and
            // ChangeSurfaceLayerStyle store this text as a LayerDefinition resource.
            LayerDefinition layerDef = CreateLayerDefinitionObject(layerDefName, featureSourceId, schemaName, className, geometryName, geometricType);
            return layerDef.Serialize(false);
        }

        /// <summary>
        /// The color comes from GetColor, so each call takes the next color for the geometry type
        /// and successive layers of one type get different colors. In enhanced mode the object is
        /// converted against the working drawing before it is returned.
        /// </summary>
        public static LayerDefinition CreateLayerDefinitionObject(string layerDefName, MgResourceIdentifier featureSourceId, string schemaName, string className, string geometryName, int geometricType)
        {
            VectorLayerDefinition vld = MakeDefaultStyle(geometricType, new MgColor(GetColor(geometricType)));
            vld.ResourceId = featureSourceId.ToString();
            vld.FeatureName = schemaName + ":" + className;
            vld.Geometry = geometryName;

            LayerDefinition ld = new LayerDefinition();
            ld.BaseLayerDefinition = vld;

            if (AcMapDisplayManagementService.IsEnhancedMode())
            {
                StyleConverter styleCvt = new StyleConverter(GetWorkingDwg());
                return styleCvt.ConvertStandardToEnhancedStyles(ld);
            }

            return ld;
        }

        /// <summary>
        /// Builds a grid layer with one scale range and one color rule reading band 1 of the
        /// property named Image, with rebuild factor 1.0. gridStyles[0] is the same object as
        /// vsRange, so setting its rules after adding it still reaches the stored range.
        /// </summary>
        public static string CreateRasterLayerDefinitionXml(MgResourceIdentifier featureSourceId, string featureName)
        {
            LayerDefinition layerDef = new LayerDefinition();

            GridLayerDefinition gld = new GridLayerDefinition();
            layerDef.BaseLayerDefinition = gld;

            gld.ResourceId = featureSourceId.ToString();
            gld.FeatureName = featureName;
            gld.Geometry = "Image";
            GridScaleRangeCollection gridStyles = new GridScaleRangeCollection();
            gld.GridScaleRanges = gridStyles;

            GridScaleRange vsRange = new GridScaleRange();
            vsRange.ColorStyle = new GridColorStylization();
            gridStyles.Add(vsRange);
            GridColorRuleCollection rules = new GridColorRuleCollection();
            gridStyles[0].ColorStyle.ColorRules = rules;
            GridColorRule rule = new GridColorRule();
            rule.LegendLabel = "";
            rule.Color = new GridColor();
            rule.Color.Band = "1";
            rules.Add(rule);
            gridStyles[0].RebuildFactor = 1.0;

            return layerDef.Serialize(false);
        }

        #endregion

        #region Layer Definition Static Members

        /// <summary>
        /// The switch matches single geometry type values; a value combining several types matches
        /// no case and takes the default branch, which builds line, area and point styles together.
        /// </summary>
        private static VectorLayerDefinition MakeDefaultStyle(int geometricType, MgColor defaultColor)
        {
            VectorLayerDefinition vld = null;
            switch (geometricType)
            {
                case FdoGeometryType.Point:
                    vld = MakeDefaultStyleForPoint(defaultColor);
                    break;
                case FdoGeometryType.Curve:
                    vld = MakeDefaultStyleForCurve(defaultColor);
                    break;
                case FdoGeometryType.Surface:
                    vld = MakeDefaultStyleForSurface(defaultColor);
                    break;
                case FdoGeometryType.Solid:
                    System.Diagnostics.Debugger.Break();
                    break;
                default:
                    vld = MakeDefaultStyleForMultiGeometry(defaultColor);
                    break;
            }
            return vld;
        }
        /// <summary>
        /// One area rule with a solid fill in the given color over a fixed background, outlined by
        /// a zero-thickness solid stroke in a fixed color.
        /// </summary>
        private static VectorLayerDefinition MakeDefaultStyleForSurface(MgColor defaultColor)
        {
            Fill fill = new Fill();
            fill.FillPattern = "Solid";
            fill.ForegroundColor = defaultColor.Color;
            fill.BackgroundColor = "FF000000";
            Stroke stroke = new Stroke();
            stroke.LineStyle = "Solid";
            stroke.Thickness = "0.0";
            stroke.Color = "FF000000";
            stroke.Unit = LengthUnit.Centimeters;
            AreaSymbolizationFill area = new AreaSymbolizationFill();
            area.Fill = fill;
            area.Stroke = stroke;

            AreaRule areaRule = new AreaRule();
            areaRule.AreaSymbolization2D = area;
            areaRule.LegendLabel = "";

            VectorScaleRange vsRange = new VectorScaleRange();
            AreaTypeStyle areaTypeStyle = new AreaTypeStyle();
            areaTypeStyle.AreaRules = new AreaRuleCollection();
            areaTypeStyle.AreaRules.Add(areaRule);
            vsRange.FeatureTypeStyles = new FeatureTypeStyleCollection();
            vsRange.FeatureTypeStyles.Add(areaTypeStyle);

            VectorLayerDefinition vld = new VectorLayerDefinition();
            vld.VectorScaleRanges = new VectorScaleRangeCollection();
            vld.VectorScaleRanges.Add(vsRange);
            return vld;
        }
        /// <summary>
        /// A 0.3 by 0.3 centimetre square mark sized in device units, filled with the given color,
        /// with text display and overposting turned off.
        /// </summary>
        private static VectorLayerDefinition MakeDefaultStyleForPoint(MgColor defaultColor)
        {
            Fill fill = new Fill();
            fill.FillPattern = "Solid";
            fill.ForegroundColor = defaultColor.Color;
            fill.BackgroundColor = "FF000000";

            Stroke stroke = new Stroke();
            stroke.LineStyle = "Solid";
            stroke.Thickness = "0.0";
            stroke.Color = "FF000000";
            stroke.Unit = LengthUnit.Centimeters;

            MarkSymbol ms = new MarkSymbol();
            ms.Unit = LengthUnit.Centimeters;
            ms.SizeContext = SizeContext.DeviceUnits;
            ms.SizeX = "0.3";
            ms.SizeY = "0.3";
            ms.Rotation = "0";
            ms.Shape = Shape.Square;
            ms.Fill = fill;
            ms.Edge = stroke;

            PointSymbolization2D pointSym = new PointSymbolization2D();
            pointSym.Symbol = ms;

            PointRule pointRule = new PointRule();
            pointRule.LegendLabel = "";
            pointRule.PointSymbolization2D = pointSym;

            PointTypeStyle pts = new PointTypeStyle();
            pts.DisplayAsText = false;
            pts.AllowOverpost = false;
            pts.PointRules = new PointRuleCollection();
            pts.PointRules.Add(pointRule);

            VectorScaleRange vsRange = new VectorScaleRange();
            vsRange.FeatureTypeStyles = new FeatureTypeStyleCollection();
            vsRange.FeatureTypeStyles.Add(pts);

            VectorLayerDefinition vld = new VectorLayerDefinition();
            vld.VectorScaleRanges = new VectorScaleRangeCollection();
            vld.VectorScaleRanges.Add(vsRange);
            return vld;
        }
        /// <summary>
        /// One scale range holding three feature type styles in the order line, area, point, each
        /// using the given color for its stroke or fill, so mixed classes draw every geometry kind.
        /// Because the line style comes first, ChangeSurfaceLayerStyle leaves these layers
        /// untouched.
        /// </summary>
        private static VectorLayerDefinition MakeDefaultStyleForMultiGeometry(MgColor defaultColor)
        {
            Stroke stroke = new Stroke();
            stroke.LineStyle = "Solid";
            stroke.Thickness = "0.0";
            stroke.Color = defaultColor.Color;
            stroke.Unit = LengthUnit.Centimeters;
            LineRule lineRule = new LineRule();
            lineRule.LineSymbolization2Ds = new StrokeCollection();
            lineRule.LineSymbolization2Ds.Add(stroke);
            lineRule.Filter = "";

            LineTypeStyle lineTypeStyle = new LineTypeStyle();
            lineTypeStyle.LineRules = new LineRuleCollection();
            lineTypeStyle.LineRules.Add(lineRule);

            // Polygon style
            Fill fill = new Fill();
            fill.FillPattern = "Solid";
            fill.ForegroundColor = defaultColor.Color;
            fill.BackgroundColor = "FF000000";
            Stroke stroke2 = new Stroke();
            stroke2.LineStyle = "Solid";
            stroke2.Thickness = "0.0";
            stroke2.Color = "FF000000";
            stroke2.Unit = LengthUnit.Centimeters;

            AreaSymbolizationFill areaSymFill = new AreaSymbolizationFill();
            areaSymFill.Fill = fill;
            areaSymFill.Stroke = stroke2;

            AreaRule areaRule = new AreaRule();
            areaRule.AreaSymbolization2D = areaSymFill;
            areaRule.LegendLabel = "";

            AreaTypeStyle areaTypeStyle = new AreaTypeStyle();
            areaTypeStyle.AreaRules = new AreaRuleCollection();
            areaTypeStyle.AreaRules.Add(areaRule);

            Fill fill2 = new Fill();
            fill2.FillPattern = "Solid";
            fill2.ForegroundColor = defaultColor.Color;
            fill2.BackgroundColor = "FF000000";
            Stroke stroke3 = new Stroke();
            stroke3.LineStyle = "Solid";
            stroke3.Thickness = "0.0";
            stroke3.Color = "FF000000";
            stroke3.Unit = LengthUnit.Centimeters;

            MarkSymbol ms = new MarkSymbol();
            ms.Unit = LengthUnit.Centimeters;
            ms.SizeContext = SizeContext.DeviceUnits;
            ms.SizeX = "0.3";
            ms.SizeY = "0.3";
            ms.Rotation = "0";
            ms.Shape = Shape.Square;
            ms.Fill = fill2;
            ms.Edge = stroke3;

            PointSymbolization2D pointSym = new PointSymbolization2D();
            pointSym.Symbol = ms;

            PointRule pointRule = new PointRule();
            pointRule.LegendLabel = "";
            pointRule.PointSymbolization2D = pointSym;

            PointTypeStyle pts = new PointTypeStyle();
            pts.DisplayAsText = false;
            pts.AllowOverpost = false;
            pts.PointRules = new PointRuleCollection();
            pts.PointRules.Add(pointRule);

            VectorScaleRange vsRange = new VectorScaleRange();
            vsRange.FeatureTypeStyles = new FeatureTypeStyleCollection();
            vsRange.FeatureTypeStyles.Add(lineTypeStyle);
            vsRange.FeatureTypeStyles.Add(areaTypeStyle);
            vsRange.FeatureTypeStyles.Add(pts);

            VectorLayerDefinition vld = new VectorLayerDefinition();
            vld.VectorScaleRanges = new VectorScaleRangeCollection();
            vld.VectorScaleRanges.Add(vsRange);
            return vld;
        }
        /// <summary>
        /// A single line rule with an empty filter and a zero-thickness solid stroke in the given
        /// color.
        /// </summary>
        private static VectorLayerDefinition MakeDefaultStyleForCurve(MgColor defaultColor)
        {
            Stroke stroke = new Stroke();
            stroke.LineStyle = "Solid";
            stroke.Thickness = "0.0";
            stroke.Color = defaultColor.Color;
            stroke.Unit = LengthUnit.Centimeters;
            LineRule lineRule = new LineRule();
            lineRule.LineSymbolization2Ds = new StrokeCollection();
            lineRule.LineSymbolization2Ds.Add(stroke);
            lineRule.Filter = "";

            LineTypeStyle lineTypeStyle = new LineTypeStyle();
            lineTypeStyle.LineRules = new LineRuleCollection();
            lineTypeStyle.LineRules.Add(lineRule);

            VectorScaleRange vsRange = new VectorScaleRange();
            vsRange.FeatureTypeStyles = new FeatureTypeStyleCollection();
            vsRange.FeatureTypeStyles.Add(lineTypeStyle);

            VectorLayerDefinition vld = new VectorLayerDefinition();
            vld.VectorScaleRanges = new VectorScaleRangeCollection();
            vld.VectorScaleRanges.Add(vsRange);
            return vld;
        }

        /// <summary>
        /// Color counters shared by both GetColor overloads for the whole process: each call for a
        /// geometry type returns the current value, then advances that counter by _delta and forces
        /// its top byte to FF, so the colors handed out depend on how many layers were styled
        /// before.
        /// </summary>
        private static uint _polygonColor = 0xfffbaf5a;
        private static uint _pointColor = 0xfffff467;
        private static uint _curveColor = 0x0fff8000;
        private static uint _delta = 0x00208040;
        /// <summary>
        /// Example for the first point call: col is 0xFFFFF467, the OR leaves it and the AND sets
        /// the top byte to A0, returning A0FFF467. The counter becomes 0xFFFFF467 + 0x00208040,
        /// which wraps in the default unchecked context to 0x002074A7, and the OR turns it into
        /// 0xFF2074A7. Mixed geometry types share the polygon counter.
        /// </summary>
        public static string GetColor(int geometricType)
        {
            uint col = 0;
            switch (geometricType)
            {
                case FdoGeometryType.Point:
                    col = _pointColor; _pointColor += _delta; _pointColor |= 0xff000000;
                    break;
                case FdoGeometryType.Curve:
                    col = _curveColor; _curveColor += _delta; _curveColor |= 0xff000000;
                    break;
                case FdoGeometryType.Surface:
                    col = _polygonColor; _polygonColor += _delta; _polygonColor |= 0xff000000;
                    break;
                case FdoGeometryType.Solid:
                    System.Diagnostics.Debugger.Break();
                    break;
                default:
                    col = _polygonColor; _polygonColor += _delta; _polygonColor |= 0xff000000;
                    break;
            }
            // The OR-then-AND pair forces the top byte to exactly A0 whatever the counter held, so
            // the curve start 0x0FFF8000 is returned as A0FF8000.
            col |= 0xa0000000;
            col &= 0xa0ffffff;
            return col.ToString("X");
        }

        /// <summary>
        /// With transparent set, the same OR-then-AND pattern forces the top byte to exactly 80;
        /// without it the counter value is returned unchanged. ToString("X") gives uppercase hex
        /// without leading zeros.
        /// </summary>
        public static string GetColor(int geometricType, bool transparent)
        {
            uint col = 0;
            switch (geometricType)
            {
                case FdoGeometryType.Point:
                    col = _pointColor; _pointColor += _delta; _pointColor |= 0xff000000;
                    break;
                case FdoGeometryType.Curve:
                    System.Diagnostics.Debugger.Break();
                    break;
                case FdoGeometryType.Surface:
                    col = _polygonColor; _polygonColor += _delta; _polygonColor |= 0xff000000;
                    break;
                case FdoGeometryType.Solid:
                    System.Diagnostics.Debugger.Break();
                    break;
                default:
                    System.Diagnostics.Debugger.Break();
                    break;
            }
            if (transparent)
            {
                col |= 0x80000000;
                col &= 0x80ffffff;
            }
            return col.ToString("X");
        }

        #endregion
        #region Raster configuration static member

        /// <summary>
        /// Reads the whole file as text; StreamReader honours a byte-order mark and otherwise
        /// decodes UTF-8.
        /// </summary>
        public static string GetRasterConfigXml(string xmlFilePath)
        {
            using (StreamReader sr = new StreamReader(xmlFilePath))
            {
                return sr.ReadToEnd();
            }
        }

        #endregion
        #region Geometry helpers

        /// <summary>
        /// Produces UTF-8 bytes without a byte-order mark; the pass through UTF-16 gives the same
        /// bytes as Encoding.UTF8.GetBytes. The SetResource calls in this class store their XML
        /// this way.
        /// </summary>
        public static byte[] StringToBytes(string buffer)
        {
            byte[] buff = Encoding.Unicode.GetBytes(buffer);
            return Encoding.Convert(Encoding.Unicode, Encoding.UTF8, buff);
        }

        public static string BytesToString(byte[] buffer)
        {
            return Encoding.UTF8.GetString(buffer);
        }

        /// <summary>
        /// Decodes the bytes as UTF-8, echoes the text to the trace listeners and overwrites the
        /// file (append is false) with StreamWriter's default UTF-8 encoding.
        /// </summary>
        public static void SaveXml(string fileName, byte[] buffer)
        {
            string str = BytesToString(buffer);
            System.Diagnostics.Trace.WriteLine(str);
            using (var sw = new StreamWriter(fileName, false))
            {
                sw.Write(str);
            }
        }

        /// <summary>
        /// Parses the text and rewrites it indented by four spaces in UTF-8. A parse or write error
        /// is only written to trace, so the caller receives no exception.
        /// </summary>
        public static void SaveXml(string fileName, string xml)
        {
            try
            {
                XmlReader read = XmlReader.Create(new StringReader(xml));
                XmlDocument doc = new XmlDocument();
                doc.Load(read);
                using (XmlTextWriter writer = new XmlTextWriter(fileName, Encoding.UTF8))
                {
                    writer.Formatting = Formatting.Indented;
                    writer.Indentation = 4;
                    writer.IndentChar = ' ';
                    doc.Save(writer);
                }
                read.Close();
            }
            catch (System.Exception e)
            {
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
        }

        #endregion
        #region FDO Type Conversion

        /// <summary>
        /// Maps the eleven platform data types one to one onto FDO types; any other code throws
        /// InvalidCastException, which CreateFdoFeatureClass lets propagate.
        /// </summary>
        public static DataType ToFdoDataType(int mgPropertyType)
        {
            DataType fdoType;

            switch (mgPropertyType)
            {
                case MgPropertyType.Boolean:
                    fdoType = DataType.DataType_Boolean;
                    break;
                case MgPropertyType.Byte:
                    fdoType = DataType.DataType_Byte;
                    break;
                case MgPropertyType.DateTime:
                    fdoType = DataType.DataType_DateTime;
                    break;
                case MgPropertyType.Single:
                    fdoType = DataType.DataType_Single;
                    break;
                case MgPropertyType.Double:
                    fdoType = DataType.DataType_Double;
                    break;
                case MgPropertyType.Int16:
                    fdoType = DataType.DataType_Int16;
                    break;
                case MgPropertyType.Int32:
                    fdoType = DataType.DataType_Int32;
                    break;
                case MgPropertyType.Int64:
                    fdoType = DataType.DataType_Int64;
                    break;
                case MgPropertyType.String:
                    fdoType = DataType.DataType_String;
                    break;
                case MgPropertyType.Blob:
                    fdoType = DataType.DataType_BLOB;
                    break;
                case MgPropertyType.Clob:
                    fdoType = DataType.DataType_CLOB;
                    break;
                default:
                    System.Diagnostics.Debugger.Break();
                    throw new InvalidCastException();
            }

            return fdoType;
        }

        #endregion

        /// <summary>
        /// Both services are fetched from AcMapServiceFactory on every access rather than cached;
        /// the as cast yields null if the returned service has another type.
        /// </summary>
        public static MgResourceService ResourceService
        {
            get
            {
                MgResourceService resSrvc = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
                return resSrvc;
            }
        }

        public static MgFeatureService FeatureService
        {
            get
            {
                return AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;
            }
        }

        /// <summary>
        /// Reads the resource's XML content and deserializes it with an XmlSerializer for T, so T
        /// must match the document's root element; the provider tests use it with FeatureSource.
        /// </summary>
        public static T GetResource<T>(string strResId)
        {
            MgResourceService resSrvc = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            MgResourceIdentifier fsResId = new MgResourceIdentifier(strResId);
            MgByteReader contentReader = resSrvc.GetResourceContent(fsResId);
            string content = contentReader.ToString();

            XmlSerializer ser = new XmlSerializer(typeof(T));
            return (T)ser.Deserialize(new StringReader(content));
        }

        /// <summary>
        /// A class name without a colon is treated as a feature source extension name and replaced
        /// by that extension's FeatureClass, so Joined over Default:Parcels becomes
        /// Default:Parcels. The result must contain a colon because fcs[1] is read. The class is
        /// then fetched from the vector layer's ResourceId and propName is checked against its
        /// identity properties.
        /// </summary>
        public static bool IsIdentityProperty(string propName, string fc, FeatureSource fs, LayerDefinition layerDef)
        {
            VectorLayerDefinition vectDef = layerDef.BaseLayerDefinition as VectorLayerDefinition;
            if (!fc.Contains(":") && layerDef != null && layerDef.BaseLayerDefinition is VectorLayerDefinition && fs != null)
            {
                foreach (Extension e in fs.Extensions)
                {
                    if (e.Name == fc)
                    {
                        fc = e.FeatureClass;
                        break;
                    }
                }
            }
            char[] separator = { ':' };
            string[] fcs = fc.Split(separator);
            string schema = fcs[0], fcName = fcs[1];
            if (vectDef != null)
            {
                MgClassDefinition classDef = FeatureService.GetClassDefinition(new MgResourceIdentifier(vectDef.ResourceId), schema, fcName);
                if (classDef != null)
                {
                    MgPropertyDefinitionCollection col = classDef.GetIdentityProperties();
                    if (col.Contains(propName))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Any name containing a vertical bar counts as secondary at once. Otherwise, for an
        /// unqualified extension name, a property is secondary when it matches one of that
        /// extension's calculated properties or a FeatureClassProperty of one of its attribute
        /// relates; only the first extension with that name is examined.
        /// </summary>
        public static bool IsSecondaryProperty(string propName, string fc, FeatureSource fs, LayerDefinition layerDef)
        {
            if (propName.Contains("|"))
            {
                return true;
            }
            _ = layerDef.BaseLayerDefinition;
            if (!fc.Contains(":") && layerDef != null && 
                layerDef.BaseLayerDefinition is VectorLayerDefinition && fs != null)
            {
                foreach (Extension e in fs.Extensions)
                {
                    if (e.Name == fc)
                    {
                        if (e.CalculatedPropertys != null)
                        {
                            foreach (CalculatedProperty cp in e.CalculatedPropertys)
                            {
                                if (cp.Name == propName)
                                {
                                    return true;
                                }
                            }
                        }
                        if (e.AttributeRelates != null)
                        {
                            foreach (AttributeRelate ar in e.AttributeRelates)
                            {
                                foreach (RelateProperty rp in ar.RelatePropertys)
                                {
                                    if (rp.FeatureClassProperty == propName)
                                    {
                                        return true;
                                    }
                                }
                            }
                        }
                        break;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Loads and parses the layer's definition resource on each call: a grid definition gives
        /// true, a vector one false, and any other base type also false.
        /// </summary>
        public static bool IsGridLayer(MgLayerBase layer)
        {
            MgResourceIdentifier layerResId = layer.GetLayerDefinition();
            string layerDefStr = ResourceService.GetResourceContent(layerResId).ToString();
            LayerDefinition layerDef = new LayerDefinition(layerDefStr);
            if (layerDef.BaseLayerDefinition is GridLayerDefinition)
            {
                return true;
            }
            else if (layerDef.BaseLayerDefinition is VectorLayerDefinition)
            {
                return false;
            }
            System.Diagnostics.Debugger.Break();
            return false;
        }

        /// <summary>
        /// Uses the working database's Filename and falls back to OriginalFileName when that is
        /// empty; the enhanced style conversion receives this path.
        /// </summary>
        public static string GetWorkingDwg()
        {
            string dwg = HostApplicationServices.WorkingDatabase.Filename;
            if (string.IsNullOrEmpty(dwg))
            {
                dwg = HostApplicationServices.WorkingDatabase.OriginalFileName;
            }
            return dwg;
        }
    }
}
