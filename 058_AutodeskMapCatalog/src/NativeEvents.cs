// 058's native half, on the CAD program stand-in (CadHost): the document reactor that tells the catalog
// viewer of drawings becoming current and going away, the drawing database it names by pointer, and the module's path.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Map.Catalog
{
    /// <summary>A drawing database as the native reactor hands it (by pointer; the viewer does not read it).</summary>
    [StructLayout(LayoutKind.Sequential, Size = 8)]
    public struct AcDbDatabase
    {
        private long data;
    }

    /// <summary>
    /// The viewer's document reactor: while it lives, the program's document events are passed to the viewer
    /// (DocumentBecameCurrent, DocumentToBeDestroyed, DocumentDestroyed). Made with <see cref="Create"/> and let go with
    /// <see cref="Delete"/>; it holds only the number of its managed half.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct MetadataViewerEventHandler
    {
        private int id;

        static readonly Dictionary<int, Reactor> Reactors = new Dictionary<int, Reactor>();
        static int lastId;

        sealed class Reactor
        {
            internal MetadataViewer Viewer;

            internal unsafe void BecameCurrent(object sender, DocumentCollectionEventArgs e) { Viewer.QuadatorDocumentBecameCurrent((AcDbDatabase*)null); }
            internal unsafe void ToBeDestroyed(object sender, DocumentCollectionEventArgs e) { Viewer.QuadatorDocumentToBeDestroyed((AcDbDatabase*)null); }
            internal void Destroyed(object sender, DocumentDestroyedEventArgs e) { Viewer.QuadatorDocumentDestroyed(); }
        }

        public static unsafe MetadataViewerEventHandler* Create(MetadataViewer viewer)
        {
            MetadataViewerEventHandler* handler = (MetadataViewerEventHandler*)Marshal.AllocHGlobal(sizeof(MetadataViewerEventHandler));
            Reactor reactor = new Reactor { Viewer = viewer };
            DocumentCollection documents = Application.DocumentManager;
            documents.DocumentBecameCurrent += reactor.BecameCurrent;
            documents.DocumentToBeDestroyed += reactor.ToBeDestroyed;
            documents.DocumentDestroyed += reactor.Destroyed;
            handler->id = ++lastId;
            Reactors[handler->id] = reactor;
            return handler;
        }

        public static unsafe void Delete(MetadataViewerEventHandler* handler)
        {
            Reactor reactor;
            if (Reactors.TryGetValue(handler->id, out reactor))
            {
                DocumentCollection documents = Application.DocumentManager;
                documents.DocumentBecameCurrent -= reactor.BecameCurrent;
                documents.DocumentToBeDestroyed -= reactor.ToBeDestroyed;
                documents.DocumentDestroyed -= reactor.Destroyed;
                Reactors.Remove(handler->id);
            }
            Marshal.FreeHGlobal((IntPtr)handler);
        }
    }

    /// <summary>The module's import table: the path of the module the plug-in was loaded from.</summary>
    internal static unsafe class Module1
    {
        static IntPtr pathName;

        public static char* GetPathName()
        {
            if (pathName == IntPtr.Zero) pathName = Marshal.StringToHGlobalUni(typeof(Module1).Assembly.Location);
            return (char*)pathName;
        }
    }

    /// <summary>The plug-in's native module (loaded with it) and whether the plug-in loaded it.</summary>
    internal static class MetadataCatalogCfg
    {
        public static readonly char[] sz_ACAP_NAME = "AcMapCatalog.arx".ToCharArray();
        public static bool m_bUnconditionalLoading;
    }
}
