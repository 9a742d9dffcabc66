using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using System.Data;
using System.Globalization;
using System.Runtime.InteropServices;
using System.IO;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Platform;
using log4net;
using OSGeo.MapGuide;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;
using Renritor.Display.DisplayModelManagement;
using Renritor.Display.DisplayModelManagement.Schema;
using Renritor.Display.GraphicsGeneration;
using Renritor.GeometryConverter.API;
using Renritor.GeometryConverter.Factory;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Graphic;
using Renritor.SpaceGeometry;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Tools;
using Renritor.CoordinateSystem.Factory;
using Renritor.CoordinateSystem.API;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// This helper class may be used for certain utility purposes
    /// </summary>
    public static class PltApiUtils
    {

        ///////////////////////////////////////////////////////////////////////
        // Map

        ///////////////////////////////////////////////////////////////////////
        // Static internal methods

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the new generated map object
        /// </summary>
        ///
        /// <param name="lockedDatabase">
        /// The database
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        internal static AcMapMap CreateUniqueMap(Database lockedDatabase)
        {
            AcMapMapManagementService mapManager = null;
            String finalMapName = null;

            AcMapMapCollection mapCollection = null;
            AcMapMap result = null;

            if (null == lockedDatabase)
            {
                throw new ArgumentNullException("lockedDatabase");
            }

            String mapNamePattern = PltResources.Instance.GetString("string_NewMap");

            mapManager = AcMapMapManagementService.GetInstance(lockedDatabase);

            finalMapName = null;

            mapCollection = mapManager.Maps;

            Int32 mapCounter = 1;

            // The pattern is a localised resource string and must hold a {0} placeholder. Without
            // it every try gives the same name and the loop never ends once that name exists.
            finalMapName = String.Format(System.Globalization.CultureInfo.InvariantCulture, mapNamePattern, mapCounter);

            // The counter starts at 1, so the first map name already contains a number. For
            // example, with a pattern "Map{0}" and existing maps Map1 and Map2, Map3 is created.
            while (true == mapCollection.Contains(finalMapName))
            {
                mapCounter++;

                finalMapName = String.Format(System.Globalization.CultureInfo.InvariantCulture, mapNamePattern, mapCounter);
            }

            result = mapManager.CreateNewMap(finalMapName);

            // Add the map to the mapping database
            mapCollection.Add(result);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the new generated map object
        /// </summary>
        ///
        /// <param name="document">
        /// The document
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        internal static AcMapMap CreateMapForDocument(Document document)
        {
            PltDocumentLocker locker = null;

            if (null == document)
            {
                throw new ArgumentNullException("document");
            }

            AcMapMap result;

            // The lock is held only while the map is created and added. The returned map is used
            // outside it.
            using (locker = new PltDocumentLocker(document, false))
            {
                result = CreateUniqueMap(document.Database);
            }

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the layer holding the map's GIS entities - if such a layer
        /// isn't existing, <c>null</c>
        /// </summary>
        ///
        /// <param name="quadatorDatabase">
        /// The AutoCAD database object
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        internal static LayerTableRecord GetMapEntitiesLayer(Database quadatorDatabase)
        {
            if (null == quadatorDatabase)
            {
                throw new ArgumentNullException("quadatorDatabase");
            }

            // The name passed is "*ACMAPDMGISENTITIES", with the asterisk as part of the name.
            LayerTableRecord returnVal = GetLayerByName(quadatorDatabase,
                                                        String.Concat("*", "ACMAPDMGISENTITIES"));

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the layer holding the map's GIS entities - if such a layer
        /// isn't existing, <c>null</c>
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        internal static LayerTableRecord GetMapEntitiesLayerForDocument(Document quadatorDocument)
        {
            PltDocumentLocker locker = null;
            LayerTableRecord returnVal;

            if (null == quadatorDocument)
            {
                throw new ArgumentNullException("quadatorDocument");
            }

            Database quadatorDatabase = quadatorDocument.Database;
            TransactionManager tm = quadatorDatabase.TransactionManager;

            // The document is locked only when no transaction is active. An outer transaction is
            // taken to run under a lock already held.
            using (locker = (null == tm.TopTransaction ? new PltDocumentLocker(quadatorDocument, false, false) : null))
            {
                returnVal = GetMapEntitiesLayer(quadatorDatabase);
            }

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the specified layer - if such a layer
        /// isn't existing, <c>null</c>
        /// </summary>
        ///
        /// <param name="quadatorDatabase">
        /// The AutoCAD database object
        /// </param>
        ///
        /// <param name="layerName">
        /// The name of the layer to return
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        /// <exception cref="Autodesk.Gis.Map.AutoCadLayerAccessException">
        /// The AutoCAD layer could not be retrieved
        /// </exception>
        ///
        internal static LayerTableRecord GetLayerByName(Database quadatorDatabase, String layerName)
        {
            if (null == quadatorDatabase)
            {
                throw new ArgumentNullException("quadatorDatabase");
            }

            if (null == layerName)
            {
                throw new ArgumentNullException("layerName");
            }

            if (true == String.IsNullOrEmpty(layerName))
            {
                throw new ArgumentException("Parameter must not be an empty string", "layerName");
            }

            TransactionManager tm = quadatorDatabase.TransactionManager;
            LayerTableRecord layerRecord = null;

            // A transaction is started only when none is active. Inside an outer transaction the
            // layer record is opened in that one and stays usable for as long as it lives.
            using (Transaction transaction = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                Boolean hadCommited = false;

                try
                {
                    ObjectId layerTableId;
                    LayerTable layerTable;

                    layerTableId = quadatorDatabase.LayerTableId;
                    layerTable = (LayerTable)tm.GetObject(layerTableId, OpenMode.ForRead);
                    // The indexer throws for an unknown name. That exception is caught below and
                    // turned into a null result.
                    ObjectId layerId = layerTable[layerName];
                    // Erased records are not opened, so an erased layer of that name ends up in
                    // the catch as well.
                    layerRecord = (LayerTableRecord)tm.GetObject(layerId, OpenMode.ForRead, false, false);

                    // hadCommited is true only while Commit runs. A runtime exception raised by
                    // Commit itself is reported as an access failure rather than as a missing
                    // layer.
                    if (null != transaction)
                    {
                        hadCommited = true;
                        transaction.Commit();
                        hadCommited = false;
                        transaction.Dispose();
                    }
                }
                catch (Autodesk.AutoCAD.Runtime.Exception ex)
                {
                    if (true == hadCommited)
                    {
                        throw new AutoCadLayerAccessException(layerName, QuadatorLayerModificationType.Retrieval);
                    }

                    // On a lookup failure the own transaction is committed before the error status
                    // is checked. It only read objects, so nothing is changed by this.
                    if (null != transaction)
                    {
                        transaction.Commit();
                    }

                    ErrorStatus errorStatus = ex.ErrorStatus;

                    // KeyNotFound and UnknownKey are the two statuses taken to mean the layer does
                    // not exist, and they give null. Any other status is an access failure.
                    if (ErrorStatus.KeyNotFound != errorStatus &&
                        ErrorStatus.UnknownKey != errorStatus)
                    {
                        // Else a missing layer also would be considered as a failure
                        throw new AutoCadLayerAccessException(layerName, QuadatorLayerModificationType.Retrieval);
                    }

                    return null;
                }
            }

            return layerRecord;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns the specified layer - if such a layer
        /// isn't existing, <c>null</c>
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerName">
        /// The name of the layer to return
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        /// <exception cref="Autodesk.Gis.Map.AutoCadLayerAccessException">
        /// The AutoCAD layer could not be retrieved
        /// </exception>
        ///
        internal static LayerTableRecord GetLayerByNameForDocument(Document quadatorDocument, String layerName)
        {
            PltDocumentLocker locker = null;

            if (null == quadatorDocument)
            {
                throw new ArgumentNullException("quadatorDocument");
            }

            Database quadatorDatabase = quadatorDocument.Database;
            TransactionManager tm = quadatorDatabase.TransactionManager;
            LayerTableRecord result;

            using (locker = (null == tm.TopTransaction ? new PltDocumentLocker(quadatorDocument, false) : null))
            {
                result = GetLayerByName(quadatorDatabase, layerName);
            }

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns all the layers as instances of
        /// <see cref="System.Collections.Generic.IDictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        /// <remarks>
        ///     Each <see cref="System.Collections.Generic.Dictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        ///     contains the layername as key and the <see cref="Autodesk.AutoCAD.DatabaseServices.ObjectId"/> of the layer as object.
        /// </remarks>
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="Autodesk.Gis.Map.AutoCadLayerAccessException">
        /// The layers could not be retrieved
        /// </exception>
        ///
        internal static IDictionary<String, ObjectId> GetLayerIds(Document quadatorDocument)
        {
            // forRead is false, so the document is locked and an own transaction is started only
            // when no transaction is active.
            IDictionary<String, ObjectId> returnVal = GetLayerIdsFromDocument(quadatorDocument,
                                                                              /* ignoreStaticMetaLayers */ false,
                                                                              /* includeHidden */ true,
                                                                              /* forRead */ false);

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns all the layers as instances of
        /// <see cref="System.Collections.Generic.IDictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        /// <remarks>
        ///     Each <see cref="System.Collections.Generic.Dictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        ///     contains the layername as key and the <see cref="Autodesk.AutoCAD.DatabaseServices.ObjectId"/> of the layer as object.
        /// </remarks>
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="ignoreStaticMetaLayers">
        /// <c>false</c> to leave out the layer holding the map's GIS entities
        /// </param>
        ///
        /// <param name="includeHidden">
        /// <c>true</c> to include the layers "0" and "Defpoints"
        /// </param>
        ///
        /// <param name="forRead">
        /// <c>true</c> to always lock the document and start an own transaction
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="Autodesk.Gis.Map.AutoCadLayerAccessException">
        /// The layers could not be retrieved
        /// </exception>
        ///
        internal static IDictionary<String, ObjectId> GetLayerIdsFromDocument(Document quadatorDocument,
                                                                              Boolean  ignoreStaticMetaLayers,
                                                                              Boolean  includeHidden,
                                                                              Boolean  forRead)
        {
            PltDocumentLocker locker = null;

            if (null == quadatorDocument)
            {
                throw new ArgumentNullException("quadatorDocument");
            }

            Database quadatorDatabase = quadatorDocument.Database;
            TransactionManager tm = quadatorDatabase.TransactionManager;

            // forRead always locks the document and starts an own transaction, even inside an
            // outer one, so the ids are read in a transaction of this call's own.
            using (locker = (true == forRead || null == tm.TopTransaction ? new PltDocumentLocker(quadatorDocument, false, false) : null))
            {
                IDictionary<String, ObjectId> resultLayers = GetLayerIdsFromDatabase(quadatorDatabase, ignoreStaticMetaLayers, includeHidden, forRead);

                return resultLayers;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns all the layers as instances of
        /// <see cref="System.Collections.Generic.IDictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        /// <remarks>
        ///     Each <see cref="System.Collections.Generic.Dictionary&lt;System.String, Autodesk.AutoCAD.DatabaseServices.ObjectId&gt;"/>
        ///     contains the layername as key and the <see cref="Autodesk.AutoCAD.DatabaseServices.ObjectId"/> of the layer as object.
        /// </remarks>
        /// </summary>
        ///
        /// <param name="quadatorDatabase">
        /// The AutoCAD database object
        /// </param>
        ///
        /// <param name="ignoreStaticMetaLayers">
        /// <c>false</c> to leave out the layer holding the map's GIS entities
        /// </param>
        ///
        /// <param name="includeHidden">
        /// <c>true</c> to include the layers "0" and "Defpoints"
        /// </param>
        ///
        /// <param name="forRead">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="Autodesk.Gis.Map.AutoCadLayerAccessException">
        /// The layers could not be retrieved
        /// </exception>
        ///
        internal static IDictionary<String, ObjectId> GetLayerIdsFromDatabase(Database  quadatorDatabase,
                                                                              Boolean   ignoreStaticMetaLayers,
                                                                              Boolean   includeHidden,
                                                                              Boolean   forRead)
        {
            TransactionManager tm = null;

            if (null == quadatorDatabase)
            {
                throw new ArgumentNullException("quadatorDatabase");
            }

            tm = quadatorDatabase.TransactionManager;

            using (Transaction transaction = (true == forRead || null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                // Keys are compared ordinally, so layer names that differ only in case would be
                // separate keys.
                IDictionary<String, ObjectId> resultLayers = new Dictionary<String, ObjectId>(StringComparer.Ordinal);

                try
                {
                    // Layer "0" and "Defpoints" are recognised by id rather than by name. They are
                    // listed only when includeHidden is true.
                    ObjectId bypassLayer = quadatorDatabase.LayerZero;
                    ObjectId signalLayer = SymbolUtilityServices.GetLayerDefpointsId(quadatorDatabase);
                    ObjectId genericLayer = ObjectId.Null;

                    // When ignoreStaticMetaLayers is false, the GIS entities layer is looked up
                    // and then left out of the result. When it is true, no lookup is done, so
                    // genericLayer stays Null and that layer is listed like any other.
                    if (false == ignoreStaticMetaLayers)
                    {
                        LayerTableRecord foundGenericLayer = GetMapEntitiesLayer(quadatorDatabase);

                        if (null != foundGenericLayer)
                        {
                            genericLayer = foundGenericLayer.ObjectId;
                        }
                    }

                    LayerTable layerTable;
                    ObjectId tableId = quadatorDatabase.LayerTableId;

                    layerTable = (LayerTable)tm.GetObject(tableId, OpenMode.ForRead);
                    Boolean hadLayerZero = false;
                    Boolean hadLayerDefpoints = false;
                    Boolean hadGenericLayer = false;

                    using (SymbolTableEnumerator itTable = layerTable.GetEnumerator())
                    {
                        while (true == itTable.MoveNext())
                        {
                            ObjectId id = itTable.Current;
                            LayerTableRecord layer = (LayerTableRecord)tm.GetObject(id, OpenMode.ForRead);

                            // Erased layers may still appear in the table enumeration and are
                            // skipped here.
                            if (true == layer.IsErased)
                            {
                                continue;
                            }

                            ObjectId tempLayerId = layer.ObjectId;
                            String layerName = layer.Name;

                            // Each special layer is matched at most once. The flags stop the id
                            // comparison once that layer has been seen.
                            if (false == hadLayerZero)
                            {
                                hadLayerZero = (tempLayerId == bypassLayer);

                                if (true == hadLayerZero)
                                {
                                    if (true == includeHidden)
                                    {
                                        resultLayers.Add(layerName, tempLayerId);
                                    }

                                    continue;
                                }
                            }

                            if (false == hadLayerDefpoints)
                            {
                                hadLayerDefpoints = (tempLayerId == signalLayer);

                                if (true == hadLayerDefpoints)
                                {
                                    if (true == includeHidden)
                                    {
                                        resultLayers.Add(layerName, tempLayerId);
                                    }

                                    continue;
                                }
                            }

                            if (false == hadGenericLayer)
                            {
                                ObjectId currentLayerId = layer.ObjectId;

                                hadGenericLayer = (genericLayer == currentLayerId);

                                if (true == hadGenericLayer)
                                {
                                    // ignoreStaticMetaLayers is false whenever genericLayer is
                                    // set, so this branch never adds the GIS entities layer.
                                    if (true == ignoreStaticMetaLayers)
                                    {
                                        resultLayers.Add(layerName, tempLayerId);
                                    }

                                    continue;
                                }
                            }

                            resultLayers.Add(layerName, tempLayerId);
                        }
                    }
                }
                // (includes ObjectDisposedException)
                catch (Autodesk.AutoCAD.Runtime.Exception)
                {
                    if (null != transaction)
                    {
                        transaction.Commit();
                    }

                    // Name is unknown at this place
                    throw new AutoCadLayerAccessException(String.Empty, QuadatorLayerModificationType.Retrieval);
                }

                if (null != transaction)
                {
                    transaction.Commit();
                }

                return resultLayers;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="placeholderLayer">
        /// Returns the new layer
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerAndGetId(Document quadatorDocument,
                                                     String   layerNamePattern,
                                                     ref LayerTableRecord placeholderLayer)
        {
            // No new transaction is forced and the layer is not frozen.
            ObjectId result = CreateLayerAndGetIdWithOptions(quadatorDocument, layerNamePattern, false, /* forceReadOnly */ false, ref placeholderLayer);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="forceNewTransaction">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <param name="placeholderLayer">
        /// Returns the new layer
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerAndGetIdForced(Document quadatorDocument,
                                                           String   layerNamePattern,
                                                           Boolean  forceNewTransaction,
                                                           ref LayerTableRecord placeholderLayer)
        {
            ObjectId result = CreateLayerAndGetIdWithOptions(quadatorDocument, layerNamePattern, forceNewTransaction, /* forceReadOnly */ false, ref placeholderLayer);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="forceNewTransaction">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <param name="forceReadOnly">
        /// Force the layer to be frozen
        /// </param>
        ///
        /// <param name="placeholderLayer">
        /// Returns the new layer
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerAndGetIdWithOptions(Document quadatorDocument,
                                                                String   layerNamePattern,
                                                                Boolean  forceNewTransaction,
                                                                Boolean  forceReadOnly,
                                                                ref LayerTableRecord placeholderLayer)
        {
            PltDocumentLocker locker = null;

            if (null == quadatorDocument)
            {
                throw new ArgumentNullException("quadatorDocument");
            }

            ObjectId result;

            using (locker = new PltDocumentLocker(quadatorDocument, false))
            {
                // Graphics flushing is turned on before the layer is added and flushed afterwards,
                // so the new layer shows up in the drawing's display.
                quadatorDocument.TransactionManager.EnableGraphicsFlush(true);

                result = CreateUniqueLayer(quadatorDocument.Database, layerNamePattern, forceNewTransaction, forceReadOnly, ref placeholderLayer);

                quadatorDocument.TransactionManager.FlushGraphics();
            }

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="database">
        /// The database
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="forceNewTransaction">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <param name="forceReadOnly">
        /// Force the layer to be frozen
        /// </param>
        ///
        /// <param name="placeholderLayer">
        /// Returns the new layer
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateUniqueLayer(Database       database,
                                                   String         layerNamePattern,
                                                   Boolean        forceNewTransaction,
                                                   Boolean        forceReadOnly,
                                                   ref LayerTableRecord placeholderLayer)
        {
            TransactionManager tm = null;

            if (null == database)
            {
                throw new ArgumentNullException("database");
            }

            if (null == layerNamePattern)
            {
                throw new ArgumentNullException("layerNamePattern");
            }

            if (true == String.IsNullOrEmpty(layerNamePattern))
            {
                throw new ArgumentException("Parameter must not be an empty string", "layerNamePattern");
            }

            placeholderLayer = null;

            tm = database.TransactionManager;

            ObjectId result;

            // forceNewTransaction starts a transaction even inside an outer one. The new layer is
            // then committed in that nested transaction, but stays part of the outer transaction.
            using (Transaction tr = (true == forceNewTransaction || null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                String finalLayerName = layerNamePattern;
                ObjectId layerTableId = database.LayerTableId;
                LayerTable layerTable;

                // The table is opened for write before the name search so that the same object can
                // take the new record afterwards.
                layerTable = (LayerTable)tm.GetObject(layerTableId, OpenMode.ForWrite);

                // The pattern itself is tried first, then "pattern_1", "pattern_2" and so on. With
                // "Roads" and "Roads_1" already present, "Roads_2" is created.
                for (Int32 layerCounter = 1; ; layerCounter++)
                {
                    // Each candidate is checked for validity before it is looked up. A suffix that
                    // pushes the name past what AutoCAD allows ends the search with an
                    // ArgumentException.
                    if (false == IsValidSymbolName(finalLayerName))
                    {
                        throw new ArgumentException("The parameter cannot be used as a pattern for a valid AutoCAD layer name - make sure, the pattern isn't too long already", "layerNamePattern");
                    }

                    if (false == layerTable.Has(finalLayerName))
                    {
                        break;
                    }

                    finalLayerName = String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                                   "{0}_{1}",
                                                   layerNamePattern,
                                                   layerCounter);
                }

                LayerTableRecord tempRecord = new LayerTableRecord();

                tempRecord.Name = finalLayerName;
                ObjectId layerId = layerTable.Add(tempRecord);
                // The record must be registered with the transaction after Add. Otherwise it is
                // not committed or cleaned up together with it.
                tm.AddNewlyCreatedDBObject(tempRecord, true);

                // Freezing is set after the record is in the database, while the write transaction
                // is still open.
                tempRecord.IsFrozen   = forceReadOnly;

                if (null != tr)
                {
                    tr.Commit();
                    tr.Dispose();
                }

                // The record is handed out after commit. When this method started its own
                // transaction, that transaction has ended by now, so the record is no longer open
                // in it.
                placeholderLayer = tempRecord;

                result = placeholderLayer.ObjectId;
            }

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerIdByName(Document quadatorDocument,
                                                     String   layerNamePattern)
        {
            LayerTableRecord placeholderLayer = null;
            // The new layer record is thrown away and only its id is returned.
            ObjectId result = CreateLayerAndGetIdWithOptions(quadatorDocument, layerNamePattern, false, /* forceReadOnly */ false, ref placeholderLayer);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="forceNewTransaction">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerIdByNameForced(Document quadatorDocument,
                                                           String   layerNamePattern,
                                                           Boolean  forceNewTransaction)
        {
            LayerTableRecord placeholderLayer = null;
            ObjectId result = CreateLayerAndGetIdWithOptions(quadatorDocument, layerNamePattern, forceNewTransaction, /* forceReadOnly */ false, ref placeholderLayer);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Inserts a layer with a unique name
        /// </summary>
        ///
        /// <param name="quadatorDocument">
        /// The AutoCAD document object
        /// </param>
        ///
        /// <param name="layerNamePattern">
        /// The preferred name of the layer - the name may be modified if a layer
        /// with the same name already exists
        /// </param>
        ///
        /// <param name="forceNewTransaction">
        /// <c>true</c> to always start an own transaction
        /// </param>
        ///
        /// <param name="forceReadOnly">
        /// Force the layer to be frozen
        /// </param>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static ObjectId CreateLayerIdByNameWithOptions(Document quadatorDocument,
                                                                String   layerNamePattern,
                                                                Boolean  forceNewTransaction,
                                                                Boolean  forceReadOnly)
        {
            LayerTableRecord placeholderLayer = null;
            ObjectId result = CreateLayerAndGetIdWithOptions(quadatorDocument, layerNamePattern, forceNewTransaction, forceReadOnly, ref placeholderLayer);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Checks whether a string is a valid AutoCAD symbol name
        /// </summary>
        ///
        /// <param name="symbolName">
        /// The name to check
        /// </param>
        ///
        /// <returns>
        /// <c>true</c> if the name is valid, otherwise <c>false</c>
        /// </returns>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// A parameter doesn't match the requirements
        /// </exception>
        ///
        internal static Boolean IsValidSymbolName(String symbolName)
        {
            if (null == symbolName)
            {
                throw new ArgumentNullException("symbolName");
            }

            if (true == String.IsNullOrEmpty(symbolName))
            {
                throw new ArgumentException("Parameter must not be an empty string", "symbolName");
            }

            try
            {
                // ValidateSymbolName reports an invalid name by throwing. Only AutoCAD runtime
                // exceptions are turned into false.
                SymbolUtilityServices.ValidateSymbolName(symbolName, false);

                return true;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception)
            {
                return false;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        // DisplayModelMap-related

        /// <summary>
        /// Loads a ModelForm XML document and returns its contents as an <see cref="IDisplayModel"/> instance
        /// </summary>
        /// 
        /// <param name="dmResourceId">
        /// A string containing the resource identifier of the ModelForm XML document to load
        /// </param>
        /// 
        /// <param name="customRepositories">
        /// A collection containing custom repositories to search through as well - may be <c>null</c>
        /// </param>
        /// 
        /// <returns>
        /// The ModelForm XML document as a <see cref="IDisplayModel"/> instance.
        /// </returns>
        /// 
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter isn't available or given
        /// </exception>
        /// 
        /// <exception cref="DisplayModelException">
        /// The Display Model could not be loaded from any repository
        /// </exception>
        ///
        public static IDisplayModel LoadDisplayModel(String                                                         dmResourceId,
                                                     ICollection<Renritor.Display.DisplayModelManagement.IDisplayModelRepository> customRepositories)
        {
            Int32 counter;

            if (null == dmResourceId)
            {
                throw new ArgumentNullException("dmResourceId");
            }

            if (String.IsNullOrEmpty(dmResourceId))
            {
                throw new ArgumentException("Parameter must not be an empty string", "dmResourceId");
            }

            IDisplayModelRepository[] repositories = GetDmRepositoriesArray(customRepositories);
            Int32 repositoryCount = repositories.Length;

            // Repositories are tried in order and the first successful load wins. A
            // DisplayModelException is swallowed for every repository except the last, whose
            // exception is rethrown. Exceptions of other types are not caught.
            for (counter = 0; counter < repositoryCount; counter++)
            {
                IDisplayModelRepository tempRepository = repositories[counter];

                try
                {
                    IDisplayModel resultDocument = tempRepository.Load(dmResourceId);
                    return resultDocument;
                }
                catch (DisplayModelException /* ex */)
                {
                    // The catch rethrows on the last repository, so the loop can only fall through
                    // when there was nothing to try.
                    if ((repositoryCount - 1) == counter)
                    {
                        // No more repositories left
                        throw;
                    }
                }
            }

            // This is reached only if the array is empty. GetDmRepositoriesArray never returns an
            // empty array, because an empty or null collection is replaced by the factory
            // repository.
            throw new InvalidOperationException("INVALID_REPOSITORY_COUNT");
        }

        /// <summary>
        /// Loads a ModelForm XML document and returns its contents as an <see cref="IDisplayModel"/> instance
        /// </summary>
        /// 
        /// <param name="dmResourceId">
        /// A string containing the resource identifier of the ModelForm XML document to load
        /// </param>
        /// 
        /// <returns>
        /// The ModelForm XML document as an <see cref="IDisplayModel"/> instance.
        /// </returns>
        /// 
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter isn't available or given
        /// </exception>
        /// 
        /// <exception cref="DisplayModelException">
        /// The Display Model could not be loaded
        /// </exception>
        ///
        public static IDisplayModel LoadDisplayModel(String dmResourceId)
        {
            // Passing null makes the load use only the factory repository.
            IDisplayModel returnVal = LoadDisplayModel(dmResourceId, null); // null!

            return returnVal;
        }

        /// <summary>
        /// Loads the Display Model map identified by <see cref="IPlotDisplayModelInfo.DisplayModel"/>
        /// and <see cref="IPlotDisplayModelInfo.DisplayModelMap"/>.
        /// </summary>
        /// 
        /// <param name="plotMap">
        /// The plot map encapsulating the layout information
        /// </param>
        /// 
        /// <param name="customRepositories">
        /// A collection containing custom repositories to search through as well - may be <c>null</c>
        /// </param>
        /// 
        /// <returns>
        /// The Display Model map as a <see cref="IDisplayModelMap"/> instance, or <c>null</c>
        /// if the plot map has no Display Model.
        /// </returns>
        /// 
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        public static IDisplayModelMap LoadDisplayModelMap(IPlotMap     plotMap,
                                                           ICollection<IDisplayModelRepository>  customRepositories)
        {
            IDisplayModelMap result;

            if (null == plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            IPlotDisplayModelInfo displayModelInfo = plotMap.DisplayModel;

            if (null == displayModelInfo)
            {
                return null;
            }

            String displayModelIdentifier = displayModelInfo.DisplayModel;

            if (true == String.IsNullOrEmpty(displayModelIdentifier))
            {
                return null;
            }

            IDisplayModel displayModel = LoadDisplayModel(displayModelIdentifier, customRepositories);

            // A display model with exactly one map uses that map whatever DisplayModelMap says.
            // Otherwise the map is looked up by name.
            if (1 == displayModel.Maps.Count)
            {
                result = displayModel.Maps[0];
            }
            else
            {
                String mapName          = displayModelInfo.DisplayModelMap;

                // The result of this lookup by name is returned as it stands.
                result = displayModel[mapName];
            }

            return result;
        }

        /// <summary>
        /// Loads the Display Model map identified by <see cref="IPlotDisplayModelInfo.DisplayModel"/>
        /// and <see cref="IPlotDisplayModelInfo.DisplayModelMap"/>.
        /// </summary>
        /// 
        /// <param name="plotMap">
        /// The plot map encapsulating the layout information
        /// </param>
        /// 
        /// <returns>
        /// The Display Model map as a <see cref="IDisplayModelMap"/> instance, or <c>null</c>
        /// if the plot map has no Display Model.
        /// </returns>
        /// 
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        public static IDisplayModelMap LoadDisplayModelMap(IPlotMap     plotMap)
        {
            // Passing null makes the load use only the factory repository.
            IDisplayModelMap result = LoadDisplayModelMap(plotMap, null); // null!

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        // Spatial filter related methods

        /// <summary>
        /// Creates a filter for capture of a plot map from its plot connection and place holders
        /// </summary>
        /// 
        /// <remarks>
        /// This method must not be used for preparing captures within the AutoCAD application window!
        /// </remarks>
        ///
        /// <param name="plotMap">
        /// A reference on a plot map reference - the insert point and the scale must not be <c>null</c>
        /// and the DisplayModel must not be <c>null</c>, too.
        /// </param>
        /// 
        /// <param name="displayModelMap">
        /// An IDisplayModelMap instance which this algorithm uses for the Display Model and sheet setting or
        /// for validating against - if <c>null</c>, it is loaded from the plot map
        /// </param>
        /// 
        /// <param name="lengthTakenFromDisplayModel">
        /// <c>true</c> if the basic length unit was taken from the display model, <c>false</c> if from the default plot connection
        /// </param>
        /// 
        /// <param name="insertPoint">
        /// Returns the insert point - unchanged if the method doesn't succeed
        /// </param>
        ///
        /// <param name="eastingVector">
        /// Returns the vector for easting - unchanged if the method doesn't succeed
        /// </param>
        ///
        /// <param name="northingVector">
        /// Returns the vector for northing - unchanged if the method doesn't succeed
        /// </param>
        ///
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        public static Boolean GetSpatialFilterForPlotMap(IPlotMap             plotMap,
                                                         ref IDisplayModelMap displayModelMap,
                                                         ref Boolean lengthTakenFromDisplayModel,
                                                         ref Point3D insertPoint,
                                                         ref Vector3D eastingVector,
                                                         ref Vector3D northingVector)
        {
            Polygon worldLocation = null;
            Boolean result = GetSpatialFilterForPlotMap(plotMap,
                                                        ref displayModelMap,
                                                        ref lengthTakenFromDisplayModel,
                                                        ref worldLocation);

            if (false == result)
            {
                return false;
            }

            // Corner 0 of the world polygon is the insert point. Corners 1 and 3 are its
            // neighbours along easting and northing. For a capture with corners (100,200),
            // (150,200), (150,260) and (100,260), the easting vector is (50,0) and the northing
            // vector is (0,60).
            insertPoint = worldLocation[0].ToPoint3D();

            Point3D temp;

            temp = worldLocation[1].ToPoint3D();
            eastingVector = new Vector3D(insertPoint, temp);

            temp = worldLocation[3].ToPoint3D();
            northingVector = new Vector3D(insertPoint, temp);

            return true;
        }

        /// <summary>
        /// Creates a filter for capture of a plot map from its plot connection and place holders
        /// </summary>
        /// 
        /// <remarks>
        /// This method must not be used for preparing captures within the AutoCAD application window!
        /// </remarks>
        ///
        /// <param name="plotMap">
        /// A reference on a plot map reference - the insert point and the scale must not be <c>null</c>
        /// and the DisplayModel must not be <c>null</c>, too.
        /// </param>
        /// 
        /// <param name="displayModelMap">
        /// An IDisplayModelMap instance which this algorithm uses for the Display Model and sheet setting or
        /// for validating against - if <c>null</c>, it is loaded from the plot map
        /// </param>
        /// 
        /// <param name="lengthTakenFromDisplayModel">
        /// <c>true</c> if the basic length unit was taken from the display model, <c>false</c> if from the default plot connection
        /// </param>
        /// 
        /// <param name="modelFilterPolygon">
        /// Returns the polygon for spatial filtering - may be <c>null</c> if the method doesn't succeed
        /// </param>
        ///
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter is not valid
        /// </exception>
        public static Boolean GetSpatialFilterForPlotMap(IPlotMap             plotMap,
                                                         ref IDisplayModelMap displayModelMap,
                                                         ref Boolean lengthTakenFromDisplayModel,
                                                         ref Polygon modelFilterPolygon)
        {
            // Validate the mandatory members of the plot map
            if (null == plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            // Everything except the custom page must be captured before any world area can be
            // worked out.
            if (false == plotMap.IsCaptureDefined(CaptureDefinitions.Excluding_CustomPage))
            {
                throw new ArgumentException(String.Format("The IPlotMap instance with the FID [{0}] is required to be fully captured - except the Display Model", plotMap.Feature.FID), "plotMap");
            }

            // A display model map passed in by the caller is used as is. The display-model capture
            // check and the loading happen only when none is given. The loaded map is handed back
            // through the ref parameter.
            if (null == displayModelMap)
            {
                if (false == plotMap.IsCaptureDefined(CaptureDefinitions.DisplayModel))
                {
                    throw new ArgumentException(String.Format("The IPlotMap instance with the FID [{0}] is required to be fully captured - including the Display Model", plotMap.Feature.FID), "plotMap");
                }

                displayModelMap = LoadDisplayModelMap(plotMap);

                if (null == displayModelMap)
                {
                    throw new MapPlaceHolderInvalidException(plotMap, InvalidMapPlaceHolderConfigType.DisplayModelMap);
                }
            }

            String displayModelCsCode = null;
            MeasuringUnit displayModelCsLengthUnit = MeasuringUnit.Undefined;

            // Loaded first because of measuring unit
            Boolean loadSuccessful = GetCsInfoFromDisplayModelMap(displayModelMap,
                                                                  ref displayModelCsCode,
                                                                  ref displayModelCsLengthUnit);

            // The display model unit is used only when the coordinate system loaded, gave a unit
            // and that unit is a length unit. In every other case the default length unit of the
            // plot connection is taken.
            lengthTakenFromDisplayModel = (true == loadSuccessful)
                                              &&
                                          (MeasuringUnit.Undefined != displayModelCsLengthUnit)
                                              &&
                                          (MeasuringUnitType.Length == UnitDefinitions.UnitDef(displayModelCsLengthUnit).UnitType);

            Boolean plotMeasuringUnitComplying = false;
            Boolean isPhysical = false;

            if (false == lengthTakenFromDisplayModel)
            {
                IPlotConnection plotConnection = plotMap.Connection;

                // plotMeasuringUnitComplying and isPhysical are filled by this call but not used
                // afterwards.
                plotConnection.GetDefaultLengthUnit(ref displayModelCsLengthUnit,
                                                    ref plotMeasuringUnitComplying,
                                                    ref isPhysical);
            }

            // A null polygon is how missing geometry or scale shows up. The method then returns
            // false, and insertPoint and the vectors in the other overload are left as they were.
            modelFilterPolygon = GeomUtils.CalculateWorldCapture(plotMap, displayModelCsLengthUnit);

            Boolean result = (null != modelFilterPolygon);

            return result;
        }

        /// <summary>
        /// Sets a filter for capture of a plot map
        /// </summary>
        /// 
        /// <remarks>
        /// This methods is only valid for AutoCAD, not for MapGuide or something else
        /// </remarks>
        ///
        /// <param name="plotMap">
        /// A reference on a plot map reference - the insert point and the scale must not be <c>null</c>
        /// and the DisplayModel must not be <c>null</c>, too.
        /// </param>
        /// 
        /// <param name="displayModelMap">
        /// An IDisplayModelMap instance which this algorithm uses for the Display Model and sheet setting or
        /// for validating against
        /// </param>
        /// 
        /// <param name="modelFilterPolygon">
        /// Returns the polygon for spatial filtering
        /// </param>
        ///
        /// <exception cref="MapPlaceHolderInvalidException">
        /// The geometry or the scale of the plot map is missing
        /// </exception>
        ///
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter is not valid
        /// </exception>
        public static Boolean ApplySpatialFilterToPlotMap(IPlotMap             plotMap,
                                                          IDisplayModelMap displayModelMap,
                                                          ref Polygon modelFilterPolygon)
        {
            if (null == plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            if (null == displayModelMap)
            {
                throw new ArgumentNullException("displayModelMap");
            }

            // Validate the mandatory members of the plot map
            if (false == plotMap.IsCaptureDefined(CaptureDefinitions.Excluding_CustomPage))
            {
                throw new ArgumentException(String.Format("The IPlotMap instance with the FID [{0}] is required to be fully captured - except the Display Model", plotMap.Feature.FID), "plotMap");
            }

            // Because of the scale!
            Boolean lengthTakenFromDisplayModel = false;

            // A failed calculation is turned into an exception here, while the called method
            // reports it as false.
            Boolean isCalculated = GetSpatialFilterForPlotMap(plotMap,
                                                              ref displayModelMap,
                                                              ref lengthTakenFromDisplayModel,
                                                              ref modelFilterPolygon);

            if (false == isCalculated)
            {
                // Missing geometry or scale
                throw new MapPlaceHolderInvalidException(plotMap,
                                                         InvalidMapPlaceHolderConfigType.Geometry | InvalidMapPlaceHolderConfigType.Scale);
            }

            // The filter is applied to every layer of the display model map for the whole plot
            // that owns this map, not only for this map.
            ApplyPlotFilter(plotMap.Parent, displayModelMap, modelFilterPolygon);

            Boolean result = true;

            return result;
        }

        /// <summary>
        /// Sets a filter for capture of a plot map
        /// </summary>
        /// 
        /// <remarks>
        /// This methods is only valid for AutoCAD, not for MapGuide or something else
        /// </remarks>
        ///
        /// <param name="plotMap">
        /// A reference on a plot map reference - the insert point and the scale must not be <c>null</c>
        /// and the DisplayModel must not be <c>null</c>, too.
        /// </param>
        /// 
        /// <param name="displayModelMap">
        /// An IDisplayModelMap instance which this algorithm uses for the Display Model and sheet setting or
        /// for validating against
        /// </param>
        /// 
        /// <exception cref="MapPlaceHolderInvalidException">
        /// The geometry or the scale of the plot map is missing
        /// </exception>
        ///
        /// <exception cref="ArgumentNullException">
        /// One required parameter isn't specified
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter is not valid
        /// </exception>
        public static Boolean ApplySpatialFilterToPlotMap(IPlotMap             plotMap,
                                                          IDisplayModelMap displayModelMap)
        {
            Polygon modelFilterPolygon = null;
            // The polygon is calculated and applied but not handed back to the caller.
            Boolean result = ApplySpatialFilterToPlotMap(plotMap, displayModelMap, ref modelFilterPolygon);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        public static void ApplyPlotFilter(IPlotBase plotBase,
                                           IDisplayModelMap displayModelMap,
                                           Polygon filterPolygon)
        {
            if (null == plotBase)
            {
                throw new ArgumentNullException("plotBase");
            }

            if (null == displayModelMap)
            {
                throw new ArgumentNullException("displayModelMap");
            }

            Boolean hasPolygon = false;
            String spatialFilter = null;

            if (null != filterPolygon)
            {
                IConverter converter = GeometryConverterFactory.Instance.CreateConverter(GeometryConverterFactory.ConverterType.OgcConverter);

                Byte[] geomBinary = (Byte[])converter.ConvertTo(filterPolygon, typeof(Byte[]));

                GeometryValue geometryValue = new GeometryValue(geomBinary);
                // The condition tests the geometry column named GEOM for intersection with the
                // polygon given as OGC binary geometry. Its text form is what is combined into
                // each ordinary layer's filter.
                SpatialCondition sc = new SpatialCondition("GEOM", SpatialOperations.SpatialOperations_Intersects, geometryValue);
                spatialFilter = sc.ToString();

                hasPolygon = true;
            }

            Int32 coverIndex = 0;
            CultureInfo culture = CultureInfo.InvariantCulture;
            // Ids are formatted with the invariant culture because they go into filter text, where
            // a culture-specific digit grouping would break the expression.
            String plotId = (plotBase.Feature.FID).ToString(culture);
            IPlotMap mainMap = plotBase.MainMap;
            Boolean hasMainMap = (null != mainMap);
            ICollection<IPlotMap> allPlotMaps = null;
            Int64 mainMapId = 0;
            String mainMapIdString = null;

            if (true == hasMainMap)
            {
                mainMapId = (mainMap.Feature.FID);
                mainMapIdString = mainMapId.ToString(culture);
                allPlotMaps = plotBase.Maps;
            }
            else
            {
                // Without a main map, the id string "0" is only a placeholder. Island covers use
                // the FID = 0 filter instead.
                mainMapIdString = "0";
            }

            IList<IDisplayModelMapLayer> layers = displayModelMap.Layers;

            // The layers are walked from last to first, and coverIndex counts island-cover layers
            // in that order. With two PLT_PLOT_ISLAND_COVER layers, the last one in the list gets
            // COVER_INDEX = 0 and the earlier one gets 1.
            for (Int32 counter = layers.Count - 1; counter >= 0; counter--)
            {
                IDisplayModelMapLayer layer = layers[counter];

                IFilterSetter filterSetter = FilterSetterFactory.Create(layer);
                String layerFeatureClass = layer.FeatureClassName;

                if (true == DMConst.IsPlotFeatureClass(layerFeatureClass))
                {
                    // Non-vector plot layers get no filter at all.
                    if (false == layer.IsVectorLayer)
                    {
                        continue;
                    }

                    String plotVectorFilter = null;

                    if (true == layerFeatureClass.Equals("PLT_PLOT_ISLAND_COVER", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (true == hasMainMap)
                        {
                            // Island covers are tied to the main map through its FID and this
                            // running index. Each cover layer therefore shows only its own cover.
                            plotVectorFilter = "FID_PARENT_MAP" + " = " + mainMapIdString + " AND " + "COVER_INDEX" + " = " + coverIndex.ToString(culture);
                        }
                        else
                        {
                            // Without a main map the filter compares FID with 0, which keeps the
                            // cover layer filtered rather than unfiltered.
                            plotVectorFilter = "FID" + " = 0";
                        }

                        // The index goes up for every island-cover layer, whether or not a main
                        // map exists.
                        coverIndex++;
                    }
                    else
                    {
                        // allPlotMaps is null when there is no main map. GetSpatialVectorFilter
                        // then handles plot-map relations as having no maps.
                        plotVectorFilter = GetSpatialVectorFilter(plotBase, plotId, allPlotMaps, layerFeatureClass);

                        if (true == String.IsNullOrEmpty(plotVectorFilter))
                        {
                            // When no relation leads back to the plot, the layer falls back to
                            // matching its FID_PARENT_PLOT column against this plot.
                            plotVectorFilter = "FID_PARENT_PLOT" + " = " + plotId;
                        }
                    }

                    filterSetter.ApplyFilter(plotVectorFilter);
                }
                else if (true == DMConst.IsPlotView(layerFeatureClass))
                {
                    // Only the filter of its plot must be applied
                    String viewFilter = "FID_PARENT_PLOT" + " = " + plotId;

                    filterSetter.ApplyFilter(viewFilter);
                }
                else if (true == DMConst.IsPlotLabelFeatureClass(layerFeatureClass) ||
                         true == DMConst.IsPlotTopicFeatureClass(layerFeatureClass, plotBase.Connection.Connection))
                {
                    // Only the filter of its plot (maps) must be applied
                    String tempFilter = GetSpatialVectorFilter(plotBase, plotId, allPlotMaps, layerFeatureClass);

                    if (true == String.IsNullOrEmpty(tempFilter))
                    {
                        tempFilter = "FID_PARENT_PLOT" + " = " + plotId;
                    }

                    filterSetter.ApplyFilter(tempFilter);
                }
                else
                {
                    // Ordinary layers only get the spatial filter. Without a polygon they are left
                    // untouched.
                    if (false == hasPolygon)
                    {
                        continue;
                    }

                    // These two settings are made before CombineFilter so that they are in force
                    // when the spatial condition is added.
                    filterSetter.OnlyOnRenritorLayers          = true;
                    filterSetter.TransformCoordSysInFilter     = true;
                    // CombineFilter is used here while the plot layers use ApplyFilter. The
                    // spatial condition is joined with the layer's own filter rather than taking
                    // its place.
                    filterSetter.CombineFilter(spatialFilter);
                }
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Sets the visibility of all layers with the specified name
        /// </summary>
        ///
        /// <param name="displayModelMap">
        /// The display model map this method gets the layers from
        /// </param>
        ///
        /// <param name="featureClassName">
        /// The name of the layer's associated feature class
        /// </param>
        ///
        /// <param name="isVisible">
        /// <c>true</c> if the layer is expected to be visible, <c>false</c> if it is expected to be invisible
        /// </param>
        ///
        /// <param name="applyToAll">
        /// <c>true</c> if the visibility is to be set for all layers with the specified name,
        /// <c>false</c> if the visibility is to be set only for the first match
        /// </param>
        ///
        /// <returns>
        /// <c>true</c> if the visibility was successfully set for at least one layer,
        /// <c>false</c> if no layer could be associated with that name
        /// </returns>
        ///
        /// <exception cref="System.ArgumentNullException">
        /// Any other required object is missing
        /// </exception>
        ///
        /// <exception cref="System.ArgumentException">
        /// One single or several parameters are invalid or missing
        /// </exception>
        ///
        public static Boolean SetLayerVisible(IDisplayModelMap displayModelMap,
                                              String featureClassName,
                                              Boolean isVisible,
                                              Boolean applyToAll)
        {
            IEnumerator<IDisplayModelMapLayer> layerEnum = null;

            if (null == displayModelMap)
            {
                throw new ArgumentNullException("displayModelMap");
            }

            if (true == String.IsNullOrEmpty(featureClassName))
            {
                throw new ArgumentException("Parameter must neither be null nor an empty string", 
                                            "featureClassName");
            }

            IList<IDisplayModelMapLayer> layers = displayModelMap.Layers;

            // A null or empty layer list gives false without an exception.
            if (null == layers || layers.Count == 0)
            {
                return false;
            }

            Boolean result = false;

            using (layerEnum = layers.GetEnumerator())
            {
                while (layerEnum.MoveNext())
                {
                    IDisplayModelMapLayer tempLayer = layerEnum.Current;

                    String tempName = tempLayer.FeatureClassName;

                    if (true == String.IsNullOrEmpty(tempName))
                    {
                        continue;
                    }

                    // Feature class names are compared without regard to case.
                    if (false == tempName.Equals(featureClassName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        continue;
                    }

                    DisplayModelMapLayerType layerDefinition = tempLayer.DisplayModelMapLayerType;

                    // Layers without a layer definition are skipped and do not count as set.
                    if (null == layerDefinition)
                    {
                        continue;
                    }

                    layerDefinition.MapLayer.Visible = isVisible;

                    // When applyToAll is false, only the first matching layer is changed.
                    if (false == applyToAll)
                    {
                        return true;
                    }

                    result = true;
                }
            }

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Queries the length unit from a coordinate system
        /// </summary>
        /// 
        /// <param name="csCode">
        /// A code defining the CS
        /// </param>
        /// 
        /// <param name="csLengthUnit">
        /// Returns the CS's length unit
        /// </param>
        /// 
        /// <returns>
        /// <c>true</c> if the method succeeds, otherwise <c>false</c>
        /// </returns>
        /// 
        /// <exception cref="System.ArgumentNullException">
        /// A required parameter is missing
        /// </exception>
        /// 
        /// <exception cref="System.ArgumentException">
        /// A parameter is an empty string
        /// </exception>
        public static Boolean GetCsLengthUnit(String  csCode,
                                              ref MeasuringUnit  csLengthUnit)
        {
            if (null == csCode)
            {
                throw new ArgumentNullException("csCode");
            }

            if (true == String.IsNullOrEmpty(csCode))
            {
                throw new ArgumentException("Parameter must not be an empty string", "csCode");
            }

            try
            {
                CoordinateSystemFactory csFactory = new CoordinateSystemFactory(CallerType.Plot);

                // Both the dictionary and the created coordinate system are disposed once the unit
                // has been read.
                using (var csDictionary = csFactory.CoordinateSystems())
                using (var csMap = csDictionary.CreateFromCode(csCode))
                {
                    csLengthUnit = csMap.Unit;
                    return true;
                }
            }
            catch (Renritor.CoordinateSystem.API.CoordinateSystemException /* ex */)
            {
                // Only CoordinateSystemException is turned into false with NONE. Other exceptions
                // go to the caller and leave csLengthUnit as it was.
                csLengthUnit = MeasuringUnit.Undefined;
                return false;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Loads a coordinate system name from a Display Model map as well as its length unit
        /// using the CS factory
        /// </summary>
        ///
        /// <param name="dmMap">
        /// The Display Model map as IDisplayModelMap instance
        /// </param>
        ///
        /// <param name="plotConnection">
        /// The plot connection from which the default length unit is desired if it cannot be obtained
        /// from the Display Model itself - may be <c>null</c>
        /// </param>
        /// 
        /// <param name="csCode">
        /// A reference on a string instance which is filled - if available; otherwise the sheet setting
        /// doesn't provide a special setting and equals an empty string
        /// </param>
        /// 
        /// <param name="csLengthUnit">
        /// Returns the CS's length unit - may either be <see cref="MeasuringUnit.Undefined"/> or any valid length unit;
        /// the method never returns any other unit type.
        /// </param>
        /// 
        /// <returns>
        /// <c>true</c> if the method succeeds, otherwise <c>false</c>
        /// </returns>
        /// 
        /// <exception cref="System.ArgumentNullException">
        /// A required parameter is missing
        /// </exception>
        ///
        public static Boolean GetCsInfoFromDisplayModelMap(IDisplayModelMap            dmMap,
                                                           IPlotConnection    plotConnection,
                                                           ref String csCode,
                                                           ref MeasuringUnit csLengthUnit)
        {
            if (null == dmMap)
            {
                throw new ArgumentNullException("dmMap");
            }

            Boolean hasConnection = (null != plotConnection);

            MeasuringUnit tempLengthUnitDm = MeasuringUnit.Undefined;

            csCode       = null;
            csLengthUnit = MeasuringUnit.Undefined;

            Boolean dummy1 = false, dummy2 = false;

            // The connection's default length unit is filled in first. It stays in csLengthUnit
            // when the display model gives no coordinate system or a unit that is not a length
            // unit.
            if (true == hasConnection)
            {
                plotConnection.GetDefaultLengthUnit(ref csLengthUnit,
                                                    ref dummy1,
                                                    ref dummy2);
            }

            // Access the schema XML from the IDisplayModelMap instance, once only
            DisplayModelMap dmMapXml = dmMap.Definition;

            // Without a definition, false is returned with csCode still null. Only the
            // empty-string case below sets csCode to String.Empty.
            if (null == dmMapXml)
            {
                return false;
            }

            // From this point, don't return until the end of the method
            Boolean returnVal;

            csCode = dmMapXml.CoordinateSystem;

            // A missing coordinate system still counts as success. The caller gets an empty csCode
            // and the connection default unit, or NONE when there is no connection.
            if (true == String.IsNullOrEmpty(csCode))
            {
                csCode = String.Empty;
                returnVal = true;
            }
            else
            {
                // Load the coordinate system to determine its unit to return
                Boolean success = GetCsLengthUnit(csCode, ref tempLengthUnitDm);

                // When the coordinate system cannot be loaded, false is returned but csCode keeps
                // the code that was read.
                if (false == success)
                {
                    returnVal = false;
                }
                else
                {
                    // A unit of any other type is dropped, so csLengthUnit holds only NONE or a
                    // length unit.
                    if (MeasuringUnitType.Length == UnitDefinitions.UnitDef(tempLengthUnitDm).UnitType)
                    {
                        csLengthUnit = tempLengthUnitDm;
                    }

                    returnVal = true;
                }
            }

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Loads a coordinate system name from a Display Model map as well as its length unit
        /// using the CS factory
        /// </summary>
        ///
        /// <param name="dmMap">
        /// The Display Model map as IDisplayModelMap instance
        /// </param>
        ///
        /// <param name="csCode">
        /// A reference on a string instance which is filled - if available; otherwise the sheet setting
        /// doesn't provide a special setting and equals an empty string
        /// </param>
        /// 
        /// <param name="csLengthUnit">
        /// Returns the CS's length unit - may either be <see cref="MeasuringUnit.Undefined"/> or any valid length unit;
        /// the method never returns any other unit type.
        /// </param>
        /// 
        /// <returns>
        /// <c>true</c> if the method succeeds, otherwise <c>false</c>
        /// </returns>
        /// 
        /// <exception cref="System.ArgumentNullException">
        /// A required parameter is missing
        /// </exception>
        ///
        public static Boolean GetCsInfoFromDisplayModelMap(IDisplayModelMap            dmMap,
                                                           ref String csCode,
                                                           ref MeasuringUnit csLengthUnit)
        {
            // A null connection means no default unit is filled in, so a missing or non-length
            // unit in the display model gives NONE.
            Boolean returnVal = GetCsInfoFromDisplayModelMap(dmMap, null, ref csCode, ref csLengthUnit); // null!

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Identifies, whether the specified filename exists and deletes it
        /// if so, silently ignoring all exceptions that may occur
        /// </summary>
        /// 
        /// <param name="filename">
        /// A string containing the filename to delete - may be <see cref="String.Empty"/> as well
        /// </param>
        /// 
        /// <returns>
        /// <c>true</c> if the file is gone (e.g. has been deleted), otherwise <c>false</c>
        /// </returns>
        public static Boolean SafeDeleteFile(String filename)
        {
            // A null or empty name counts as already gone and returns true.
            if (true == String.IsNullOrEmpty(filename))
            {
                return true;
            }

            try
            {
                FileInfo file = new FileInfo(filename);

                // FileInfo.Delete does not throw for a missing file, so a file that does not exist
                // also gives true.
                file.Delete();

                return true;
            }
            // *****************************************************************
            // The following exceptions are explicitly caught and ignored
            // *****************************************************************
            catch (System.Security.SecurityException /* e */)
            {
                // Ignore
            }
            catch (ArgumentException /* e */)
            {
                // Ignore
            }
            catch (UnauthorizedAccessException /* e */)
            {
                // Ignore
            }
            catch (NotSupportedException /* e */)
            {
                // Ignore
            }
            catch (System.IO.IOException /* e */)
            {
                // Ignore
            }

            // Only the exception types listed above end up here. Any other exception reaches the
            // caller.
            return false;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Uniquefies a MapGuide resource ID
        /// </summary>
        ///
        /// <param name="proposedName">
        /// The proposed resource ID to uniquefy
        /// </param>
        /// 
        /// <param name="resourceType">
        /// The target resource type
        /// </param>
        /// 
        /// <returns>
        /// The uniquefied <see cref="MgResourceIdentifier"/>
        /// </returns>
        ///  
        /// <exception cref="ArgumentNullException">
        /// One required parameter is missing
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter is missing, empty or doesn't match the requirements
        /// </exception>
        public static MgResourceIdentifier UniquefyResourceId(String proposedName, String resourceType)
        {
            if (null == proposedName)
            {
                throw new ArgumentNullException("proposedName");
            }

            // The name is trimmed before the empty and prefix checks, so leading blanks do not
            // cause a rejection.
            proposedName = proposedName.Trim();

            if (true == String.IsNullOrEmpty(proposedName))
            {
                throw new ArgumentException("Parameter must not be an empty string", "proposedName");
            }

            if (false == proposedName.StartsWith("Library://", StringComparison.Ordinal))
            {
                throw new ArgumentException("The resource identifier has to start with Library://", "proposedName");
            }

            if (null == resourceType)
            {
                throw new ArgumentNullException("resourceType");
            }

            if (true == String.IsNullOrEmpty(resourceType))
            {
                throw new ArgumentException("Parameter must not be an empty string", "resourceType");
            }

            // Leading dots are stripped so that ".LayerDefinition" and "LayerDefinition" give the
            // same id. A type made only of dots or blanks is rejected below.
            while (false == String.IsNullOrEmpty(resourceType))
            {
                if (false == resourceType.StartsWith(".", StringComparison.Ordinal))
                {
                    break;
                }

                resourceType = resourceType.Remove(0, 1);
            }

            resourceType = resourceType.Trim();

            if (true == String.IsNullOrEmpty(resourceType))
            {
                throw new ArgumentException("Parameter is not a valid resource type name", "resourceType");
            }

            MgResourceService resService = (MgResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);
            Int32 counter = 0;

            while (true)
            {
                String uniqueSuffix = (0 == counter ? String.Empty : counter.ToString(CultureInfo.InvariantCulture));

                String completeName = String.Format("{0}{1}.{2}", proposedName, uniqueSuffix, resourceType);
                MgResourceIdentifier result = new MgResourceIdentifier(completeName);

                // The loop runs until the resource service reports a free id. Another client may
                // still create the same id before it is used.
                if (false == resService.ResourceExists(result))
                {
                    return result;
                }

                counter++;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Sets the XML content of a resource
        /// </summary>
        /// 
        /// <param name="resourceId">
        /// The resource ID
        /// </param>
        /// 
        /// <param name="xml">
        /// The XML content
        /// </param>
        /// 
        /// <exception cref="ArgumentNullException">
        /// One required parameter is missing
        /// </exception>
        /// 
        /// <exception cref="ArgumentException">
        /// One parameter is missing, empty or doesn't match the requirements
        /// </exception>
        public static void SetResource(MgResourceIdentifier  resourceId,
                                       String                xml)
        {
            if (null == xml)
            {
                throw new ArgumentNullException("xml");
            }

            if (true == String.IsNullOrEmpty(xml))
            {
                throw new ArgumentException("Parameter must not be an empty string", "xml");
            }

            if (null == resourceId)
            {
                throw new ArgumentNullException("resourceId");
            }

            // The XML is sent as UTF-8 bytes. A declared encoding other than UTF-8 would not match
            // the bytes.
            Byte[] raw = System.Text.Encoding.UTF8.GetBytes(xml);
            MgByteSource source = new MgByteSource(raw, raw.Length);
            MgResourceService resService = (MgResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);

            // No header is passed, so only the content of the resource is set.
            resService.SetResource(resourceId, source.GetReader(), null);
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Returns all block table records of a database
        /// </summary>
        ///
        /// <param name="database">
        /// The database to get all block table records from
        /// </param>
        ///
        /// <returns>
        /// An <see cref="ICollection&lt;BlockTableRecord&gt;"/> containing
        /// all collected records. Never returns <c>null</c>.
        /// </returns>
        ///
        /// <exception cref="ArgumentNullException">
        /// One required parameter is missing
        /// </exception>
        /// 
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope")]
        public static ICollection<BlockTableRecord> GetAllBlocks(Database database)
        {
            TransactionManager tm = null;

            if (null == database)
            {
                throw new ArgumentNullException("database");
            }

            tm = database.TransactionManager;

            ICollection<BlockTableRecord> returnVal;

            using (Transaction tr = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                // The block table and each record are opened for write, and erased records are
                // opened too, so the returned records can be changed by the caller. When this
                // method started its own transaction, it is committed before the records are
                // returned.
                BlockTable blockTable = (BlockTable)tm.GetObject(database.BlockTableId, OpenMode.ForWrite);
                ObjectId modelSpaceId = SymbolUtilityServices.GetBlockModelSpaceId(database);
                ObjectId paperSpaceId = SymbolUtilityServices.GetBlockPaperSpaceId(database);

                List<BlockTableRecord> resultList = new List<BlockTableRecord>();

                using (SymbolTableEnumerator itBlockTable = blockTable.GetEnumerator())
                {
                    while (true == itBlockTable.MoveNext())
                    {
                        ObjectId blockId = itBlockTable.Current;

                        // Model space and paper space are left out by id before the records are
                        // opened. Other layout blocks are left out by IsLayout afterwards.
                        if (modelSpaceId == blockId || paperSpaceId == blockId)
                        {
                            continue;
                        }

                        BlockTableRecord tempRecord = (BlockTableRecord)tm.GetObject(blockId,
                                                                                     OpenMode.ForWrite,
                                                                                     /* openErased */ true,
                                                                                     /* forceOpenOnLockedLayer */ true);
                        if (tempRecord.IsErased)
                        {
                            continue;
                        }

                        // Do not return layout blocks
                        if (tempRecord.IsLayout)
                        {
                            continue;
                        }

                        resultList.Add(tempRecord);
                    }
                }

                if (null != tr)
                {
                    tr.Commit();
                }

                returnVal = resultList;
            }

            return returnVal;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Adds a collection of entities to a specified database, optionally based on the given layout
        /// </summary>
        ///
        /// <param name="newChildObjects">
        /// The entities to add to the database
        /// </param>
        /// 
        /// <param name="targetDatabase">
        /// The database the entities are added to
        /// </param>
        /// 
        /// <param name="targetLayout">
        /// The layout the entities are added to - may be <c>null</c> to use the database's model space
        /// </param>
        /// 
        /// <param name="targetLayerId">
        /// A valid <see cref="ObjectId"/> referring to the layer to which the entity is added - may be null in
        /// order to associate the entity with the layer pointed to, by the <see cref="Entity.LayerId"/> property
        /// </param>
        /// 
        /// <returns>
        /// An <see cref="IDictionary&lt;ObjectId, Entity&gt;"/> instance referencing all added entities
        /// </returns>
        public static IDictionary<ObjectId, Entity> AddToDatabase(ICollection<Entity>  newChildObjects,
                                                                  Database             targetDatabase,
                                                                  Layout               targetLayout,
                                                                  ObjectId             targetLayerId)
        {
            TransactionManager tm = null;

            if (null == newChildObjects)
            {
                throw new ArgumentNullException("newChildEntities");
            }

            if (null == targetDatabase)
            {
                throw new ArgumentNullException("targetDatabase");
            }

            tm = targetDatabase.TransactionManager;

            Entity            tempEntity = null;
            IEnumerator<Entity>        itEntities;
            Dictionary<ObjectId, Entity> resultDictionary;
            BlockTableRecord tr = null;

            using (Transaction transaction = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                // Get block table
                BlockTable bt = (BlockTable)tm.GetObject(targetDatabase.BlockTableId, OpenMode.ForRead);

                if (null != targetLayout)
                {
                    // The layout is reopened for write in the current transaction, and its block
                    // record is the target. A layout object that belongs to another database fails
                    // here.
                    targetLayout = (Layout)tm.GetObject(targetLayout.ObjectId, OpenMode.ForWrite);
                    tr = (BlockTableRecord)tm.GetObject(targetLayout.BlockTableRecordId, OpenMode.ForWrite);
                }
                else
                {
                    // Get model space
                    tr = (BlockTableRecord)tm.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                }

                // Now add the entities and fix their layer association
                resultDictionary = new Dictionary<ObjectId, Entity>();

                using (itEntities = newChildObjects.GetEnumerator())
                {
                    while (true == itEntities.MoveNext())
                    {
                        tempEntity = itEntities.Current;

                        // A null targetLayerId keeps the layer each entity already has.
                        if (false == targetLayerId.IsNull)
                        {
                            tempEntity.LayerId = targetLayerId;
                        }

                        ObjectId id = tr.AppendEntity(tempEntity);
                        // Each entity is registered right after it is appended, in the same
                        // transaction, so that it is committed with it.
                        tm.AddNewlyCreatedDBObject(tempEntity, true);

                        // Keys are the ids given by AppendEntity. Adding an entity that is already
                        // in a database would fail at AppendEntity before this line is reached.
                        resultDictionary.Add(id, tempEntity);
                    }
                }

                if (null != transaction)
                {
                    transaction.Commit();
                }

                return resultDictionary;
            }
        }

        public static ObjectId AddToDatabase(Entity          dbEntity,
                                             Database        database,
                                             Layout          targetLayout,
                                             ObjectId        targetLayerId)
        {
            TransactionManager tm = null;

            if (null == dbEntity)
            {
                throw new ArgumentNullException("dbObject");
            }

            if (null == database)
            {
                throw new ArgumentNullException("database");
            }

            // An entity that already belongs to a database is rejected before any transaction is
            // started.
            if (null != dbEntity.Database)
            {
                throw new ArgumentException("The Entity has already been added to a different database", "dbEntity");
            }

            tm = database.TransactionManager;

            using (Transaction transaction = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                // Get block table
                BlockTable bt = (BlockTable)tm.GetObject(database.BlockTableId, OpenMode.ForRead);

                BlockTableRecord tr;

                if (null != targetLayout)
                {
                    targetLayout = (Layout)tm.GetObject(targetLayout.ObjectId, OpenMode.ForWrite);
                    tr = (BlockTableRecord)tm.GetObject(targetLayout.BlockTableRecordId, OpenMode.ForWrite);
                }
                else
                {
                    // Get model space
                    tr = (BlockTableRecord)tm.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                }

                // Now add the entity and fix its layer association
                if (false == targetLayerId.IsNull)
                {
                    dbEntity.LayerId = targetLayerId;
                }

                tr.AppendEntity(dbEntity);
                tm.AddNewlyCreatedDBObject(dbEntity, true);

                if (null != transaction)
                {
                    transaction.Commit();
                }

                // When this method committed its own transaction, the id is read after that
                // commit. The id stays valid once the entity is in the database.
                return dbEntity.ObjectId;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        public static ObjectId AddToDatabase(Entity          dbEntity,
                                             Database        database,
                                             Layout          targetLayout)
        {
            ObjectId dummy = ObjectId.Null;

            // ObjectId.Null keeps each entity on the layer it already has.
            ObjectId result = AddToDatabase(dbEntity, database, targetLayout, dummy);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        public static ObjectId AddToDatabase(Entity          dbEntity,
                                             Database        database)
        {
            ObjectId dummy = ObjectId.Null;

            // A null layout means model space is used.
            ObjectId result = AddToDatabase(dbEntity, database, (Layout)null, dummy);

            return result;
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// A simple method to get an unique layer name
        /// </summary>
        /// 
        /// <param name="database">
        /// The database to operate at
        /// </param>
        /// 
        /// <param name="layerNamePattern">
        /// The intended name of the layer since one likes to know the final
        /// layer name
        /// </param>
        /// 
        /// <returns>
        /// The unique name
        /// </returns>
        public static String GetUniqueLayerName(Database database, String layerNamePattern)
        {
            TransactionManager tm = null;
            String finalLayerName = null;

            if (null == database)
            {
                throw new ArgumentNullException("database");
            }

            if (null == layerNamePattern)
            {
                throw new ArgumentNullException("layerNamePattern");
            }

            if (true == String.IsNullOrEmpty(layerNamePattern))
            {
                throw new ArgumentException("Parameter must not be an empty string", "layerNamePattern");
            }

            tm = database.TransactionManager;

            // The table is only read and the name is not reserved. A layer created with that name
            // before the caller uses it will clash.
            using (Transaction transaction = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                finalLayerName = layerNamePattern;

                ObjectId layerTableId;
                LayerTable layerTable;

                layerTableId = database.LayerTableId;
                layerTable = (LayerTable)tm.GetObject(layerTableId, OpenMode.ForRead);

                // Names are tried in the same order as in CreateUniqueLayer, so the name returned
                // here matches the one CreateUniqueLayer would pick for the same table.
                for (Int32 layerCounter = 1; ; layerCounter++)
                {
                    if (false == IsValidSymbolName(finalLayerName))
                    {
                        throw new ArgumentException("The parameter cannot be used as a pattern for a valid AutoCAD layer name - make sure, the pattern isn't too long already", "layerNamePattern");
                    }

                    if (false == layerTable.Has(finalLayerName))
                    {
                        break;
                    }

                    finalLayerName = String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                                    "{0}_{1}",
                                                    layerNamePattern,
                                                    layerCounter);
                }

                if (null != transaction)
                {
                    transaction.Commit();
                }

                return finalLayerName;
            }
        }

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// A simple method to get an unique block table record name
        /// </summary>
        /// 
        /// <param name="database">
        /// The database to operate at
        /// </param>
        /// 
        /// <param name="blockNamePattern">
        /// The intended name of the block table record since one likes to know the final
        /// block record name
        /// </param>
        /// 
        /// <returns>
        /// The unique name
        /// </returns>
        public static String GetUniqueBlockName(Database database, String blockNamePattern)
        {
            TransactionManager tm = null;
            String finalBlockName = null;

            if (null == database)
            {
                throw new ArgumentNullException("database");
            }

            if (null == blockNamePattern)
            {
                throw new ArgumentNullException("blockNamePattern");
            }

            if (true == String.IsNullOrEmpty(blockNamePattern))
            {
                throw new ArgumentException("Parameter must not be an empty string", "blockNamePattern");
            }

            tm = database.TransactionManager;

            using (Transaction transaction = (null == tm.TopTransaction ? tm.StartTransaction() : null))
            {
                finalBlockName = blockNamePattern;

                ObjectId layerTableId;
                BlockTable blockTable;

                layerTableId = database.BlockTableId;
                blockTable = (BlockTable)tm.GetObject(layerTableId, OpenMode.ForRead);

                // Block names follow the same order as layer names, for example "Frame", then
                // "Frame_1" and "Frame_2". The name is not reserved.
                for (Int32 blockCounter = 1; ; blockCounter++)
                {
                    if (false == IsValidSymbolName(finalBlockName))
                    {
                        throw new ArgumentException("The parameter cannot be used as a pattern for a valid AutoCAD block name - make sure, the pattern isn't too long already", "finalBlockName");
                    }

                    if (false == blockTable.Has(finalBlockName))
                    {
                        break;
                    }

                    finalBlockName = String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                                   "{0}_{1}",
                                                   blockNamePattern,
                                                   blockCounter);
                }

                if (null != transaction)
                {
                    transaction.Commit();
                }

                return finalBlockName;
            }
        }

        #region Methods, which help to build custom spatial filters for "real" Renritor.Plot layer captures.

        /// <summary>
        /// Builds a filter for channeling a spatial filter to "real" plot layers (like a PLT_NET):
        /// imagine for each plot that PLT_NET's have "spatial position" given by a fid match,
        /// this algorithm dynamically returns from the fids of a plot (plus its maps) the "matching" fid
        /// rows that are to be "captured".
        /// </summary>
        /// <param name="plotBase">The plot whose connection and features are used.</param>
        /// <param name="plotId">This plot gets examined.</param>
        /// <param name="maps">gives all maps to a plot</param>
        /// <param name="layerName">the caller's layer "name".</param>
        /// <returns>The string containing the "SQL-IN" clause with all fids to match, or null if no relation leads to the plot.</returns>
        private static String GetSpatialVectorFilter(IPlotBase plotBase, String plotId, ICollection<IPlotMap> maps, String layerName)
        {
            StringBuilder builder;
            Stack<KeyValuePair<String, String>> conversionHops;
            String returnValue = null;
            String tablename;
            KeyValuePair<String, String>[] hopsAsArray;
            TBConnection conn;
            IEnumerator<IPlotMap> mapsEnum;
            List<Feature> parents;
            List<Relation> relations;
            FeatureClass featureClass = null;
            String tableName = null;
           
            conn          = plotBase.Connection.Connection;

            // Only relations in which layerName is the child are asked for here. Their parent
            // feature class decides how the plot is reached.
            relations     = conn.Relations[layerName, false, true];
            if ((relations != null) && (relations.Count > 0))
            {
                foreach (Relation rltn in relations)
                {
                    if (!rltn.Active)
                    {
                        continue;
                    }
                    featureClass = rltn.ParentFeatureClass;
                    if (featureClass == null)
                    {
                        continue;
                    }

                    tableName = featureClass.Name;
                    if (tableName.Equals("PLT_PLOT", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The first active relation whose parent is PLT_PLOT wins and ends the
                        // search. Any later relations are not looked at.
                        returnValue = rltn.ChildColumnName + " = " + plotId;
                        break;
                    }
                    else if (tableName.Equals("PLT_PLOT_MAP", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (maps == null || maps.Count == 0)
                        {
                            // With no maps the filter compares the column with 0, which keeps the
                            // layer filtered instead of unfiltered.
                            returnValue = rltn.ChildColumnName + " = " + 0;
                            break;
                        }

                        // The IN list is built from the FIDs of all maps of the plot.
                        builder = new StringBuilder(rltn.ChildColumnName);
                        builder.Append(" IN (");
                        using (mapsEnum = maps.GetEnumerator())
                        {
                            while (mapsEnum.MoveNext())
                            {
                                IPlotMap map = mapsEnum.Current;
                                builder.Append(map.Feature.FID.ToString(CultureInfo.InvariantCulture)).Append(",");
                            }
                        }
                        // This drops the comma left after the last fid. For example, maps 12 and
                        // 15 give "FID_MAP IN (12,15)". It is only reached when maps has at least
                        // one entry, so the last character is always that comma.
                        builder.Remove(builder.Length - 1, 1);
                        builder.Append(")");
                        returnValue = builder.ToString();
                        break;
                    }

                    HashSet<String> dejaVus = new HashSet<String>();
                    dejaVus.Add(tableName.ToLowerInvariant());
                    // dejaVus holds lower-cased names here, as FindHops checks and adds them, so
                    // the starting table stops the search from coming back to it.
                    conversionHops = FindHops(dejaVus, tableName, rltn.ChildColumnName, conn);
                    if (conversionHops != null && conversionHops.Count > 0)
                    {
                        // At this stage the stack has all hops from PLT_PLOT or PLT_PLOT_MAP to
                        // the current layer, now add the IDs iff the relation is to be established
                        // to a plot and its maps

                        // caution: stack must be taken reverse (because of stacking it is)
                        parents = new List<Feature>();

                        // The top of the stack is the root hop pushed last by FindHops, so it
                        // tells whether the path starts at the plot or at its maps. A root that is
                        // neither leaves parents empty.
                        KeyValuePair<String, String> tkey = conversionHops.Peek();
                        tablename = tkey.Key;
                        if (tablename.Equals("PLT_PLOT", StringComparison.InvariantCultureIgnoreCase))
                        {
                            parents.AddRange(plotBase.Feature.ChildFeatures);
                        }
                        else if (tablename.Equals("PLT_PLOT_MAP", StringComparison.InvariantCultureIgnoreCase))
                        {
                            // A map-rooted path with no maps leaves parents empty. A multi-hop
                            // path then ends with the single id 0.
                            if (maps != null && maps.Count > 0)
                            {
                                foreach (IPlotMap map in maps)
                                {
                                    parents.AddRange(map.Feature.ChildFeatures);
                                }
                            }
                        }

                        List<long> ids = new List<long>();
                        hopsAsArray = conversionHops.ToArray();

                        if (conversionHops.Count > 1)
                        {
                            foreach (Feature parent in parents)
                            {
                                Stack<KeyValuePair<string, string>> reme = new Stack<KeyValuePair<string, string>>();
                                // The array from Stack.ToArray is top-first, so index 0 is the
                                // PLT_PLOT or PLT_PLOT_MAP entry. Pushing from the end down to
                                // index 1 leaves out that root entry and puts the first table
                                // below it on top, ready to be popped first.
                                for (int i = (hopsAsArray.Length - 1); i >= 1; i--)
                                    reme.Push(hopsAsArray[i]);

                                // Each parent gets its own fresh copy of the hops because
                                // FindRelation pops from the stack it is handed. Reusing one stack
                                // would leave the second parent with hops already consumed.
                                List<long> lookup = FindRelation(parent, conn, reme);
                                if (null != lookup)
                                    ids.AddRange(lookup);
                            }

                            // A 0 is added when nothing matches so the later IN clause becomes
                            // "column IN (0)". That selects no rows instead of dropping the filter
                            // and showing every row.
                            if (ids.Count == 0)
                                ids.Add(0);
                        }
                        // A single-hop path leaves ids empty and no filter is built from it, so
                        // the search moves on to the next relation. A multi-hop path always
                        // reaches this point with at least one id, because the 0 was added above.
                        if (ids.Count > 0)
                        {
                            // The column named in the IN clause is the key paired with the bottom
                            // of the stack, which is the entry for the layer's own table pushed by
                            // FindHops. The collected fids are matched against that column.
                            builder = new StringBuilder(hopsAsArray[hopsAsArray.Length - 1].Value);
                            builder.Append(" IN (");
                            foreach (long l in ids)
                            {
                                Int64 plotIdForLookup = l;
                                builder.Append(plotIdForLookup.ToString(CultureInfo.InvariantCulture)).Append(",");
                            }
                            builder.Remove(builder.Length - 1, 1);
                            builder.Append(")");
                            returnValue = builder.ToString();
                            break;
                        }
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Cycle-tolerant search mechanism - that means if there is more than one option to get down to the PLT_PLOT and/or PLT_PLOT_MAP,
        /// only the first that's been met is chosen.
        /// </summary>
        /// <param name="dejaVus">The encountered tablenames do not get looked up twice when trying to find a path to PLT_PLOT or PLT_PLOT_MAP.</param>
        /// <param name="tableName">The tablename to examine.</param>
        /// <param name="pk">This is the key, which would match the preceding foreign key when cycling, chaining through the relations of the table met.</param>
        /// <param name="conn">for lookup of the relations.</param>
        /// <returns>A stack with the table/key paths from the current encountered tablename to PLT_PLOT or PLT_PLOT_MAP.</returns>
        private static Stack<KeyValuePair<String, String>> FindHops(ICollection<String> dejaVus, String tableName, String pk, TBConnection conn)
        {
            String featureClassName;
            Stack<KeyValuePair<String, String>> innerStack;
            KeyValuePair<String, String>[] hopsAsArray;
            List<Relation> relations = null;
            FeatureClass featureClass = null;

            relations = conn.Relations[tableName, false, true];
            if ((relations != null) && (relations.Count > 0))
            {
                foreach (Relation rltn in relations)
                {
                    if (!rltn.Active)
                    {
                        continue;
                    }
                    featureClass = rltn.ParentFeatureClass;
                    if (featureClass == null)
                    {
                        continue;
                    }

                    featureClassName = featureClass.Name;
                    // A parent already on the path is skipped, which ends cycles. Only the first
                    // active relation leading to an unseen parent is followed. Its result is
                    // returned even when the deeper search finds no plot, so one such branch hides
                    // any later relation.
                    if (!String.IsNullOrEmpty(featureClassName) && !dejaVus.Contains(featureClassName.ToLowerInvariant()))
                    {
                        // Each level pushes its own table and key first. The deeper hops, and
                        // finally the PLT_PLOT or PLT_PLOT_MAP entry, end up above it, so the root
                        // is on top of the returned stack.
                        Stack<KeyValuePair<String, String>> returnValue = new Stack<KeyValuePair<String, String>>();
                        KeyValuePair<String, String> kvp = new KeyValuePair<String, String>(tableName, pk);
                        returnValue.Push(kvp);
                        if (featureClassName.Equals("PLT_PLOT", StringComparison.InvariantCultureIgnoreCase))
                        {
                            kvp = new KeyValuePair<String, String>("PLT_PLOT", rltn.ChildColumnName);
                            returnValue.Push(kvp);
                        }
                        else if (featureClassName.Equals("PLT_PLOT_MAP", StringComparison.InvariantCultureIgnoreCase))
                        {
                            kvp = new KeyValuePair<String, String>("PLT_PLOT_MAP", rltn.ChildColumnName);
                            returnValue.Push(kvp);
                        }
                        else 
                        {
                            // The name is recorded before recursing so that deeper levels do not
                            // come back to this table.
                            dejaVus.Add(featureClassName.ToLowerInvariant());
                            innerStack = FindHops(dejaVus, featureClassName, rltn.ChildColumnName, conn);
                            if (innerStack != null)
                            {
                                hopsAsArray = innerStack.ToArray();
                                // Pushing the inner array from its end keeps the inner stack's
                                // order: the inner root ends up on top here as well.
                                for (int i = (hopsAsArray.Length - 1); i >= 0; i--)
                                    returnValue.Push(hopsAsArray[i]);
                            }
                        }
                        // This returns after the first unseen parent even when innerStack is null.
                        // The stack then holds only this table's own entry, and
                        // GetSpatialVectorFilter treats such a one-hop path as giving no ids.
                        return returnValue;
                    } // dejaVu check          
                }
            }
            // Null means no active relation leads to a parent that has not been seen yet.
            return null;
        }

        /// <summary>
        /// Walks from a child feature of a plot (or plot map) along the given hops through its child features
        /// and returns the fids of the features reached at the last hop.
        /// </summary>
        /// <param name="plotChild">The feature to start from.</param>
        /// <param name="conn">The connection.</param>
        /// <param name="hops">The remaining table/key hops.</param>
        /// <returns>The collected fids, or null if the feature doesn't belong to the current hop.</returns>
        private static List<long> FindRelation(Feature plotChild, TBConnection conn, Stack<KeyValuePair<String, String>> hops) {
            KeyValuePair<String, String> hop;
            List<long> ret;
            IEnumerator<Feature> enumerator;
            List<long> innerRet;
            // The hop is removed from the caller's stack. The caller must pass a copy it does not
            // need again.
            hop = hops.Pop();
            // A feature whose class is not the expected table for this hop is not on the path, so
            // null is returned and it adds nothing.
            if (plotChild.FeatureClass.Name.Equals(hop.Key, StringComparison.InvariantCultureIgnoreCase))
            {
                //
                // end-point hop currently encountered
                //
                if (hops.Count == 0) {
                    // The last hop has been reached, so the fid of this feature is what the filter
                    // matches.
                    ret = new List<long>();
                    ret.Add(plotChild.FID);
                    return ret;
                } else {
                    ret = new List<long>();
                    //
                    // further steps necessary then
                    //
                    KeyValuePair<String, String>[] asArray = hops.ToArray();
                    using (enumerator = plotChild.ChildFeatures.GetEnumerator()) {
                        while (enumerator.MoveNext()) {
                            Feature child = enumerator.Current;                            
                            // Each child gets a fresh stack rebuilt from the remaining hops. The
                            // recursive call pops from it, so sharing one stack between siblings
                            // would be wrong.
                            hops = new Stack<KeyValuePair<string, string>>();
                            for (int i = (asArray.Length - 1); i >= 0; i--)
                                hops.Push(asArray[i]);

                            innerRet = FindRelation(child, conn, hops);
                            if (null != innerRet)
                                ret.AddRange(innerRet);
                        }
                    }
                    return ret;
                }
            }
            return null;
        }

        #endregion

        ///////////////////////////////////////////////////////////////////////
        /// <summary>
        /// This routine returns a complete array of DM repositories
        /// based on the user-given collection of repositories. If none are given,
        /// the repository of the current <see cref="GraphicsGeneratorFactory"/> is used.
        /// </summary>
        /// 
        /// <param name="customRepositories">
        /// The repositories given by the user. If this parameter is <c>null</c> or empty,
        /// only the repository of the factory is used.
        /// </param>
        /// 
        /// <returns>An array with DM repositories</returns>
        private static IDisplayModelRepository[] GetDmRepositoriesArray(ICollection<IDisplayModelRepository> customRepositories)
        {
            IEnumerator<Renritor.Display.DisplayModelManagement.IDisplayModelRepository> enumerator;
            IDisplayModelRepository[] returnVal;
            returnVal = null;
            enumerator = null;
            IDisplayModelRepository element = null;
            // Custom repositories replace the factory repository; they are not added to it. The
            // factory repository is used only when none are given.
            if ((null == customRepositories) || (0 == customRepositories.Count)) {
                IDisplayModelRepository[] tempArray;
                tempArray = new IDisplayModelRepository[1];
                // The factory repository is rebuilt on every call from the directory of the
                // current GraphicsGeneratorFactory repository.
                tempArray[0] = DisplayModelsRepositoryFactory.Create(GraphicsGeneratorFactory.Instance.DisplayModelRepository.RepositoryDirectory);
                returnVal = tempArray;
            } else {
                IDisplayModelRepository[] resultArray;
                Int32 counter;
                resultArray = new IDisplayModelRepository[customRepositories.Count];
                counter = 0;
                using (enumerator = customRepositories.GetEnumerator()) {
                    while (enumerator.MoveNext()) {
                        element = enumerator.Current;
                        resultArray[counter] = element;
                        counter = counter + 1;
                    }
                }
                returnVal = resultArray;
            }
            return returnVal;
        }
    }
}
