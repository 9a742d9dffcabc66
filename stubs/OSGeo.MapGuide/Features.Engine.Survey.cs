// Stand-in for the map server platform API: what the map add-on's engine (MapHost's stand-in) takes
// from the feature service stand-in for its own feature service: a feature source's open provider
// connection, a schema in the provider's form, and a reader over features the engine inserted.
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Connections;

namespace OSGeo.MapGuide
{
    public static class MgFeatureSourceConnection
    {
        /// <summary>The open connection the feature source's document describes.</summary>
        public static IConnection Open(MgResourceIdentifier resource)
        {
            return MgFeatureService.Connect(resource);
        }

        public static MgClassDefinition ToMg(OSGeo.FDO.Schema.ClassDefinition cls)
        {
            return SchemaConversion.ToMg(cls);
        }

        public static OSGeo.FDO.Schema.FeatureSchema ToFdo(MgFeatureSchema schema)
        {
            return SchemaConversion.ToFdo(schema);
        }

        /// <summary>A reader over the provider reader's features; closing it closes the connection.</summary>
        public static MgFeatureReader Reader(IConnection connection, IFeatureReader reader)
        {
            return new MgFeatureReader(connection, reader, SchemaConversion.ToMg(reader.GetClassDefinition()));
        }
    }
}
