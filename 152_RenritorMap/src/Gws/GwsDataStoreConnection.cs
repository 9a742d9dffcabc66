using Renritor.Data.Provider;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// A data store the drawing's features come from, as their extended data names it. The map service
    /// hands out one instance per data store, so instances compare by reference.
    /// </summary>
    public class GwsDataStoreConnection
    {
        internal GwsDataStoreConnection(ConnectionIdentifier identifier)
        {
            Identifier = identifier;
        }

        public ConnectionIdentifier Identifier { get; private set; }

        internal static string Key(ConnectionIdentifier identifier)
        {
            return identifier.DatabaseType + "|" + identifier.SafeConnectionString;
        }
    }
}
