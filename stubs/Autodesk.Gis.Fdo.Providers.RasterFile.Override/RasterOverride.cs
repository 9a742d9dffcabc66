// Stand-in for the raster file provider's schema override API (Autodesk.Gis.Fdo.Providers.RasterFile.Override):
// a schema mapping of raster classes, each with its raster locations (folders), the raster features in
// them, their bands and images with optional georeference; written as the provider's SchemaMapping.
using System.Collections.Generic;
using System.Globalization;
using OSGeo.FDO.Common.Xml;

namespace Autodesk.Gis.Fdo.Providers.RasterFile.Override
{
    /// <summary>
    /// Serialises the mapping as nested XML elements. Each class becomes a complexType element, and
    /// a class with a raster definition holds a RasterDefinition element with its locations.
    /// WriteXml on each location then nests features, bands, each band's optional image and that
    /// image's optional georeference. Integers are written in the invariant culture, and doubles
    /// are written with the round-trip "R" format, so 0.1 is written as "0.1".
    /// </summary>
    public class PhysicalSchemaMapping : OSGeo.FDO.Commands.Schema.PhysicalSchemaMapping
    {
        public ClassCollection Classes { get; } = new ClassCollection();
        public override string Provider { get { return "Autodesk.Raster.3.6"; } }
        public override string XmlNamespace { get { return "http://www.autodesk.com/isd/fdo/RasterFileProvider"; } }

        protected override void WriteContent(XmlWriter writer)
        {
            foreach (var c in Classes)
            {
                writer.WriteStartElement("complexType");
                writer.WriteAttribute("name", c.Name);
                var r = c.RasterDefinition;
                if (r != null)
                {
                    writer.WriteStartElement("RasterDefinition");
                    writer.WriteAttribute("name", r.Name);
                    foreach (var loc in r.Locations) loc.WriteXml(writer);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
        }
    }

    public class ClassCollection : List<ClassDefinition> { }
    public class RasterLocationCollection : List<RasterLocation> { }
    public class RasterFeatureCollection : List<RasterFeatureDefinition> { }
    public class RasterBandCollection : List<RasterBandDefinition> { }

    public class ClassDefinition
    {
        public string Name { get; set; }
        public RasterDefinition RasterDefinition { get; set; }
    }

    public class RasterDefinition
    {
        public string Name { get; set; }
        public RasterLocationCollection Locations { get; } = new RasterLocationCollection();
    }

    /// <summary>A folder of raster files; its features follow as Feature elements.</summary>
    public class RasterLocation
    {
        public string Name { get; set; }
        public RasterFeatureCollection FeatureCatalogue { get; } = new RasterFeatureCollection();

        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("Location");
            writer.WriteAttribute("name", Name);
            foreach (var f in FeatureCatalogue)
            {
                writer.WriteStartElement("Feature");
                writer.WriteAttribute("name", f.Name);
                foreach (var b in f.Bands)
                {
                    writer.WriteStartElement("Band");
                    writer.WriteAttribute("name", b.Name);
                    writer.WriteAttribute("number", b.BandNumber.ToString(CultureInfo.InvariantCulture));
                    if (b.Image != null)
                    {
                        writer.WriteStartElement("Image");
                        writer.WriteAttribute("name", b.Image.Name);
                        writer.WriteAttribute("frame", b.Image.FrameNumber.ToString(CultureInfo.InvariantCulture));
                        var g = b.Image.GeoreferencedLocation;
                        if (g != null)
                        {
                            writer.WriteStartElement("Georeference");
                            writer.WriteElement("InsertionPointX", Num(g.XInsertionPoint));
                            writer.WriteElement("InsertionPointY", Num(g.YInsertionPoint));
                            writer.WriteElement("ResolutionX", Num(g.XResolution));
                            writer.WriteElement("ResolutionY", Num(g.YResolution));
                            writer.WriteElement("RotationX", Num(g.XRotation));
                            writer.WriteElement("RotationY", Num(g.YRotation));
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }

        static string Num(double d) { return d.ToString("R", CultureInfo.InvariantCulture); }
    }

    public class RasterFeatureDefinition
    {
        public string Name { get; set; }
        public RasterBandCollection Bands { get; } = new RasterBandCollection();
    }

    public class RasterBandDefinition
    {
        public string Name { get; set; }
        public int BandNumber { get; set; }
        public RasterImageDefinition Image { get; set; }
    }

    public class RasterImageDefinition
    {
        public string Name { get; set; }
        public int FrameNumber { get; set; }
        public RasterGeoreferenceLocation GeoreferencedLocation { get; set; }
    }

    public class RasterGeoreferenceLocation
    {
        public double XInsertionPoint { get; set; }
        public double YInsertionPoint { get; set; }
        public double XResolution { get; set; }
        public double YResolution { get; set; }
        public double XRotation { get; set; }
        public double YRotation { get; set; }
    }
}
