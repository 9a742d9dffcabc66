// Stand-in for the feature data access library's schema API (OSGeo.FDO.Schema): feature schemas,
// classes, data/geometric/raster properties and their collections.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace OSGeo.FDO.Schema
{
    /// <summary>
    /// Keeps a schema model in memory: a FeatureSchema owns a ClassCollection, each class owns its
    /// Properties and IdentityProperties, and collections built with an owner set the added
    /// element's Parent so that QualifiedName can build "schema:class" from it.
    /// FeatureSchemaCollection.WriteXml walks that tree and writes it through the library's
    /// XmlWriter as xs:schema elements, one element and complex type per class.
    /// </summary>
    public enum DataType
    {
        DataType_Boolean = 0, DataType_Byte = 1, DataType_DateTime = 2, DataType_Decimal = 3, DataType_Double = 4,
        DataType_Int16 = 5, DataType_Int32 = 6, DataType_Int64 = 7, DataType_Single = 8, DataType_String = 9,
        DataType_BLOB = 10, DataType_CLOB = 11
    }

    public enum PropertyType
    {
        PropertyType_DataProperty = 0, PropertyType_ObjectProperty = 1, PropertyType_GeometricProperty = 2,
        PropertyType_AssociationProperty = 3, PropertyType_RasterProperty = 4
    }

    public enum ClassType
    {
        ClassType_Class = 0, ClassType_FeatureClass = 1, ClassType_NetworkClass = 2, ClassType_NetworkLayerClass = 3,
        ClassType_NetworkNodeClass = 4, ClassType_NetworkLinkClass = 5,
        // The names the schema editor (143) gives the first two.
        ClassType_NonFeature = ClassType_Class, ClassType_Feature = ClassType_FeatureClass
    }

    /// <summary>Bit flags of the geometry kinds a geometric property accepts.</summary>
    [Flags]
    public enum GeometricType
    {
        GeometricType_Point = 1, GeometricType_Curve = 2, GeometricType_Surface = 4, GeometricType_Solid = 8,
        GeometricType_All = 15
    }

    public enum SchemaElementState
    {
        SchemaElementState_Added, SchemaElementState_Deleted, SchemaElementState_Detached,
        SchemaElementState_Modified, SchemaElementState_Unchanged
    }

    public abstract class SchemaElement : IDisposable
    {
        protected SchemaElement() { }
        protected SchemaElement(string name, string description) { Name = name; Description = description; }
        public string Name { get; set; }
        public string Description { get; set; }
        public SchemaElement Parent { get; internal set; }
        public SchemaElementState ElementState { get; internal set; } = SchemaElementState.SchemaElementState_Added;
        public virtual string QualifiedName { get { return Parent != null ? Parent.QualifiedName + ":" + Name : Name; } }
        public void Delete() { ElementState = SchemaElementState.SchemaElementState_Deleted; }
        /// <summary>
        /// Dispose does nothing in this stub; in the library, Dispose releases the native object
        /// that the managed class wraps.
        /// </summary>
        public void Dispose() { }
    }

    /// <summary>A named collection of schema elements whose parent is set on Add.</summary>
    public partial class SchemaElementCollectionBase<T> : IEnumerable<T>, IList where T : SchemaElement
    {
        protected readonly List<T> items = new List<T>();
        private readonly SchemaElement owner;
        public SchemaElementCollectionBase(SchemaElement parent) { owner = parent; }
        public int Count { get { return items.Count; } }
        public T this[int index] { get { return items[index]; } }
        public T this[string name] { get { return items.Find(i => i.Name == name); } }
        public int Add(T value) { if (owner != null) value.Parent = owner; items.Add(value); return items.Count - 1; }
        public void AddRange(IEnumerable<T> values) { foreach (T value in values) Add(value); }
        public void Insert(int index, T value) { if (owner != null) value.Parent = owner; items.Insert(index, value); }
        public void Remove(T value) { items.Remove(value); }
        public void RemoveAt(int index) { items.RemoveAt(index); }
        public void Clear() { items.Clear(); }
        public bool Contains(T value) { return items.Contains(value); }
        public bool Contains(string name) { return IndexOf(name) >= 0; }
        public int IndexOf(T value) { return items.IndexOf(value); }
        public int IndexOf(string name) { return items.FindIndex(i => i.Name == name); }
        public T GetItem(int index) { return items[index]; }
        /// <summary>
        /// For a name that is not in the collection, GetItem and the string indexer give null here,
        /// as FindItem does; in the library, GetItem throws for a missing name and only FindItem
        /// gives null.
        /// </summary>
        public T GetItem(string name) { return this[name]; }
        public T FindItem(string name) { return this[name]; }
        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
        object IList.this[int index] { get { return items[index]; } set { items[index] = (T)value; } }
        bool IList.IsReadOnly { get { return false; } }
        bool IList.IsFixedSize { get { return false; } }
        int IList.Add(object value) { return Add((T)value); }
        bool IList.Contains(object value) { return items.Contains(value as T); }
        int IList.IndexOf(object value) { return items.IndexOf(value as T); }
        void IList.Insert(int index, object value) { Insert(index, (T)value); }
        void IList.Remove(object value) { items.Remove(value as T); }
        object ICollection.SyncRoot { get { return items; } }
        bool ICollection.IsSynchronized { get { return false; } }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
    }

    public partial class FeatureSchema : SchemaElement
    {
        public FeatureSchema() { Classes = new ClassCollection(this); }
        public FeatureSchema(string name, string description) : base(name, description) { Classes = new ClassCollection(this); }
        public ClassCollection Classes { get; private set; }
        public override string QualifiedName { get { return Name; } }
        /// <summary>
        /// Here only the schema and its classes go back to Unchanged, and elements marked by Delete
        /// stay in their collections; the library's AcceptChanges removes deleted elements and
        /// resets the state of the whole tree, properties included.
        /// </summary>
        public void AcceptChanges()
        {
            ElementState = SchemaElementState.SchemaElementState_Unchanged;
            foreach (var c in Classes) c.ElementState = SchemaElementState.SchemaElementState_Unchanged;
        }
    }

    public partial class FeatureSchemaCollection : SchemaElementCollectionBase<FeatureSchema>
    {
        public FeatureSchemaCollection(SchemaElement parent) : base(parent) { }

        /// <summary>Writes each schema as an xs:schema: an element and complex type per class, an element per property,
        /// each with its description.</summary>
        public void WriteXml(Common.Xml.XmlWriter writer)
        {
            foreach (var s in this)
            {
                writer.WriteStartElement("xs:schema");
                writer.WriteAttribute("targetNamespace", "http://fdo.osgeo.org/schemas/feature/" + s.Name);
                writer.WriteAttribute("elementFormDefault", "qualified");
                writer.WriteAttribute("attributeFormDefault", "unqualified");
                WriteDocumentation(writer, s.Description);
                foreach (var c in s.Classes)
                {
                    writer.WriteStartElement("xs:element");
                    writer.WriteAttribute("name", c.Name);
                    writer.WriteAttribute("type", s.Name + ":" + c.Name + "Type");
                    writer.WriteAttribute("abstract", c.IsAbstract ? "true" : "false");
                    WriteDocumentation(writer, c.Description);
                    writer.WriteStartElement("xs:key");
                    writer.WriteAttribute("name", c.Name + "Key");
                    foreach (var id in c.IdentityProperties)
                    {
                        writer.WriteStartElement("xs:field");
                        writer.WriteAttribute("xpath", id.Name);
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                    writer.WriteEndElement();
                    writer.WriteStartElement("xs:complexType");
                    writer.WriteAttribute("name", c.Name + "Type");
                    writer.WriteAttribute("abstract", c.IsAbstract ? "true" : "false");
                    // Marks a feature class (empty where it has no geometry), as the reader knows one.
                    if (c is FeatureClass fc) writer.WriteAttribute("fdo:geometryName", fc.GeometryProperty?.Name ?? "");
                    writer.WriteStartElement("xs:sequence");
                    foreach (var p in c.Properties)
                    {
                        writer.WriteStartElement("xs:element");
                        writer.WriteAttribute("name", p.Name);
                        WriteDocumentation(writer, p.Description);
                        if (p is DataPropertyDefinition d)
                        {
                            writer.WriteAttribute("type", "fdo:" + d.DataType.ToString().Substring("DataType_".Length).ToLowerInvariant());
                            writer.WriteAttribute("minOccurs", d.Nullable ? "0" : "1");
                            if (d.Length > 0) writer.WriteAttribute("fdo:length", d.Length.ToString(System.Globalization.CultureInfo.InvariantCulture));
                            if (d.IsAutoGenerated) writer.WriteAttribute("fdo:autogenerated", "true");
                            if (d.ReadOnly) writer.WriteAttribute("fdo:readOnly", "true");
                            if (d.DefaultValue != null) writer.WriteAttribute("default", d.DefaultValue);
                            WriteFdoElement(writer, Connections.SchemaXml.ConstraintXml(d.ValueConstraint));
                        }
                        else if (p is GeometricPropertyDefinition g)
                        {
                            writer.WriteAttribute("type", "gml:AbstractGeometryType");
                            writer.WriteAttribute("fdo:geometricTypes", string.Join(" ", Enum.GetValues(typeof(GeometricType)).Cast<GeometricType>()
                                .Where(t => t != GeometricType.GeometricType_All && (g.GeometryTypes & (int)t) != 0).Select(t => t.ToString().Substring("GeometricType_".Length).ToLowerInvariant())));
                            writer.WriteAttribute("fdo:hasMeasure", g.HasMeasure ? "true" : "false");
                            writer.WriteAttribute("fdo:hasElevation", g.HasElevation ? "true" : "false");
                            if (g.SpatialContextAssociation != null) writer.WriteAttribute("fdo:srsName", g.SpatialContextAssociation);
                        }
                        else if (p is RasterPropertyDefinition r)
                        {
                            writer.WriteAttribute("type", "fdo:RasterPropertyType");
                            writer.WriteAttribute("fdo:defaultImageXSize", r.DefaultImageXSize.ToString(System.Globalization.CultureInfo.InvariantCulture));
                            writer.WriteAttribute("fdo:defaultImageYSize", r.DefaultImageYSize.ToString(System.Globalization.CultureInfo.InvariantCulture));
                            if (r.SpatialContextAssociation != null) writer.WriteAttribute("fdo:srsName", r.SpatialContextAssociation);
                        }
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
        }

        /// <summary>Writes a schema's, class's or property's description as the element's xs:annotation.</summary>
        static void WriteDocumentation(Common.Xml.XmlWriter writer, string description)
        {
            writer.WriteStartElement("xs:annotation");
            writer.WriteStartElement("xs:documentation");
            writer.WriteCharacters(description);
            writer.WriteEndElement();
            writer.WriteEndElement();
        }

        /// <summary>Writes an element (a property's value constraint in the store's form) with its children, named in fdo's namespace.</summary>
        static void WriteFdoElement(Common.Xml.XmlWriter writer, System.Xml.Linq.XElement e)
        {
            if (e == null) return;
            writer.WriteStartElement("fdo:" + e.Name.LocalName);
            foreach (var a in e.Attributes()) writer.WriteAttribute(a.Name.LocalName, a.Value);
            foreach (var c in e.Elements()) WriteFdoElement(writer, c);
            writer.WriteEndElement();
        }
    }

    public class ClassCollection : SchemaElementCollectionBase<ClassDefinition>
    {
        public ClassCollection(SchemaElement parent) : base(parent) { }
    }

    public abstract partial class ClassDefinition : SchemaElement
    {
        protected ClassDefinition() { Init(); }
        protected ClassDefinition(string name, string description) : base(name, description) { Init(); }
        private void Init()
        {
            Properties = new PropertyDefinitionCollection(this);
            IdentityProperties = new DataPropertyDefinitionCollection(this);
        }
        public abstract ClassType ClassType { get; }
        public PropertyDefinitionCollection Properties { get; private set; }
        public DataPropertyDefinitionCollection IdentityProperties { get; private set; }
        public ClassDefinition BaseClass { get; set; }
        public bool IsAbstract { get; set; }
        public bool IsComputed { get; set; }
        public override string QualifiedName { get { return Parent != null ? Parent.Name + ":" + Name : Name; } }

        /// <summary>The properties inherited from the base classes, the farthest base first.</summary>
        public ReadOnlyPropertyDefinitionCollection GetBaseProperties()
        {
            var all = new PropertyDefinitionCollection(null);
            var chain = new List<ClassDefinition>();
            for (var k = BaseClass; k != null; k = k.BaseClass) chain.Insert(0, k);
            foreach (var k in chain) foreach (var p in k.Properties) all.Add(p);
            return new ReadOnlyPropertyDefinitionCollection(all);
        }

        /// <summary>The identity properties of the nearest base class that has some.</summary>
        public ReadOnlyDataPropertyDefinitionCollection BaseIdentityProperties
        {
            get
            {
                var ids = new DataPropertyDefinitionCollection(null);
                for (var k = BaseClass; k != null; k = k.BaseClass)
                    if (k.IdentityProperties.Count > 0) { foreach (var p in k.IdentityProperties) ids.Add(p); break; }
                return new ReadOnlyDataPropertyDefinitionCollection(ids);
            }
        }
    }

    public class ReadOnlyPropertyDefinitionCollection : IEnumerable
    {
        private readonly PropertyDefinitionCollection items;
        public ReadOnlyPropertyDefinitionCollection(PropertyDefinitionCollection items) { this.items = items; }
        public int Count { get { return items.Count; } }
        public PropertyDefinition this[int index] { get { return items[index]; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public class ReadOnlyDataPropertyDefinitionCollection : IEnumerable
    {
        private readonly DataPropertyDefinitionCollection items;
        public ReadOnlyDataPropertyDefinitionCollection(DataPropertyDefinitionCollection items) { this.items = items; }
        public int Count { get { return items.Count; } }
        public DataPropertyDefinition this[int index] { get { return items[index]; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public class Class : ClassDefinition
    {
        public Class() { }
        public Class(string name, string description) : base(name, description) { }
        public override ClassType ClassType { get { return ClassType.ClassType_Class; } }
    }

    public class FeatureClass : ClassDefinition
    {
        public FeatureClass() { }
        public FeatureClass(string name, string description) : base(name, description) { }
        public override ClassType ClassType { get { return ClassType.ClassType_FeatureClass; } }
        public GeometricPropertyDefinition GeometryProperty { get; set; }
    }

    public abstract class PropertyDefinition : SchemaElement
    {
        protected PropertyDefinition() { }
        protected PropertyDefinition(string name, string description) : base(name, description) { }
        public abstract PropertyType PropertyType { get; }
        public bool IsSystem { get; set; }
    }

    public partial class DataPropertyDefinition : PropertyDefinition
    {
        public DataPropertyDefinition() { }
        public DataPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_DataProperty; } }
        public DataType DataType { get; set; } = DataType.DataType_String;
        public int Length { get; set; }
        public int Precision { get; set; }
        public int Scale { get; set; }
        public bool Nullable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool IsAutoGenerated { get; set; }
        public string DefaultValue { get; set; }
    }

    public class GeometricPropertyDefinition : PropertyDefinition
    {
        public GeometricPropertyDefinition() { }
        public GeometricPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_GeometricProperty; } }
        public int GeometryTypes { get; set; } = (int)GeometricType.GeometricType_All;
        public string SpatialContextAssociation { get; set; }
        public bool HasElevation { get; set; }
        public bool HasMeasure { get; set; }
        public bool ReadOnly { get; set; }
    }

    public class RasterPropertyDefinition : PropertyDefinition
    {
        public RasterPropertyDefinition() { }
        public RasterPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_RasterProperty; } }
        public string SpatialContextAssociation { get; set; }
        public bool Nullable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public int DefaultImageXSize { get; set; }
        public int DefaultImageYSize { get; set; }
    }

    public class PropertyDefinitionCollection : SchemaElementCollectionBase<PropertyDefinition>
    {
        public PropertyDefinitionCollection(SchemaElement parent) : base(parent) { }
    }

    /// <summary>The identity properties of a class; they belong to the class's Properties too, so Add does not re-parent.</summary>
    public class DataPropertyDefinitionCollection : SchemaElementCollectionBase<DataPropertyDefinition>
    {
        public DataPropertyDefinitionCollection(SchemaElement parent) : base(null) { }
    }
}
