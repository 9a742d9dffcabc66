// Stand-in for the CAD program's application object and its open documents
// (Autodesk.AutoCAD.ApplicationServices.Application, DocumentCollection, Document).
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        private static Interop.QuadatorApplication quadatorApplication;

        private static DocumentCollection documentManager;

        /// <summary>The open drawings; where no host started them (a program of its own), one new drawing, the working one.</summary>
        public static DocumentCollection DocumentManager
        {
            get { return documentManager ?? (documentManager = new DocumentCollection(new Document(HostApplicationServices.WorkingDatabase = new Database(true, false)))); }
            internal set { documentManager = value; }
        }

        /// <summary>The program's COM automation object (Autodesk.AutoCAD.Interop.QuadatorApplication).</summary>
        public static object QuadatorApplication
        {
            get { return quadatorApplication ?? (quadatorApplication = new Interop.QuadatorApplication()); }
        }

        /// <summary>Dialogs open as real Windows Forms.</summary>
        public static DialogResult ShowModalDialog(Form formToShow) { return formToShow.ShowDialog(); }

        public static void UpdateScreen() { }

        /// <summary>Help has no viewer in the console host: the request is shown.</summary>
        public static void InvokeHelp(string helpFile, string helpTopic) { CadHost.Host.Show("Help: " + helpFile + " " + helpTopic); }

        /// <summary>VIEWSIZE is the height of the active drawing's view, CMDACTIVE 1 while a command runs (else 0);
        /// the others are kept by name.</summary>
        public static object GetSystemVariable(string name)
        {
            if (string.Equals(name, "VIEWSIZE", StringComparison.OrdinalIgnoreCase))
                return DocumentManager.MdiActiveDocument.Editor.GetCurrentView().Height;
            if (string.Equals(name, "CMDACTIVE", StringComparison.OrdinalIgnoreCase))
                return (short)(CadHost.Host.CommandInProgress.Length > 0 ? 1 : 0);
            return Runtime.SystemObjects.Variables[name].Value;
        }

        public static void SetSystemVariable(string name, object value) { Runtime.SystemObjects.Variables.Set(name, value); }

        /// <summary>The program's options (COM Preferences object).</summary>
        public static object Preferences { get { return ((Interop.QuadatorApplication)QuadatorApplication).Preferences; } }

        public static DialogResult ShowModalDialog(IntPtr owner, Form formToShow) { return formToShow.ShowDialog(); }
    }

    public enum DocumentLockMode { NotLocked = 0, AutoWrite = 1 }

    /// <summary>The console host runs one command at a time, so a lock only has to be released.</summary>
    public sealed class DocumentLock : IDisposable
    {
        public void Dispose() { }
    }

    public sealed partial class Document
    {
        internal Document(Database database, string name)
        {
            Database = database;
            Name = name;
            Editor = new Editor(this);
            GraphicsManager = new GraphicsSystem.Manager();
        }

        internal Document(Database database) : this(database, "Drawing1.dwg") { }

        public Database Database { get; private set; }

        public string Name { get; private set; }

        public GraphicsSystem.Manager GraphicsManager { get; private set; }

        public DocumentLock LockDocument() { return new DocumentLock(); }

        public DocumentLock LockDocument(DocumentLockMode lockMode, string globalCommandName, string localCommandName, bool promptIfFails)
        {
            return new DocumentLock();
        }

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
    public sealed partial class DocumentCollection : IEnumerable
    {
        private readonly List<Document> documents = new List<Document>();

        internal DocumentCollection(Document active)
        {
            documents.Add(active);
            MdiActiveDocument = active;
        }

        public Document MdiActiveDocument { get; set; }

        /// <summary>Opens a drawing saved by the stand-in and makes it the active document.</summary>
        public Document Open(string fileName, bool forReadOnly)
        {
            Database database = new Database(false, false);
            database.ReadDwgFile(fileName, forReadOnly ? System.IO.FileShare.Read : System.IO.FileShare.ReadWrite, true, null);
            Document document = new Document(database, fileName);
            documents.Add(document);
            MdiActiveDocument = document;
            HostApplicationServices.WorkingDatabase = database;
            if (DocumentCreated != null)
                DocumentCreated(this, new DocumentCollectionEventArgs(document));
            return document;
        }

        public event DocumentCollectionEventHandler DocumentCreated;

#pragma warning disable 67 // The host closes no drawing, so it is not raised yet.
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
#pragma warning restore 67

        public IEnumerator GetEnumerator() { return documents.GetEnumerator(); }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    /// <summary>The application object's core members, as the drawing engine's own assembly has them.</summary>
    public static partial class Application
    {
        public static DocumentCollection DocumentManager { get { return ApplicationServices.Application.DocumentManager; } }

        public static void UpdateScreen() { }
    }
}

namespace Autodesk.AutoCAD.GraphicsSystem
{
    /// <summary>The graphics system of a document's window; the console host's is a fixed size.</summary>
    public sealed class Manager
    {
        public System.Drawing.Size DisplaySize { get { return new System.Drawing.Size(1024, 768); } }
    }
}
