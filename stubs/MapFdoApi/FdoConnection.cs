// Stand-in for the map add-on's older managed FDO connection API (Autodesk.Gis.Map.FDOConnection): a
// connection to one of a project's data connections, its commands (apply coordinate system, schema,
// spatial context) over the feature data library (stubs/OSGeo.FDO), and the schema element types
// with the add-on's names.
using System;
using System.Collections.Generic;
using Autodesk.Gis.Map.Workspace;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.Map.FDOConnection
{
    public enum CommandType { CommandType_ApplyCoordinateSystem, CommandType_ApplySchema, CommandType_ApplySpatialContext }

    public class FdoException : Exception
    {
        public FdoException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>A connection to a data connection of a project (found by the project's task id and the connection's name).</summary>
    public class FDOConnection
    {
        internal IConnection Connection;

        public void Connect(int taskId, string connectionName)
        {
            MgProject project;
            lock (MgProject.All) project = MgProject.All.Find(p => p.TaskId == taskId);
            FdoConnection data = project == null ? null : project.Connections.Find(c => c.Name == connectionName);
            if (data == null)
                throw new FdoException("No connection '" + connectionName + "' in project " + taskId + ".", null);
            Connection = FeatureAccessManager.GetConnectionManager().CreateConnection(data.DataConnection.ProviderName);
            Connection.ConnectionString = data.DataConnection.ConnectionString;
            FdoConnection = new FdoCommandFactory(this);
        }

        public FdoCommandFactory FdoConnection { get; private set; }

        public void Open() { Connection.Open(); }

        public void Disconnect() { Connection.Close(); }
    }

    public class FdoCommandFactory
    {
        private readonly FDOConnection owner;
        internal FdoCommandFactory(FDOConnection owner) { this.owner = owner; }

        public object CreateCommand(CommandType type)
        {
            switch (type)
            {
                case CommandType.CommandType_ApplyCoordinateSystem: return new FdoApplyCoordinateSystemCommand();
                case CommandType.CommandType_ApplySchema: return new FdoApplySchemaCommand(owner);
                default: return new FdoApplySpatialContextCommand(owner);
            }
        }
    }

    /// <summary>The coordinate system a named schema's geometry is given in.</summary>
    public class FdoApplyCoordinateSystemCommand
    {
        public string Name { get; private set; }
        public string CoordinateSystemWkt { get; private set; }
        public int IfExist { get; private set; }
        public void SetName(string name) { Name = name; }
        public void SetCoordinateSystemWkt(string wkt) { CoordinateSystemWkt = wkt; }
        public void SetIfExist(int ifExist) { IfExist = ifExist; }
    }

    /// <summary>Applies its feature schema to the data store.</summary>
    public class FdoApplySchemaCommand
    {
        private readonly FDOConnection owner;
        internal FdoApplySchemaCommand(FDOConnection owner) { this.owner = owner; }

        public FeatureSchema FeatureSchema { get; } = new FeatureSchema("", "");

        public void Execute()
        {
            try
            {
                var apply = (IApplySchema)owner.Connection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_ApplySchema);
                apply.FeatureSchema = FeatureSchema;
                apply.Execute();
            }
            catch (Exception e)
            {
                throw new FdoException(e.Message, e);
            }
        }
    }

    public enum clsFDOSpatialContextExtentType { Dynamic = 0, Static = 1 }

    public class SpatialContextInfo
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public string CoordinateSystemWkt { get; private set; }
        public void SetCoordinateSystemWkt(string wkt) { CoordinateSystemWkt = wkt; }
        public clsFDOSpatialContextExtentType ExtentType { get; set; }
        public double XYTolerance { get; set; }
        public double ZTolerance { get; set; }
        public byte[] Extent { get; set; }
    }

    /// <summary>Creates a spatial context in the data store.</summary>
    public class FdoApplySpatialContextCommand
    {
        private readonly FDOConnection owner;
        internal FdoApplySpatialContextCommand(FDOConnection owner) { this.owner = owner; }

        public bool IsDefaultSpatialContext { get; set; }

        public void ApplySpatialContext(SpatialContextInfo info)
        {
            var create = (ICreateSpatialContext)owner.Connection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_CreateSpatialContext);
            create.Name = info.Name;
            create.Description = info.Description;
            create.CoordinateSystemWkt = info.CoordinateSystemWkt;
            create.ExtentType = (SpatialContextExtentType)info.ExtentType;
            create.Extent = info.Extent;
            create.XYTolerance = info.XYTolerance;
            create.ZTolerance = info.ZTolerance;
            create.Execute();
        }
    }

    /// <summary>A data property whose type is given by the add-on's type names.</summary>
    public class FdoDataPropertyDefinition : DataPropertyDefinition
    {
        public FdoDataPropertyDefinition(string name, string description) : base(name, description) { }

        public new DataPropertyDefinitionType DataType
        {
            // The getter always reports a string type. The setter ignores the value it is given
            // and stores DataType_String in the base, whereas a data property keeps the type it is
            // given.
            get { return DataPropertyDefinitionType.DataPropertyType_String; }
            set { base.DataType = OSGeo.FDO.Schema.DataType.DataType_String; }
        }

        public bool IsReadOnly { get { return ReadOnly; } set { ReadOnly = value; } }
    }

    public class FdoGeometricPropertyDefinition : GeometricPropertyDefinition
    {
        public FdoGeometricPropertyDefinition(string name, string description) : base(name, description) { }
    }

    public class FdoAssociationPropertyDefinition : PropertyDefinition
    {
        public FdoAssociationPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_AssociationProperty; } }
    }

    /// <summary>A feature class; its auxiliary properties are kept by name.</summary>
    public class FdoClassDefinition : FeatureClass
    {
        public FdoClassDefinition(string name, string description) : base(name, description) { }
        public readonly List<string> AuxProperties = new List<string>();
        public void AddAuxProperty(string name, string description) { AuxProperties.Add(name); }
    }

    public class FdoClassCollection : List<ClassDefinition> { }
}
