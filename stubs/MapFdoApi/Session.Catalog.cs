// Stand-in for the map add-on's older managed data API: what the catalog's map-session storage (059) reads of a
// drawing's map project: each data connection's provider and connection string.
namespace Autodesk.Gis.Map.Workspace
{
    public static class FdoConnectionInfo
    {
        public static string GetProviderName(this FdoConnection connection) { return connection.DataConnection.ProviderName; }

        public static string GetConnectionString(this FdoConnection connection) { return connection.DataConnection.ConnectionString; }
    }
}
