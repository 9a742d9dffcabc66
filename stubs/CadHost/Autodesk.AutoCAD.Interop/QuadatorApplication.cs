// Stand-in for the CAD program's COM automation application and document
// (Autodesk.AutoCAD.Interop.QuadatorApplication, IQuadatorApplication, QuadatorDocument): thin
// wrappers over the managed application, its active document and its database.
using System;
using Autodesk.AutoCAD.Interop.Common;
using Database = Autodesk.AutoCAD.DatabaseServices.Database;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;

namespace Autodesk.AutoCAD.Interop
{
    public interface IQuadatorApplication
    {
        QuadatorDocument ActiveDocument { get; }
        QuadatorPreferences Preferences { get; }
        void ZoomExtents();
    }

    public class QuadatorApplication : IQuadatorApplication
    {
        private readonly QuadatorPreferences preferences = new QuadatorPreferences();

        public QuadatorDocument ActiveDocument
        {
            get { return new QuadatorDocument(ApplicationServices.Application.DocumentManager.MdiActiveDocument); }
        }

        public QuadatorPreferences Preferences { get { return preferences; } }

        /// <summary>The console host has no screen to zoom.</summary>
        public void ZoomExtents() { }

        public void Update() { }
    }

    public class QuadatorDocument
    {
        internal QuadatorDocument(Document document) { Document = document; }

        internal Document Document { get; private set; }

        public string Name { get { return Document.Name; } }

        public QuadatorApplication Application { get { return (QuadatorApplication)ApplicationServices.Application.QuadatorApplication; } }

        public QuadatorDatabase Database { get { return new QuadatorDatabase(Document.Database); } }

        public QuadatorModelSpace ModelSpace { get { return Database.ModelSpace; } }

        public QuadatorLayers Layers { get { return Database.Layers; } }

        public object ObjectIdToObject(long objectID) { return Database.ObjectIdToObject(objectID); }

        public void Regen(int whichViewports) { }
    }
}
