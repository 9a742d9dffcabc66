/*
 * Builds FDO configuration overrides for raster-file and WMS layers on top of the schemas, schema
 * mappings and spatial contexts held by ConfigDocument. Each public AddOverrideInfo first checks
 * the input, then uses CreateClass and AddClass to put a logical feature class into the first
 * schema. It then adds a matching override class to the single physical schema mapping. Raster
 * files are listed in a location's feature catalogue, while WMS layers are listed under the
 * class's raster definition. Spatial contexts must be added to SpatailContexts before any
 * AddOverrideInfo call, and ToXML then serializes the whole document.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Collections.Generic;
using OSGeo.MapGuide;
using OSGeo.FDO.Xml;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Runtime;
using OSGeo.FDO.Common.Io;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;

using OSGeo.FDO.Geometry;
using Autodesk.Gis.Fdo.Providers.RasterFile.Override;
using OSGeo.FDO.Providers.WMS.Override;

using ClassDefinition = OSGeo.FDO.Schema.ClassDefinition;
using ClassCollection = Autodesk.Gis.Fdo.Providers.RasterFile.Override.ClassCollection;
using PhysicalSchemaMapping = Autodesk.Gis.Fdo.Providers.RasterFile.Override.PhysicalSchemaMapping;

namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// Override document for the raster file provider, whose classes and mapping live in one schema
    /// named "Raster".
    /// </summary>
    public class RasterConfigDocument : ConfigDocument
    {
        #region Constructors
        public RasterConfigDocument()
        {
            // The base default constructor adds no schema, so this becomes Schemas[0], the schema
            // that AddClass and the mapping name below both use.
            FeatureSchema featureSchema = new FeatureSchema("Raster", "");
            Schemas.Add(featureSchema);
        }

        #endregion            

        #region Methods
        /// <summary>
        /// Adds one logical class and its override class for the item, then returns the empty
        /// feature catalogue of a new location that AddRasterFileItem fills.
        /// </summary>
        private RasterFeatureCollection AddClassAndMapping(RasterFileItem rasterItem)
        {
            ClassDefinition fdoClassDefintion = CreateClass(rasterItem);
            
            // AddClass runs before any mapping work, so a duplicate class name throws
            // DuplicateNameException before an override class is added.
            AddClass(fdoClassDefintion);

            PhysicalSchemaMapping rasterSchemaMapping = null;

            // add override schema mapping, one schema at most
            if (SchemaMappings.Count <= 0)
            {
                // AddClass has already ensured at least one schema, so index 0 exists and the
                // mapping takes the schema's name.
                FeatureSchema featureSchema = Schemas[0];

                rasterSchemaMapping = new PhysicalSchemaMapping();
                rasterSchemaMapping.Name = featureSchema.Name;
                SchemaMappings.Add(rasterSchemaMapping);
            }
            else
            {
                // Every later class shares this first mapping; if it is not the raster provider's
                // PhysicalSchemaMapping type, the cast gives null and the next statement throws.
                rasterSchemaMapping = SchemaMappings[0] as PhysicalSchemaMapping;
            }

            

            ClassCollection classCollection = rasterSchemaMapping.Classes;
            Autodesk.Gis.Fdo.Providers.RasterFile.Override.ClassDefinition classDefinition = new Autodesk.Gis.Fdo.Providers.RasterFile.Override.ClassDefinition();
            classDefinition.Name = rasterItem.FeatureClassName;

            classCollection.Add(classDefinition);

            RasterDefinition rasterDefinition = new RasterDefinition();
            // Matches the raster property name "Image" that CreateClass gives the logical class.
            rasterDefinition.Name = "Image";

            classDefinition.RasterDefinition = rasterDefinition;

            RasterLocationCollection locations = rasterDefinition.Locations;

            RasterLocation rasterLocation = new RasterLocation();
            // The location is the item's directory, as set by the RasterFileItem(string)
            // constructor from the full path.
            rasterLocation.Name = rasterItem.Location;

            locations.Add(rasterLocation);

            RasterFeatureCollection rasterCollection = rasterLocation.FeatureCatalogue;

            return rasterCollection;
        }

        private void AddRasterFileItem(RasterFileItem rasterItem, int bandNumber,
            RasterFeatureCollection rasterCollection)
        {
            // Only the file name is kept; the directory comes from the enclosing location.
            string rasterName = Path.GetFileName(rasterItem.Name);

            RasterImageDefinition aImageDefinition = new RasterImageDefinition();
            aImageDefinition.Name = rasterName;
            aImageDefinition.FrameNumber = 1;

            // Without SetPosition the image gets no georeference here, leaving placement to the
            // raster file itself.
            if (rasterItem.HasPosition)
            {
                RasterGeoreferenceLocation georefLocation = new RasterGeoreferenceLocation();
                georefLocation.XInsertionPoint = rasterItem.XInsertionPoint;
                georefLocation.YInsertionPoint = rasterItem.YInsertionPoint;
                georefLocation.XResolution = rasterItem.XResolution; // same to xScaling
                georefLocation.YResolution = rasterItem.YResolution;
                georefLocation.XRotation = rasterItem.XRotation; // same to xSkewing
                georefLocation.YRotation = rasterItem.YRotation;

                aImageDefinition.GeoreferencedLocation = georefLocation;
            }

            RasterBandDefinition aBandDefinition = new RasterBandDefinition();
            aBandDefinition.Name = "RGB";
            // The band number is 1-based: each file in a combined list, like a file on its own,
            // gets band 1.
            aBandDefinition.BandNumber = bandNumber + 1;

            aBandDefinition.Image = aImageDefinition;

            // Create new raster feature definition
            RasterFeatureDefinition aFeatureDefinition = new RasterFeatureDefinition();
            aFeatureDefinition.Name = rasterName;

            RasterBandCollection rasterBands = aFeatureDefinition.Bands;
            rasterBands.Add(aBandDefinition);

            rasterCollection.Add(aFeatureDefinition);
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Adds the raster file override information, either as one combined
        /// feature class or as one feature class per raster file.
        /// </summary>
        public void AddOverrideInfo(List<RasterFileItem> rasters, bool isCombined)
        {
            // verify parameter
            if (rasters == null)
            {
                throw new System.NullReferenceException();
            }

            // IsValid needs at least one spatial context, since each item must name an existing
            // one.
            if (rasters.Count <= 0 || !IsValid)
            {
                throw new ArgumentException("Invalid arguments!");
            }

            if (isCombined)
            {
                // verify the parameter
                RasterFileItem rasterItem = rasters[0];
                // Only the first item is checked in combined mode, and it alone supplies the class
                // name, description, spatial context and location.
                if (!IsValidRasterItem(rasterItem))
                {
                    throw new ArgumentException("Invalid RasterFileItem instance!");
                }

                RasterFeatureCollection rasterCollection = AddClassAndMapping(rasterItem);
                
                for (int i = 0; i < rasters.Count; i++)
                {
                    RasterFileItem rasterFileItem = rasters[i];

                    // Every file, including the first, goes into the first item's location
                    // catalogue; the Location of the other items is not read.
                    AddRasterFileItem(rasterFileItem, 0, rasterCollection);
                }
            }
            else // not combined
            {
                // verify all element of parameter
                for (int i = 0; i < rasters.Count; i++)
                {
                    RasterFileItem rasterItem = rasters[i];
                    // All items are checked before any is added, so an invalid item leaves the
                    // document unchanged. A duplicate class name found later by AddClass still
                    // throws after earlier items were added.
                    if (!IsValidRasterItem(rasterItem))
                    {
                        throw new ArgumentException("Invalid RasterFileItem instance!");
                    }
                }
                for (int i = 0; i < rasters.Count; i++)
                {
                    RasterFileItem rasterItem = rasters[i];

                    // create a feature class definition for each raster layer
                    RasterFeatureCollection rasterCollection = AddClassAndMapping(rasterItem);
                    AddRasterFileItem(rasterItem, 0, rasterCollection);
                }

            }

        }

        /// <summary>
        /// Same as the list overload with one item and isCombined false.
        /// </summary>
        public void AddOverrideInfo(RasterFileItem rasterItem)
        {
            if (rasterItem == null)
            {
                throw new NullReferenceException();
            }

            List<RasterFileItem> rasters = new List<RasterFileItem>();
            rasters.Add(rasterItem);
            AddOverrideInfo(rasters, false);
        }
        #endregion
    }

    /// <summary>
    /// Override document for the WMS provider, whose classes share one schema named "WMSLayers".
    /// </summary>
    public class WmsConfigDocument : ConfigDocument
    {
        #region Public Methods
        public WmsConfigDocument()
        {
            FeatureSchema featureSchema = new FeatureSchema("WMSLayers", "");
            Schemas.Add(featureSchema);
        }

        /// <summary>
        /// The first item defines the class and its raster settings, and every item in the list
        /// becomes one WMS layer of that class.
        /// </summary>
        private void AddClassAndMapping(List<RasterWmsItem> rasterCollection)
        {
            RasterWmsItem firstItem = rasterCollection[0];
            ClassDefinition fdoClassDefintion = CreateClass(firstItem);

            AddClass(fdoClassDefintion);

            OvPhysicalSchemaMapping rasterSchemaMapping = null;

            // add override schema mapping, one schema at most
            if (SchemaMappings.Count <= 0)
            {
                FeatureSchema featureSchema = Schemas[0];

                rasterSchemaMapping = new OvPhysicalSchemaMapping();
                rasterSchemaMapping.Name = featureSchema.Name;
                SchemaMappings.Add(rasterSchemaMapping);
            }
            else
            {
                // As in the raster document, each call adds one more override class to the shared
                // first mapping.
                rasterSchemaMapping = SchemaMappings[0] as OvPhysicalSchemaMapping;
            }
            



            OvClassCollection classCollection = rasterSchemaMapping.Classes;
            OvClassDefinition classDefinition = new OvClassDefinition();
            classDefinition.Name = firstItem.FeatureClassName;

            classCollection.Add(classDefinition);

            OvRasterDefinition rasterDefinition = new OvRasterDefinition();
            rasterDefinition.Name = "Image";
            // The override names the spatial context directly; IsValidRasterItem has already
            // required that it exist in SpatailContexts.
            rasterDefinition.SpatialContextName = firstItem.SpatialContextAssociation;

            classDefinition.RasterDefinition = rasterDefinition;

            OvLayerCollection layerCollection = rasterDefinition.Layers;

            rasterDefinition.Transparent = firstItem.Transparent;
            // Items built with RasterWmsItem(string) skip the default constructor, so for them
            // ImageFormat is null and Transparent is false unless set.
            rasterDefinition.ImageFormat = firstItem.ImageFormat;

            MgColor color = firstItem.BackgroundColor;
            if (null != color)
            {
                // Each channel becomes two uppercase hex digits, so red 255, green 128, blue 0
                // gives "0xFF8000". A null color leaves the background unset.
                rasterDefinition.BackgroundColor = 
                    string.Format("0x{0:X2}{1:X2}{2:X2}",
                        color.Red, color.Green, color.Blue);
            }

            for (int i = 0; i < rasterCollection.Count; i++)
            {
                RasterWmsItem rasterWmsItem = rasterCollection[i];
                OvLayerDefinition newLayer = new OvLayerDefinition();
                newLayer.Name = rasterWmsItem.Name;

                // A layer gets a style element only when a style name is given.
                if (!string.IsNullOrEmpty(rasterWmsItem.WmsStyle))
                {
                    OvStyleDefinition layerStyle = new OvStyleDefinition();
                    layerStyle.Name = rasterWmsItem.WmsStyle;

                    newLayer.Style = layerStyle;
                }

                

                layerCollection.Add(newLayer);
            }
        }

        /// <summary>
        /// Adds the WMS layer override information, either as one combined
        /// feature class or as one feature class per layer.
        /// </summary>
        public void AddOverrideInfo(List<RasterWmsItem> rasters, bool isCombined)
        {
            // verify parameter
            if (rasters == null)
            {
                throw new NullReferenceException();
            }

            if (rasters.Count <= 0 || !IsValid)
            {
                throw new ArgumentException("Invalid arguments!");
            }

            if (isCombined)
            {
                // verify the parameter
                RasterItem rasterItem = rasters[0];
                // In combined mode only the first item is validated. The other items contribute
                // just their Name and WmsStyle as layers.
                if (!IsValidRasterItem(rasterItem))
                {
                    throw new ArgumentException("Invalid RasterWmsItem instance!");
                }

                //create a feature class definition
                AddClassAndMapping(rasters);
            }
            else // not combined
            {
                // verify all element of parameter
                for (int i = 0; i < rasters.Count; i++)
                {
                    RasterWmsItem rasterItem = rasters[i];
                    if (!IsValidRasterItem(rasterItem))
                    {
                        throw new ArgumentException("Invalid RasterWmsItem instance!");
                    }
                }

                // Create a class and mapping for each information of parameter
                for (int i = 0; i < rasters.Count; i++)
                {
                    RasterWmsItem rasterItem = rasters[i];
                    // Wrapping each item in a one-item list gives every layer its own feature
                    // class, named after that item's FeatureClassName.
                    List<RasterWmsItem> temp = new List<RasterWmsItem>();
                    temp.Add(rasterItem);

                    AddClassAndMapping(temp);
                }
            }

        }

        /// <summary>
        /// Adds the override information of a single WMS layer.
        /// </summary>
        public void AddOverrideInfo(RasterWmsItem rasterItem)
        {
            if (rasterItem == null)
            {
                throw new NullReferenceException();
            }

            // Same as the list overload with one item and isCombined false.
            List<RasterWmsItem> rasters = new List<RasterWmsItem>();
            rasters.Add(rasterItem);
            AddOverrideInfo(rasters, false);
        }
        #endregion
    }
}
