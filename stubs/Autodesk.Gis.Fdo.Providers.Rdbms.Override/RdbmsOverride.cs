// Stand-in for the map add-on's Oracle and SQL Server providers' schema overrides
// (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle, .SQLServer): the RDBMS overrides of the feature data
// library stand-in with each server's table settings (owner, tablespace; file groups, text in row).
// The servers themselves are not here.


namespace Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle
{
    public class OvPhysicalSchemaMapping : global::OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping
    {
        public OvPhysicalSchemaMapping() : base("Autodesk.Oracle.3.6", "http://www.autodesk.com/isd/fdo/OracleProvider") { }
        public OvPhysicalSchemaMapping(string name) : this() { Name = name; }
        /// <summary>
        /// The autoDelete argument is ignored in this stub; in the FDO managed wrappers it decides
        /// whether the native object is released when the wrapper is disposed.
        /// </summary>
        public OvPhysicalSchemaMapping(global::OSGeo.FDO.Commands.Schema.PhysicalSchemaMapping mapping, bool autoDelete) : base(mapping, "Autodesk.Oracle.3.6", "http://www.autodesk.com/isd/fdo/OracleProvider") { }
        public new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<OvClassDefinition> Classes { get { return new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<OvClassDefinition>(ClassList, c => c.Name); } }
    }

    public class OvClassDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition
    {
        public OvClassDefinition() { }
        public OvClassDefinition(string name) : base(name) { }
        public new OvTable Table { get { return (OvTable)TableBase; } set { TableBase = value; } }
        public new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<IOvPropertyDefinition> Properties { get { return new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<IOvPropertyDefinition>(PropertyList, p => p.Name); } }
    }

    public interface IOvPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyDefinition { }
    public interface IOvPropertyMappingDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyMappingDefinition { }

    public class OvTable : global::OSGeo.FDO.Providers.Rdbms.Override.OvTable
    {
        public OvTable(string name) : base(name) { }
        public string Database { get; set; }
        public string Owner { get; set; }
        public string Tablespace { get; set; }
    }

    public class OvColumn : global::OSGeo.FDO.Providers.Rdbms.Override.OvColumn
    {
        public OvColumn(string name) : base(name) { }
    }

    public class OvGeometricColumn : global::OSGeo.FDO.Providers.Rdbms.Override.OvGeometricColumn
    {
        public OvGeometricColumn(string name) : base(name) { }
    }

    public class OvDataPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvDataPropertyDefinition, IOvPropertyDefinition
    {
        public OvDataPropertyDefinition(string name) : base(name) { }
        public new OvColumn Column { get { return (OvColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvGeometricPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvGeometricPropertyDefinition, IOvPropertyDefinition
    {
        public OvGeometricPropertyDefinition(string name) : base(name) { }
        public new OvGeometricColumn Column { get { return (OvGeometricColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvObjectPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvObjectPropertyDefinition, IOvPropertyDefinition
    {
        public OvObjectPropertyDefinition(string name) : base(name) { }
        public new IOvPropertyMappingDefinition MappingDefinition { get { return (IOvPropertyMappingDefinition)base.MappingDefinition; } set { base.MappingDefinition = value; } }
    }

    public class OvPropertyMappingSingle : global::OSGeo.FDO.Providers.Rdbms.Override.OvPropertyMappingSingle, IOvPropertyMappingDefinition { }
    public class OvPropertyMappingConcrete : global::OSGeo.FDO.Providers.Rdbms.Override.OvPropertyMappingConcrete, IOvPropertyMappingDefinition { }
}


namespace Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer
{
    public enum OvTextInRowOption { Unspecified, InRow, NotInRow }

    public class OvPhysicalSchemaMapping : global::OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping
    {
        public OvPhysicalSchemaMapping() : base("Autodesk.SqlServer.3.6", "http://www.autodesk.com/isd/fdo/SQLServerProvider") { }
        public OvPhysicalSchemaMapping(string name) : this() { Name = name; }
        /// <summary>
        /// As with the Oracle mapping, autoDelete is ignored here, whereas the FDO managed wrappers
        /// use it to decide whether the native object is released on disposal.
        /// </summary>
        public OvPhysicalSchemaMapping(global::OSGeo.FDO.Commands.Schema.PhysicalSchemaMapping mapping, bool autoDelete) : base(mapping, "Autodesk.SqlServer.3.6", "http://www.autodesk.com/isd/fdo/SQLServerProvider") { }
        public new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<OvClassDefinition> Classes { get { return new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<OvClassDefinition>(ClassList, c => c.Name); } }
    }

    public class OvClassDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition
    {
        public OvClassDefinition() { }
        public OvClassDefinition(string name) : base(name) { }
        public new OvTable Table { get { return (OvTable)TableBase; } set { TableBase = value; } }
        public new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<IOvPropertyDefinition> Properties { get { return new global::OSGeo.FDO.Providers.Rdbms.Override.OvCollection<IOvPropertyDefinition>(PropertyList, p => p.Name); } }
    }

    public interface IOvPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyDefinition { }
    public interface IOvPropertyMappingDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyMappingDefinition { }

    public class OvTable : global::OSGeo.FDO.Providers.Rdbms.Override.OvTable
    {
        public OvTable(string name) : base(name) { }
        public string Database { get; set; }
        public string Owner { get; set; }
        public OvTextInRowOption TextInRow { get; set; }
        public string TextFilegroup { get; set; }
        public string TableFilegroup { get; set; }
        public string IndexFilegroup { get; set; }
    }

    public class OvColumn : global::OSGeo.FDO.Providers.Rdbms.Override.OvColumn
    {
        public OvColumn(string name) : base(name) { }
    }

    public class OvGeometricColumn : global::OSGeo.FDO.Providers.Rdbms.Override.OvGeometricColumn
    {
        public OvGeometricColumn(string name) : base(name) { }
    }

    public class OvDataPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvDataPropertyDefinition, IOvPropertyDefinition
    {
        public OvDataPropertyDefinition(string name) : base(name) { }
        public new OvColumn Column { get { return (OvColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvGeometricPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvGeometricPropertyDefinition, IOvPropertyDefinition
    {
        public OvGeometricPropertyDefinition(string name) : base(name) { }
        public new OvGeometricColumn Column { get { return (OvGeometricColumn)base.Column; } set { base.Column = value; } }
    }

    public class OvObjectPropertyDefinition : global::OSGeo.FDO.Providers.Rdbms.Override.OvObjectPropertyDefinition, IOvPropertyDefinition
    {
        public OvObjectPropertyDefinition(string name) : base(name) { }
        public new IOvPropertyMappingDefinition MappingDefinition { get { return (IOvPropertyMappingDefinition)base.MappingDefinition; } set { base.MappingDefinition = value; } }
    }

    public class OvPropertyMappingSingle : global::OSGeo.FDO.Providers.Rdbms.Override.OvPropertyMappingSingle, IOvPropertyMappingDefinition { }
    public class OvPropertyMappingConcrete : global::OSGeo.FDO.Providers.Rdbms.Override.OvPropertyMappingConcrete, IOvPropertyMappingDefinition { }
}

