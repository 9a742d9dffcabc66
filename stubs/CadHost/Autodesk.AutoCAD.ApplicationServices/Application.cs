// Stand-in for the CAD program's application object and its open documents
// (Autodesk.AutoCAD.ApplicationServices.Application, DocumentCollection, Document).
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static class Application
    {
        public static DocumentCollection DocumentManager { get; internal set; }
    }

    public sealed class Document
    {
        internal Document(Database database)
        {
            Database = database;
            Editor = new Editor(this);
        }

        public Database Database { get; private set; }

        public Editor Editor { get; private set; }

        public TransactionManager TransactionManager { get { return Database.TransactionManager; } }
    }

    public sealed class DocumentCollectionEventArgs : EventArgs
    {
        internal DocumentCollectionEventArgs(Document document) { Document = document; }

        public Document Document { get; private set; }
    }

    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);

    /// <summary>The console host opens one drawing; its events are there for plug-ins to hook.</summary>
    public sealed class DocumentCollection : IEnumerable
    {
        private readonly List<Document> documents = new List<Document>();

        internal DocumentCollection(Document active)
        {
            documents.Add(active);
            MdiActiveDocument = active;
        }

        public Document MdiActiveDocument { get; private set; }

#pragma warning disable 67 // The host opens no further drawing and closes none, so neither is raised yet.
        public event DocumentCollectionEventHandler DocumentCreated;

        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
#pragma warning restore 67

        public IEnumerator GetEnumerator() { return documents.GetEnumerator(); }
    }
}
