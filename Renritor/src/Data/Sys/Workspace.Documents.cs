using System;
using System.Collections.Generic;

namespace Renritor.Data.Sys
{
    public partial class Workspace
    {
        private readonly WorkspaceDocumentCollection documents = new WorkspaceDocumentCollection();

        /// <summary>The documents the open workspace holds, by name, each with its data connection.</summary>
        public WorkspaceDocumentCollection Documents
        {
            get { return documents; }
        }
    }

    /// <summary>A document of an open workspace: its name (the first part of a map layer's feature class name) and data connection.</summary>
    public class WorkspaceDocument
    {
        public WorkspaceDocument(string name, TBConnection connection)
        {
            Name = name;
            TBConnection = connection;
        }

        public string Name { get; private set; }

        public TBConnection TBConnection { get; private set; }
    }

    /// <summary>The documents of a workspace by name (any case); an unknown name gives null.</summary>
    public class WorkspaceDocumentCollection
    {
        private readonly Dictionary<string, WorkspaceDocument> documents = new Dictionary<string, WorkspaceDocument>(StringComparer.OrdinalIgnoreCase);

        public bool Contains(string name)
        {
            return name != null && documents.ContainsKey(name);
        }

        public WorkspaceDocument this[string name]
        {
            get
            {
                WorkspaceDocument document;
                return name != null && documents.TryGetValue(name, out document) ? document : null;
            }
        }

        /// <summary>Adds (or replaces) the document of the name when the workspace opens it.</summary>
        public void Add(WorkspaceDocument document)
        {
            documents[document.Name] = document;
        }

        /// <summary>Forgets the documents when the workspace closes.</summary>
        public void Clear()
        {
            documents.Clear();
        }
    }
}
