/*
 * Prepares a separately exported AutoCAD database for one plot feature so its layers and blocks
 * can go into the target document. Entities on layer 0, on Defpoints or with no layer are moved to
 * per-feature layers, and layers that are no longer used are erased. Remaining layers and blocks
 * are then given names that include the feature id and are made unique against the target drawing.
 * InspectDatabase runs all of this in one transaction on the exported database: MapLayers, the
 * purge, RenameExportedLayers and then RenameExternalBlocks. The constructor and both rename steps
 * require a top transaction already running on the target document's database.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Plot.Data;
using Renritor.Util;
namespace Renritor.Plot.Api
{
	/// <summary>
	/// Holds the target document, the layer to keep and the feature id, and uses them while
	/// inspecting an exported database.
	/// </summary>
	internal class PlotLayerExporter
	{
		/// <summary>
		/// Document whose database supplies the names that exported layers and blocks must not
		/// clash with.
		/// </summary>
		private Document document;
		/// <summary>
		/// Name of the exported layer that is kept as it is: it survives the purge and gets no
		/// feature prefix.
		/// </summary>
		private string layerName;
		private IPlotMap map;
		/// <summary>
		/// Feature id of the exported map, formatted into every generated layer and block name.
		/// </summary>
		private long featureId;
		/// <summary>
		/// Optional filter for MapLayerNames; while it is null that method returns an empty result.
		/// </summary>
		private IDictionary<string, ObjectId> layerNameMap;
		public PlotLayerExporter(Document targetDocument, string targetLayerName, IPlotMap exportedMap)
		{
			if (null == targetDocument)
			{
				throw new ArgumentNullException("targetDocument");
			}
			if (null == targetLayerName)
			{
				throw new ArgumentNullException("targetLayerName");
			}
			if (0 == targetLayerName.Length)
			{
				throw new ArgumentException("Parameter value must not be an empty string", "targetLayerName");
			}
			if (null == exportedMap)
			{
				throw new ArgumentNullException("exportedMap");
			}
			// A transaction must already be running on the target database, because the rename
			// steps called later read it and throw without one.
			if (null == targetDocument.Database.TransactionManager.TopTransaction)
			{
				throw new ArgumentException("The AutoCAD document's database must have a top transaction running", "quadatorDocumentArg");
			}
			document = targetDocument;
			layerName = targetLayerName;
			map = exportedMap;
			// The map is cast to IPlotEntity only to read its feature id; a map that is not an
			// IPlotEntity throws InvalidCastException here.
			featureId = ((IPlotEntity)map).Feature.FID;
		}
		[return: MarshalAs(UnmanagedType.U1)]
		public bool InspectDatabase(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase)
		{
			// Only the first record is used as a scratch variable here. The other three receive
			// the replacement layers that MapLayers creates when it needs them.
			LayerTableRecord layerTableRecord = null;
			LayerTableRecord layerTableRecord2 = null;
			LayerTableRecord layerTableRecord3 = null;
			LayerTableRecord layerTableRecord4 = null;
			if (null == exportedDatabase)
			{
				return false;
			}
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = exportedDatabase.TransactionManager;
			using (Autodesk.AutoCAD.DatabaseServices.Transaction transaction = transactionManager.StartTransaction())
			{
				LayerTable layerTable = (LayerTable)transactionManager.GetObject(exportedDatabase.LayerTableId, OpenMode.ForWrite);
				if (!layerTable.Has(layerName))
				{
					// Leaving the using block without calling Commit aborts the transaction, so
					// the exported database stays unchanged when the layer is absent.
					return true;
				}
				ObjectId objectId = layerTable[layerName];
				// The record is opened with erased objects allowed, so that an erased target layer
				// can be restored below.
				layerTableRecord = (LayerTableRecord)transactionManager.GetObject(objectId, OpenMode.ForWrite, openErased: true, forceOpenOnLockedLayer: false);
				if (layerTableRecord.IsErased)
				{
					// Erase(false) un-erases the record.
					layerTableRecord.Erase(false);
				}
				if (layerTableRecord.IsLocked)
				{
					layerTableRecord.IsLocked = false;
				}
				layerTableRecord2 = null;
				layerTableRecord3 = null;
				layerTableRecord4 = null;
				// Entities on layer 0, on Defpoints or with no layer are moved to new layers; any
				// of the three records is still null afterwards if no entity needed it.
				MapLayers(exportedDatabase, layerName, ref layerTableRecord2, ref layerTableRecord3, ref layerTableRecord4);
				ObjectId objectId2 = exportedDatabase.LayerTableId;
				layerTable = (LayerTable)transactionManager.GetObject(objectId2, OpenMode.ForWrite);
				// Usage data is rebuilt after the entities have moved, so the new layers count as
				// used and survive the purge below. A layer emptied by the move can then be
				// erased.
				layerTable.GenerateUsageData();
				using (SymbolTableEnumerator enumerator = layerTable.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						ObjectId current = enumerator.Current;
						// Layer 0 cannot be erased, and the target layer is kept even when it is
						// empty.
						if (exportedDatabase.LayerZero != current && objectId != current)
						{
							layerTableRecord = (LayerTableRecord)transactionManager.GetObject(current, OpenMode.ForWrite, openErased: true, forceOpenOnLockedLayer: true);
							// Dependent (xref) layers are left alone, as are records that are
							// already erased.
							if (!layerTableRecord.IsErased && !layerTableRecord.IsUsed && !layerTableRecord.IsDependent)
							{
								layerTableRecord.Erase();
							}
						}
					}
				}
				// Renaming runs after the purge, so only layers that survived get new names.
				RenameExportedLayers(exportedDatabase, layerTableRecord2, layerTableRecord3, layerTableRecord4);
				RenameExternalBlocks(exportedDatabase);
				if (null != transaction)
				{
					transaction.Commit();
				}
				return true;
			}
		}
		/// <summary>
		/// Returns the target database's layers whose names appear in layerNameMap, keyed by name
		/// with ordinal comparison. Example: the map holds "A" and the database has "A" and "B", so
		/// only "A" and its id come back.
		/// </summary>
		public IDictionary<string, ObjectId> MapLayerNames(Autodesk.AutoCAD.DatabaseServices.Database targetDatabase)
		{
			if (null == targetDatabase)
			{
				throw new ArgumentNullException("targetDatabase");
			}
			if (null == layerNameMap)
			{
				return new Dictionary<string, ObjectId>();
			}
			IDictionary<string, ObjectId> layerNamesAndIds = PltApiUtils.GetLayerIdsFromDatabase(targetDatabase, false, false, false);
			Dictionary<string, ObjectId> dictionary = new Dictionary<string, ObjectId>(StringComparer.Ordinal);
			foreach (KeyValuePair<string, ObjectId> item in layerNamesAndIds)
			{
				string key = item.Key;
				if (layerNameMap.ContainsKey(key))
				{
					ObjectId value = item.Value;
					dictionary.Add(key, value);
				}
			}
			return dictionary;
		}
		/// <summary>
		/// Explodes a block reference and, recursing into any nested block references, collects the
		/// resulting leaf entities. The nested references themselves are not included.
		/// </summary>
		private HashSet<Entity> MapEntities(Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager, BlockReference blockRef)
		{
			HashSet<Entity> hashSet = new HashSet<Entity>();
			DBObjectCollection dBObjectCollection = new DBObjectCollection();
			blockRef.Explode(dBObjectCollection);
			using (var disposableCollection = DisposableCollectionFactory<DBObject>.Create(dBObjectCollection, new List<DBObject>(), false))
			{
				foreach (DBObject item in dBObjectCollection)
				{
					Entity entity = item as Entity;
					if (null == entity)
					{
						continue;
					}
					BlockReference blockReference = entity as BlockReference;
					if (null != blockReference)
					{
						// Each level of nesting recurses once, so a reference inside a reference
						// inside a reference is exploded three times before its leaf entities are
						// added.
						HashSet<Entity> hashSet2 = MapEntities(transactionManager, blockReference);
						{
							foreach (Entity item2 in hashSet2)
							{
								hashSet.Put(item2);
							}
							continue;
						}
					}
					hashSet.Put(entity);
				}
				((ICollection<DBObject>)disposableCollection).Clear();
				return hashSet;
			}
		}
		/// <summary>
		/// Block definitions are remapped before model space. Both share the same three ref
		/// records, so each kind of replacement layer is created at most once.
		/// </summary>
		private void MapLayers(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, string targetLayerName, ref LayerTableRecord zeroLayer, ref LayerTableRecord defpointsLayer, ref LayerTableRecord specialLayer)
		{
			MapExtBlockLayers(exportedDatabase, targetLayerName, ref zeroLayer, ref defpointsLayer, ref specialLayer);
			MapModelLayers(exportedDatabase, targetLayerName, ref zeroLayer, ref defpointsLayer, ref specialLayer);
		}
		private void MapExtBlockLayers(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, string targetLayerName, ref LayerTableRecord zeroLayer, ref LayerTableRecord defpointsLayer, ref LayerTableRecord specialLayer)
		{
			ICollection<BlockTableRecord> allBlocks = PltApiUtils.GetAllBlocks(exportedDatabase);
			using IEnumerator<BlockTableRecord> enumerator = allBlocks.GetEnumerator();
			while (enumerator.MoveNext())
			{
				BlockTableRecord current = enumerator.Current;
				MapBlockLayers(current, targetLayerName, ref zeroLayer, ref defpointsLayer, ref specialLayer);
			}
		}
		private void MapModelLayers(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, string targetLayerName, ref LayerTableRecord zeroLayer, ref LayerTableRecord defpointsLayer, ref LayerTableRecord specialLayer)
		{
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = null;
			transactionManager = exportedDatabase.TransactionManager;
			// The block table is opened for reading, and the result is discarded.
			transactionManager.GetObject(exportedDatabase.BlockTableId, OpenMode.ForRead);
			ObjectId blockModelSpaceId = SymbolUtilityServices.GetBlockModelSpaceId(exportedDatabase);
			BlockTableRecord btr = (BlockTableRecord)transactionManager.GetObject(blockModelSpaceId, OpenMode.ForWrite, openErased: true, forceOpenOnLockedLayer: true);
			MapBlockLayers(btr, targetLayerName, ref zeroLayer, ref defpointsLayer, ref specialLayer);
		}
		/// <summary>
		/// Repoints each non-erased entity in btr that has a null layer, layer 0 or Defpoints to
		/// the matching replacement layer. The replacement is created on first need and written
		/// back through ref. Entities on any other layer are skipped.
		/// </summary>
		private void MapBlockLayers(BlockTableRecord btr, string targetLayerName, ref LayerTableRecord zeroLayer, ref LayerTableRecord defpointsLayer, ref LayerTableRecord specialLayer)
		{
			Autodesk.AutoCAD.DatabaseServices.Database database = btr.Database;
			ObjectId layerZeroId = SymbolUtilityServices.GetLayerZeroId(database);
			ObjectId layerDefpointsId = SymbolUtilityServices.GetLayerDefpointsId(database);
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = database.TransactionManager;
			using BlockTableRecordEnumerator enumerator = btr.GetEnumerator();
			while (enumerator.MoveNext())
			{
				ObjectId current = enumerator.Current;
				DBObject dBObject = transactionManager.GetObject(current, OpenMode.ForWrite, openErased: true, forceOpenOnLockedLayer: true);
				if (dBObject is Entity entity && !entity.IsErased)
				{
					ObjectId objectId = ObjectId.Null;
					ObjectId layerId = entity.LayerId;
					if (layerId.IsNull)
					{
						if (null == specialLayer)
						{
							// The resource format receives the feature id in invariant culture, so
							// id 42 is always inserted as "42".
							string newLayerName = string.Format(PltResources.Instance.GetString("string_exportDefaultLayer"), featureId.ToString(CultureInfo.InvariantCulture));
							specialLayer = AddNewLayer(database, newLayerName);
						}
						objectId = specialLayer.ObjectId;
					}
					else if (layerZeroId == layerId)
					{
						if (null == zeroLayer)
						{
							string newLayerName = string.Format(PltResources.Instance.GetString("string_exportZeroLayer"), featureId.ToString(CultureInfo.InvariantCulture));
							zeroLayer = AddNewLayer(database, newLayerName);
						}
						objectId = zeroLayer.ObjectId;
					}
					else
					{
						if (layerDefpointsId != layerId)
						{
							continue;
						}
						if (null == defpointsLayer)
						{
							string newLayerName = string.Format(PltResources.Instance.GetString("string_exportDefPointsLayer"), featureId.ToString(CultureInfo.InvariantCulture));
							defpointsLayer = AddNewLayer(database, newLayerName);
						}
						objectId = defpointsLayer.ObjectId;
					}
					entity.LayerId = objectId;
				}
			}
		}
		/// <summary>
		/// PltApiUtils.CreateUniqueLayer fills the ref record, and that record is returned
		/// unchanged.
		/// </summary>
		private LayerTableRecord AddNewLayer(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, string specialLayerName)
		{
			LayerTableRecord layerTableRecord = null;
			PltApiUtils.CreateUniqueLayer(exportedDatabase, specialLayerName, false, false, ref layerTableRecord);
			return layerTableRecord;
		}
		/// <summary>
		/// Repeats passes until a pass finds no block referenced from inside another block. On each
		/// pass, every model-space reference to a block is exploded into entities on targetLayerId
		/// and then erased. Blocks found only in model space, or not referenced at all, are erased
		/// at the end of the pass.
		/// </summary>
		private void RemoveUnusedBlocks(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, ObjectId targetLayerId)
		{
			ObjectId blockModelSpaceId = SymbolUtilityServices.GetBlockModelSpaceId(exportedDatabase);
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = exportedDatabase.TransactionManager;
			while (true)
			{
				HashSet<BlockTableRecord> hashSet = new HashSet<BlockTableRecord>();
				bool noneNested = true;
				ICollection<BlockTableRecord> allBlocks = PltApiUtils.GetAllBlocks(exportedDatabase);
				using (IEnumerator<BlockTableRecord> enumerator = allBlocks.GetEnumerator())
				{
					while (enumerator.MoveNext())
					{
						BlockTableRecord current = enumerator.Current;
						bool isNested = false;
						IEnumerator enumerator2 = current.GetBlockReferenceIds(true, false).GetEnumerator();
						try
						{
							while (enumerator2.MoveNext())
							{
								ObjectId objectId = (ObjectId)enumerator2.Current;
								// BlockId is the id of the block that owns the reference. Any
								// owner other than model space marks the block as nested, so it is
								// kept for a later pass.
								BlockReference blockReference = (BlockReference)transactionManager.GetObject(objectId, OpenMode.ForWrite, openErased: true, forceOpenOnLockedLayer: true);
								if (blockReference.IsErased)
								{
									continue;
								}
								if (blockReference.BlockId != blockModelSpaceId)
								{
									isNested = true;
									continue;
								}
								HashSet<Entity> hashSet2 = MapEntities(transactionManager, blockReference);
								// The exploded entities are added to the exported database on
								// targetLayerId before the reference is erased.
								PltApiUtils.AddToDatabase(hashSet2, exportedDatabase, null, targetLayerId);
								blockReference.Erase();
							}
						}
						finally
						{
							IDisposable disposable = enumerator2 as IDisposable;
							if (disposable != null)
							{
								disposable.Dispose();
							}
						}
						if (!isNested)
						{
							hashSet.Put(current);
						}
						// One nested block anywhere is enough to force another pass.
						noneNested = (noneNested && !isNested);
					}
				}
				HashSet<BlockTableRecord>.Enumerator enumerator3 = hashSet.GetEnumerator();
				while (enumerator3.MoveNext())
				{
					BlockTableRecord current2 = enumerator3.Current;
					current2.Erase();
				}
				if (noneNested)
				{
					break;
				}
			}
		}
		/// <summary>
		/// Renames each non-dependent layer of the exported database to a name that does not exist
		/// in the target database. Layers other than the three replacement layers and the target
		/// layer first get a prefix formatted from featureId and the old name.
		/// </summary>
		private void RenameExportedLayers(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase, LayerTableRecord zeroLayer, LayerTableRecord defpointsLayer, LayerTableRecord specialLayer)
		{
			Autodesk.AutoCAD.DatabaseServices.Database database = document.Database;
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = database.TransactionManager;
			if (null == transactionManager.TopTransaction)
			{
				throw new InvalidOperationException("The exported drawing can only be inspected, if the target drawing does have a transaction already running");
			}
			// A replacement layer that was never created contributes an empty string here.
			string defaultLayerName = (null != zeroLayer) ? zeroLayer.Name : string.Empty;
			string defpointsLayerName = (null != defpointsLayer) ? defpointsLayer.Name : string.Empty;
			string specialLayerName = (null != specialLayer) ? specialLayer.Name : string.Empty;
			IDictionary<string, ObjectId> layerNamesAndIds = PltApiUtils.GetLayerIdsFromDatabase(exportedDatabase, false, false, false);
			foreach (KeyValuePair<string, ObjectId> item in layerNamesAndIds)
			{
				string key = item.Key;
				ObjectId objectId = item.Value;
				LayerTableRecord layerTableRecord = (LayerTableRecord)exportedDatabase.TransactionManager.GetObject(objectId, OpenMode.ForWrite);
				if (layerTableRecord.IsDependent)
				{
					continue;
				}
				if (!string.Equals(key, defaultLayerName) && !string.Equals(key, defpointsLayerName) && !string.Equals(key, specialLayerName) && !string.Equals(key, layerName))
				{
					key = string.Format(PltResources.Instance.GetString("string_exportLayerPrefix"), featureId, key);
				}
				string empty;
				try
				{
					// When PltApiUtils rejects the candidate with ArgumentException, a name built
					// only from the feature id is made unique instead.
					empty = PltApiUtils.GetUniqueLayerName(database, key);
				}
				catch (ArgumentException)
				{
					string nameFallback = string.Format(PltResources.Instance.GetString("string_exportFallbackLayerName"), featureId);
					empty = PltApiUtils.GetUniqueLayerName(database, nameFallback);
				}
				layerTableRecord.Name = empty;
			}
		}
		/// <summary>
		/// Renames every block that GetAllBlocks returns to a name formatted from featureId and the
		/// old name. The name is made unique against the target database, with a name built only
		/// from the id used when ArgumentException is thrown.
		/// </summary>
		private void RenameExternalBlocks(Autodesk.AutoCAD.DatabaseServices.Database exportedDatabase)
		{
			Autodesk.AutoCAD.DatabaseServices.TransactionManager transactionManager = null;
			Autodesk.AutoCAD.DatabaseServices.Database database = null;
			database = document.Database;
			transactionManager = database.TransactionManager;
			if (null == transactionManager.TopTransaction)
			{
				throw new InvalidOperationException("The exported drawing can only be inspected, if the target drawing does have a transaction already running");
			}
			ICollection<BlockTableRecord> allBlocks = PltApiUtils.GetAllBlocks(exportedDatabase);
			using IEnumerator<BlockTableRecord> enumerator = allBlocks.GetEnumerator();
			while (enumerator.MoveNext())
			{
				BlockTableRecord current = enumerator.Current;
				string name = current.Name;
				string value = string.Format(PltResources.Instance.GetString("string_exportExternalBlockName"), featureId, name);
				try
				{
					value = PltApiUtils.GetUniqueBlockName(database, value);
				}
				catch (ArgumentException)
				{
					string blockNameFallback = string.Format(PltResources.Instance.GetString("string_exportExternalBlockNameFallback"), featureId);
					value = PltApiUtils.GetUniqueBlockName(database, blockNameFallback);
				}
				current.Name = value;
			}
		}
	}
}
