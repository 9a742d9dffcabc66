/*
 * Imports a DWG file into an AutoCAD document as a named block for a plot map, then tags the new
 * block and the layers and block records created by the insertion with extended data that ties
 * them to the map. ImportAsBlock checks its arguments, activates and locks the target document and
 * starts a transaction. During the insertion, OnObjectAppended gathers appended layers and block
 * records into two instance sets, which are created fresh for each import and reset to null
 * afterwards. The collected objects then receive their xdata, the transaction commits, and the
 * block id and layer ids are returned through the ref descriptor.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.IO;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;

using Renritor.Data.UnitSupport;
using Renritor.Plot.Data;
using Renritor.Collections;
using Renritor.Collections.Generic;

using ClrMarshalling;

namespace Renritor.Plot.Api
{
	/// <summary>
	/// not public - only called within this assembly
	/// implements import...
	/// </summary>
	internal partial class PlotMapBlockImporter
	{
        /// <summary>
        /// Returns the full path of a GUID-named .dwg in the temp directory that does not exist
        /// yet; it only checks for existence and creates nothing. File-system and security failures
        /// are rethrown as TemporaryFileAccessException.
        /// </summary>
        string CreateTemporaryDwgFileName()
        {
            String directoryPath = null;

            String filename = null;
            FileInfo file = null;

            // With a limit of 100, the loop gives up after 100 consecutive GUID names that already
            // exist.
            const int MAX_LOOP = 100; // quite arbitrary
            int count = 0; 

            try
            {
                directoryPath = Path.GetTempPath();

                for (;;)
                {
                    Guid guid = Guid.NewGuid();
                    filename = guid.ToString() + ".dwg";

                    file = new FileInfo(directoryPath + @"\" + filename);
                    if (!file.Exists)
                    {
                        return file.FullName;
                    }
                    ++count;
                    if (count >= MAX_LOOP)
                    {
                        // too many IDs used - should nearly never happen
                        // leave throw outside try block - will end up in catch block otherwise
                        break;
                    }
                }
            }
            catch (SecurityException se)
            {
                // Security, access and I/O failures keep the original exception as inner
                // exception; argument and not-supported failures are wrapped without it.
                throw new TemporaryFileAccessException(se);
            }
            catch (ArgumentException)
            {
                // don't supply inner exception since it not publicly visible
                throw new TemporaryFileAccessException();
            }
            catch (UnauthorizedAccessException unax)
            {
                throw new TemporaryFileAccessException(unax);
            }
            catch (NotSupportedException)
            {
                // No support for alternating data streams on the temp. file system
                // don't supply inner exception since it not publicly visible
                throw new TemporaryFileAccessException();
            }
            catch (IOException ioe)
            {
                throw new TemporaryFileAccessException(ioe);
            }

            // Reached only through the break, after MAX_LOOP names were all taken.
            throw new TemporaryFileAccessException();
        }

        /// <summary>
        /// Handler for Database.ObjectAppended while a drawing is inserted: collects every layer
        /// and block table record appended to the target database so it can later be tagged with
        /// the map's extended data. Other object types are ignored here.
        /// </summary>
        void OnObjectAppended(Object sender, ObjectEventArgs evArgs)
        {
            DBObject newObj;
            LayerTableRecord layerRec;

            newObj = evArgs.DBObject;

            // The object is tested separately as a layer and as a block record, and anything else
            // falls through untouched.
            layerRec = newObj as LayerTableRecord;
            if (null != layerRec)
            {
                // Relies on the sets being non-null, which holds because ImportAsBlock attaches
                // this handler only after creating them.
                appendedLayers.Put(layerRec);
            }

            BlockTableRecord blockRec = newObj as BlockTableRecord;
            if (null != blockRec)
            {
                appendedBlockRecords.Put(blockRec);
            }
        }

        bool enabled;
        /// <summary>
        /// Set only while ImportAsBlock runs an insertion and null otherwise, so they hold the
        /// objects appended by the current import alone.
        /// </summary>
        HashSet<LayerTableRecord> appendedLayers;
        HashSet<BlockTableRecord> appendedBlockRecords;
       
		/// <summary>
		/// MarshalAs U1 marshals the flag as a single byte when it crosses an interop boundary.
		/// </summary>
		internal PlotMapBlockImporter([MarshalAs(UnmanagedType.U1)] bool enabled)
		{
            this.enabled = enabled;
        }

        /// <summary>
        /// Requires a non-null map, document and file name, a non-empty file name and a unit whose
        /// type is Length; the descriptor is assigned only after a successful commit.
        /// </summary>
        public void ImportAsBlock(ref PltDisplayModelMapBlockDescriptor pltDisplayModelMapBlockDescriptor,
            IPlotMap plotMap, string dwgFilename, string exportQuadatorLayerName, Document targetDocument, MeasuringUnit blockLengthUnit)
        {
            // Casting to Object forces a reference comparison, so no overloaded == on the
            // parameter type is used.
            if (null == (Object)plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            if (null == (Object)targetDocument)
            {
                throw new ArgumentNullException("targetDocument");
            }

            if (null == (Object)dwgFilename)
            {
                throw new ArgumentNullException("dwgFilename");
            }

            if (string.IsNullOrEmpty(dwgFilename))
            {
                throw new ArgumentException("Parmeter must not be an empty string", "dwgFilename");
            }

            // MeasuringUnit.Undefined is rejected first so UnitDef is only asked about a real unit.
            if (MeasuringUnit.Undefined == blockLengthUnit ||
                MeasuringUnitType.Length != UnitDefinitions.UnitDef(blockLengthUnit).UnitType)
            {
                throw new ArgumentException(
                    string.Format("The parameter doesn't denote a valid length unit - '{0}' has been passed",
                    Enum.GetName(typeof(MeasuringUnit), blockLengthUnit)), "blockLengthUnit");
            }

            // Formatting the FID with the invariant culture keeps the block name independent of
            // the current culture settings.
            long mapFid = plotMap.Feature.FID;
            String blockName = string.Format(PltResources.Instance.GetString("string_exportBlockName"), mapFid.ToString(CultureInfo.InvariantCulture));

            using (TransactionHolder transaction = new TransactionHolder())
            {
                // The target document is made active before it is locked and its transaction is
                // started.
                if (Application.DocumentManager.MdiActiveDocument != targetDocument)
                {
                    Application.DocumentManager.MdiActiveDocument = targetDocument;
                }

                using (PltDocumentLocker documentLock = new PltDocumentLocker(targetDocument, false, false))
                {
                    TransactionManager transManager = targetDocument.TransactionManager;                    
                    // The holder takes the transaction, which is later committed through
                    // op_MemberSelection.
                    transaction.reset(transManager.StartTransaction());

                    PltDwgBlockImporter importer = new PltDwgBlockImporter(dwgFilename);
                    ObjectEventHandler eventHandler = new ObjectEventHandler(OnObjectAppended);

                    ObjectId blockTableRecId = new ObjectId();
                    Database targetDatabase;
                    targetDatabase = targetDocument.Database;
                    HashSet<LayerTableRecord> layers;
                    HashSet<BlockTableRecord> blockRecords;                    
                    try
                    {
                        // Fresh sets per import; layers and block records appended during the
                        // insertion are gathered by OnObjectAppended.
                        appendedLayers = new HashSet<LayerTableRecord>();
                        appendedBlockRecords = new HashSet<BlockTableRecord>();
                        // Attached only after both sets exist, so the handler never adds to a null
                        // set.
                        targetDatabase.ObjectAppended += eventHandler;

                        PlotLayerExporter blockInspector = new PlotLayerExporter(targetDocument, exportQuadatorLayerName, plotMap);
                        BlockInsertingHandler blockInsertion = new BlockInsertingHandler(blockInspector.InspectDatabase);

                        // Every layer and block record appended between attaching and detaching
                        // the handler, including those from this insertion, ends up in the sets.
                        blockTableRecId = importer.InsertDwgAsBlock(blockName, true, targetDatabase, blockInsertion);

                        // The sets are copied to locals because the finally block clears the
                        // fields.
                        layers = appendedLayers;
                        blockRecords = appendedBlockRecords;
                        
                    }
                    finally
                    {
                        // Detaching in finally stops the handler from staying on the database if
                        // the insertion throws.
                        targetDatabase.ObjectAppended -= eventHandler;
                        appendedLayers = null;
                        appendedBlockRecords = null;
                    }

                    ObjectId blockTableId = targetDatabase.BlockTableId;
                    transManager.GetObject(blockTableId, OpenMode.ForRead, false, false);

                    BlockTableRecord blockTableRecord;
                    // The map block is opened for writing so that its units can be reset and its
                    // xdata written.
                    blockTableRecord = (BlockTableRecord)transManager.GetObject(blockTableRecId, OpenMode.ForWrite, false, false);
                    blockTableRecord.Units = global::Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined;

                    PltXDataWriter blockWriter = new PltXDataWriter(blockTableRecord);

                    // Type 1 marks the map block itself and stores its own id together with the
                    // map FID.
                    blockWriter.AddValue("ADSK_RENRITOR_PLOT_BLOCK", blockTableRecId);
                    blockWriter.AddValue("ADSK_RENRITOR_PLOT_BLOCK_TYPE", 1L);
                    blockWriter.AddValue("ADSK_RENRITOR_PLOT_BLOCK_MAP_FID", mapFid);
                    blockWriter.WriteXDataStack();

                    // layers, setting xdata for each, building up list of layers in import drawing
                    ObjectIdCollection layerIds = new ObjectIdCollection();

                    // Each collected layer is opened for writing and tagged as type 4 with its
                    // handle value and the map FID, and its id is added to the list returned in
                    // the descriptor.
                    foreach (LayerTableRecord layer in layers)
                    {
                        ObjectId layerId = layer.ObjectId;
                        transManager.GetObject(layerId, OpenMode.ForWrite);

                        PltXDataWriter layerWriter = new PltXDataWriter(layer);
                        var handle = layerId.Handle;
                        layerWriter.AddValue("ADSK_RENRITOR_PLOT_LAYER", handle.Value);
                        layerWriter.AddValue("ADSK_RENRITOR_PLOT_LAYER_TYPE", 4L);
                        layerWriter.AddValue("ADSK_RENRITOR_PLOT_LAYER_MAP_FID", plotMap.Feature.FID);

                        layerWriter.WriteXDataStack();

                        layerIds.Add(layerId);
                    }

                    // blockRecords
                    ObjectId modelSpaceBlockId = SymbolUtilityServices.GetBlockModelSpaceId(targetDatabase);
                    ObjectId paperSpaceBlockId = SymbolUtilityServices.GetBlockPaperSpaceId(targetDatabase);

                    foreach (BlockTableRecord btr in blockRecords)
                    {
                        ObjectId btrId = btr.ObjectId;
                        // Model space and paper space are skipped; they belong to the target
                        // drawing, not to the map. The map's own block keeps its type 1 data.
                        if (btrId == modelSpaceBlockId || btrId == paperSpaceBlockId || btrId == blockTableRecId)
                        {
                            // don't reload for spaces and the map block
                            continue;
                        }
                        // This opens erased records as well, so the erased check that follows can
                        // skip them before any xdata is written.
                        transaction.op_MemberSelection().GetObject(btrId, OpenMode.ForWrite, true, true);                        
                        
                        if (btr.IsErased)
                        {
                            // Writers can't set XData for erased objects (leads to exception)
                            continue;
                        }

                        // Layout blocks are skipped, so only ordinary block definitions from the
                        // insertion are tagged as type 2.
                        if (btr.IsLayout)
                        {
                            continue;
                        }

                        PltXDataWriter btrWriter = new PltXDataWriter(btr);
                        btrWriter.AddValue("ADSK_RENRITOR_PLOT_BLOCK", btrId);
                        btrWriter.AddValue("ADSK_RENRITOR_PLOT_BLOCK_TYPE", 2L);

                        btrWriter.WriteXDataStack();
                    }

                    // Commit happens only after every tag is written; an exception before this
                    // point leaves the transaction uncommitted.
                    transaction.op_MemberSelection().Commit();

                    // The descriptor pairs the map block id with the ids of the tagged layers.
                    pltDisplayModelMapBlockDescriptor = new PltDisplayModelMapBlockDescriptor(blockTableRecId, layerIds);
                }               
            }
        }
    }
}
