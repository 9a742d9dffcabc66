// Stand-in for the feature data access library's connection API (OSGeo.FDO, OSGeo.FDO.ClientServices,
// OSGeo.FDO.Connections): the provider registry, the connection manager and connections with their
// connection properties.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using OSGeo.FDO.Commands;

namespace OSGeo.FDO
{
    public partial interface IConnectionManager
    {
        Connections.IConnection CreateConnection(string providerName);
    }

    public interface IProviderRegistry
    {
        ClientServices.ProviderCollection GetProviders();
    }
}

namespace OSGeo.FDO.ClientServices
{
    public class Provider
    {
        internal Provider(string name, string displayName, string description)
        {
            Name = name; DisplayName = displayName; Description = description;
            Version = "3.6.0.0";
        }
        public string Name { get; private set; }
        public string DisplayName { get; private set; }
        public string Description { get; private set; }
        public string Version { get; private set; }
    }

    public class ProviderCollection : List<Provider> { }

    /// <summary>Hands out the connection manager and the provider registry.</summary>
    public static partial class FeatureAccessManager
    {
        private static readonly Registry registry = new Registry();

        public static IConnectionManager GetConnectionManager() { return registry; }
        public static IProviderRegistry GetProviderRegistry() { return registry; }

        /// <summary>
        /// The providers this stand-in answers to; the first three keep their data in one file (or, for
        /// SHP, in a folder) through the in-memory provider, the raster provider reads raster files, the Renritor provider a document's database.
        /// </summary>
        private partial class Registry : IConnectionManager, IProviderRegistry
        {
            private readonly ProviderCollection providers = new ProviderCollection
            {
                new Provider("OSGeo.SDF.3.6", "OSGeo FDO Provider for SDF", "Read/write access to Autodesk's spatial database format, a file-based geodatabase."),
                new Provider("OSGeo.SHP.3.6", "OSGeo FDO Provider for SHP", "Read/write access to spatial and attribute data in an ESRI SHP file."),
                new Provider("OSGeo.SQLite.3.6", "OSGeo FDO Provider for SQLite (Spatial)", "FDO Access to SQLite Data Sources"),
                new Provider("Autodesk.Raster.3.6", "Autodesk FDO Provider for Raster", "Read-only access to raster and grid files (Raster.cs)."),
                new Provider("Autodesk.Renritor.3.6", "Autodesk FDO Provider for Renritor", "Read-only access to a document's feature classes in its database (Renritor.cs)."),
            };

            public ProviderCollection GetProviders() { var c = new ProviderCollection(); c.AddRange(providers); return c; }

            public Connections.IConnection CreateConnection(string providerName)
            {
                var p = Find(providerName);
                // An unregistered name throws a plain System.Exception here. FDO throws its own
                // exception type, which a catch of System.Exception still takes.
                if (p == null) throw new Exception("The requested provider '" + providerName + "' is not registered.");
                return new Connections.IConnectionImp(p);
            }

            /// <summary>A provider name matches with or without its version ("OSGeo.SDF" or "OSGeo.SDF.3.4").</summary>
            private Provider Find(string name)
            {
                if (string.IsNullOrEmpty(name)) return null;
                string Base(string n) { var parts = n.Split('.'); return parts.Length >= 2 ? parts[0] + "." + parts[1] : n; }
                return providers.FirstOrDefault(p => string.Equals(Base(p.Name), Base(name), StringComparison.OrdinalIgnoreCase));
            }
        }
    }
}

namespace OSGeo.FDO.Connections
{
    public enum ConnectionState { ConnectionState_Busy, ConnectionState_Closed, ConnectionState_Open, ConnectionState_Pending }

    public partial interface IConnectionPropertyDictionary
    {
        string[] PropertyNames { get; }
        string GetProperty(string name);
        void SetProperty(string name, string value);
        string GetPropertyDefault(string name);
        bool IsPropertyRequired(string name);
        string GetLocalizedName(string name);
        bool IsPropertyProtected(string name);
        bool IsPropertyEnumerable(string name);
        string[] EnumeratePropertyValues(string name);
    }

    public partial interface IConnectionInfo
    {
        string ProviderName { get; }
        string ProviderDisplayName { get; }
        IConnectionPropertyDictionary ConnectionProperties { get; }
    }

    public partial interface IConnection : IDisposable
    {
        string ConnectionString { get; set; }
        IConnectionInfo ConnectionInfo { get; }
        ConnectionState ConnectionState { get; }
        ConnectionState Open();
        void Close();
        ICommand CreateCommand(CommandType commandType);
    }

    /// <summary>Connection (or data store) properties kept as the name=value pairs of a connection string.</summary>
    internal partial class PropertyDictionary : Commands.DataStore.IDataStorePropertyDictionary
    {
        internal readonly List<KeyValuePair<string, string>> Values = new List<KeyValuePair<string, string>>();
        private readonly string[] known;
        internal PropertyDictionary(params string[] known) { this.known = known; }

        public string[] PropertyNames { get { return known.Union(Values.Select(v => v.Key), StringComparer.OrdinalIgnoreCase).ToArray(); } }
        public string GetProperty(string name)
        {
            int i = Values.FindIndex(v => string.Equals(v.Key, name, StringComparison.OrdinalIgnoreCase));
            return i < 0 ? "" : Values[i].Value;
        }
        public void SetProperty(string name, string value)
        {
            int i = Values.FindIndex(v => string.Equals(v.Key, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) Values.Add(new KeyValuePair<string, string>(name, value));
            else Values[i] = new KeyValuePair<string, string>(Values[i].Key, value);
        }
        public string GetPropertyDefault(string name) { return string.Equals(name, "ReadOnly", StringComparison.OrdinalIgnoreCase) ? "FALSE" : ""; }
        public bool IsPropertyRequired(string name) { return string.Equals(name, known.FirstOrDefault(), StringComparison.OrdinalIgnoreCase); }
        /// <summary>
        /// The name comes back unchanged here. FDO gives the provider's localized display name.
        /// </summary>
        public string GetLocalizedName(string name) { return name; }
        public bool IsPropertyProtected(string name) { return string.Equals(name, "Password", StringComparison.OrdinalIgnoreCase); }
        public bool IsPropertyEnumerable(string name) { return string.Equals(name, "ReadOnly", StringComparison.OrdinalIgnoreCase); }
        public string[] EnumeratePropertyValues(string name) { return IsPropertyEnumerable(name) ? new[] { "FALSE", "TRUE" } : new string[0]; }

        internal string Text
        {
            get { return string.Join(";", Values.Select(v => v.Key + "=" + v.Value)); }
            set
            {
                Values.Clear();
                foreach (var part in (value ?? "").Split(';'))
                {
                    int eq = part.IndexOf('=');
                    if (eq > 0) SetProperty(part.Substring(0, eq).Trim(), part.Substring(eq + 1).Trim().Trim('"'));
                }
            }
        }
    }
}
