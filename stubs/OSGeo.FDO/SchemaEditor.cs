// Stand-in for the feature data access library's parts the schema editor (143) uses: object and
// association properties, unique and value constraints, class capabilities, the schema and geometry
// capabilities of a provider, schemas written to and read from XML files (the xs:schema form the
// library's writer gives), the object factory over the handles the add-on hands in, provider name
// tokens, data store listing and the library's exception.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Schema
{
    /// <summary>
    /// Extends the schema model with object and association properties, unique and value
    /// constraints, class capabilities, schema XML files and the provider-facing types.
    /// FeatureSchemaCollection.ReadXml loads a file, and SchemaXmlReader rebuilds each xs:schema
    /// from it into classes, properties, identity properties and geometry properties, in the form
    /// that WriteXml writes. ObjectFactory turns IntPtr handles back into managed objects:
    /// UnmanagedObject allocates a GC handle per object and keeps it in a weak table, and the
    /// Create methods resolve that handle.
    /// </summary>
    public enum OrderType { OrderType_Ascending, OrderType_Descending }
    public enum ObjectType { ObjectType_Value, ObjectType_Collection, ObjectType_OrderedCollection }
    public enum SchemaElementNameType { SchemaElementNameType_Datastore, SchemaElementNameType_Schema, SchemaElementNameType_Class, SchemaElementNameType_Property, SchemaElementNameType_Description }
    public enum PropertyValueConstraintType { PropertyValueConstraintType_Range = 1, PropertyValueConstraintType_List = 2 }

    /// <summary>A property holding objects of a class (a value, a collection or an ordered collection).</summary>
    public class ObjectPropertyDefinition : PropertyDefinition
    {
        public ObjectPropertyDefinition() { }
        public ObjectPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_ObjectProperty; } }
        public ClassDefinition Class { get; set; }
        public DataPropertyDefinition IdentityProperty { get; set; }
        public ObjectType ObjectType { get; set; }
        public OrderType OrderType { get; set; }
    }

    public partial class AssociationPropertyDefinition
    {
        private DataPropertyDefinitionCollection identity, reverseIdentity;
        public ClassDefinition AssociatedClass { get; set; }
        public DataPropertyDefinitionCollection IdentityProperties { get { return identity ?? (identity = new DataPropertyDefinitionCollection(this)); } }
        public DataPropertyDefinitionCollection ReverseIdentityProperties { get { return reverseIdentity ?? (reverseIdentity = new DataPropertyDefinitionCollection(this)); } }
        public string ReverseName { get; set; }
        public string Multiplicity { get; set; } = "m";
        public string ReverseMultiplicity { get; set; } = "0_1";
        public bool LockCascade { get; set; }
        public DeleteRule DeleteRule { get; set; } = DeleteRule.DeleteRule_Break;
        public bool IsReadOnly { get; set; }
    }

    /// <summary>Properties whose values together are unique in a class.</summary>
    public class UniqueConstraint : IDisposable
    {
        public DataPropertyDefinitionCollection Properties { get; } = new DataPropertyDefinitionCollection(null);
        public void Dispose() { }
    }

    public class UniqueConstraintCollection : List<UniqueConstraint>, IDisposable
    {
        public void Dispose() { }
    }

    public abstract class PropertyValueConstraint : IDisposable
    {
        public abstract PropertyValueConstraintType ConstraintType { get; }
        public void Dispose() { }
    }

    /// <summary>The values lie between a minimum and a maximum, each inclusive or not (null: no bound).</summary>
    public class PropertyValueConstraintRange : PropertyValueConstraint
    {
        public PropertyValueConstraintRange() { }
        public PropertyValueConstraintRange(DataValue minValue, DataValue maxValue) { MinValue = minValue; MaxValue = maxValue; }
        public override PropertyValueConstraintType ConstraintType { get { return PropertyValueConstraintType.PropertyValueConstraintType_Range; } }
        public DataValue MinValue { get; set; }
        public DataValue MaxValue { get; set; }
        public bool MinInclusive { get; set; } = true;
        public bool MaxInclusive { get; set; } = true;
    }

    /// <summary>The values are one of a list.</summary>
    public class PropertyValueConstraintList : PropertyValueConstraint
    {
        public override PropertyValueConstraintType ConstraintType { get { return PropertyValueConstraintType.PropertyValueConstraintType_List; } }
        public DataValueCollection ConstraintList { get; } = new DataValueCollection();
    }

    public partial class DataPropertyDefinition
    {
        public PropertyValueConstraint ValueConstraint { get; set; }
    }

    /// <summary>What a class allows: locking, long transactions, and the spatial contexts it keeps.</summary>
    public class ClassCapabilities : IDisposable
    {
        public ClassCapabilities(ClassDefinition parent) { Parent = parent; }
        public ClassDefinition Parent { get; }
        public bool SupportsLocking { get; set; }
        public bool SupportsLongTransactions { get; set; }
        public void Dispose() { }
    }

    public partial class ClassDefinition
    {
        private UniqueConstraintCollection uniqueConstraints;
        public UniqueConstraintCollection UniqueConstraints { get { return uniqueConstraints ?? (uniqueConstraints = new UniqueConstraintCollection()); } }
        public ClassCapabilities Capabilities { get; set; }
    }

    public partial class FeatureSchemaCollection
    {
        /// <summary>The handle that hands this collection over (see ObjectFactory).</summary>
        public IntPtr UnmanagedObject { get { return ObjectFactory.Handle(this); } }

        /// <summary>Writes the schemas into an XML file (an fdo:DataStore document).</summary>
        public void WriteXml(string fileName)
        {
            using (var stream = new Common.Io.IoFileStream(fileName, "w"))
            using (var writer = new Common.Xml.XmlWriter(stream))
                WriteXml(writer);
        }

        public void ReadXml(string fileName) { ReadXml(fileName, new Xml.XmlFlags()); }

        /// <summary>Adds the schemas of an XML file (xs:schema elements in the form WriteXml gives).
        /// A schema of a name already here throws.</summary>
        public void ReadXml(string fileName, Xml.XmlFlags flags)
        {
            XDocument doc;
            try { doc = XDocument.Load(fileName); }
            catch (System.Exception e) { throw new Common.Exception(e.Message); }
            foreach (XElement xs in doc.Descendants(XsdNs + "schema"))
            {
                FeatureSchema schema = SchemaXmlReader.Read(xs);
                if (this[schema.Name] != null)
                    throw new Common.Exception("Schema '" + schema.Name + "' already exists.");
                Add(schema);
            }
        }

        internal static readonly XNamespace XsdNs = "http://www.w3.org/2001/XMLSchema";
    }

    public partial class FeatureSchema
    {
        /// <summary>Writes this schema into an XML file.</summary>
        public void WriteXml(string fileName)
        {
            var one = new FeatureSchemaCollection(null);
            one.Add(this);
            one.WriteXml(fileName);
            Parent = null;
        }
    }

    /// <summary>Reads back the xs:schema form of FeatureSchemaCollection.WriteXml.</summary>
    internal static class SchemaXmlReader
    {
        static readonly XNamespace Xs = FeatureSchemaCollection.XsdNs;
        static readonly XNamespace Fdo = "http://fdo.osgeo.org/schemas";

        public static FeatureSchema Read(XElement xs)
        {
            string ns = (string)xs.Attribute("targetNamespace") ?? "";
            var schema = new FeatureSchema(ns.Substring(ns.LastIndexOf('/') + 1), Documentation(xs));
            foreach (XElement element in xs.Elements(Xs + "element"))
            {
                string name = (string)element.Attribute("name");
                XElement type = xs.Elements(Xs + "complexType").FirstOrDefault(t => (string)t.Attribute("name") == name + "Type");
                var properties = type == null ? new List<XElement>() : type.Descendants(Xs + "element").ToList();
                string geometryName = (string)type?.Attribute(Fdo + "geometryName");
                bool feature = geometryName != null || properties.Any(p => (string)p.Attribute("type") == "gml:AbstractGeometryType");
                ClassDefinition cls = feature ? (ClassDefinition)new FeatureClass(name, Documentation(element)) : new Class(name, Documentation(element));
                cls.IsAbstract = (string)element.Attribute("abstract") == "true";
                foreach (XElement p in properties)
                    cls.Properties.Add(ReadProperty(p));
                foreach (XElement field in element.Descendants(Xs + "field"))
                    if (cls.Properties[(string)field.Attribute("xpath")] is DataPropertyDefinition id)
                        cls.IdentityProperties.Add(id);
                if (cls is FeatureClass fc && geometryName != null)
                    fc.GeometryProperty = cls.Properties[geometryName] as GeometricPropertyDefinition;
                schema.Classes.Add(cls);
            }
            return schema;
        }

        /// <summary>The description an element's xs:annotation holds.</summary>
        static string Documentation(XElement e)
        {
            return (string)e.Element(Xs + "annotation")?.Element(Xs + "documentation") ?? "";
        }

        static PropertyDefinition ReadProperty(XElement p)
        {
            string name = (string)p.Attribute("name"), description = Documentation(p);
            string type = (string)p.Attribute("type") ?? "";
            if (type == "gml:AbstractGeometryType")
            {
                int types = 0;
                foreach (string t in ((string)p.Attribute(Fdo + "geometricTypes") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                    types |= (int)Enum.Parse(typeof(GeometricType), "GeometricType_" + t, true);
                return new GeometricPropertyDefinition(name, description)
                {
                    GeometryTypes = types,
                    HasMeasure = (string)p.Attribute(Fdo + "hasMeasure") == "true",
                    HasElevation = (string)p.Attribute(Fdo + "hasElevation") == "true",
                    SpatialContextAssociation = (string)p.Attribute(Fdo + "srsName"),
                };
            }
            if (type == "fdo:RasterPropertyType")
                return new RasterPropertyDefinition(name, description)
                {
                    DefaultImageXSize = (int?)p.Attribute(Fdo + "defaultImageXSize") ?? 0,
                    DefaultImageYSize = (int?)p.Attribute(Fdo + "defaultImageYSize") ?? 0,
                    SpatialContextAssociation = (string)p.Attribute(Fdo + "srsName"),
                };
            return new DataPropertyDefinition(name, description)
            {
                DataType = (DataType)Enum.Parse(typeof(DataType), "DataType_" + type.Substring(type.IndexOf(':') + 1), true),
                Nullable = (string)p.Attribute("minOccurs") == "0",
                Length = (int?)p.Attribute(Fdo + "length") ?? 0,
                IsAutoGenerated = (string)p.Attribute(Fdo + "autogenerated") == "true",
                ReadOnly = (string)p.Attribute(Fdo + "readOnly") == "true",
                DefaultValue = (string)p.Attribute("default"),
                ValueConstraint = Connections.SchemaXml.ConstraintOf(p, Fdo),
            };
        }
    }
}

namespace OSGeo.FDO.Expression
{
    public class DataValueCollection : List<DataValue>, IDisposable
    {
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Xml
{
    /// <summary>How strictly XML is read.</summary>
    public class XmlFlags : IDisposable
    {
        public enum ErrorLevel { ErrorLevel_High, ErrorLevel_Normal, ErrorLevel_Low, ErrorLevel_VeryLow }
        public ErrorLevel Errorlevel { get; set; } = ErrorLevel.ErrorLevel_Normal;
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Common
{
    /// <summary>The library's exception.</summary>
    public class Exception : System.Exception
    {
        public Exception() { }
        public Exception(string message) : base(message) { }
        public Exception(string message, System.Exception inner) : base(message, inner) { }
    }
}

namespace OSGeo.FDO.Common.Io
{
    /// <summary>A file as a stream ("r" reads, "w" writes it anew).</summary>
    public class IoFileStream : IoStream
    {
        private readonly FileStream stream;
        public IoFileStream(string fileName, string accessModes)
        {
            // Here, any mode containing "w" creates the file anew, and every other mode opens it
            // read-only; the library takes fopen-style access modes, so modes such as append or
            // read-write are not honoured by this stub.
            stream = accessModes.Contains("w") ? new FileStream(fileName, FileMode.Create) : new FileStream(fileName, FileMode.Open, FileAccess.Read);
        }
        internal override Stream Inner { get { return stream; } }
        public override void Close() { stream.Dispose(); }
    }
}

namespace OSGeo.FDO.Common.Io
{
    /// <summary>A text file written line by line.</summary>
    public class IoTextWriter : IDisposable
    {
        private readonly StreamWriter writer;
        public IoTextWriter(string fileName) { writer = new StreamWriter(fileName); }
        public void Write(string text) { writer.Write(text); }
        public void WriteLine(string text) { writer.WriteLine(text); }
        public void Close() { writer.Dispose(); }
        public void Dispose() { Close(); }
    }
}

namespace OSGeo.FDO.Common.Xml
{
    /// <summary>An XML document read from a file.</summary>
    public class XmlReader : IDisposable
    {
        public XmlReader(string fileName) { Document = XDocument.Load(fileName); }
        internal XDocument Document { get; }
        public void Dispose() { }
    }

    public partial class XmlWriter
    {
        /// <summary>Writes the document into a file.</summary>
        public XmlWriter(string fileName, bool defaultRoot) : this(new Io.IoFileStream(fileName, "w"), defaultRoot) { ownsStream = true; }
        private readonly bool ownsStream;
        partial void CloseStream() { if (ownsStream) stream.Close(); }
    }
}

namespace OSGeo.FDO.Commands.Schema
{
    public partial class PhysicalSchemaMappingCollection
    {
        public IntPtr UnmanagedObject { get { return ObjectFactory.Handle(this); } }

        /// <summary>The mapping of that provider (any version) and schema; null when there is none.</summary>
        public PhysicalSchemaMapping GetItem(string providerName, string schemaName)
        {
            string local = new ClientServices.ProviderNameTokens(providerName).GetLocalName();
            foreach (PhysicalSchemaMapping m in this)
                if (m.Name == schemaName && new ClientServices.ProviderNameTokens(m.Provider).GetLocalName() == local)
                    return m;
            return null;
        }
    }
}

namespace OSGeo.FDO.Commands.DataStore
{
    public interface IDataStoreReader : IDisposable
    {
        bool ReadNext();
        string GetName();
        string GetDescription();
        bool GetIsFdoEnabled();
        void Close();
    }

    public interface IListDataStores : ICommand
    {
        bool IncludeNonFdoEnabledDatastores { get; set; }
        IDataStoreReader Execute();
    }
}

namespace OSGeo.FDO.Connections.Capabilities
{
    public partial interface IConnectionCapabilities
    {
        bool SupportsLocking();
    }

    internal partial class ConnectionCapabilitiesImp
    {
        public bool SupportsLocking() { return false; }
    }

    /// <summary>What a provider's schemas may hold.</summary>
    public partial interface ISchemaCapabilities : IDisposable
    {
        ClassType[] ClassTypes { get; }
        DataType[] DataTypes { get; }
        bool SupportsInheritance { get; }
        bool SupportsObjectProperties { get; }
        bool SupportsAssociationProperties { get; }
        bool SupportsAutoIdGeneration { get; }
        bool SupportsSchemaOverrides { get; }
        bool SupportsSchemaModification { get; }
        bool SupportsInclusiveValueRangeConstraints { get; }
        bool SupportsExclusiveValueRangeConstraints { get; }
        bool SupportsValueConstraintsList { get; }
        bool SupportsNullValueConstraints { get; }
        bool SupportsUniqueValueConstraints { get; }
        bool SupportsCompositeUniqueValueConstraints { get; }
        long get_MaximumDataValueLength(DataType dataType);
        int get_NameSizeLimit(SchemaElementNameType nameType);
    }

    /// <summary>What a provider's geometries may be.</summary>
    public partial interface IGeometryCapabilities : IDisposable
    {
        Common.GeometryType[] GeometryTypes { get; }
        int Dimensionalities { get; }
    }

    /// <summary>The file provider's schemas: classes and feature classes of every data type, one schema,
    /// auto-generated whole-number ids, no inheritance, object or association properties, no value
    /// constraints but not-null; its geometries: the simple kinds in XY with Z and M.</summary>
    internal partial class FileProviderCapabilities
    {
        public ClassType[] ClassTypes { get { return new[] { ClassType.ClassType_Class, ClassType.ClassType_FeatureClass }; } }
        public DataType[] DataTypes { get { return (DataType[])Enum.GetValues(typeof(DataType)); } }
        public bool SupportsInheritance { get { return false; } }
        public bool SupportsObjectProperties { get { return false; } }
        public bool SupportsAssociationProperties { get { return false; } }
        public bool SupportsAutoIdGeneration { get { return true; } }
        public bool SupportsSchemaOverrides { get { return false; } }
        public bool SupportsSchemaModification { get { return true; } }
        public bool SupportsInclusiveValueRangeConstraints { get { return false; } }
        public bool SupportsExclusiveValueRangeConstraints { get { return false; } }
        public bool SupportsValueConstraintsList { get { return false; } }
        public bool SupportsNullValueConstraints { get { return true; } }
        public bool SupportsUniqueValueConstraints { get { return false; } }
        public bool SupportsCompositeUniqueValueConstraints { get { return false; } }
        public long get_MaximumDataValueLength(DataType dataType) { return dataType == DataType.DataType_String ? 255 : 0; }
        public int get_NameSizeLimit(SchemaElementNameType nameType) { return 255; }
        public Common.GeometryType[] GeometryTypes
        {
            get
            {
                return new[] { Common.GeometryType.GeometryType_Point, Common.GeometryType.GeometryType_LineString, Common.GeometryType.GeometryType_Polygon,
                    Common.GeometryType.GeometryType_MultiPoint, Common.GeometryType.GeometryType_MultiLineString, Common.GeometryType.GeometryType_MultiPolygon };
            }
        }
        public int Dimensionalities { get { return (int)(Geometry.Dimensionality.Dimensionality_Z | Geometry.Dimensionality.Dimensionality_M); } }
    }
}

namespace OSGeo.FDO.ClientServices
{
    /// <summary>A provider name's parts: company.name.major.minor (e.g. OSGeo.SDF.3.6).</summary>
    public class ProviderNameTokens : IDisposable
    {
        private readonly string[] tokens;
        public ProviderNameTokens(string name) { tokens = (name ?? "").Split('.'); }
        public string[] GetNameTokens() { return tokens.TakeWhile(t => !t.All(char.IsDigit) || t.Length == 0).ToArray(); }
        public string GetLocalName() { string[] n = GetNameTokens(); return n.Length > 1 ? n[1] : n.FirstOrDefault() ?? ""; }
        public void Dispose() { }
    }
}

namespace OSGeo.FDO
{
    /// <summary>
    /// Makes the library's objects from the handles the add-on's native side hands over: here a handle
    /// is a GC handle of the object (IntPtr.Zero stands for none), as the objects' UnmanagedObject give.
    /// </summary>
    public static class ObjectFactory
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<object, object> handles =
            new System.Runtime.CompilerServices.ConditionalWeakTable<object, object>();

        internal static IntPtr Handle(object target)
        {
            return (IntPtr)handles.GetValue(target, t => GCHandle.ToIntPtr(GCHandle.Alloc(t)));
        }

        private static T Target<T>(IntPtr handle) where T : class
        {
            return handle == IntPtr.Zero ? null : (T)GCHandle.FromIntPtr(handle).Target;
        }

        /// <summary>
        /// autoDispose is ignored here, and ptr must be a handle from an UnmanagedObject in this
        /// process; in the library, the factory wraps a native object, and autoDispose says whether
        /// the wrapper releases it.
        /// </summary>
        public static FeatureSchemaCollection CreateFeatureSchemaCollection(IntPtr ptr, bool autoDispose) { return Target<FeatureSchemaCollection>(ptr); }
        public static Commands.Schema.PhysicalSchemaMappingCollection CreatePhysicalSchemaMappingCollection(IntPtr ptr, bool autoDispose) { return Target<Commands.Schema.PhysicalSchemaMappingCollection>(ptr); }
        public static Connections.Capabilities.IConnectionCapabilities CreateIConnectionCapabilities(IntPtr ptr, bool autoDispose) { return Target<Connections.Capabilities.IConnectionCapabilities>(ptr); }
        public static Connections.Capabilities.ISchemaCapabilities CreateISchemaCapabilities(IntPtr ptr, bool autoDispose) { return Target<Connections.Capabilities.ISchemaCapabilities>(ptr); }
        public static Connections.Capabilities.IGeometryCapabilities CreateIGeometryCapabilities(IntPtr ptr, bool autoDispose) { return Target<Connections.Capabilities.IGeometryCapabilities>(ptr); }
    }
}
