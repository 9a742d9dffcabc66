using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Renritor.Data.Provider;

namespace Renritor.Data.Sys
{
    /// <summary>
    /// A document of a workspace (TB_DOCUMENT: its id, a GUID, the workspace and the name): the data
    /// it shows lies in the system connection's database, reached through its data connection.
    /// </summary>
    public class Document
    {
        private TBConnection tbConnection;

        internal Document(SysConnection connection, Guid id, long workspaceId, string name)
        {
            SysConnection = connection;
            ID = id;
            WorkspaceId = workspaceId;
            Name = name;
        }

        public SysConnection SysConnection { get; private set; }

        public Guid ID { get; private set; }

        public long WorkspaceId { get; private set; }

        public string Name { get; private set; }

        /// <summary>The document's data connection, made once.</summary>
        public TBConnection TBConnection
        {
            get
            {
                if (tbConnection == null)
                    tbConnection = new TBConnection(SysConnection);
                return tbConnection;
            }
            internal set { tbConnection = value; }
        }

        public ConnectionIdentifier ConnectionIdentifier
        {
            get { return TBConnection.Identifier; }
        }

        /// <summary>The database user of the document's connection (an Oracle service's); empty for other databases.</summary>
        public string UserName
        {
            get { ConnectionIdentifier.Oracle oracle = ConnectionIdentifier as ConnectionIdentifier.Oracle; return oracle == null ? string.Empty : oracle.UserName; }
        }

        public string Password
        {
            get { ConnectionIdentifier.Oracle oracle = ConnectionIdentifier as ConnectionIdentifier.Oracle; return oracle == null ? string.Empty : oracle.Password; }
        }
    }

    /// <summary>The documents of the system database by id; an unknown id gives null.</summary>
    public class DocumentCollection : IEnumerable<Document>
    {
        private readonly List<Document> list;

        internal DocumentCollection(List<Document> list)
        {
            this.list = list;
        }

        public Document this[Guid id]
        {
            get { return list.Find(d => d.ID == id); }
        }

        /// <summary>The first document of a workspace; null when it has none.</summary>
        public Document ForWorkspace(long workspaceId)
        {
            return list.Find(d => d.WorkspaceId == workspaceId);
        }

        public IEnumerator<Document> GetEnumerator()
        {
            return list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public partial class SysConnection
    {
        private DocumentCollection documents;

        /// <summary>The documents of all workspaces, read once.</summary>
        public DocumentCollection Documents
        {
            get
            {
                if (documents == null)
                {
                    List<Document> list = new List<Document>();
                    using (IDbCommand command = CreateCommand("SELECT ID, WORKSPACE_ID, NAME FROM TB_DOCUMENT ORDER BY NAME"))
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                            list.Add(new Document(this, new Guid(reader.GetString(0)), reader.GetInt64(1), reader.GetString(2)));
                    }
                    documents = new DocumentCollection(list);
                }
                return documents;
            }
        }
    }
}
