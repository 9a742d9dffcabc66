/*
 * Wraps an ADO.NET connection, command and reader in three disposable classes. A Connection builds
 * its DbConnection from a ConnectionIdentifier, a Command takes a DbCommand from that connection,
 * and ExecuteReader wraps the resulting DbDataReader in a DataReader. The connection must be open
 * before ExecuteReader, either through the constructor's flag or Open. Each wrapper disposes only
 * its own inner object, so the reader, command and connection are each disposed by the caller.
 */
using System;
using System.Data.Common;

namespace Renritor.Data.Provider
{
    /// <summary>A connection to the database an identifier names (opened at once when asked).</summary>
    public class Connection : IDisposable
    {
        private readonly DbConnection connection;

        public Connection(ConnectionIdentifier identifier, bool open)
        {
            Identifier = identifier;
            // The identifier returns a new, closed connection; for SQLite a missing file fails at
            // Open, not here.
            connection = identifier.CreateConnection();
            if (open)
                Open();
        }

        public ConnectionIdentifier Identifier { get; private set; }

        public bool IsOpen
        {
            get { return connection.State == System.Data.ConnectionState.Open; }
        }

        public void Open()
        {
            connection.Open();
        }

        public void Close()
        {
            connection.Close();
        }

        /// <summary>
        /// Disposing closes the connection for good, whereas after Close it can be opened again.
        /// </summary>
        public void Dispose()
        {
            connection.Dispose();
        }

        /// <summary>
        /// The returned command belongs to the caller; Command wraps it and disposes it.
        /// </summary>
        internal DbCommand CreateCommand(string sql)
        {
            DbCommand command = connection.CreateCommand();
            command.CommandText = sql;
            return command;
        }
    }

    /// <summary>An SQL statement on a <see cref="Connection"/>.</summary>
    public class Command : IDisposable
    {
        private readonly DbCommand command;

        public Command(string sql, Connection connection)
        {
            command = connection.CreateCommand(sql);
        }

        public DataReader ExecuteReader()
        {
            return new DataReader(command.ExecuteReader());
        }

        public void Dispose()
        {
            command.Dispose();
        }
    }

    /// <summary>The rows a <see cref="Command"/> reads.</summary>
    public class DataReader : IDisposable
    {
        private readonly DbDataReader reader;

        internal DataReader(DbDataReader reader)
        {
            this.reader = reader;
        }

        public int FieldCount
        {
            get { return reader.FieldCount; }
        }

        public bool Read()
        {
            return reader.Read();
        }

        public bool IsDBNull(int field)
        {
            return reader.IsDBNull(field);
        }

        public string GetString(int field)
        {
            // Invariant culture keeps numbers locale-neutral (a double 1.5 gives "1.5", never
            // "1,5").
            return Convert.ToString(Attribute.Read(reader, field), System.Globalization.CultureInfo.InvariantCulture);
        }

        public void Dispose()
        {
            reader.Dispose();
        }
    }
}
