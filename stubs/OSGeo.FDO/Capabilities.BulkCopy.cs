// Stand-in for the feature data access library (FDO), the pieces the bulk copy program (075) uses
// beside the rest of this stand-in: the connection's command, schema and geometry capabilities (what
// the file provider here does: one schema of any name; lines, no arcs), long transactions (which the
// file provider does not support), and the raster, large-object and stream types its reader names.
using System;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Common;

namespace OSGeo.FDO.Connections.Capabilities
{
    public partial interface IConnectionCapabilities
    {
        bool SupportsLongTransactions();
    }

    internal partial class ConnectionCapabilitiesImp
    {
        public bool SupportsLongTransactions() { return false; }
    }

    public interface ICommandCapabilities : IDisposable
    {
        int[] Commands { get; }
    }

    public partial interface ISchemaCapabilities : IDisposable
    {
        bool SupportsMultipleSchemas { get; }
        string ReservedCharactersForName { get; }
    }

    public partial interface IGeometryCapabilities : IDisposable
    {
        GeometryComponentType[] GeometryComponentTypes { get; }
    }

    internal partial class FileProviderCapabilities : ICommandCapabilities, ISchemaCapabilities, IGeometryCapabilities
    {
        public int[] Commands
        {
            get
            {
                return new[]
                {
                    (int)CommandType.CommandType_Select, (int)CommandType.CommandType_Insert, (int)CommandType.CommandType_Update,
                    (int)CommandType.CommandType_Delete, (int)CommandType.CommandType_DescribeSchema, (int)CommandType.CommandType_ApplySchema,
                    (int)CommandType.CommandType_CreateSpatialContext, (int)CommandType.CommandType_GetSpatialContexts,
                    (int)CommandType.CommandType_CreateDataStore
                };
            }
        }

        public bool SupportsMultipleSchemas { get { return false; } }

        public string ReservedCharactersForName { get { return ".:"; } }

        public GeometryComponentType[] GeometryComponentTypes
        {
            get { return new[] { GeometryComponentType.GeometryComponentType_LinearRing, GeometryComponentType.GeometryComponentType_LineStringSegment }; }
        }

        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Connections
{
    public partial interface IConnection
    {
        Capabilities.ICommandCapabilities CommandCapabilities { get; }
        Capabilities.ISchemaCapabilities SchemaCapabilities { get; }
        Capabilities.IGeometryCapabilities GeometryCapabilities { get; }
    }

    public partial class IConnectionImp
    {
        /// <summary>
        /// Each provider here, raster and Renritor included, reports the same file-provider
        /// capabilities. In FDO each provider reports its own commands, schema rules and geometry
        /// types.
        /// </summary>
        public Capabilities.ICommandCapabilities CommandCapabilities { get { return new Capabilities.FileProviderCapabilities(); } }
        public Capabilities.ISchemaCapabilities SchemaCapabilities { get { return new Capabilities.FileProviderCapabilities { ShapeFile = IsShp }; } }
        public Capabilities.IGeometryCapabilities GeometryCapabilities { get { return new Capabilities.FileProviderCapabilities(); } }
    }
}

namespace OSGeo.FDO.Commands.LongTransaction
{
    public interface ILongTransactionReader : IDisposable
    {
        bool ReadNext();
        string GetName();
    }

    public interface IGetLongTransactions : ICommand
    {
        ILongTransactionReader Execute();
    }

    public interface IActivateLongTransaction : ICommand
    {
        string Name { get; set; }
        void Execute();
    }
}

namespace OSGeo.FDO.Raster
{
    public interface IRaster : IDisposable { }
}

namespace OSGeo.FDO.Expression
{
    public abstract class LOBValue : DataValue { }
}

namespace OSGeo.FDO.Common
{
    public interface IStreamReader : IDisposable { }
}
