// Stand-in for the feature data access library's RDBMS schema overrides (OSGeo.FDO.Providers.Rdbms.Override
// and the MySQL and SQL Server Spatial providers' forms of them): a schema's physical mapping of each
// class to a table (its mapping type, table, identity seed) and of each property to a column, a
// geometry column (with its column and content type) or an object property's mapping, kept in memory
// and written as the provider's SchemaMapping.
using System.Collections.Generic;
using System.Linq;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Common.Xml;

namespace OSGeo.FDO.Providers.Rdbms.Override
{
    public enum OvTableMappingType { Default, ConcreteTable, BaseTable, Standard }
    public enum OvGeometricColumnType { Default, Built_In, BLOB, CLOB, String }

    public partial class OvPhysicalSchemaMapping : PhysicalSchemaMapping
    {
        private readonly string provider, xmlNamespace;
        public OvPhysicalSchemaMapping() : this("OSGeo.Rdbms.3.6", "http://fdordbms.osgeo.org/schemas") { }
        protected OvPhysicalSchemaMapping(string provider, string xmlNamespace) { this.provider = provider; this.xmlNamespace = xmlNamespace; }

        /// <summary>The provider's view of a mapping handed over as the base type: the same mapping (its
        /// classes), when it is one.</summary>
        protected OvPhysicalSchemaMapping(PhysicalSchemaMapping mapping, string provider, string xmlNamespace) : this(provider, xmlNamespace)
        {
            Name = mapping.Name;
            if (mapping is OvPhysicalSchemaMapping ov) classes = ov.classes;
        }

        private List<OvClassDefinition> classes = new List<OvClassDefinition>();
        protected List<OvClassDefinition> ClassList { get { return classes; } }
        public OvTableMappingType TableMapping { get; set; }
        public OvCollection<OvClassDefinition> Classes { get { return new OvCollection<OvClassDefinition>(classes, c => c.Name); } }
        public override string Provider { get { return provider; } }
        public override string XmlNamespace { get { return xmlNamespace; } }

        protected override void WriteContent(XmlWriter writer)
        {
            foreach (OvClassDefinition c in classes)
            {
                writer.WriteStartElement("complexType");
                writer.WriteAttribute("name", c.Name + "Type");
                writer.WriteAttribute("tableMapping", c.TableMapping.ToString());
                if (c.Table != null) { writer.WriteStartElement("Table"); writer.WriteAttribute("name", c.Table.Name); writer.WriteEndElement(); }
                foreach (IOvPropertyDefinition p in c.PropertyList)
                {
                    writer.WriteStartElement("element");
                    writer.WriteAttribute("name", p.Name);
                    string column = (p as OvDataPropertyDefinition)?.Column?.Name ?? (p as OvGeometricPropertyDefinition)?.Column?.Name;
                    if (column != null) { writer.WriteStartElement("Column"); writer.WriteAttribute("name", column); writer.WriteEndElement(); }
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
        }
    }

    public partial class OvClassDefinition
    {
        public OvClassDefinition() { }
        public OvClassDefinition(string name) { Name = name; }
        public string Name { get; set; }
        public OvTableMappingType TableMapping { get; set; }
        protected internal OvTable TableBase { get; set; }
        public OvTable Table { get { return TableBase; } set { TableBase = value; } }
        protected internal readonly List<IOvPropertyDefinition> PropertyList = new List<IOvPropertyDefinition>();
        public OvCollection<IOvPropertyDefinition> Properties { get { return new OvCollection<IOvPropertyDefinition>(PropertyList, p => p.Name); } }
        public int IdentitySeed { get; set; } = 1;
        public int IdentityIncrement { get; set; } = 1;
        public bool IdentityIsGloballyUnique { get; set; }
    }

    public interface IOvPropertyDefinition { string Name { get; } }
    public interface IOvPropertyMappingDefinition { string Name { get; set; } }

    /// <summary>A mapping's classes or a class's property overrides as one provider's type (adding one
    /// adds it to the mapping or class).</summary>
    public class OvCollection<T> : IEnumerable<T> where T : class
    {
        private readonly System.Collections.IList items;
        private readonly System.Func<T, string> name;
        public OvCollection(System.Collections.IList items, System.Func<T, string> name) { this.items = items; this.name = name; }
        public int Count { get { return items.Count; } }
        public T this[int index] { get { return (T)items[index]; } }
        public T this[string key] { get { return this.FirstOrDefault(i => name(i) == key); } }
        public int Add(T value) { return items.Add(value); }
        public void Remove(T value) { items.Remove(value); }
        public void Clear() { items.Clear(); }
        public T GetItem(string key) { return this[key]; }
        public IEnumerator<T> GetEnumerator() { foreach (object i in items) yield return (T)i; }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class OvTable
    {
        public OvTable() { }
        public OvTable(string name) { Name = name; }
        public string Name { get; set; }
        public string PKeyName { get; set; }
    }

    public class OvColumn
    {
        public OvColumn() { }
        public OvColumn(string name) { Name = name; }
        public string Name { get; set; }
    }

    public class OvGeometricColumn : OvColumn
    {
        public OvGeometricColumn(string name) : base(name) { }
    }

    public abstract class OvPropertyDefinition : IOvPropertyDefinition
    {
        protected OvPropertyDefinition() { }
        protected OvPropertyDefinition(string name) { Name = name; }
        public string Name { get; set; }
    }

    public class OvDataPropertyDefinition : OvPropertyDefinition
    {
        public OvDataPropertyDefinition(string name) : base(name) { }
        public OvColumn Column { get; set; }
    }

    public class OvGeometricPropertyDefinition : OvPropertyDefinition
    {
        public OvGeometricPropertyDefinition(string name) : base(name) { }
        public OvGeometricColumn Column { get; set; }
        public OvGeometricColumnType GeometricColumnType { get; set; }
        public OvGeometricContentType GeometricContentType { get; set; }
    }

    public class OvObjectPropertyDefinition : OvPropertyDefinition
    {
        public OvObjectPropertyDefinition(string name) : base(name) { }
        public IOvPropertyMappingDefinition MappingDefinition { get; set; }
    }

    /// <summary>An object property's values in the class's own table, columns named with a prefix.</summary>
    public class OvPropertyMappingSingle : IOvPropertyMappingDefinition
    {
        public string Name { get; set; }
        public string Prefix { get; set; }
    }

    /// <summary>An object property's values in a table of their own.</summary>
    public class OvPropertyMappingConcrete : IOvPropertyMappingDefinition
    {
        public string Name { get; set; }
    }
}

namespace OSGeo.FDO.Providers.Rdbms.Override.MySQL
{
    public enum OvStorageEngineType { Unknown, Default, MyISAM, ISAM, InnoDB, Set_BDB, Merge, Memory, FEDERATED, Archive, CSV, Example, NDB_Clustered }

    public class OvPhysicalSchemaMapping : Rdbms.Override.OvPhysicalSchemaMapping
    {
        public OvPhysicalSchemaMapping() : base("OSGeo.MySQL.3.6", "http://fdomysql.osgeo.org/schemas") { }
        public OvPhysicalSchemaMapping(string name) : this() { Name = name; }
        /// <summary>
        /// autoDelete is ignored in this stub; in the library it decides whether disposing the
        /// wrapper releases the wrapped unmanaged mapping.
        /// </summary>
        public OvPhysicalSchemaMapping(Commands.Schema.PhysicalSchemaMapping mapping, bool autoDelete) : base(mapping, "OSGeo.MySQL.3.6", "http://fdomysql.osgeo.org/schemas") { }
        public new Rdbms.Override.OvCollection<OvClassDefinition> Classes { get { return new Rdbms.Override.OvCollection<OvClassDefinition>(ClassList, c => c.Name); } }
    }

    public class OvClassDefinition : Rdbms.Override.OvClassDefinition
    {
        public OvClassDefinition() { }
        public OvClassDefinition(string name) : base(name) { }
        public new OvTable Table { get { return (OvTable)TableBase; } set { TableBase = value; } }
        public new Rdbms.Override.OvCollection<IOvPropertyDefinition> Properties { get { return new Rdbms.Override.OvCollection<IOvPropertyDefinition>(PropertyList, p => p.Name); } }
    }

    public interface IOvPropertyDefinition : Rdbms.Override.IOvPropertyDefinition { }
    public interface IOvPropertyMappingDefinition : Rdbms.Override.IOvPropertyMappingDefinition { }

    public class OvTable : Rdbms.Override.OvTable
    {
        public OvTable(string name) : base(name) { }
        public string Database { get; set; }
        public string DataDirectory { get; set; }
        public string IndexDirectory { get; set; }
        public OvStorageEngineType StorageEngine { get; set; }
    }

    public class OvColumn : Rdbms.Override.OvColumn
    {
        public OvColumn(string name) : base(name) { }
    }

    public class OvGeometricColumn : Rdbms.Override.OvGeometricColumn
    {
        public OvGeometricColumn(string name) : base(name) { }
    }

    public class OvDataPropertyDefinition : Rdbms.Override.OvDataPropertyDefinition, IOvPropertyDefinition
    {
        public OvDataPropertyDefinition(string name) : base(name) { }
        public new OvColumn Column { get { return (OvColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvGeometricPropertyDefinition : Rdbms.Override.OvGeometricPropertyDefinition, IOvPropertyDefinition
    {
        public OvGeometricPropertyDefinition(string name) : base(name) { }
        public new OvGeometricColumn Column { get { return (OvGeometricColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvObjectPropertyDefinition : Rdbms.Override.OvObjectPropertyDefinition, IOvPropertyDefinition
    {
        public OvObjectPropertyDefinition(string name) : base(name) { }
        public new IOvPropertyMappingDefinition MappingDefinition { get { return (IOvPropertyMappingDefinition)base.MappingDefinition; } set { base.MappingDefinition = value; } }
    }

    public class OvPropertyMappingSingle : Rdbms.Override.OvPropertyMappingSingle, IOvPropertyMappingDefinition { }
    public class OvPropertyMappingConcrete : Rdbms.Override.OvPropertyMappingConcrete, IOvPropertyMappingDefinition { }
}

namespace OSGeo.FDO.Providers.Rdbms.Override.SQLServerSpatial
{
    public class OvPhysicalSchemaMapping : Rdbms.Override.OvPhysicalSchemaMapping
    {
        /// <summary>
        /// As with the MySQL form, autoDelete is ignored here, unlike the library, where it decides
        /// whether disposing the wrapper releases the unmanaged object.
        /// </summary>
        public OvPhysicalSchemaMapping(Commands.Schema.PhysicalSchemaMapping mapping, bool autoDelete) : base(mapping, "OSGeo.SQLServerSpatial.3.6", "http://fdosqlserver.osgeo.org/schemas") { }
    }
}
