// Stand-in for the feature data access library's raster file provider (Autodesk.Raster): a read-only
// connection over one raster file or the raster files of a folder (DefaultRasterFileLocation). Given
// the provider's configuration document (its spatial contexts as gml:DerivedCRS, its schemas as
// xs:schema, the files of each class in its SchemaMapping), it answers those; without one, a class
// default:default with a feature per file (FeatId, the file's path, and its Raster property) in the
// spatial context "Default", whose extent is that of the files (an ESRI ASCII grid's from its header).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Geometry;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Connections
{
    public partial interface IConnection
    {
        /// <summary>The provider's configuration document, set before Open.</summary>
        Common.Io.IoStream Configuration { get; set; }
    }

    public partial class IConnectionImp
    {
        public Common.Io.IoStream Configuration { get; set; }

        private bool IsRaster { get { return provider.Name.StartsWith("Autodesk.Raster", StringComparison.OrdinalIgnoreCase); } }
    }

    internal partial class Store
    {
        static readonly XNamespace Gml = "http://www.opengis.net/gml", Fdo = "http://fdo.osgeo.org/schemas";
        static readonly string[] RasterExtensions = { ".asc", ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".bmp", ".gif" };

        /// <summary>The raster files of a location described by the configuration, or by default.</summary>
        public static Store OfRasters(string location, Common.Io.IoStream configuration)
        {
            if (!File.Exists(location) && !Directory.Exists(location))
                throw new Exception("Raster file location '" + location + "' does not exist.");
            var store = new Store(null);
            if (configuration != null && configuration.Length > 0)
            {
                configuration.Reset();
                XElement root = XDocument.Load(configuration.Inner).Root;
                foreach (XElement crs in root.Descendants(Gml + "DerivedCRS"))
                {
                    XElement wkt = crs.Element(Gml + "baseCRS")?.Elements().FirstOrDefault();
                    var corners = crs.Descendants(Gml + "pos").Select(p => p.Value.Split(' ').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray()).ToArray();
                    store.Contexts.Add(new SpatialContextData
                    {
                        Name = (string)crs.Attribute(Gml + "id"), Description = (string)crs.Element(Gml + "remarks"),
                        CoordinateSystem = (string)wkt?.Element(Gml + "srsName"), CoordinateSystemWkt = (string)wkt?.Element(Fdo + "WKT"),
                        XYTolerance = (double?)crs.Descendants(Fdo + "XYTolerance").FirstOrDefault() ?? 0,
                        Extent = corners.Length == 2 ? Envelope(corners[0][0], corners[0][1], corners[1][0], corners[1][1]) : null,
                    });
                }
                foreach (XElement xs in root.Descendants(FeatureSchemaCollection.XsdNs + "schema"))
                    store.Schemas.Add(SchemaXmlReader.Read(xs));
                foreach (XElement type in root.Descendants().Where(e => e.Name.LocalName == "complexType" && e.Parent.Name.LocalName == "SchemaMapping"))
                {
                    ClassDefinition cls = store.FindClass((string)type.Parent.Attribute("name") + ":" + (string)type.Attribute("name"));
                    if (cls == null) continue;
                    string id = Identity(cls).First().Name;
                    foreach (XElement feature in type.Descendants().Where(e => e.Name.LocalName == "Feature"))
                        store.RowsOf(cls).Add(new Dictionary<string, object> { { id, (string)feature.Attribute("name") } });
                }
                return store;
            }
            var files = Directory.Exists(location)
                ? Directory.GetFiles(location).Where(f => RasterExtensions.Contains(System.IO.Path.GetExtension(f).ToLowerInvariant())).OrderBy(f => f).ToArray()
                : new[] { System.IO.Path.GetFullPath(location) };
            var schema = new FeatureSchema("default", "");
            var featureClass = new FeatureClass("default", "");
            var featId = new DataPropertyDefinition("FeatId", "") { DataType = DataType.DataType_String, Length = 256, Nullable = false };
            featureClass.Properties.Add(featId);
            featureClass.IdentityProperties.Add(featId);
            featureClass.Properties.Add(new RasterPropertyDefinition("Raster", "") { SpatialContextAssociation = "Default", Nullable = false });
            schema.Classes.Add(featureClass);
            store.Schemas.Add(schema);
            double[] extent = null;
            foreach (string file in files)
            {
                // Each row holds only FeatId, so the Raster property carries no image data in this
                // stub, unlike the real provider, which returns the file's raster through that
                // property.
                store.RowsOf(featureClass).Add(new Dictionary<string, object> { { "FeatId", file } });
                // Only an ESRI ASCII grid's header yields an extent here; other formats add none,
                // so a folder without .asc files leaves the Default context with no extent,
                // whereas the real provider also reads the georeferencing of its other formats.
                double[] e = GridExtent(file);
                if (e != null)
                    extent = extent == null ? e : new[] { Math.Min(extent[0], e[0]), Math.Min(extent[1], e[1]), Math.Max(extent[2], e[2]), Math.Max(extent[3], e[3]) };
            }
            store.Contexts.Add(new SpatialContextData
            {
                Name = "Default", Description = "", CoordinateSystem = "", CoordinateSystemWkt = "",
                ExtentType = SpatialContextExtentType.SpatialContextExtentType_Static,
                Extent = extent == null ? null : Envelope(extent[0], extent[1], extent[2], extent[3]),
            });
            return store;
        }

        static byte[] Envelope(double minX, double minY, double maxX, double maxY)
        {
            var factory = new FgfGeometryFactory();
            return factory.GetFgf(factory.CreateGeometry(factory.CreateEnvelopeXY(minX, minY, maxX, maxY)));
        }

        /// <summary>An ESRI ASCII grid's extent from its header (ncols, nrows, the lower left corner or
        /// cell centre, cellsize); null for another file.</summary>
        static double[] GridExtent(string file)
        {
            if (!string.Equals(System.IO.Path.GetExtension(file), ".asc", StringComparison.OrdinalIgnoreCase)) return null;
            var header = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase);
            foreach (string line in File.ReadLines(file).Take(6))
            {
                string[] parts = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 2 && double.TryParse(parts[1], NumberStyles.Float, CultureInfo.InvariantCulture, out double value)) header[parts[0]] = value;
            }
            double cell = header["cellsize"], half = header.ContainsKey("xllcenter") ? cell / 2 : 0;
            double x = header.ContainsKey("xllcenter") ? header["xllcenter"] : header["xllcorner"], y = header.ContainsKey("yllcenter") ? header["yllcenter"] : header["yllcorner"];
            return new[] { x - half, y - half, x - half + header["ncols"] * cell, y - half + header["nrows"] * cell };
        }
    }
}
