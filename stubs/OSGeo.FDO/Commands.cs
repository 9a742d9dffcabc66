// Stand-in for the feature data access library's command interfaces (OSGeo.FDO.Commands.*): command
// kinds, property values, select/insert/update/delete, feature readers, schema, data store and
// spatial context commands.
using System;
using System.Collections.Generic;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Commands
{
    public enum CommandType
    {
        CommandType_Select = 0, CommandType_Insert = 1, CommandType_Delete = 2, CommandType_Update = 3,
        CommandType_DescribeSchema = 4, CommandType_DescribeSchemaMapping = 5, CommandType_ApplySchema = 6,
        CommandType_DestroySchema = 7, CommandType_ActivateSpatialContext = 8, CommandType_CreateSpatialContext = 9,
        CommandType_DestroySpatialContext = 10, CommandType_GetSpatialContexts = 11, CommandType_CreateMeasureUnit = 12,
        CommandType_DestroyMeasureUnit = 13, CommandType_GetMeasureUnits = 14, CommandType_SQLCommand = 15,
        CommandType_AcquireLock = 16, CommandType_GetLockInfo = 17, CommandType_GetLockedObjects = 18,
        CommandType_GetLockOwners = 19, CommandType_ReleaseLock = 20, CommandType_ActivateLongTransaction = 21,
        CommandType_CommitLongTransaction = 22, CommandType_CreateLongTransaction = 23, CommandType_GetLongTransactions = 24,
        CommandType_FreezeLongTransaction = 25, CommandType_RollbackLongTransaction = 26,
        CommandType_ActivateLongTransactionCheckpoint = 27, CommandType_CreateLongTransactionCheckpoint = 28,
        CommandType_GetLongTransactionCheckpoints = 29, CommandType_RollbackLongTransactionCheckpoint = 30,
        CommandType_ChangeLongTransactionPrivileges = 31, CommandType_GetLongTransactionPrivileges = 32,
        CommandType_ChangeLongTransactionSetPrivileges = 33, CommandType_GetLongTransactionsInSet = 34,
        CommandType_NetworkShortestPath = 35, CommandType_NetworkAllPaths = 36, CommandType_NetworkReachableNodes = 37,
        CommandType_NetworkReachingNodes = 38, CommandType_NetworkNearestNeighbors = 39, CommandType_NetworkWithinCost = 40,
        CommandType_NetworkTSP = 41, CommandType_ActivateTopologyArea = 42, CommandType_DeactivateTopologyArea = 43,
        CommandType_ActivateTopologyInCommandResult = 44, CommandType_DeactivateTopologyInCommandResults = 45,
        CommandType_SelectAggregates = 46, CommandType_CreateDataStore = 47, CommandType_DestroyDataStore = 48,
        CommandType_ListDataStores = 49, CommandType_GetSchemaNames = 50, CommandType_GetClassNames = 51,
        CommandType_FirstProviderCommand = 52
    }

    public interface ICommand : IDisposable
    {
        Connections.IConnection Connection { get; }
    }

    public interface IFeatureCommand : ICommand
    {
        Identifier FeatureClassName { get; set; }
        void SetFeatureClassName(string value);
        Filter.Filter Filter { get; set; }
        void SetFilter(string filterText);
    }

    public class PropertyValue : IDisposable
    {
        public PropertyValue() { }
        public PropertyValue(string name, ValueExpression value) : this(new Identifier(name), value) { }
        public PropertyValue(Identifier name, ValueExpression value) { Name = name; Value = value; }
        public Identifier Name { get; set; }
        public ValueExpression Value { get; set; }
        public void SetName(string name) { Name = new Identifier(name); }
        public void SetValue(string valueText) { Value = (ValueExpression)Expression.Expression.Parse(valueText); }
        public void Dispose() { }
    }

    public partial class PropertyValueCollection : List<PropertyValue>
    {
        /// <summary>
        /// A name that is not in the collection gives null here. FDO's named indexer throws for a
        /// missing item, and only FindItem returns null there.
        /// </summary>
        public PropertyValue this[string name] { get { return Find(p => p.Name != null && p.Name.Text == name); } }
        public PropertyValue FindItem(string name) { return this[name]; }
    }

    public class IdentifierCollection : List<Identifier>
    {
        /// <summary>
        /// A missing name gives null here as well, where FDO's named lookup throws.
        /// </summary>
        public Identifier this[string name] { get { return Find(p => p.Text == name); } }
    }
}

namespace OSGeo.FDO.Commands.Feature
{
    public interface IReader : IDisposable
    {
        bool ReadNext();
        void Close();
        bool IsNull(string name);
        string GetString(string name);
        bool GetBoolean(string name);
        byte GetByte(string name);
        DateTime GetDateTime(string name);
        double GetDouble(string name);
        short GetInt16(string name);
        int GetInt32(string name);
        long GetInt64(string name);
        float GetSingle(string name);
        byte[] GetGeometry(string name);
    }

    public interface IFeatureReader : IReader
    {
        ClassDefinition GetClassDefinition();
        int GetDepth();
    }

    public interface ISelect : IFeatureCommand
    {
        IdentifierCollection PropertyNames { get; }
        IFeatureReader Execute();
    }

    public interface IInsert : ICommand
    {
        Identifier FeatureClassName { get; set; }
        void SetFeatureClassName(string value);
        PropertyValueCollection PropertyValues { get; }
        IFeatureReader Execute();
    }

    public interface IUpdate : IFeatureCommand
    {
        PropertyValueCollection PropertyValues { get; }
        int Execute();
    }

    public interface IDelete : IFeatureCommand
    {
        int Execute();
    }
}

namespace OSGeo.FDO.Commands.Schema
{
    public partial interface IDescribeSchema : ICommand
    {
        string SchemaName { get; set; }
        FeatureSchemaCollection Execute();
    }

    public interface IApplySchema : ICommand
    {
        FeatureSchema FeatureSchema { get; set; }
        void Execute();
    }

}

namespace OSGeo.FDO.Commands.DataStore
{
    public interface IDataStorePropertyDictionary : Connections.IConnectionPropertyDictionary { }

    public interface ICreateDataStore : ICommand
    {
        IDataStorePropertyDictionary DataStoreProperties { get; }
        void Execute();
    }
}

namespace OSGeo.FDO.Commands.SpatialContext
{
    public enum SpatialContextExtentType { SpatialContextExtentType_Dynamic = 0, SpatialContextExtentType_Static = 1 }

    public interface ICreateSpatialContext : ICommand
    {
        string Name { get; set; }
        string Description { get; set; }
        string CoordinateSystem { get; set; }
        string CoordinateSystemWkt { get; set; }
        SpatialContextExtentType ExtentType { get; set; }
        byte[] Extent { get; set; }
        double XYTolerance { get; set; }
        double ZTolerance { get; set; }
        void Execute();
    }

    public interface IGetSpatialContexts : ICommand
    {
        bool ActiveOnly { get; set; }
        ISpatialContextReader Execute();
    }

    public interface ISpatialContextReader : IDisposable
    {
        bool ReadNext();
        string GetName();
        string GetDescription();
        string GetCoordinateSystem();
        string GetCoordinateSystemWkt();
        SpatialContextExtentType GetExtentType();
        byte[] GetExtent();
        double GetXYTolerance();
        double GetZTolerance();
        bool IsActive();
        void Close();
    }
}
