using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Runtime.Serialization;
using Renritor.Data.Provider;
using Renritor.Data.Util;
using Renritor.Exception;

namespace Renritor.Data.Sys
{
    /// <summary>
    /// The connection to the product's system tables: its users (TB_USER, passwords stored
    /// through <see cref="Cryptography"/>) and workspaces (TB_WORKSPACE with the document
    /// plug-ins of each in TB_WORKSPACE_PLUGIN).
    /// </summary>
    public partial class SysConnection : IDisposable
    {
        private DbConnection connection;
        private WorkspaceCollection workspaces;

        public SysConnection(ConnectionIdentifier identifier)
        {
            Identifier = identifier;
        }

        public ConnectionIdentifier Identifier { get; private set; }

        /// <summary>The signed-in user; null until one is set.</summary>
        public User SelectedUser { get; private set; }

        public bool IsOpen
        {
            get { return connection != null && connection.State == ConnectionState.Open; }
        }

        public void Open()
        {
            if (IsOpen)
                return;
            connection = Identifier.CreateConnection();
            connection.Open();
        }

        public void Close()
        {
            if (connection != null)
                connection.Close();
        }

        public void Dispose()
        {
            if (connection != null)
                connection.Dispose();
            connection = null;
        }

        /// <summary>Signs the user in; throws <see cref="LoginException"/> for an unknown name or a wrong password.</summary>
        public void SetSelectedUser(string userName, string password)
        {
            using (IDbCommand command = CreateCommand("SELECT ID, NAME, PASSWORD FROM TB_USER WHERE NAME = @name", "@name", userName))
            using (IDataReader reader = command.ExecuteReader())
            {
                if (!reader.Read())
                    throw new InvalidUsernameException(userName);
                if (Cryptography.Decrypt(reader.GetString(2)) != (password ?? string.Empty))
                    throw new InvalidPasswordException(userName);
                SelectedUser = new User(reader.GetInt64(0), reader.GetString(1));
            }
            workspaces = null;
        }

        /// <summary>Signs in the user the operating system (or the web server) names.</summary>
        public void SetSelectedUserToOSUser(System.Security.Principal.IPrincipal user)
        {
            using (IDbCommand command = CreateCommand("SELECT ID, NAME FROM TB_USER WHERE NAME = @name", "@name", user.Identity.Name))
            using (IDataReader reader = command.ExecuteReader())
            {
                if (!reader.Read())
                    throw new InvalidUsernameException(user.Identity.Name);
                SelectedUser = new User(reader.GetInt64(0), reader.GetString(1));
            }
            workspaces = null;
        }

        /// <summary>0 when the system tables this version reads are there; otherwise 1 with the database's message.</summary>
        public int CheckStructureVersion(ref string errorText)
        {
            try
            {
                using (IDbCommand command = CreateCommand("SELECT ID, NAME, DESCRIPTION, WEB_LAYOUT, WEB_VIEWER_MODE FROM TB_WORKSPACE WHERE 1 = 0"))
                    command.ExecuteNonQuery();
                return 0;
            }
            catch (DbException e)
            {
                errorText = e.Message;
                return 1;
            }
        }

        /// <summary>Reads the signed-in user's system tables (the workspaces) now.</summary>
        public void LoadMetaTables()
        {
            workspaces = ReadWorkspaces();
        }

        /// <summary>The workspaces, read once a user is signed in.</summary>
        public WorkspaceCollection Workspaces
        {
            get
            {
                if (SelectedUser == null)
                    throw new LoginException("No user is signed in.");
                if (workspaces == null)
                    workspaces = ReadWorkspaces();
                return workspaces;
            }
        }

        /// <summary>A command on the open connection, with one parameter when a name is given.</summary>
        public IDbCommand CreateCommand(string sql, string parameterName = null, object value = null)
        {
            Open();
            IDbCommand command = connection.CreateCommand();
            command.CommandText = sql;
            if (parameterName != null)
            {
                IDbDataParameter parameter = command.CreateParameter();
                parameter.ParameterName = parameterName;
                parameter.Value = value ?? DBNull.Value;
                command.Parameters.Add(parameter);
            }
            return command;
        }

        private WorkspaceCollection ReadWorkspaces()
        {
            List<Workspace> list = new List<Workspace>();
            using (IDbCommand command = CreateCommand("SELECT ID, NAME, DESCRIPTION, WEB_LAYOUT, WEB_VIEWER_MODE FROM TB_WORKSPACE ORDER BY NAME"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    Workspace workspace = new Workspace(reader.GetInt64(0), reader.GetString(1), reader.IsDBNull(2) ? string.Empty : reader.GetString(2));
                    workspace.WebLayout = reader.IsDBNull(3) ? string.Empty : reader.GetString(3);
                    workspace.WebViewerMode = reader.IsDBNull(4) ? -1 : reader.GetInt32(4);
                    list.Add(workspace);
                }
            }
            foreach (Workspace workspace in list)
            {
                using (IDbCommand command = CreateCommand("SELECT PLUGIN FROM TB_WORKSPACE_PLUGIN WHERE WORKSPACE_ID = @id", "@id", workspace.Id))
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                        workspace.PlugIns.Add(reader.GetString(0));
                }
            }
            return new WorkspaceCollection(list);
        }
    }

    /// <summary>A user of the product.</summary>
    public class User
    {
        public User(long id, string name)
        {
            Id = id;
            Name = name;
        }

        public long Id { get; private set; }
        public string Name { get; private set; }
    }

    /// <summary>A workspace: a named document with the plug-ins (assembly-qualified type names) it loads.</summary>
    public partial class Workspace
    {
        public Workspace(long id, string name, string description)
        {
            Id = id;
            Name = name;
            Description = description;
            PlugIns = new List<string>();
        }

        public long Id { get; private set; }
        public string Name { get; private set; }
        public string Description { get; private set; }
        public IList<string> PlugIns { get; private set; }

        /// <summary>The map server web layout (or application definition) the web site shows; empty where the workspace has none.</summary>
        public string WebLayout { get; set; }

        /// <summary>The web viewer: 0 the DWF viewer, 1 the AJAX viewer, 2 the flexible (Fusion) layout; -1 none.</summary>
        public int WebViewerMode { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>The workspaces by name; an unknown name gives null.</summary>
    public class WorkspaceCollection : IEnumerable<Workspace>
    {
        private readonly List<Workspace> list;

        public WorkspaceCollection(List<Workspace> list)
        {
            this.list = list;
        }

        public Workspace this[string name]
        {
            get { return list.Find(w => string.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public IEnumerator<Workspace> GetEnumerator()
        {
            return list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>Signing in failed.</summary>
    [Serializable]
    public class LoginException : RenritorException
    {
        public LoginException(string message)
            : base(message)
        {
        }

        public LoginException(string message, string[] parameters)
            : base(message, parameters)
        {
        }

        protected LoginException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

}
