// Stand-in for the map server platform API: what the map add-on's engine (MapHost's stand-in) takes
// from the feature service stand-in for its own feature service: a feature source's open provider
// connection, a schema in the provider's form, and a property's value in the provider's form.
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;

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

        /// <summary>A property's value as the feature data library takes it (a geometry's AGF bytes are its FGF).</summary>
        public static ValueExpression Value(MgProperty property)
        {
            object value = property.ObjectValue;
            if (value is MgByteReader) return new GeometryValue(((MgByteReader)value).Bytes);
            if (value is string) return new StringValue((string)value);
            if (value is double) return new DoubleValue((double)value);
            if (value is float) return new SingleValue((float)value);
            if (value is int) return new Int32Value((int)value);
            if (value is long) return new Int64Value((long)value);
            if (value is short) return new Int16Value((short)value);
            if (value is byte) return new ByteValue((byte)value);
            if (value is bool) return new BooleanValue((bool)value);
            if (value is MgDateTime) return new DateTimeValue(((MgDateTime)value).Value);
            var none = new StringValue();
            none.SetNull();
            return none;
        }
    }
}
