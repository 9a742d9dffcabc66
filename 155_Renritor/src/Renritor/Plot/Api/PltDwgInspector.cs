/*
 * Finds, creates and erases objects in one AutoCAD document that carry the plot XData flag read by
 * PltXDataReader.IsTbPlot. The class reads maps, layers and block definitions this way. Every
 * method that touches the database first locks the document. It starts a transaction only when
 * none is active, and commits only a transaction it started itself, so calls can be nested inside
 * a caller's transaction. The erase methods treat a null collection as "every plot-owned item",
 * and the EraseAll wrappers pass null on purpose.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;
using ClrMarshalling;
using Exception = System.Exception;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api {
    /// <summary>
    /// Provides a collection of methods for retrieving information contained
    /// in and created by the plot commands. Works in tandem with PltXDataReader and PltXDataWriter.
    /// </summary>
    public partial class PltDwgInspector {
        /// <summary>
        /// Construct an instance using the given AutoCAD document
        /// </summary>
        /// <param name="quadatorDocumentArg">The AutoCAD document</param>
        public PltDwgInspector(Document quadatorDocumentArg) {
            // Every method uses the stored document, so a null one is rejected here rather than
            // failing later inside a lock or transaction.
            if (null == quadatorDocumentArg) {
                throw new ArgumentNullException("quadatorDocumentArg");
            }
            m_quadatorDocument = quadatorDocumentArg;
        }

        /// <summary>
        /// Retrieves the relevant layout.
        /// </summary>
        /// <returns>An AutoCAD layout that holds plot data.</returns>
        public Layout GetLayout() {
            Layout retLayout;
            Xrecord plotLayoutData = null;
            // FindPlotLayout fills the Xrecord through the ref argument, but only the layout is
            // returned and the record is discarded.
            retLayout = this.FindPlotLayout(ref plotLayoutData);
            return retLayout;
        }

        /// <summary>
        /// Gets a collection of the MGP Maps stored in this drawing that were created
        /// via the plot creation commands.
        /// </summary>
        /// <exception cref="System.InvalidOperationException">If this inspector's
        /// document is not the active document.</exception>
        /// <returns>The described collection, or an empty collection if none can be
        /// found.</returns>
        public ICollection<AcMapMap> GetPlotOwnedMaps() {
            // The comparison is by reference against MdiActiveDocument, so the method throws
            // before it takes any lock when another document is active.
            if (Application.DocumentManager.MdiActiveDocument != m_quadatorDocument) {
                throw new System.InvalidOperationException("GetPlotOwnedMaps must only be called if this PltDwgInspector's document is currently active");
            }
            using (PltDocumentLocker documentLocker = new PltDocumentLocker(m_quadatorDocument, false)) {
                using (TransactionHolder transHolder = new TransactionHolder()) {
                    TransactionManager transMan;
                    Database currDb;
                    transMan = m_quadatorDocument.TransactionManager;
                    if (null == transMan.TopTransaction) {
                        transHolder.reset(transMan.StartTransaction());
                    }
                    currDb = m_quadatorDocument.Database;

                    AcMapMapManagementService service = AcMapMapManagementService.GetInstance(currDb);
                    List<AcMapMap> plotMaps = new List<AcMapMap>();
                    // Each map is tested through its display-management object's XData, not the
                    // map itself. For example, with three maps of which one display map is
                    // flagged, the result holds one map.
                    foreach (AcMapMap map in service.GetMaps()) {
                        ObjectId dmMapId = AcMapDisplayManagementService.GetDMMapFromMap(map);
                        DBObject dmMap = transMan.GetObject(dmMapId, OpenMode.ForRead);

                        PltXDataReader dmMapXData = new PltXDataReader(dmMap);
                        if (dmMapXData.IsTbPlot) {
                            plotMaps.Add(map);
                        }
                    }

                    if (null != transHolder.GetTransaction()) {
                        transHolder.op_MemberSelection().Commit();
                    }

                    return plotMaps;
                }
            }
        }

        /// <summary>
        /// Return a list of layers, contained in the current document, that have been
        /// created by the plot-generating command.
        /// </summary>
        public ICollection<LayerTableRecord> GetPlotOwnedLayers() {
            using (PltDocumentLocker documentLocker = new PltDocumentLocker(m_quadatorDocument, false)) {
                TransactionManager transMan = m_quadatorDocument.TransactionManager;

                using (TransactionHolder transHolder = new TransactionHolder()) {
                    if (null == transMan.TopTransaction) {
                        transHolder.reset(transMan.StartTransaction());
                    }

                    List<LayerTableRecord> ownedLayers = new List<LayerTableRecord>();
                    // The three false flags are passed unchanged; only the ObjectId values of the
                    // returned name-to-id dictionary are used.
                    IDictionary<String, ObjectId> namedLayers = PltApiUtils.GetLayerIdsFromDatabase(m_quadatorDocument.Database, false, false, false);
                    foreach (ObjectId layerId in namedLayers.Values) {
                        LayerTableRecord layerRecord;
                        // The layer is opened read-only, with erased records excluded; the flag
                        // test below decides whether it is kept, so the list can be empty.
                        layerRecord = (LayerTableRecord)transMan.GetObject(layerId, OpenMode.ForRead, false);
                        PltXDataReader xDataReader = new PltXDataReader(layerRecord);
                        if (!xDataReader.IsTbPlot) {
                            continue;
                        }
                        ownedLayers.Add(layerRecord);
                    }

                    return ownedLayers;
                }
            }
        }

        /// <summary>
        /// Finds, or if a plotViewports layer does not exist and hasPriority is set,
        /// creates a layer that is suitable for placement of plot viewports.
        /// </summary>
        /// <param name="hasPriority">When true, a viewports layer is created if none
        /// exists yet.</param>
        /// <returns>A layer within this document that is suitable for the creation
        /// of plot viewports, or null if none exists and none was created.</returns>
        internal LayerTableRecord GetPlotLayer([MarshalAs(UnmanagedType.U1)]bool hasPriority) {
            using (PltDocumentLocker documentLocker = new PltDocumentLocker(m_quadatorDocument, false)) {
                TransactionManager transMan = m_quadatorDocument.TransactionManager;
                using (TransactionHolder transHolder = new TransactionHolder()) {
                    if (null == transMan.TopTransaction) {
                        transMan.EnableGraphicsFlush(true);
                        transHolder.reset(transMan.StartTransaction());
                    }
                    Database currDb = m_quadatorDocument.Database;
                    ObjectId layerTableId = currDb.LayerTableId;
                    LayerTableRecord layerRecord = null;
                    
                    // targetHandle is reused as the output buffer for both TryGetLong reads, so
                    // its value after a failed match means nothing.
                    long targetHandle = 0;
                    LayerTable layTable = (LayerTable)transMan.GetObject(layerTableId, OpenMode.ForRead);

                    foreach (ObjectId layId in layTable) {
                        LayerTableRecord layRecord = (LayerTableRecord)transMan.GetObject(layId, OpenMode.ForWrite);
                        PltXDataReader xDataReader = new PltXDataReader(layRecord);

                        // A layer matches only if it is flagged, its stored
                        // ADSK_RENRITOR_PLOT_LAYER value equals its own handle, and its stored
                        // type is 1. A layer with handle 42 storing 42 and type 1 matches; a layer
                        // with handle 43 storing 42 is skipped. Short-circuiting means the type is
                        // read only after the handle matches.
                        if (xDataReader.IsTbPlot && xDataReader.TryGetLong("ADSK_RENRITOR_PLOT_LAYER", ref targetHandle) 
                                && targetHandle == layId.Handle.Value &&
                            xDataReader.TryGetLong("ADSK_RENRITOR_PLOT_LAYER_TYPE", ref targetHandle)
                            && targetHandle == 1L) {
                            // A found layer is unlocked before it is returned, and the change is
                            // committed with this method's transaction.
                            if (layRecord.IsLocked) {
                                layRecord.IsLocked = false;
                            }
                            layerRecord = layRecord;
                            break;
                        }
                    }
                    // When no layer matches and hasPriority is false, nothing is created and null
                    // is returned.
                    if (null == layerRecord && hasPriority) {
                        /* No suitably configured layer exists. Create a viewports layer. */
                        LayerTable layerTable = (LayerTable)transMan.GetObject(layerTableId, OpenMode.ForWrite);
                        string layerNameFormat = PltResources.Instance.GetString("string_plotViewportsLayerNameIndex");
                        string layerName;
                        // Suffix 0 tries the plain resource name, then suffixes 1, 2, … are
                        // formatted with the invariant culture until Has reports a free name. If
                        // the plain name and suffix 1 are both taken, suffix 2 is used. The loop
                        // ends only when a free name is found.
                        for (int layerSuffix = 0; ; layerSuffix++) {
                            if (0 == layerSuffix) {
                                layerName = PltResources.Instance.GetString("string_plotViewportsLayerName");
                            } else {
                                object[] messageArgs = new object[1];
                                messageArgs[0] = layerSuffix;
                                layerName = string.Format(CultureInfo.InvariantCulture, layerNameFormat, messageArgs);
                            }
                            if (!layerTable.Has(layerName)) {
                                break;
                            }
                        }

                        LayerTableRecord newLayer = new LayerTableRecord();
                        newLayer.Name = layerName;
                        ObjectId newLayerId = layerTable.Add(newLayer);
                        transMan.AddNewlyCreatedDBObject(newLayer, true);
                        newLayer.IsFrozen = false;

                        ObjectId newLayerObjId = newLayer.ObjectId;
                        PltXDataWriter xDataWriter = new PltXDataWriter(newLayer);
                        xDataWriter.AddValue("ADSK_RENRITOR_PLOT_LAYER", newLayerObjId.Handle.Value);
                        xDataWriter.AddValue("ADSK_RENRITOR_PLOT_LAYER_TYPE", 1L);
                        xDataWriter.WriteXDataStack();

                        layerRecord = newLayer;
                    }

                    if (transHolder.GetTransaction() != null) {
                        transHolder.op_MemberSelection().Commit();
                        // Graphics are flushed only after this method's own commit; inside a
                        // caller's transaction neither happens here.
                        transMan.FlushGraphics();
                    }

                    return layerRecord;
                }
            }
        }

        /// <summary>
        /// Passing null selects every plot map rather than a chosen subset.
        /// </summary>
        internal void EraseAllPlotMaps() {
            this.ErasePlotMaps(null);
        }

        internal void EraseBlockReferences(
                ICollection<BlockTableRecord> blocksToPurge) {

            using (PltDocumentLocker documentLocker = new PltDocumentLocker(m_quadatorDocument, false)) {
                TransactionManager transactionManager = m_quadatorDocument.TransactionManager;

                using (TransactionHolder transactionHolder = new TransactionHolder()) {
                    if (null == transactionManager.TopTransaction) {
                        transactionHolder.reset(transactionManager.StartTransaction());
                    }

                    // A null argument means every block definition that
                    // GetPlotOwnedBlockReferences reports is purged; otherwise only the given
                    // blocks are purged.
                    bool fIsPurgeViaErasure = (null == blocksToPurge);
                    IDictionary<BlockTableRecord, ICollection<BlockReference>> blocks =
                        this.GetPlotOwnedBlockReferences();
                    if (fIsPurgeViaErasure) {
                        blocksToPurge = blocks.Keys;
                    }

                    foreach (BlockTableRecord blockRecord in blocksToPurge) {
                        ICollection<BlockReference> blockReferences;
                        if (blocks.TryGetValue(blockRecord, out blockReferences) && blockReferences.Count > 0) {
                            /* Erase the BlockReferences which refer to our block def. */
                            foreach (BlockReference blockReference in blockReferences) {
                                ObjectId blockReferenceDef = blockReference.BlockTableRecord;
                                // Both the definition and the reference are opened for write
                                // within the transaction before Erase, which needs write access;
                                // the returned objects themselves are not used.
                                transactionManager.GetObject(blockReferenceDef, OpenMode.ForWrite);
                                ObjectId blockRefId = blockReference.ObjectId;
                                transactionManager.GetObject(blockRefId, OpenMode.ForWrite);
                                blockReference.Erase();
                            }
                        }

                        /* Erase the block and all its contents. */
                        ObjectId aBlockId = m_quadatorDocument.Database.BlockTableId;
                        // The block table is opened for write before one of its records is erased.
                        transactionManager.GetObject(aBlockId, OpenMode.ForWrite);
                        blockRecord.Erase();
                    }
                    if (null != transactionHolder.GetTransaction()) {
                        transactionHolder.op_MemberSelection().Commit();
                    }
                }
            }
        }

        internal void EraseAllBlockReferences() {
            // Passing null purges every plot-owned block definition together with its references.
            this.EraseBlockReferences(null);
        }

        internal void ErasePlotLayers(ICollection<LayerTableRecord> layersToPurge) {
            using (PltDocumentLocker documentLocker = new PltDocumentLocker(m_quadatorDocument, false)) {
                TransactionManager transactionManager = m_quadatorDocument.TransactionManager;
                transactionManager.EnableGraphicsFlush(true);
                using (TransactionHolder transactionHolder = new TransactionHolder()) {
                    if (null == transactionManager.TopTransaction) {
                        transactionHolder.reset(transactionManager.StartTransaction());
                    }
                    if (null == layersToPurge) {
                        // GetPlotOwnedLayers runs inside the transaction that is now on top, so it
                        // starts none of its own and the records it returns stay usable here.
                        layersToPurge = this.GetPlotOwnedLayers();
                    }
                    ObjectId layerTableId = m_quadatorDocument.Database.LayerTableId;
                    LayerTable layerTable = (LayerTable)transactionManager.GetObject(layerTableId, OpenMode.ForWrite, false, false);
                    // GenerateUsageData must run before the IsUsed checks below; the table is
                    // opened for write so that it can be called.
                    layerTable.GenerateUsageData();
                    /* Erase the unused layers that were enumerated during the purge. */
                    foreach (LayerTableRecord layerRecord in layersToPurge) {
                        // Caller-supplied records may be open read-only, so they are upgraded to
                        // write before a possible Erase.
                        if (!layerRecord.IsWriteEnabled) {
                            ObjectId layerId = layerRecord.ObjectId;
                            transactionManager.GetObject(layerId, OpenMode.ForWrite, false, false);
                        }
                        if (layerRecord.IsUsed) {
                            continue;/* This layer is in use, so do not erase it. */
                        }
                        // The flag is checked again because a caller-supplied collection may
                        // contain layers that are not flagged.
                        PltXDataReader xDataReader = new PltXDataReader(layerRecord);
                        if (!xDataReader.IsTbPlot) {
                            continue;/* This layer is not one that we own. */
                        }
                        layerRecord.Erase();
                    }
                    if (null != transactionHolder.GetTransaction()) {
                        transactionHolder.op_MemberSelection().Commit();
                        transactionHolder.GetTransaction().Dispose();
                        transactionHolder.release();
                    }
                    transactionManager.FlushGraphics();
                }
            }
        }

        internal void EraseAllPlotLayers() {
            // Passing null purges every unused plot-owned layer.
            this.ErasePlotLayers(null);
        }

        /// <summary>
        /// This field is set once in the constructor and is never null.
        /// </summary>
        private Document m_quadatorDocument;
    } /* PltDwgInspector */
}
