// Stand-in for the CAD program's COM automation of its loaded native modules
// (QuadatorApplication.ListArx, LoadArx): the stand-in keeps the names of the modules loaded; an
// add-on stand-in beside it does their work and asks here whether they are loaded.
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IQuadatorApplication
    {
        string[] ListArx();
        void LoadArx(string name);
        IQuadatorDocument ActiveDocument { get; }
    }

    /// <summary>The active drawing as the automation gives it.</summary>
    public partial interface IQuadatorDocument
    {
        Common.QuadatorModelSpace ModelSpace { get; }
    }

    public partial class QuadatorDocument : Common.QuadatorDatabase, IQuadatorDocument
    {
        internal QuadatorDocument(Autodesk.AutoCAD.DatabaseServices.Database database) : base(database) { }
    }

    public partial class QuadatorApplication
    {
        private readonly List<string> loadedArx = new List<string>();

        public IQuadatorDocument ActiveDocument { get { return new QuadatorDocument(ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database); } }

        public string[] ListArx() { return loadedArx.ToArray(); }

        public void LoadArx(string name)
        {
            if (!loadedArx.Contains(name))
                loadedArx.Add(name);
        }
    }
}
