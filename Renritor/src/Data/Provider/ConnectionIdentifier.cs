using System;
using System.Configuration;
using System.IO;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace Renritor.Data.Provider
{
    /// <summary>
    /// Identifies a database the product connects to and opens connections to it. The product
    /// names Oracle and SQLite; SQLite runs on Mono's Mono.Data.Sqlite, Oracle's client is not
    /// here.
    /// </summary>
    [Serializable]
    public abstract partial class ConnectionIdentifier
    {
        /// <summary>
        /// A new identifier of the given kind (the database plug-ins are loaded through
        /// Renritor.TbpReader.PlugInSupport first).
        /// </summary>
        public static T Create<T>() where T : ConnectionIdentifier, new()
        {
            return new T();
        }

        /// <summary>The database type's name, as handed to other programs.</summary>
        public abstract string DatabaseType { get; }

        /// <summary>The connection string without the password.</summary>
        public abstract string SafeConnectionString { get; set; }

        /// <summary>A new, closed connection to the database.</summary>
        public abstract DbConnection CreateConnection();

        public override string ToString()
        {
            return DatabaseType + ": " + SafeConnectionString;
        }

        /// <summary>An Oracle service reached with a user name and password.</summary>
        [Serializable]
        public class Oracle : ConnectionIdentifier
        {
            public string UserName { get; set; }
            public string Password { get; set; }
            public string ServiceName { get; set; }

            public override string DatabaseType
            {
                get { return "Oracle"; }
            }

            public override string SafeConnectionString
            {
                get { return "Data Source=" + ServiceName + ";User Id=" + UserName; }
                set { ServiceName = Part(value, "Data Source"); UserName = Part(value, "User Id"); }
            }

            /// <summary>
            /// The Oracle client is not here. Where the setting OracleServiceDirectory names a folder,
            /// a service stands in as the SQLite file ServiceName.db in it (the web site's
            /// configuration sets it; a relative folder is taken from the configuration file's);
            /// otherwise there is no Oracle client.
            /// </summary>
            public override DbConnection CreateConnection()
            {
                string directory = ConfigurationManager.AppSettings["OracleServiceDirectory"];
                if (string.IsNullOrEmpty(directory) || string.IsNullOrEmpty(ServiceName))
                    throw new NotSupportedException("The Oracle client is not installed.");
                string configuration = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
                directory = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(configuration)), directory);
                return new SQLite(Path.Combine(directory, ServiceName + ".db")).CreateConnection();
            }
        }

        /// <summary>A SQLite database file.</summary>
        [Serializable]
        public class SQLite : ConnectionIdentifier
        {
            public SQLite()
            {
            }

            public SQLite(string fileName)
            {
                FileName = fileName;
            }

            public string FileName { get; set; }

            public override string DatabaseType
            {
                get { return "SQLite"; }
            }

            public override string SafeConnectionString
            {
                get { return "Data Source=" + FileName; }
                set { FileName = Part(value, "Data Source"); }
            }

            /// <summary>A connection to the existing file (a missing file is an error, not a new database).</summary>
            public override DbConnection CreateConnection()
            {
                return new SqliteConnection(SafeConnectionString + ";FailIfMissing=True");
            }
        }
    }
}
