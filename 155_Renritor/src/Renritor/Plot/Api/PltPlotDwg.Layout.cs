using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{
    // The drawing's half that was native code in the product: the plot's layout.
    public partial class PltPlotDwg
    {
        /// <summary>The key of the plot's settings record in its layout's extension dictionary.</summary>
        private const string MainLayoutKey = "ADSK_RENRITOR_PLOT_MAIN_LAYOUT";

        /// <summary>
        /// The layout holding the plot's settings record; where there is none and createIfMissing is
        /// set, a new layout named after the plot gets one. A given paper is written into the record
        /// (its plotter and paper names); null where no layout is found or made.
        /// </summary>
        public PltPlotLayout GetPlotLayout(bool createIfMissing, PltPaper paper)
        {
            Document document = QuadatorDocument;
            Database database = document.Database;
            TransactionManager transactionManager = database.TransactionManager;

            using (new PltDocumentLocker(document))
            {
                Layout layout = new PltDwgInspector(document).GetLayout();
                if (null == layout && !createIfMissing)
                    return null;

                using (Transaction transaction = transactionManager.StartTransaction())
                {
                    if (null == layout)
                    {
                        DBDictionary layouts = (DBDictionary)transactionManager.GetObject(database.LayoutDictionaryId, OpenMode.ForWrite);
                        string name = string.IsNullOrEmpty(_plotBase.Name) ? "Plot " + _plotBase.Feature.FID : _plotBase.Name;
                        for (int i = 1; layouts.Contains(name); i++)
                            name = (string.IsNullOrEmpty(_plotBase.Name) ? "Plot " + _plotBase.Feature.FID : _plotBase.Name) + " (" + i + ")";
                        layout = new Layout();
                        layout.LayoutName = name;
                        layouts.SetAt(name, layout);
                        transactionManager.AddNewlyCreatedDBObject(layout, true);
                    }
                    else
                    {
                        layout = (Layout)transactionManager.GetObject(layout.ObjectId, OpenMode.ForWrite);
                    }

                    if (layout.ExtensionDictionary.IsNull)
                        layout.CreateExtensionDictionary();
                    DBDictionary extension = (DBDictionary)transactionManager.GetObject(layout.ExtensionDictionary, OpenMode.ForWrite);
                    Xrecord record;
                    if (extension.Contains(MainLayoutKey))
                    {
                        record = (Xrecord)transactionManager.GetObject(extension.GetAt(MainLayoutKey), OpenMode.ForWrite);
                    }
                    else
                    {
                        record = new Xrecord();
                        extension.SetAt(MainLayoutKey, record);
                        transactionManager.AddNewlyCreatedDBObject(record, true);
                    }
                    WriteXData(record, layout, paper);

                    transaction.Commit();
                }
                return new PltPlotLayout(_plotBase, document, layout);
            }
        }
    }
}
