// Stand-in for the feature data access library's provider schema overrides (OSGeo.FDO.Providers.WMS.Override,
// OSGeo.FDO.Providers.Rdbms.Override, .ODBC): the WMS provider's raster layers and the ODBC provider's
// tables and columns, written into configuration documents.
using System.Collections.Generic;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Common.Xml;

namespace OSGeo.FDO.Providers.WMS.Override
{
    public class OvPhysicalSchemaMapping : PhysicalSchemaMapping
    {
        public OvClassCollection Classes { get; } = new OvClassCollection();
        public override string Provider { get { return "OSGeo.WMS.3.6"; } }
        public override string XmlNamespace { get { return "http://fdowms.osgeo.org/schemas"; } }
        protected override void WriteContent(XmlWriter writer) { foreach (var c in Classes) c.WriteXml(writer); }
    }

    public class OvClassCollection : List<OvClassDefinition> { }
    public class OvLayerCollection : List<OvLayerDefinition> { }

    public class OvClassDefinition
    {
        public string Name { get; set; }
        public OvRasterDefinition RasterDefinition { get; set; }

        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("complexType");
            writer.WriteAttribute("name", Name + "Type");
            if (RasterDefinition != null) RasterDefinition.WriteXml(writer);
            writer.WriteEndElement();
        }
    }

    public class OvRasterDefinition
    {
        public string Name { get; set; }
        public string SpatialContextName { get; set; }
        public bool Transparent { get; set; }
        public string ImageFormat { get; set; }
        public string BackgroundColor { get; set; }
        public OvLayerCollection Layers { get; } = new OvLayerCollection();

        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("RasterDefinition");
            writer.WriteAttribute("name", Name);
            writer.WriteElement("Format", ImageFormat);
            writer.WriteElement("Transparent", Transparent ? "true" : "false");
            if (BackgroundColor != null) writer.WriteElement("BackgroundColor", BackgroundColor);
            // The tile cache, time and elevation settings are always written as these fixed
            // values, because this stub has no properties for them; the library's WMS raster
            // definition lets each of them be set.
            writer.WriteElement("UseTileCache", "false");
            writer.WriteElement("Time", "current");
            writer.WriteElement("Elevation", "0");
            writer.WriteElement("SpatialContext", SpatialContextName);
            foreach (var l in Layers)
            {
                writer.WriteStartElement("Layer");
                writer.WriteAttribute("name", l.Name);
                if (l.Style != null)
                {
                    writer.WriteStartElement("Style");
                    writer.WriteAttribute("name", l.Style.Name);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }
    }

    public class OvLayerDefinition
    {
        public string Name { get; set; }
        public OvStyleDefinition Style { get; set; }
    }

    public class OvStyleDefinition
    {
        public string Name { get; set; }
    }
}

namespace OSGeo.FDO.Providers.Rdbms.Override
{
    public enum OvGeometricContentType
    {
        OvGeometricContentType_Default, OvGeometricContentType_OrdinatesSeparateColumns, OvGeometricContentType_Geometry,
        // The RDBMS providers' contents of a geometry column, as the schema editor (143) names them.
        Default = OvGeometricContentType_Default, Built_In, AGF, AGF_Text, WKB, WKT
    }
}

namespace OSGeo.FDO.Providers.Rdbms.Override.ODBC
{
    public class OvPhysicalSchemaMapping : PhysicalSchemaMapping
    {
        public OvClassCollection Classes { get; } = new OvClassCollection();
        public override string Provider { get { return "OSGeo.ODBC.3.6"; } }
        public override string XmlNamespace { get { return "http://fdoodbc.osgeo.org/schemas"; } }
        protected override void WriteContent(XmlWriter writer) { foreach (var c in Classes) c.WriteXml(writer); }
    }

    public class OvClassCollection : List<OvClassDefinition> { }
    public class OvPropertyDefinitionCollection : List<OvPropertyDefinition> { }

    public class OvClassDefinition
    {
        public OvClassDefinition(string name) { Name = name; }
        public string Name { get; set; }
        public OvTable Table { get; set; }
        public OvPropertyDefinitionCollection Properties { get; } = new OvPropertyDefinitionCollection();

        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("complexType");
            writer.WriteAttribute("name", Name + "Type");
            if (Table != null)
            {
                writer.WriteStartElement("Table");
                writer.WriteAttribute("name", Table.Name);
                writer.WriteEndElement();
            }
            foreach (var p in Properties) p.WriteXml(writer);
            writer.WriteEndElement();
        }
    }

    public class OvTable
    {
        public OvTable(string name) { Name = name; }
        public string Name { get; set; }
    }

    public class OvColumn
    {
        public OvColumn(string name) { Name = name; }
        public string Name { get; set; }
    }

    public abstract class OvPropertyDefinition
    {
        protected OvPropertyDefinition(string name) { Name = name; }
        public string Name { get; set; }
        internal abstract void WriteXml(XmlWriter writer);
    }

    public class OvDataPropertyDefinition : OvPropertyDefinition
    {
        public OvDataPropertyDefinition(string name) : base(name) { }
        public OvColumn Column { get; set; }

        internal override void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("element");
            writer.WriteAttribute("name", Name);
            if (Column != null)
            {
                writer.WriteStartElement("Column");
                writer.WriteAttribute("name", Column.Name);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }
    }

    public class OvGeometricPropertyDefinition : OvPropertyDefinition
    {
        public OvGeometricPropertyDefinition(string name) : base(name) { }
        public OvGeometricContentType GeometricContentType { get; set; }
        public string XColumnName { get; set; }
        public string YColumnName { get; set; }
        public string ZColumnName { get; set; }

        internal override void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("element");
            writer.WriteAttribute("name", Name);
            writer.WriteAttribute("geometricContentType", GeometricContentType == OvGeometricContentType.OvGeometricContentType_OrdinatesSeparateColumns ? "ordinatesSeparateColumns" : "default");
            writer.WriteAttribute("xColumnName", XColumnName);
            writer.WriteAttribute("yColumnName", YColumnName);
            if (ZColumnName != null) writer.WriteAttribute("zColumnName", ZColumnName);
            writer.WriteEndElement();
        }
    }
}
