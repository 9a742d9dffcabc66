using System;
using System.Data.Common;

namespace Renritor.Data.Provider
{
    public abstract partial class ConnectionIdentifier
    {
        /// <summary>An empty identifier of the database type a drawing's feature data names ("Oracle", "SQLite").</summary>
        public static ConnectionIdentifier Create(string databaseType)
        {
            if (string.Equals(databaseType, "Oracle", StringComparison.OrdinalIgnoreCase))
                return new Oracle();
            if (string.Equals(databaseType, "SQLite", StringComparison.OrdinalIgnoreCase))
                return new SQLite();
            throw new ArgumentException("Unknown database type: " + databaseType, "databaseType");
        }

        /// <summary>A part of a connection string; null when it has none.</summary>
        protected static string Part(string connectionString, string key)
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = connectionString ?? string.Empty };
            object value;
            return builder.TryGetValue(key, out value) ? Convert.ToString(value) : null;
        }
    }
}
