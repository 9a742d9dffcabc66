/*
 * Keeps a per-plot cache that exports each plot map's display model to an external DWG, imports
 * that DWG into the plot document as a block, and places references to that block in model space.
 * AddToRepository exports a map once and records its file path and coordinate-system unit. The
 * Insert methods then import the block on first use, create a tagged layer and add a block
 * reference. All three dictionaries are keyed by IPlotMap, so an export and its block are reused
 * for equal maps. Delete, DeleteAll and Dispose remove the entries and delete the exported files.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Display.DisplayModelManagement;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;

using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.DisplayManagement;
using Autodesk.Gis.Map.Project;
using Autodesk.AutoCAD.Runtime;

namespace Renritor.Plot.Api {
    /// <summary>
    /// Owned by one PltPlotDwg; every public method first checks that the given plot map belongs to
    /// that plot's PlotBase. The three dictionaries together describe a map's state: no entry means
    /// not exported, a path means exported, and a block descriptor means also imported into the
    /// plot document.
    /// </summary>
    public class PltExternalDrawingRepository : IDisposable {

        #region Public methods

        /// <summary>
        /// Prepares the display model for a map and exports it. Before delegating, the map must
        /// define every capture parameter and its display model map must be resolvable through
        /// lookupRepositories. The display model is loaded and optionally filtered even when the
        /// map is already registered; the delegated call then just returns the stored path.
        /// </summary>
        public String AddToRepository(IPlotMap plotMap, bool applySpatialFilter, ICollection<IDisplayModelRepository> lookupRepositories) {
            IDisplayModelMap dmm = null;

            this.ThrowOnBadPlotMap(plotMap);

            // All capture definitions are required because the export and the later placement read
            // both PlotCapture and WorldCapture.
            if(false == plotMap.IsCaptureDefined(CaptureDefinitions.All)) {
                throw new ArgumentException("The IPlotMap passed does not have all of its capturing parameters set - cannot create an external DWG for such an IPlotMap", "plotMap");
            }

            // A null result means none of the lookup repositories could supply the display model
            // map, which is reported as an invalid placeholder configuration rather than as a null
            // argument.
            dmm = PltApiUtils.LoadDisplayModelMap(plotMap, lookupRepositories);
            if(null == dmm) {
                throw new MapPlaceHolderInvalidException(plotMap, InvalidMapPlaceHolderConfigType.DisplayModelMap);
            }

            // When requested, the spatial filter is applied to the display model map before
            // export, so it limits what ends up in the DWG.
            if(applySpatialFilter) {
                PltApiUtils.ApplySpatialFilterToPlotMap(plotMap, dmm);
            }

            String result = this.AddToRepository(plotMap, dmm);

            return result;
        }

        /// <summary>
        /// Exports toBeExportedToDwg only if the map has no recorded path. Otherwise it returns the
        /// existing path and the given display model is ignored. On a first export it records both
        /// the file path and the CRS code and linear unit. CreateDisplayModelMapBlock later needs
        /// both, so the two dictionaries are filled together here.
        /// </summary>
        public String AddToRepository(IPlotMap plotMap, IDisplayModelMap toBeExportedToDwg) {
            String exportedDwgPath = null, exportTargetLayer = null, newUUID = null;
            Document currentDoc = null;
            PlotMapBlockImporter expParams = null;
            String displayModelCsCode = null;
            MeasuringUnit displayModelLinearUnit = MeasuringUnit.Undefined;
            KeyValuePair<String, MeasuringUnit> displayModelCsInfo;

            if(null == toBeExportedToDwg) {
                throw new ArgumentNullException("toBeExportedToDwg");
            }

            this.ThrowOnBadPlotMap(plotMap);

            // Contains writes the stored path into newUUID, so a repeat call returns the same
            // string as the first without exporting again.
            if(this.Contains(plotMap, ref newUUID)) {
                exportedDwgPath = newUUID;
            } else {
                // The active document is captured first because GenerateLayerName, and possibly
                // the export, switch the MDI active document to the plot document.
                currentDoc = Application.DocumentManager.MdiActiveDocument;
                long plotMapFid = plotMap.Feature.FID;
                // The layer name is built from a resource pattern and the map's FID, formatted
                // with the invariant culture so the digits do not depend on locale.
                // GenerateLayerName then adds a numeric suffix if that layer already exists.
                exportTargetLayer = this.GenerateLayerName(String.Format(PltResources.Instance.GetString("string_exportTargetLayer"), plotMapFid.ToString(CultureInfo.InvariantCulture)));

                expParams = new PlotMapBlockImporter(true);
                exportedDwgPath = expParams.ExportToDwg(toBeExportedToDwg, exportTargetLayer);

                // Restores whatever document was active before this method ran, so callers keep
                // working in their own drawing.
                if(Application.DocumentManager.MdiActiveDocument != currentDoc) {
                    Application.DocumentManager.MdiActiveDocument = currentDoc;
                }

                //gather information on the CS used in the DwgExport (if any) - we try to set this information
                // as properly as possible during import
                displayModelCsCode = null;
                displayModelLinearUnit = MeasuringUnit.Undefined;
                // The CRS code and linear unit are read from the display model map and the map's
                // connection. The unit is later used to scale the block on import and on preview
                // insertion.
                PltApiUtils.GetCsInfoFromDisplayModelMap(toBeExportedToDwg, plotMap.Connection, ref displayModelCsCode, ref displayModelLinearUnit);
                displayModelCsInfo = new KeyValuePair<String, MeasuringUnit>(displayModelCsCode, displayModelLinearUnit);

                //register the CS information we found
                this.dictPlotMap2DisplayModelMapUnit.Add(plotMap, displayModelCsInfo);

                // Neither Add can hit a duplicate key, because this branch runs only when Contains
                // found no entry for the map.
                this.dictPlotMap2InputPath.Add(plotMap, exportedDwgPath);

                // The returned value is the exported DWG path, the same string that GetFilename
                // and Contains later return.
                newUUID = exportedDwgPath;
            }

            return newUUID;
        }

        /// <summary>
        /// Returns the exported DWG path, or null when the map was never exported. An invalid or
        /// foreign map still throws through Contains.
        /// </summary>
        public String GetFilename(IPlotMap plotMap) {
            String result;
            String fileName = null;

            if(this.Contains(plotMap, ref fileName)) {
                result = fileName;
            } else {
                result = null;
            }

            return result;
        }

        /// <summary>
        /// Validates the map and reports whether it has an exported DWG, writing the path to
        /// dwgFileName. When it returns false, dwgFileName is set to null by TryGetValue.
        /// </summary>
        public Boolean Contains(IPlotMap plotMap, ref String dwgFileName) {
            Boolean result;

            this.ThrowOnBadPlotMap(plotMap);

            result = this.dictPlotMap2InputPath.TryGetValue(plotMap, out dwgFileName);

            return result;
        }

        /// <summary>
        /// Convenience overload for callers that only need to know whether the map is registered.
        /// </summary>
        public Boolean Contains(IPlotMap plotMap) {
            Boolean result;
            String fileName = null;

            result = this.Contains(plotMap, ref fileName);

            return result;
        }

        /// <summary>
        /// Removes every cached entry for the map. The block descriptor and CRS info are removed
        /// even when no path was recorded. The result is true when there was nothing to delete;
        /// otherwise it is the outcome of deleting the file.
        /// </summary>
        public Boolean Delete(IPlotMap plotMap) {
            Boolean result;
            String dwgFilename = null;

            this.ThrowOnBadPlotMap(plotMap);

            //eagerly remove the plotMap from its dictionaries
            this.dictPlotMap2BlockRef.Remove(plotMap);
            this.dictPlotMap2DisplayModelMapUnit.Remove(plotMap);

            // Having no exported file counts as success, so deleting an unknown or already-deleted
            // map is harmless and DeleteAll can report true.
            if(false == this.dictPlotMap2InputPath.TryGetValue(plotMap, out dwgFilename)) {
                result = true;

            } else {
                this.dictPlotMap2InputPath.Remove(plotMap);

                // The path entry is removed before the file deletion is attempted, so a failed
                // deletion still leaves the map unregistered and only the return value reports it.
                result = PltApiUtils.SafeDeleteFile(dwgFilename);
            }

            return result;
        }

        /// <summary>
        /// Deletes every registered map and returns false if any single file deletion failed.
        /// </summary>
        public Boolean DeleteAll() {
            IEnumerator<KeyValuePair<IPlotMap, String>> itEnum = null;
            Boolean allSucceeded = true;

            // Delete changes dictPlotMap2InputPath, which would invalidate an enumerator already
            // in use. So each pass takes a fresh enumerator, deletes only its first entry and
            // starts again. With three maps registered, the loop runs three passes.
            while(0 != this.dictPlotMap2InputPath.Count) {
                using(itEnum = this.dictPlotMap2InputPath.GetEnumerator()) {
                    if(itEnum.MoveNext()) {
                        KeyValuePair<IPlotMap, String> curKVPair = itEnum.Current;
                        // The &= keeps any false result, so one failed file deletion makes the
                        // whole call return false while the remaining maps are still deleted.
                        allSucceeded &= this.Delete(curKVPair.Key);
                    }
                }
            }

            return allSucceeded;
        }

        /// <summary>
        /// Places a scaled, rotated and clipped preview of the map's exported drawing. It exports
        /// the map if needed, applying the spatial filter, and imports the block if needed. It then
        /// creates a layer named after the block, tagged with XData type 2, makes targetMap the
        /// current map and inserts the reference. The reference's id, the layer id and the block
        /// descriptor are returned through insertedDescriptor.
        /// </summary>
        public void InsertAsPreview(
            ref PltDisplayModelMapBlockRefDescriptor insertedDescriptor, IPlotMap plotMap,
            Autodesk.Gis.Map.Platform.AcMapMap targetMap, ICollection<IDisplayModelRepository> lookupRepositories
            ) {
            Document exportDoc = null;
            Database exportDb = null;
            Transaction exportTr = null;
            PltDocumentLocker lockDocMgr = null;
            Autodesk.AutoCAD.DatabaseServices.TransactionManager trMgr = null;

            PltDisplayModelMapBlockDescriptor mapBlockDescriptor = null;
            PltDisplayModelMapBlockDescriptor createdDescriptor = null;
            PltDisplayModelMapBlockDescriptor insertedBlockDescriptor = null;

            String fileName = null;

            ObjectId blockId = ObjectId.Null, createdLayerId = ObjectId.Null;
            ObjectId refId = ObjectId.Null;

            String blockName = null;
            String crsCode = null;
            double mapScaleFactor = 0, mapRotationDiff_rad = 0;
            MeasuringUnit crsLinearUnit = MeasuringUnit.Undefined, inputMapBoundsUnit = MeasuringUnit.Undefined;
            LayerTableRecord ltr = null;
            BlockTableRecord btr = null;
            Renritor.Graphic.Point pt1 = null, pt2 = null;
            Polygon selectedMapFrame = null;
            IPlotBase plotBase = null;
            Scale displMapScale, geomMapScale;
            IPlotConnection plotConn = null;
            TBConnection tbConn = null;
            AcMapMapManagementService mapMgr = null;

            PltXDataWriter layerXDataRec = null;

            #region Check input params

            if(null == plotMap) {
                throw new ArgumentNullException("plotMap");
            }

            this.ThrowOnBadPlotMap(plotMap);

            if(null == targetMap) {
                throw new ArgumentNullException("targetMap");
            }

            // The export always uses the spatial filter here. For a map already in the repository,
            // the earlier export is reused as it is.
            if(false == this.Contains(plotMap, ref fileName)) {
                fileName = this.AddToRepository(plotMap, true, lookupRepositories);
            }
            #endregion

            #region Actual exporting
            try {
                // The block is imported into the plot document only once per map.
                // CreateDisplayModelMapBlock stores it in dictPlotMap2BlockRef, and a copy is made
                // from the returned descriptor.
                if(false == this.dictPlotMap2BlockRef.TryGetValue(plotMap, out mapBlockDescriptor)) {
                    this.CreateDisplayModelMapBlock(ref createdDescriptor, plotMap);
                    mapBlockDescriptor = new PltDisplayModelMapBlockDescriptor(createdDescriptor);
                }
                blockId = mapBlockDescriptor.BlockId;

                trMgr = this.parentPlotDoc.QuadatorDocument.TransactionManager;
                // The document lock and the transaction are released explicitly after the commit
                // below. The finally blocks only clean up when an exception left them set.
                lockDocMgr = new PltDocumentLocker(this.parentPlotDoc.QuadatorDocument, false, false);
                try {
                    // Start a transaction
                    exportTr = trMgr.StartTransaction();
                    try {
                        exportDoc = this.parentPlotDoc.QuadatorDocument;
                        exportDb = exportDoc.Database;

                        blockName = null;
                        trMgr.GetObject(exportDb.BlockTableId, OpenMode.ForRead, false, false);
                        btr = (BlockTableRecord)trMgr.GetObject(blockId, OpenMode.ForRead, false, false);
                        blockName = btr.Name;

                        plotBase = plotMap.Parent;
                        plotConn = plotMap.Connection;
                        tbConn = plotConn.Connection;
                        MeasuringUnit angularUnt = tbConn.GetUnit(MeasuringUnitType.Azimuth);
                        // Both angles are read in the connection's azimuth unit and converted to
                        // radians, since the block reference rotation is set in radians.
                        mapRotationDiff_rad = Conversion.FromUnitToUnit(plotBase.Rotation, angularUnt, MeasuringUnit.Radian);
                        double orientationRot_rad = Conversion.FromUnitToUnit(plotMap.Orientation, angularUnt, MeasuringUnit.Radian);

                        inputMapBoundsUnit = tbConn.GetUnit(MeasuringUnitType.Length);
                        // The indexer throws KeyNotFoundException when no CRS entry exists.
                        // AddToRepository writes that entry together with the path, and this
                        // exception is not caught by the AutoCAD-specific catch below.
                        KeyValuePair<String, MeasuringUnit> displModelDescr = dictPlotMap2DisplayModelMapUnit[plotMap];
                        crsCode = displModelDescr.Key;
                        crsLinearUnit = displModelDescr.Value;

                        // Factor that converts one unit of the display model's CRS into the
                        // connection's length unit, which is the unit the map bounds and the plot
                        // layout use.
                        double toLayoutUnitConvFactor = Conversion.FromUnitToUnit(1.0, crsLinearUnit, inputMapBoundsUnit);

                        displMapScale = plotBase.PlotScale;
                        geomMapScale = plotMap.PlotMapScale;
                        // Ratio of the plot's scale denominator to the map's scale denominator,
                        // times the unit factor. For example, denominators 1000 and 500 with a
                        // unit factor of 1 give a block scale of 2. CreateBlockReference rejects a
                        // result that is not finite or not positive.
                        mapScaleFactor = displMapScale.NormalizedDenominator / geomMapScale.NormalizedDenominator * toLayoutUnitConvFactor;

                        selectedMapFrame = plotMap.PlotCapture;
                        // The plot frame is treated as a line string whose first vertex is the
                        // anchor on the sheet. WorldCapture is the world point that must end up on
                        // that anchor.
                        pt1 = ((LineString)selectedMapFrame)[0];
                        pt2 = plotMap.WorldCapture;

                        // Net block rotation is the plot's rotation minus the map's orientation.
                        // For example, 0.5 rad and 0.2 rad give 0.3 rad.
                        mapRotationDiff_rad = (mapRotationDiff_rad - orientationRot_rad);

                        mapMgr = AcMapMapManagementService.GetInstance(exportDb);
                        // The current map is switched only when the names differ by ordinal
                        // comparison, so an already current target map is left alone.
                        if(false == mapMgr.CurrentMap.Name.Equals(targetMap.Name, StringComparison.Ordinal)) {
                            mapMgr.SetCurrentMap(targetMap);
                        }

                        // The preview layer takes the block's name. Its XData records the layer
                        // handle, layer type 2 and the map's FID, and is written before the
                        // transaction commits.
                        createdLayerId = PltApiUtils.CreateLayerAndGetId(exportDoc, blockName, ref ltr);
                        layerXDataRec = new PltXDataWriter(ltr);
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER", ltr.ObjectId.Handle.Value);
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER_TYPE", 2L);
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER_MAP_FID", plotMap.Feature.FID);

                        layerXDataRec.WriteXDataStack();

                        // The layer must be committed and the lock released before
                        // CreateBlockReference, which opens its own lock and transaction and
                        // assigns the reference to this layer.
                        exportTr.Commit();
                        exportTr.Dispose();
                        exportTr = null;
                        trMgr.FlushGraphics();
                        // Setting the fields to null after an explicit dispose keeps the finally
                        // blocks from disposing them a second time.
                        lockDocMgr.Dispose();
                        lockDocMgr = null;

                        Point3d insPoint = new Point3d(pt2.X, pt2.Y, pt2.Z);
                        Point3d anchorPt = new Point3d(pt1.X, pt1.Y, pt1.Z);
                        // Passing scaleBlockRef as true together with the frame causes the
                        // reference to be clipped to the plot frame and its layer to be added to
                        // the current display map.
                        refId = this.CreateBlockReference(plotMap, ViewMode.Preview, blockId, createdLayerId, true, anchorPt, insPoint, selectedMapFrame, mapScaleFactor, mapRotationDiff_rad);

                        mapBlockDescriptor.op_Implicit(ref insertedBlockDescriptor);
                        // The returned descriptor combines the block descriptor with the new
                        // reference id and the layer id.
                        insertedDescriptor = new PltDisplayModelMapBlockRefDescriptor(insertedBlockDescriptor, refId, createdLayerId);
                    } finally {
                        if(null != exportTr) {
                            exportTr.Dispose();
                        }
                    }
                } finally {
                    if(null != lockDocMgr) {
                        lockDocMgr.Dispose();
                    }
                }
            } catch(Autodesk.AutoCAD.Runtime.Exception) {
                // Only AutoCAD runtime exceptions are turned into this exception, which carries
                // the map's draw index and plot name. Argument and lookup exceptions pass through
                // unchanged.
                throw new PlotMapAutoCadBlockHandlingException(plotMap.DrawIndex, plotMap.Parent.Name);
            }
            #endregion
        }

        /// <summary>
        /// Same steps as InsertAsPreview, but the reference is placed at the origin with scale 1,
        /// no rotation and no clipping. Its layer name comes from a resource pattern around the
        /// block name and is tagged with XData type 3. The current display map is not changed, and
        /// the layer is not added to the display map.
        /// </summary>
        public void InsertUnscaled(
            ref PltDisplayModelMapBlockRefDescriptor insertedDescriptor, IPlotMap plotMap,
            ICollection<IDisplayModelRepository> lookupRepositories
            ) {
            Document exportDoc = null;
            Database exportDb = null;
            Transaction exportTr = null;
            PltDocumentLocker lockDocMgr = null;
            Autodesk.AutoCAD.DatabaseServices.TransactionManager trMgr = null;

            PltXDataWriter layerXDataRec = null;
            PltDisplayModelMapBlockDescriptor mapBlockDescriptor = null;
            PltDisplayModelMapBlockDescriptor insertedBlockDescriptor = null;

            String fileName = null;
            String exportLayerName = null;

            ObjectId blockId = ObjectId.Null, createdLayerId = ObjectId.Null;
            ObjectId refId = ObjectId.Null;

            String blockName = null;
            BlockTableRecord btr = null;
            LayerTableRecord ltr = null;

            #region Check input params

            if(null == plotMap) {
                throw new ArgumentNullException("plotMap");
            }
            this.ThrowOnBadPlotMap(plotMap);

            // Exports with the spatial filter applied when the map is not yet in the repository,
            // as the preview path does.
            if(false == this.Contains(plotMap, ref fileName)) {
                fileName = this.AddToRepository(plotMap, true, lookupRepositories);
            }
            #endregion

            #region Actual exporting
            try {
                // Imports the block into the plot document on first use and otherwise reuses the
                // cached descriptor.
                if(false == this.dictPlotMap2BlockRef.TryGetValue(plotMap, out mapBlockDescriptor)) {
                    PltDisplayModelMapBlockDescriptor tmp = null;
                    this.CreateDisplayModelMapBlock(ref tmp, plotMap);
                    mapBlockDescriptor = tmp.op_Implicit();
                }
                blockId = mapBlockDescriptor.BlockId;

                trMgr = this.parentPlotDoc.QuadatorDocument.TransactionManager;
                lockDocMgr = new PltDocumentLocker(this.parentPlotDoc.QuadatorDocument, false, false);
                try {
                    // Start a transaction
                    exportTr = trMgr.StartTransaction();
                    try {
                        exportDoc = this.parentPlotDoc.QuadatorDocument;
                        exportDb = exportDoc.Database;

                        blockName = null;
                        trMgr.GetObject(exportDb.BlockTableId, OpenMode.ForRead, false, false);
                        btr = (BlockTableRecord)trMgr.GetObject(blockId, OpenMode.ForRead, false, false);
                        blockName = btr.Name;

                        // The layer name derives from the block name through a resource format
                        // string. It is not run through GenerateLayerName, so no uniqueness suffix
                        // is added here.
                        exportLayerName = String.Format(PltResources.Instance.GetString("string_exportBlockRefLayerName"), blockName);

                        createdLayerId = PltApiUtils.CreateLayerAndGetId(exportDoc, exportLayerName, ref ltr);
                        layerXDataRec = new PltXDataWriter(ltr);
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER", ltr.ObjectId.Handle.Value);
                        // Layer type 3 marks the layer of an unscaled reference; the preview path
                        // writes 2.
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER_TYPE", 3L);
                        layerXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_LAYER_MAP_FID", plotMap.Feature.FID);

                        layerXDataRec.WriteXDataStack();

                        exportTr.Commit();
                        exportTr.Dispose();
                        exportTr = null;
                        trMgr.FlushGraphics();
                        lockDocMgr.Dispose();
                        lockDocMgr = null;

                        // The short overload inserts at the origin, so the block's own coordinates
                        // are kept unchanged in model space.
                        refId = this.CreateBlockReference(plotMap, ViewMode.ModelView, blockId, createdLayerId);

                        mapBlockDescriptor.op_Implicit(ref insertedBlockDescriptor);
                        insertedDescriptor = new PltDisplayModelMapBlockRefDescriptor(insertedBlockDescriptor, refId, createdLayerId);
                    } finally {
                        if(null != exportTr) {
                            exportTr.Dispose();
                        }
                    }
                } finally {
                    if(null != lockDocMgr) {
                        lockDocMgr.Dispose();
                    }
                }
            } catch(Autodesk.AutoCAD.Runtime.Exception) {
                throw new PlotMapAutoCadBlockHandlingException(plotMap.DrawIndex, plotMap.Parent.Name);
            }
            #endregion
        }

        #endregion

        #region Internal methods

        /// <summary>
        /// Internal constructor: only code in the same assembly creates repositories, each bound to
        /// one plot document, with empty caches.
        /// </summary>
        internal PltExternalDrawingRepository(PltPlotDwg parentPlotDoc) {
            if(null == parentPlotDoc) {
                throw new ArgumentNullException("plotDwg");
            }

            this.parentPlotDoc = parentPlotDoc;

            // All three caches start empty. An entry in the path cache is what makes Contains
            // true.
            this.dictPlotMap2InputPath = new Dictionary<IPlotMap, String>();
            this.dictPlotMap2BlockRef = new Dictionary<IPlotMap, PltDisplayModelMapBlockDescriptor>();
            this.dictPlotMap2DisplayModelMapUnit = new Dictionary<IPlotMap, KeyValuePair<string, MeasuringUnit>>();
        }

        #endregion

        #region Protected methods

        /// <summary>
        /// Only the managed branch does work. Passing false leaves the caches and the exported
        /// files untouched.
        /// </summary>
        protected virtual void Dispose(Boolean disposing) {
            if(disposing) {
                this.DisposeManaged();
            }
        }

        #endregion

        #region Private methods

        #region Resource related methods

        /// <summary>
        /// Deletes all exported files first, then drops the reference to the plot and clears the
        /// caches, so the repository cannot be used afterwards.
        /// </summary>
        private void DisposeManaged() {
            // The boolean result is ignored here. Files that fail to delete are still removed from
            // the cache.
            this.DeleteAll();

            this.parentPlotDoc = null;
            this.dictPlotMap2InputPath.Clear();
            this.dictPlotMap2BlockRef.Clear();
            this.dictPlotMap2DisplayModelMapUnit.Clear();
        }

        #endregion

        #region Other methods

        /// <summary>
        /// Returns the block descriptor for the map through result, importing the exported DWG as a
        /// block into the plot document on the first call. It requires both a non-empty export path
        /// and a recorded length unit, and throws InvalidOperationException if either is missing. A
        /// new import is cached in dictPlotMap2BlockRef so later calls skip it.
        /// </summary>
        private void CreateDisplayModelMapBlock(ref PltDisplayModelMapBlockDescriptor result, IPlotMap plotMap) {
            String fileName = null;
            PltDisplayModelMapBlockDescriptor mapBlockDescriptor = null;
            PltDisplayModelMapBlockDescriptor importedDescriptor = null;
            String exportLayerName = null;
            PlotMapBlockImporter diExp;
            MeasuringUnit unitDwgRef;
            KeyValuePair<String, MeasuringUnit> displMapCsInfo;

            if(!this.dictPlotMap2BlockRef.TryGetValue(plotMap, out mapBlockDescriptor)) {
                fileName = null;

                // A missing or empty path means AddToRepository has not run for this map, or
                // Delete has removed it.
                if(false == this.dictPlotMap2InputPath.TryGetValue(plotMap, out fileName) || String.IsNullOrEmpty(fileName)) {
                    throw new InvalidOperationException(String.Format("No external DWG seems to have been associated with the IPlotMap with the FID [{0}] - parent plot was '{1}'",
                        plotMap.Feature.FID, plotMap.Parent.Name));
                }

                unitDwgRef = MeasuringUnit.Undefined;
                displMapCsInfo = default(KeyValuePair<String, MeasuringUnit>);
                Boolean keyFound = this.dictPlotMap2DisplayModelMapUnit.TryGetValue(plotMap, out displMapCsInfo);
                if(keyFound) {
                    unitDwgRef = displMapCsInfo.Value;
                } else {
                    unitDwgRef = MeasuringUnit.Undefined;
                }

                // The DWG unit must exist and be a length unit, because the importer uses it to
                // scale the drawing into the plot document. An angular or undefined unit is
                // rejected.
                if(!keyFound || MeasuringUnit.Undefined == unitDwgRef || MeasuringUnitType.Length != UnitDefinitions.UnitDef(unitDwgRef).UnitType) {
                    throw new InvalidOperationException(String.Format("No valid length unit could be found for the DWG '{0}' - has been exported for IPlotMap with the FID [{1}]",
                        fileName, plotMap.Feature.FID));
                }

                long plotMapFid = plotMap.Feature.FID;
                // Same base pattern as the export target layer. The name is made unique against
                // the plot document's current layers, so a later call may get a suffix such as _1.
                exportLayerName = this.GenerateLayerName(String.Format(PltResources.Instance.GetString("string_exportTargetLayer"), plotMapFid.ToString(CultureInfo.InvariantCulture)));

                diExp = new PlotMapBlockImporter(true);
                diExp.ImportAsBlock(ref importedDescriptor, plotMap, fileName, exportLayerName, this.parentPlotDoc.QuadatorDocument, unitDwgRef);

                mapBlockDescriptor = importedDescriptor.op_Implicit();
                // Add cannot meet an existing key, because this branch runs only when the lookup
                // above failed.
                this.dictPlotMap2BlockRef.Add(plotMap, mapBlockDescriptor);
                mapBlockDescriptor.op_Implicit(ref result);
            } else {
                mapBlockDescriptor.op_Implicit(ref result);
            }
        }

        /// <summary>
        /// Creates a block reference in the plot document's model space for the map. The block's
        /// geometry point insPt, after rotation and scaling, lands on the sheet point pt1. The
        /// scale factor must be finite and positive and the rotation must be finite. A null blockId
        /// or plotMap throws. The reference gets XData with its handle, the view mode and the map
        /// FID, and is clipped when a frame is given.
        /// </summary>
        private ObjectId CreateBlockReference(IPlotMap plotMap, ViewMode viewMode, ObjectId blockId, ObjectId createdLayerId, Boolean scaleBlockRef, Point3d pt1, Point3d insPt, Polygon selectedMapFrame, double blockScalingFactor, double finalRotationCCW) {
            ObjectId result = ObjectId.Null;
            BlockReference refBlock = null;
            PltXDataWriter blockRefXDataRec = null;
            PltDocumentLocker lockDocMgr = null;
            Transaction exportTr = null;
            Document curDocument = null;
            Autodesk.AutoCAD.DatabaseServices.TransactionManager trMgr = null;

            Boolean blockRefLayerIdCanBeSet;
            Point3d blockRefInsertion;
            ObjectId blockRefId, createdRefId = ObjectId.Null;
            BlockTableRecord ms = null;

            Database dwgDb = null;

            if(null == plotMap) {
                throw new ArgumentNullException("Parameter must not be null", "plotMap");
            }
            if(blockId.IsNull) {
                throw new ArgumentException("Cannot create a block reference for a NULL object ID", "blockId");
            }
            // A zero, negative or non-finite scale would make the block transform degenerate and
            // the clip inversion impossible, so such values are rejected up front.
            if(Double.IsNaN(blockScalingFactor) || Double.IsInfinity(blockScalingFactor) || blockScalingFactor <= 0.0) {
                throw new ArgumentException("Parameter must be a valid double number greater than 0", "blockScalingFactor");
            }
            if(Double.IsNaN(finalRotationCCW) || Double.IsInfinity(finalRotationCCW)) {
                throw new ArgumentException("Parameter must be a valid double number", "finalRotationCCW");
            }

            curDocument = this.parentPlotDoc.QuadatorDocument;

            dwgDb = curDocument.Database;
            trMgr = curDocument.TransactionManager;

            // This method takes its own lock and transaction, which is why the callers release
            // theirs before calling it.
            lockDocMgr = new PltDocumentLocker(curDocument, false, false);
            try {
                // Start a transaction
                exportTr = trMgr.StartTransaction();
                try {
                    blockRefInsertion = Point3d.Origin;

                    //compute insertion point for the block reference, if the block should be scaled etc.
                    if(0 != finalRotationCCW) {
                        // insPt is rotated about the origin by the same angle the reference will
                        // get, so the offset below matches how AutoCAD rotates the block around
                        // its insertion point.
                        Point3d pivotPoint = Point3d.Origin;
                        Vector3d rotAxis = Vector3d.ZAxis;
                        Autodesk.AutoCAD.Geometry.Matrix3d rotMat = Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(finalRotationCCW, rotAxis, pivotPoint);
                        insPt = insPt.TransformBy(rotMat);
                    }
                    Point3d scalingPivotPoint = Point3d.Origin;
                    // The uniform scale is applied after the rotation. The two commute, so the
                    // order does not change the result.
                    Autodesk.AutoCAD.Geometry.Matrix3d scaleMat = Autodesk.AutoCAD.Geometry.Matrix3d.Scaling(blockScalingFactor, scalingPivotPoint);
                    insPt = insPt.TransformBy(scaleMat);

                    Vector3d toCreateBlockReferenceDiff = insPt.GetAsVector();

                    // Insertion equals anchor minus transformed point. For example, insPt (10,0,0)
                    // rotated by pi/2 becomes (0,10,0) and scaled by 2 becomes (0,20,0). With pt1
                    // at (100,100,0) the insertion is (100,80,0), and the block point (10,0,0) is
                    // drawn at (100,100,0).
                    blockRefInsertion = pt1 - toCreateBlockReferenceDiff;

                    // open the block table
                    ObjectId blockTableId = dwgDb.BlockTableId;
                    BlockTable blockTable = (BlockTable)trMgr.GetObject(blockTableId, OpenMode.ForRead);

                    // open the model space block table record
                    blockRefId = blockTable[BlockTableRecord.ModelSpace];
                    // Model space is opened for write because the new reference is appended to it.
                    ms = (BlockTableRecord)trMgr.GetObject(blockRefId, OpenMode.ForWrite);

                    // Now create a BlockReference object and assign
                    // its BlockTableRecord's ID
                    refBlock = new BlockReference(blockRefInsertion, blockId);

                    //set a valid rotation
                    refBlock.Rotation = finalRotationCCW;

                    //set a valid scale factor
                    Scale3d refBlockScaleFactors;
                    refBlockScaleFactors = new Scale3d(blockScalingFactor);
                    refBlock.ScaleFactors = refBlockScaleFactors;

                    // The layer is set only for a non-null id, as the comment below explains;
                    // otherwise the reference keeps the database's current layer.
                    blockRefLayerIdCanBeSet = (false == createdLayerId.IsNull);
                    if(blockRefLayerIdCanBeSet) {
                        // this resets even ObjectId.Null to layer "0", so don't use it for unspecified layer here...
                        refBlock.LayerId = createdLayerId;
                    }

                    // Appending to model space and registering with the transaction must both
                    // happen before the XData write and the clip, which need a database-resident
                    // entity with a handle.
                    createdRefId = ms.AppendEntity(refBlock);
                    trMgr.AddNewlyCreatedDBObject(refBlock, true);

                    blockRefXDataRec = new PltXDataWriter(refBlock);
                    blockRefXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_BLOCK_REFERENCE", refBlock.ObjectId.Handle.Value);
                    // The ViewMode value is stored as a long, so readers of the XData can tell
                    // preview references from model-view references.
                    blockRefXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_BLOCK_REFERENCE_TYPE", (long)viewMode);
                    blockRefXDataRec.AddValue("JALRANIX_RENRITOR_PLOT_BLOCK_REFERENCE_MAP_FID", plotMap.Feature.FID);

                    blockRefXDataRec.WriteXDataStack();

                    // Clipping is skipped when no frame is given, which is always the case for the
                    // unscaled overload.
                    if(null != selectedMapFrame) {
                        this.ClipBlockRef(refBlock, selectedMapFrame);
                    }

                    exportTr.Commit();
                    // The lock is released before ensureLayerIsUsedForDisplaying, which takes its
                    // own document lock and transaction.
                    lockDocMgr.Dispose();
                    lockDocMgr = null;

                    // Only the preview path passes scaleBlockRef as true, so only preview layers
                    // are added to the current display map.
                    if(scaleBlockRef && blockRefLayerIdCanBeSet) {
                        this.ensureLayerIsUsedForDisplaying(createdLayerId);
                    }

                    // Read after the commit; this is the same id that AppendEntity returned.
                    result = refBlock.ObjectId;
                } finally {
                    exportTr.Dispose();
                }
            } finally {
                if(null != lockDocMgr) {
                    lockDocMgr.Dispose();
                }
            }

            return result;
        }

        /// <summary>
        /// Inserts the block at the origin with scale 1, no rotation, no clip and no display-map
        /// layer. Both points are the origin, so the computed insertion is the origin.
        /// </summary>
        private ObjectId CreateBlockReference(IPlotMap plotMap, ViewMode viewMode, ObjectId blockId, ObjectId createdLayerId) {
            ObjectId result;
            Point3d pt0 = Point3d.Origin;
            Point3d pt1 = Point3d.Origin;

            result = this.CreateBlockReference(plotMap, viewMode, blockId, createdLayerId, false, pt0, pt1, null, 1.0, 0.0);

            return result;
        }

        /// <summary>
        /// Returns the first candidate name without an existing layer in the plot document, trying
        /// pattern, then pattern_1, pattern_2 and so on. Throws when the pattern or a suffixed
        /// candidate is not a valid AutoCAD symbol name, for example when the suffix makes it too
        /// long.
        /// </summary>
        private String GenerateLayerName(String pattern) {
            String result;
            Autodesk.AutoCAD.ApplicationServices.Document curDoc = null;
            Autodesk.AutoCAD.ApplicationServices.Document activeDoc = null;
            String modifiedPattern = null;
            int iteration = 0;

            if(String.IsNullOrEmpty(pattern)) {
                throw new ArgumentException("Parameter must neither be null nor an empty string", "pattern");
            }
            if(false == PltApiUtils.IsValidSymbolName(pattern)) {
                throw new ArgumentException(String.Format("The pattern '{0}' is not valid for an AutoCAD layer name", pattern), "pattern");
            }

            // The plot document is made active so the layer lookup runs against it. It is not
            // switched back here; AddToRepository restores the active document itself.
            curDoc = this.parentPlotDoc.QuadatorDocument;
            activeDoc = Application.DocumentManager.MdiActiveDocument;
            if(activeDoc != curDoc) {
                Application.DocumentManager.MdiActiveDocument = curDoc;
            }

            for(; ; ++iteration) {
                // Suffixes are formatted with the invariant culture. Iteration 0 tries the bare
                // pattern, and the loop ends only by finding a free name or by throwing.
                modifiedPattern = (0 == iteration) ? pattern : String.Format("{0}_{1}", pattern, iteration.ToString(CultureInfo.InvariantCulture));

                if(false == PltApiUtils.IsValidSymbolName(modifiedPattern)) {
                    throw new ArgumentException(String.Format("The pattern\n'{0}'\ncannot be used to create a valid AutoCAD layer name - make sure, the base pattern isn't too long\n.Tried to use\n'{1}'\n as an AutoCAD layer name", pattern, modifiedPattern), "pattern");
                }

                //treat a null pointer here as success
                if(null == PltApiUtils.GetLayerByNameForDocument(curDoc, modifiedPattern)) {
                    // A missing layer means the name is free.
                    result = modifiedPattern;
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Clips a block reference to the map frame by attaching a spatial filter. This happens
        /// only while model space is the active tile mode; otherwise the reference stays unclipped.
        /// If attaching the filter fails, the method returns without clipping and the finally block
        /// disposes the unused filter.
        /// </summary>
        private void ClipBlockRef(BlockReference refBlock, Polygon selectedMapFrame) {
            Database curDB = null;
            Point2dCollection mapFrameInPlotUnits = null;
            Autodesk.AutoCAD.DatabaseServices.Filters.SpatialFilter curFilter = null;
            unsafe
            {
                curDB = refBlock.Database;
                if(curDB.TileMode) {
                    curFilter = new Autodesk.AutoCAD.DatabaseServices.Filters.SpatialFilter();
                    try {
                        // The frame is in drawing coordinates, but the filter boundary must be in
                        // the block's own coordinates. So each vertex goes through the inverse of
                        // the reference's block transform, which is why the reference's scale and
                        // rotation must already be set.
                        Autodesk.AutoCAD.Geometry.Matrix3d inverseBlockTransform = refBlock.BlockTransform;
                        inverseBlockTransform = inverseBlockTransform.Inverse();
                        mapFrameInPlotUnits = new Point2dCollection();
                        // Only X and Y of each transformed vertex are kept, since the filter
                        // boundary is a 2D polygon in the plane given below.
                        foreach(LinePoint curPt in (LineString)selectedMapFrame) {
                            Point3d pt3d = new Point3d(curPt.X, curPt.Y, curPt.Z);
                            pt3d = pt3d.TransformBy(inverseBlockTransform);
                            Point2d pt2d = new Point2d(pt3d.X, pt3d.Y);
                            mapFrameInPlotUnits.Add(pt2d);
                        }

                        Vector3d normalVector = curDB.Ucsydir;
                        // The cross product of the UCS X and Y axes gives the UCS Z axis, which is
                        // used as the filter's normal.
                        Vector3d transposedVector = curDB.Ucsxdir.CrossProduct(normalVector);

                        double elevation = curDB.Elevation;
                        // Front and back clip distances of plus and minus 1e300 leave the clip
                        // unlimited in depth, and the final true enables the filter.
                        Autodesk.AutoCAD.DatabaseServices.Filters.SpatialFilterDefinition filterDef = new Autodesk.AutoCAD.DatabaseServices.Filters.SpatialFilterDefinition(
                            mapFrameInPlotUnits, transposedVector, elevation, 1e300, -1e300, true);
                        curFilter.Definition = filterDef;

                        System.IntPtr unmanagedPtrToAdd;
                        System.IntPtr unmanagedPtrThis;

                        unmanagedPtrToAdd = curFilter.UnmanagedObject;
                        unmanagedPtrThis = refBlock.UnmanagedObject;

                        // On a non-OK status, the finally block disposes the filter, since it was
                        // never added to the database.
                        if(ErrorStatus.OK != refBlock.SpatialFilter(curFilter)) {
                            return;
                        }

                        // create the filter and append it to the block reference being created
                        curDB.TransactionManager.AddNewlyCreatedDBObject(curFilter, true);
                        // Once the transaction owns the filter, the local reference is cleared so
                        // the finally block does not dispose a database-resident object.
                        curFilter = null;
                    } finally {
                        if(null != curFilter) {
                            curFilter.Dispose();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a layer to the current display map of the active project, with the layer's name as
        /// its acquisition statement, so the preview's layer is drawn through the display manager.
        /// Runs in its own lock and transaction.
        /// </summary>
        private void ensureLayerIsUsedForDisplaying(ObjectId layerId) {
            Database dwgDB;
            Autodesk.AutoCAD.DatabaseServices.TransactionManager trMgr;
            LayerElement layerDescriptorElement;
            Autodesk.Gis.Map.DisplayManagement.Map displayMap;

            dwgDB = this.parentPlotDoc.QuadatorDocument.Database;
            trMgr = dwgDB.TransactionManager;

            using(PltDocumentLocker lockDocMgr = new PltDocumentLocker(this.parentPlotDoc.QuadatorDocument, false, false)) {
                using(Transaction tr = trMgr.StartTransaction()) {

                    //walk the GIS Map/Project hierarchy to get to the layers
                    MapApplication mapApp = HostMapApplicationServices.Application;
                    ProjectModel prj = mapApp.ActiveProject;
                    DisplayManager dispMgr = DisplayManager.Create(prj);
                    ObjectId mapManagerId = dispMgr.MapManagerId(prj, true);
                    // The map manager of the active project gives the current map id; that map is
                    // opened for write because a new layer element is added to it.
                    MapManager mapMgr = trMgr.GetObject(mapManagerId, OpenMode.ForRead) as MapManager;
                    ObjectId mapId = mapMgr.CurrentMapId;
                    displayMap = trMgr.GetObject(mapId, OpenMode.ForWrite) as Autodesk.Gis.Map.DisplayManagement.Map;

                    //suspend the update of the draw order, until the operation has finished (otherwise, newly added layers
                    // are rearranged with each FilterNewLayers(true) call - resulting in the newly generated layers to be put
                    // above the so-far regularly generated layers
                    int suspendDrawOrderRedraws = displayMap.SuspendFixingDrawOrder();

                    // open the layer table
                    ObjectId layersId = dwgDB.LayerTableId;
                    trMgr.GetObject(layersId, OpenMode.ForRead);

                    // open the layer table record
                    LayerTableRecord layerRec = trMgr.GetObject(layerId, OpenMode.ForRead) as LayerTableRecord;
                    String layerRecName = layerRec.Name;

                    // The element takes the layer's name both as display name and as acquisition
                    // statement, so it selects the entities on that layer.
                    layerDescriptorElement = Autodesk.Gis.Map.DisplayManagement.LayerElement.Create();
                    layerDescriptorElement.Name = layerRecName;
                    String layerName = layerRecName;
                    LayerDataSourceDescriptor lyrDSD = LayerDataSourceDescriptor.Create();
                    lyrDSD.AcquisitionStatement = layerName;

                    // The position where the element is inserted comes from the iterator that
                    // NewIterator(true, false) returns over the display map.
                    System.Collections.IEnumerator objIterator = displayMap.NewIterator(true, false);
                    ObjectId lyrGrpId = displayMap.AddItem(layerDescriptorElement, objIterator);

                    layerDescriptorElement.AcquisitionCriteria = lyrDSD;

                    // The new element is registered with this transaction, which the commit below
                    // persists.
                    tr.AddNewlyCreatedDBObject(layerDescriptorElement, true);

                    // Draw-order fixing is resumed only after the element has been added, so the
                    // new layer is placed in a single pass.
                    suspendDrawOrderRedraws = displayMap.ResumeFixingDrawOrder(true);

                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Guards every public entry point. The map must be non-null and must belong to the
        /// PlotBase of the plot document this repository was built for, so keys from another plot
        /// never enter the caches.
        /// </summary>
        private void ThrowOnBadPlotMap(IPlotMap plotMap) {
            if(null == plotMap) {
                throw new ArgumentNullException("plotMap");
            }
            // Compared with Equals on the parent, so equality as defined by the plot base type
            // decides whether the map belongs here.
            if(false == plotMap.Parent.Equals(this.parentPlotDoc.PlotBase)) {
                throw new ArgumentException("The IPlotMap's parent isn't the same as assigned to PltPlotDwg passed to the ctor", "plotMap");
            }
        }

        #endregion

        #endregion

        #region Private properties and attributes

        /// <summary>
        /// The plot that owns this repository; its drawing document receives the imported blocks,
        /// layers and references. It is set to null on dispose.
        /// </summary>
        PltPlotDwg parentPlotDoc;

        /// <summary>
        /// Exported DWG path per map. This entry decides Contains and is the file that Delete
        /// removes from disk.
        /// </summary>
        IDictionary<IPlotMap, String> dictPlotMap2InputPath;
        /// <summary>
        /// Block imported into the plot document per map. It is filled lazily by
        /// CreateDisplayModelMapBlock, and only for maps that already have a path.
        /// </summary>
        IDictionary<IPlotMap, PltDisplayModelMapBlockDescriptor> dictPlotMap2BlockRef;
        /// <summary>
        /// CRS code and linear unit of each map's display model, written together with the path.
        /// Both the import scaling and the preview scale factor read it.
        /// </summary>
        IDictionary<IPlotMap, KeyValuePair<String, MeasuringUnit> > dictPlotMap2DisplayModelMapUnit;

        #endregion

        #region IDispose Members

        /// <summary>
        /// Disposes the managed state, which deletes all exported files. SuppressFinalize then
        /// skips finalization of this instance.
        /// </summary>
        public void Dispose() {
            //always dispose explicitly from managed code
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
