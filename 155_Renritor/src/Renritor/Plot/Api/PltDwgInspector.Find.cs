using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Interop;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{
    // The inspector's halves that were native code: the plot's layout, its block definitions and maps.
    public partial class PltDwgInspector
    {
        /// <summary>The key of the plot's settings record in its layout's extension dictionary.</summary>
        private const string MainLayoutKey = "ADSK_RENRITOR_PLOT_MAIN_LAYOUT";

        /// <summary>
        /// The layout of the drawing whose extension dictionary holds the plot's settings record (given
        /// in plotLayoutData); null where no layout does.
        /// </summary>
        private Layout FindPlotLayout(ref Xrecord plotLayoutData)
        {
            Database database = m_quadatorDocument.Database;
            TransactionManager transactionManager = database.TransactionManager;
            using (Transaction transaction = transactionManager.StartTransaction())
            {
                DBDictionary layouts = (DBDictionary)transactionManager.GetObject(database.LayoutDictionaryId, OpenMode.ForRead);
                foreach (DBDictionaryEntry entry in layouts)
                {
                    Layout layout = transactionManager.GetObject(entry.Value, OpenMode.ForRead) as Layout;
                    if (null == layout || layout.IsErased || layout.ExtensionDictionary.IsNull)
                        continue;
                    DBDictionary extension = (DBDictionary)transactionManager.GetObject(layout.ExtensionDictionary, OpenMode.ForRead);
                    if (!extension.Contains(MainLayoutKey))
                        continue;
                    plotLayoutData = (Xrecord)transactionManager.GetObject(extension.GetAt(MainLayoutKey), OpenMode.ForRead);
                    transaction.Commit();
                    return layout;
                }
                transaction.Commit();
            }
            return null;
        }

        /// <summary>The block definitions the plot made (marked with its extended data), each with the references inserting it.</summary>
        private IDictionary<BlockTableRecord, ICollection<BlockReference>> GetPlotOwnedBlockReferences()
        {
            TransactionManager transactionManager = m_quadatorDocument.TransactionManager;
            Dictionary<BlockTableRecord, ICollection<BlockReference>> blocks = new Dictionary<BlockTableRecord, ICollection<BlockReference>>();
            foreach (BlockTableRecord block in PltApiUtils.GetAllBlocks(m_quadatorDocument.Database))
            {
                if (!new PltXDataReader(block).IsTbPlot)
                    continue;
                List<BlockReference> references = new List<BlockReference>();
                foreach (ObjectId id in block.GetBlockReferenceIds(true, false))
                    references.Add((BlockReference)transactionManager.GetObject(id, OpenMode.ForRead));
                blocks.Add(block, references);
            }
            return blocks;
        }

        /// <summary>Erases the display maps of the given maps (all the plot made where null).</summary>
        private void ErasePlotMaps(ICollection<AcMapMap> mapsToPurge)
        {
            if (null == mapsToPurge)
                mapsToPurge = GetPlotOwnedMaps();
            TransactionManager transactionManager = m_quadatorDocument.TransactionManager;
            using (Transaction transaction = transactionManager.StartTransaction())
            {
                foreach (AcMapMap map in mapsToPurge)
                    transactionManager.GetObject(AcMapDisplayManagementService.GetDMMapFromMap(map), OpenMode.ForWrite).Erase();
                transaction.Commit();
            }
        }
    }
}
