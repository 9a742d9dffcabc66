using System;
using System.Data;
using System.Security.Cryptography;
using System.Collections.Generic;
using OSGeo.MapGuide;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Xml;
using OSGeo.FDO.Runtime;
using OSGeo.FDO.Common.Io;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Commands.SpatialContext;

using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Providers.WMS.Override;

using OSGeo.FDO.Geometry;

namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// This is a base class. It encapsulates the base class for RasterProvider and WmsProvider.
    /// We can use this class to fetch the data of connection info and to verify this data. Then
    /// we can generate the override information required by FDO.
    /// </summary>
    public class ConfigDocument
    {
        #region Fields
        /// <summary>
        /// When the named constructor is given a non-empty name, that schema becomes index 0, and
        /// AddClass and the override mappings always use index 0.
        /// </summary>
        private FeatureSchemaCollection schemasField = new FeatureSchemaCollection(null);
        private PhysicalSchemaMappingCollection schemaMappingsField = new PhysicalSchemaMappingCollection();
        private List<SpatialContextInfo> spatialContextsField = new List<SpatialContextInfo>();

        protected string defaultSchemaNameField = "DefaultSchema";
        #endregion

        #region Constructors

        /// <summary>
        /// Instantiate a ConfigDocument class.
        /// </summary>
        public ConfigDocument()
        {}

        /// <summary>
        /// Instantiate a ConfigDocument class. Constructor to set the
        /// FeatureClassSchema with the value of parameter defaultSchemaName
        /// </summary>
        /// <param name="defaultSchemaName">The default schema name.</param>
        public ConfigDocument(string defaultSchemaName)
        {
            if (!string.IsNullOrEmpty(defaultSchemaName))
            {
                FeatureSchema schema = new FeatureSchema();
                schema.Name = defaultSchemaName;
                schemasField.Add(schema);
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Virtual accessor for IsValid property.
        /// This function will verify the value of
        /// SpatialContextCollection content.
        /// </summary>
        public virtual bool IsValid
        {
            get
            {
                bool isValid = false;

                // The document counts as valid as soon as at least one spatial context exists;
                // classes and mappings are not checked.
                if ( this.spatialContextsField != null
                    && this.spatialContextsField.Count > 0)
                {
                    isValid = true;
                }

                return isValid;
            }
        }

        /// <summary>
        /// Convert the data to xml string and return bytes of xml string.
        /// </summary>
        public virtual byte[] ToXML()
        {
            // convert FDO data to xml string
            IoMemoryStream memStream = new IoMemoryStream();
            XmlWriter xmlWriter = new XmlWriter(memStream);

            // init mapping
            for (int i = 0; i < spatialContextsField.Count; i++)
            {
                // Spatial contexts have to be written before the schemas and mappings so that the
                // raster properties can refer to them by name.
                XmlSpatialContextWriter spatialContextWriter = new XmlSpatialContextWriter(xmlWriter);

                SpatialContextInfo spatialContextInfo = spatialContextsField[i];
                spatialContextWriter.Name = spatialContextInfo.Name;
                spatialContextWriter.CoordinateSystem = spatialContextInfo.CoordinateSystem;
                spatialContextWriter.CoordinateSystemWkt = spatialContextInfo.CoordinateSystemWkt;
                spatialContextWriter.Description = spatialContextInfo.Description;
                spatialContextWriter.XYTolerance = spatialContextInfo.XYTolerance;
                spatialContextWriter.ZTolerance = spatialContextInfo.ZTolerance;

                spatialContextWriter.ExtentType = (SpatialContextExtentType)spatialContextInfo.ExtentType;

                MgEnvelope extent = spatialContextInfo.Extent;

                FgfGeometryFactory factory = new FgfGeometryFactory();
                // The extent is written as an FGF envelope built from the lower-left and
                // upper-right corners only; a null extent throws here.
                IEnvelope geomEnvelope = factory.CreateEnvelopeXY(
                                               extent.LowerLeftCoordinate.X,
                                               extent.LowerLeftCoordinate.Y,
                                               extent.UpperRightCoordinate.X,
                                               extent.UpperRightCoordinate.Y);

                IGeometry geometry = factory.CreateGeometry(geomEnvelope);
                byte[] fgf = factory.GetFgf(geometry);
                spatialContextWriter.Extent = fgf;

                spatialContextWriter.WriteSpatialContext();
            }

            schemasField.WriteXml(xmlWriter);

            schemaMappingsField.WriteXml(xmlWriter);

            xmlWriter.Close();

            // The stream is rewound so that the read starts at the beginning; without this it
            // would start at the end of the written data.
            memStream.Reset();

            // copy the stream content into a byte array
            byte[] bytes = new byte[memStream.Length];
            // This is a single read of the full length into the buffer, so the returned bytes are
            // the whole document.
            memStream.Read(bytes, (uint)(bytes.Length));

            memStream.Reset();

            return bytes;
        }

        /// <summary>
        /// Property accessor for SchemasField member variable.
        /// Get or Set FeatureSchemaCollection data.
        /// </summary>
        public FeatureSchemaCollection Schemas
        {
            get { return schemasField; }
            set { schemasField = value; }
        }

        /// <summary>
        /// Property accessor for SchemaMappingsField member variable.
        /// Get or Set PhysicalSchemaMappingCollection data.
        /// </summary>
        public PhysicalSchemaMappingCollection SchemaMappings
        {
            get { return schemaMappingsField; }
            set { schemaMappingsField = value; }
        }

        /// <summary>
        /// Property accessor for SpatialContextsField member variable.
        /// Get or Set SpatailContext data.
        /// </summary>
        public List<SpatialContextInfo> SpatailContexts
        {
            get { return spatialContextsField; }
            set { spatialContextsField = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// The method will verify the SpatialContext and return index value of the SpatialContext.
        /// </summary>
        /// <param name="name">The SpatialContext name</param>
        /// <returns>Index value of the SpatialContext, -1 means not find
        /// the SpatialContext in collection.</returns>
        protected int IndexOfSpatailContextCollection(string name)
        {
            int ret = -1;
            for (int i = 0; i < spatialContextsField.Count; i++)
            {
                // Names are matched with an exact, case-sensitive comparison, and the first match
                // wins; a null name throws.
                if (name.Equals(spatialContextsField[i].Name))
                {
                    ret = i;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// The method will verify the SchemasField and return index value of
        /// the schema.
        /// </summary>
        /// <param name="name">The schema name</param>
        /// <returns>Index value of the schema, -1 means not find the schema in
        /// collection.</returns>
        protected int IndexOfSchemaCollection(string name)
        {
            int ret = -1;
            for (int i = 0; i < schemasField.Count; i++)
            {
                if (name.Equals(schemasField[i].Name))
                {
                    ret = i;
                    break;
                }
            }
            return ret;
        }
            
        /// <summary>
        /// Using the parameter rasterItem to construct the ClassDefinition.
        /// Return Classdefinition value.
        /// </summary>
        protected ClassDefinition CreateClass(RasterItem rasterItem)
        {
            ClassDefinition classDefinition = new FeatureClass();
            classDefinition.Name = rasterItem.FeatureClassName;
            classDefinition.Description = rasterItem.Description;

            // Identity.
            DataPropertyDefinition pIdentityPropertyDefinition = new DataPropertyDefinition("Id", "");
            pIdentityPropertyDefinition.DataType = DataType.DataType_String;
            pIdentityPropertyDefinition.Length = 256;
            pIdentityPropertyDefinition.Nullable = false;

            //Geometry.
            RasterPropertyDefinition pRasterDefinition = new RasterPropertyDefinition();
            pRasterDefinition.Name = "Image";

            pRasterDefinition.DefaultImageXSize = 256;
            pRasterDefinition.DefaultImageYSize = 256;
            pRasterDefinition.Nullable = false;
            pRasterDefinition.SpatialContextAssociation = rasterItem.SpatialContextAssociation;

            // Add collection reference.
            DataPropertyDefinitionCollection identityProperties = classDefinition.IdentityProperties;
            PropertyDefinitionCollection ofClassProperties = classDefinition.Properties;

            ofClassProperties.Add(pIdentityPropertyDefinition);
            identityProperties.Add(pIdentityPropertyDefinition);
            ofClassProperties.Add(pRasterDefinition);

            return classDefinition;
        }

        /// <summary>
        /// Add FDO ClassDefinitiontype object into featureSchemaCollection.
        /// </summary>
        protected void AddClass(ClassDefinition fdoClassDefintion)
        {
            // verify parameter
            if (null == fdoClassDefintion)
            {
                throw new NullReferenceException();
            }

            // add feature schema
            FeatureSchema featureSchema;
            // Classes always go into the first schema; if there is none, the default schema name
            // is used to create it.
            if (schemasField.Count <= 0)
            {
                featureSchema = new FeatureSchema(this.defaultSchemaNameField, "");
                schemasField.Add(featureSchema);
            }

            featureSchema = schemasField[0];
            // Class names must be unique within that schema; adding the same feature class name
            // twice throws, including when two raster files share a base file name.
            if (featureSchema.Classes.Contains(fdoClassDefintion.Name))
            {
                throw (new DuplicateNameException("The feature class name is duplicated!"));
            }
            featureSchema.Classes.Add(fdoClassDefintion);
        }

        /// <summary>
        /// Verify the parameter rasterItem
        /// </summary>
        /// <param name="rasterItem">The parameter representing raster layer class.</param>
        /// <returns>Return True means the rasterItem is a valid instance and
        /// its spatial context exists in the collection.</returns>
        protected bool IsValidRasterItem(RasterItem rasterItem)
        {
	        // The item fails if it is itself invalid, if its spatial context is not in this
	        // document, or if its feature class name is empty.
	        if( 
                !rasterItem.IsValid 
                || (
                        !string.IsNullOrEmpty(rasterItem.SpatialContextAssociation) 
                        && IndexOfSpatailContextCollection(rasterItem.SpatialContextAssociation) == -1
                   )
                || (
                        string.IsNullOrEmpty(rasterItem.FeatureClassName) 
                        || IndexOfSpatailContextCollection(rasterItem.SpatialContextAssociation) == -1
                   )

              )
	        {
		        return false;
	        }

	        return true;
        }

        #endregion
    }
}
